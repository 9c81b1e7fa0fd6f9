''' <summary>
''' Tests that start_01 loads the INI into both the form and the global variables. Also covers its
''' defaults when there is no INI or crypt_utf16 is not 1, and the file output of write_log. The
''' constructor clears the form and globals, and Dispose deletes the INI so no test sees another
''' test's file.
''' </summary>
Public Class StartTests
    Implements IDisposable

    Private ReadOnly xini As String = ini_datei()

    Sub New()
        form_setzen("", "", "", False, "")
        vcrypt_utf16 = False
        vbezeichnung = ""
    End Sub

    <Fact>
    Sub start_01_liest_ini_in_formular_und_werte()
        ' Written where start_01 looks for it, next to the program under the program's name.
        File.WriteAllLines(xini, {"Datei=/tmp/probe.txt", "crypt_key=geheim", "crypt_iv=vektor", "crypt_utf16=1", "bezeichnung=Probe", "specialversion=sv9"})

        Assert.True(start_01())

        ' start_01 records the path of the INI it read.
        Assert.Equal(xini, vini_datei)
        Assert.Equal("/tmp/probe.txt", f.datei.Text)
        Assert.Equal("/tmp/probe.txt", vdatei)
        Assert.Equal("geheim", f.crypt_key.Text)
        Assert.Equal("geheim", vcrypt_key)
        Assert.Equal("vektor", f.crypt_IV.Text)
        Assert.Equal("vektor", vcrypt_iv)
        Assert.True(f.crypt_utf16.Checked)
        Assert.True(vcrypt_utf16)
        Assert.Equal("Probe", vbezeichnung)
        Assert.Equal("sv9", vspecialversion)
    End Sub

    <Fact>
    Sub start_01_ohne_ini_oder_utf16_ungleich_eins_bleibt_unicode_aus()
        ' No INI exists yet, and start_01 still returns True.
        Assert.True(start_01())
        Assert.False(f.crypt_utf16.Checked)

        ' Only the value 1 turns UTF-16 on; "true" leaves it off.
        File.WriteAllLines(xini, {"crypt_utf16=true"})
        Assert.True(start_01())
        Assert.False(f.crypt_utf16.Checked)
        Assert.False(vcrypt_utf16)
    End Sub

    <Fact>
    Sub write_log_haengt_datierte_zeile_an_und_markiert_fehler()
        ' A fresh folder, so the log starts empty.
        vlog_file_name = temp_verzeichnis() & "test.log"

        Class_h_log.write_log(False, True, False, False, "Start_10", "Start", "Version=0.01")
        Class_h_log.write_log(False, True, False, True, "start_crypt()", "Prüfen", "kaputt")

        Dim xzeilen As String() = File.ReadAllLines(vlog_file_name)
        ' Two calls append exactly two lines.
        Assert.Equal(2, xzeilen.Length)
        ' Timestamp, no FEHLER, then the three parts joined with " | ".
        Assert.Matches("^\d{4}-\d\d-\d\d \d\d:\d\d:\d\d \| Start_10 \| Start \| Version=0\.01$", xzeilen(0))
        Assert.EndsWith(" FEHLER | start_crypt() | Prüfen | kaputt", xzeilen(1))

        '-- ein nicht beschreibbares Protokoll hält den Aufrufer nicht auf
        vlog_file_name = "/nicht/vorhanden/test.log"
        Class_h_log.write_log(False, True, False, True, "a", "b", "c")
    End Sub

    Sub Dispose() Implements IDisposable.Dispose
        File.Delete(xini)
    End Sub
End Class
