Imports System.Security.Cryptography

Public Class CryptTests
    ''' <summary>
    ''' xUnit creates a new instance for each test, so each test gets its own fresh temp folder.
    ''' </summary>
    Private ReadOnly xverz As String = temp_verzeichnis()
    Private ReadOnly xquelle As String = xverz & "daten.bin"
    Private ReadOnly xziel As String = xverz & "daten_crypt.bin"
    ''' <summary>
    ''' The buffer holds 10000 bytes, indices 0 to 9999.
    ''' </summary>
    Private ReadOnly xinhalt As Byte() = New Byte(9999) {}

    Sub New()
        ' The fixed seed 15 gives the same content on every run.
        Call New Random(15).NextBytes(xinhalt)
        File.WriteAllBytes(xquelle, xinhalt)
        ' Resets the shared form f and vspecialversion, so nothing set by an earlier test carries
        ' over.
        form_setzen(xquelle, "", "", False, "")
    End Sub

    '-- Schlüssel/IV wie EnCrypt_File sie bildet: gekürzt, mit "*" aufgefüllt, ASCII oder UTF-16
    Private Shared Function bytes(text As String, laenge As Integer, utf16 As Boolean) As Byte()
        ' "geheim" with length 32 becomes "geheim" plus 26 "*". With UTF-16 each char is two
        ' bytes, so 16 chars give a 32-byte key and 8 chars a 16-byte IV.
        text = Left(text, laenge).PadRight(laenge, "*"c)
        Return If(utf16, System.Text.Encoding.Unicode.GetBytes(text), System.Text.Encoding.ASCII.GetBytes(text))
    End Function

    Private Shared Function entschluesseln(datei As String, key As Byte(), iv As Byte()) As Byte()
        Try
            ' Aes defaults to CBC with PKCS7 padding. A wrong key or IV mostly fails at the
            ' padding check, which is caught below.
            Using aes As Aes = Aes.Create(), ms As New MemoryStream(), cs As New CryptoStream(File.OpenRead(datei), aes.CreateDecryptor(key, iv), CryptoStreamMode.Read)
                cs.CopyTo(ms)
                Return ms.ToArray()
            End Using
        Catch ex As CryptographicException
            ' Returning Nothing instead of throwing lets the cross-check compare every file
            ' against every key with NotEqual.
            Return Nothing
        End Try
    End Function

    <Fact>
    Sub crypt_starten_verschluesselt_mit_eingegebenem_key()
        form_setzen(xquelle, "geheim", "vektor", False, "")

        Call New Class_crypt().start_crypt()

        ' Proves the key was padded to 32 ASCII bytes and the IV to 16.
        Assert.Equal(xinhalt, entschluesseln(xziel, bytes("geheim", 32, False), bytes("vektor", 16, False)))
        Assert.Equal("Die Datei '" & xquelle & "' wurde verschlüsselt.", f.Status.Text)
        Assert.Equal("Gespeichert unter '" & xziel & "'.", f.status_fehler.Text)
    End Sub

    <Fact>
    Sub key_regeln_specialversion_benutzer_und_utf16()
        ' Each tuple is specialversion, key, IV, utf16, expected key bytes, expected IV bytes. The
        ' last case cuts the 26-char key to 16 chars.
        Dim xfaelle = {
            ("", "", "", False, bytes("K3y_N0_5p3cialvers!on", 32, False), bytes("!V_N0_5p3cialvers!on", 16, False)),
            ("chr15", "", "", False, bytes("<DEFAULT_CRYPT_KEY>", 32, False), bytes("<DEFAULT_CRYPT_IV>", 16, False)),
            ("sv9", "", "", False, bytes("%1sv9<DEFAULT_CRYPT_KEY>", 32, False), bytes("§2sv9<DEFAULT_CRYPT_IV>", 16, False)),
            ("chr15", "geheim", "vektor", False, bytes("geheim", 32, False), bytes("vektor", 16, False)),
            ("", "ein_sehr_langer_schluessel", "vektor", True, bytes("ein_sehr_langer_schluessel", 16, True), bytes("vektor", 8, True))}

        For i As Integer = 0 To xfaelle.Length - 1
            form_setzen(xquelle, xfaelle(i).Item2, xfaelle(i).Item3, xfaelle(i).Item4, xfaelle(i).Item1)
            Call New Class_crypt().start_crypt()
            ' Moving the output clears the target path. Otherwise the next pass would hit the
            ' overwrite question, and no answer is queued here.
            File.Move(xziel, xverz & i)
        Next

        ' In 25 checks, each file must decrypt with its own case's key and IV and with no other.
        For i As Integer = 0 To xfaelle.Length - 1
            For k As Integer = 0 To xfaelle.Length - 1
                Dim xergebnis As Byte() = entschluesseln(xverz & i, xfaelle(k).Item5, xfaelle(k).Item6)
                If i = k Then
                    Assert.Equal(xinhalt, xergebnis)
                Else
                    Assert.NotEqual(xinhalt, xergebnis)
                End If
            Next
        Next
    End Sub

    <Fact>
    Sub fehler_brechen_ab_ohne_zieldatei()
        ' Each failure must show its message in red in status_fehler.
        Dim pruefen = Sub(datei As String, key As String, iv As String, meldung As String)
                          form_setzen(datei, key, iv, False, "")
                          Call New Class_crypt().start_crypt()
                          Assert.Equal(meldung, f.status_fehler.Text)
                          Assert.Equal(Color.Red, f.status_fehler.ForeColor)
                      End Sub

        pruefen("", "", "", "Es wurde kein Dateiname eingegeben.")
        pruefen(xverz & "fehlt.bin", "", "", "Die Datei '" & xverz & "fehlt.bin' wurde nicht gefunden.")
        pruefen(xquelle, "geheim", "", "'Initialization Vector' wurde nicht eingegeben.")
        ' Holding the source open makes the run report it as open.
        Using New FileStream(xquelle, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
            pruefen(xquelle, "", "", "Die Datei '" & xquelle & "' ist geöffnet.")
        End Using
        ' None of the four failures may leave a target file behind.
        Assert.False(File.Exists(xziel))

        File.WriteAllText(xziel, "alt")
        ' Yes answers the overwrite question, yet the target held open stops the run, so "alt"
        ' stays.
        Using xoffen As New FileStream(xziel, FileMode.Open, FileAccess.Read, FileShare.ReadWrite), xantwort = Dialog_antworten.mit(DialogResult.Yes)
            pruefen(xquelle, "", "", "Die Datei '" & xziel & "' ist geöffnet.")
        End Using
        Assert.Equal("alt", File.ReadAllText(xziel))
    End Sub

    <Fact>
    Sub vorhandenes_ziel_nein_bleibt_ja_wird_ueberschrieben()
        File.WriteAllText(xziel, "alt")
        form_setzen(xquelle, "geheim", "vektor", False, "")

        ' No declines overwriting the existing target.
        Using Dialog_antworten.mit(DialogResult.No)
            Call New Class_crypt().start_crypt()
        End Using
        Assert.Equal("alt", File.ReadAllText(xziel))

        Using Dialog_antworten.mit(DialogResult.Yes)
            Call New Class_crypt().start_crypt()
        End Using
        Assert.Equal(xinhalt, entschluesseln(xziel, bytes("geheim", 32, False), bytes("vektor", 16, False)))
    End Sub
End Class
