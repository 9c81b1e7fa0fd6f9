''' <summary>
''' Tests the INI round trip, from ini_write through start_01. Also covers the paths where ini_write
''' refuses or fails, how ini_einlesen parses lines, how ini_schreiben replaces keys, and the file
''' chooser behind datei_btn. The constructor writes the program's INI with bezeichnung and
''' specialversion lines and points vini_datei at it. Dispose deletes it, so each test starts from
''' those two lines. Dialog_antworten answers the modal questions raised by the methods under test.
''' </summary>
Public Class IniTests
    Implements IDisposable

    Private ReadOnly xverz As String = temp_verzeichnis()
    Private ReadOnly xquelle As String = xverz & "daten.txt"
    Private ReadOnly xini As String = ini_datei()

    Sub New()
        File.WriteAllText(xquelle, "abc")
        File.WriteAllLines(xini, {"bezeichnung=Probe", "specialversion=sv9"})
        vini_datei = xini
        ' Clears the UTF-16 global so an earlier test's value is not written back.
        vcrypt_utf16 = False
    End Sub

    <Fact>
    Sub ini_write_speichert_werte_und_start_liest_sie_zurueck()
        form_setzen(xquelle, "geheim", "vektor", True, "")

        ' Yes confirms writing the INI.
        Using Dialog_antworten.mit(DialogResult.Yes)
            Call New Class_crypt().ini_write()
        End Using
        Assert.Equal("Die INI-datei wurde neu erstellt.", f.Status.Text)

        ' Clears the form so every value checked next must come from the INI via start_01.
        form_setzen("", "", "", False, "")
        Assert.True(start_01())
        Assert.Equal(xquelle, f.datei.Text)
        Assert.Equal("geheim", f.crypt_key.Text)
        Assert.Equal("vektor", f.crypt_IV.Text)
        Assert.True(f.crypt_utf16.Checked)
        Assert.Equal("Probe", vbezeichnung)
        ' The two lines written by the constructor survive ini_write.
        Assert.Equal("sv9", vspecialversion)
    End Sub

    <Fact>
    Sub ini_write_nein_ohne_datei_oder_datei_fehlt_laesst_ini_unveraendert()
        Dim xvorher As String = File.ReadAllText(xini)

        form_setzen(xquelle, "geheim", "vektor", False, "")
        ' Answering No must leave the INI as it was.
        Using Dialog_antworten.mit(DialogResult.No)
            Call New Class_crypt().ini_write()
        End Using

        ' An empty file name is refused even after Yes.
        form_setzen("", "geheim", "vektor", False, "")
        Using Dialog_antworten.mit(DialogResult.Yes)
            Call New Class_crypt().ini_write()
        End Using
        Assert.Equal("Es wurde kein Dateiname eingegeben.", f.status_fehler.Text)

        form_setzen(xverz & "fehlt.txt", "geheim", "vektor", False, "")
        ' Yes and OK answer, in turn, up to two modal windows that this path opens.
        Using Dialog_antworten.mit(DialogResult.Yes, DialogResult.OK)
            Call New Class_crypt().ini_write()
        End Using

        ' None of the three calls changed the INI.
        Assert.Equal(xvorher, File.ReadAllText(xini))

        '-- INI nicht schreibbar: Fehler statt Erfolgsmeldung
        vini_datei = xverz & "weg/CryptFile.ini"
        form_setzen(xquelle, "geheim", "vektor", False, "")
        Using Dialog_antworten.mit(DialogResult.Yes)
            Call New Class_crypt().ini_write()
        End Using
        ' StartsWith, because the message continues past the path.
        Assert.StartsWith("Die INI-Datei '" & vini_datei & "' konnte nicht geschrieben werden", f.status_fehler.Text)
        Assert.NotEqual("Die INI-datei wurde neu erstellt.", f.Status.Text)
    End Sub

    <Fact>
    Sub ini_einlesen_ignoriert_gross_klein_und_kommentar()
        Dim xdatei As String = xverz & "probe.ini"
        ' The key is matched ignoring case and spaces around "=", and text after "'" is dropped,
        ' giving "/tmp/a.txt". "Dateiname" does not match "Datei".
        File.WriteAllLines(xdatei, {"Dateiname=x.txt", "DATEI = /tmp/a.txt ' Kommentar", "crypt_key=geheim"})

        Assert.Equal("/tmp/a.txt", Class_h.ini_einlesen(xdatei, "Datei"))
        ' A missing key gives "", and so does a missing file.
        Assert.Equal("", Class_h.ini_einlesen(xdatei, "crypt_iv"))
        Assert.Equal("", Class_h.ini_einlesen(xverz & "fehlt.ini", "Datei"))
    End Sub

    <Fact>
    Sub ini_schreiben_ersetzt_eintrag_und_behaelt_andere()
        Assert.True(Class_h.ini_schreiben(xini, "crypt_key", "alt"))
        ' The capitalised key replaces the earlier line instead of adding a second one. The stored
        ' line reads crypt_key=neu.
        Assert.True(Class_h.ini_schreiben(xini, "CRYPT_KEY", "neu"))

        Assert.Equal({"bezeichnung=Probe", "specialversion=sv9", "crypt_key=neu"}, File.ReadAllLines(xini))
    End Sub

    <Fact>
    Sub datei_waehlen_oeffnet_im_ordner_der_datei_und_zeigt_ini_button()
        Dim waehlen = Sub(name As String)
                          Using New Dialog_antworten(Sub(frm)
                                                         ' Types the name into the plain, still empty
                                                         ' ComboBox of the file dialog, then clicks its
                                                         ' accept button. The exact type check skips ComboBox
                                                         ' subclasses.
                                                         frm.Controls.OfType(Of ComboBox)().First(Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.Text = "").Text = name
                                                         frm.AcceptButton.PerformClick()
                                                     End Sub)
                              f.datei_btn.PerformClick()
                          End Using
                      End Sub
        ' Visible reads False on controls of a form that is not shown, so the form is shown for
        ' the Button_ini checks.
        f.Show()
        File.WriteAllText(xverz & "neu.txt", "")

        '-- gleiche Datei: kein Speichern anbieten
        form_setzen(xquelle, "", "", False, "")
        f.Button_ini.Visible = False
        ' Choosing the current file again keeps the save button hidden.
        waehlen("daten.txt")
        Assert.False(f.Button_ini.Visible)

        '-- der Dialog beginnt im Ordner der bisherigen Datei
        waehlen("neu.txt")
        ' Only the bare name was typed, so the full path shows the dialog started in xverz.
        Assert.Equal(xverz & "neu.txt", f.datei.Text)
        Assert.True(f.Button_ini.Visible)
        Assert.True(f.Label_INI.Visible)

        '-- Ordner nicht vorhanden: aktuelles Verzeichnis
        f.datei.Text = xverz & "weg/alt.txt"
        ' The folder of the current path is missing, so the name resolves against the current
        ' directory.
        waehlen(Path.GetFileName(xini))
        Assert.Equal(Path.Combine(Directory.GetCurrentDirectory(), Path.GetFileName(xini)), f.datei.Text)
    End Sub

    Sub Dispose() Implements IDisposable.Dispose
        ' Deleting the INI keeps it from reaching the next test.
        File.Delete(xini)
    End Sub
End Class
