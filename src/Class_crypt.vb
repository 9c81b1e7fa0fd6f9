Imports System
Imports Microsoft.VisualBasic
Imports System.IO
Imports System.Security.Cryptography

''' <summary>
''' Works on the controls reached through f. start_crypt checks the inputs and derives the key and
''' IV strings. EnCrypt_File streams the source file through a Rijndael encryptor into a new file.
''' status_show and status_fehler_show write to the two status labels, and ini_write saves the
''' current inputs to the INI file.
''' </summary>
Public Class Class_crypt

#Region "Constructors"
    '-------------------------------------------------------------------------------------------

#End Region 'Constructors

#Region "Fields"
    '---------------------------------------------------------------------------------------------------------------------------

#End Region 'Fields

#Region "Properties"
    '---------------------------------------------------------------------------------------------------------------------------

#End Region 'Properties

#Region "Methods"
    '-------------------------------------------------------------------------------------------
    Function start_crypt() As Boolean
        ' The checks run in a fixed order: file name, source file, overwrite prompt, key/IV pair,
        ' then the in-use tests. EnCrypt_File is the only step that writes a file, so any failed
        ' check leaves the disk untouched.
        Dim xantwort As Integer
        Dim xmeldung As String = ""
        Dim xlength_iv As Integer

        Class_h_log.write_log(vlog_eventlog, vlog_file, vlog_table, False, "Start", "start_crypt()", "Update Start")
        f.Button_ini.Visible = False
        f.Label_INI.Visible = False

        ' Both labels are reset before validation, so no message from an earlier run stays visible
        ' while the new checks run.
        status_show("Einstellungen prüfen ...", False)
        status_fehler_show("", True)
        f.Button_ini.Visible = False
        f.Label_INI.Visible = False
        ' On each validation failure the message goes to the error label and to the log, and the
        ' function returns at once.
        If Len(f.datei.Text) = 0 Then
            xmeldung = "Es wurde kein Dateiname eingegeben."
            status_fehler_show(xmeldung, True)
            Class_h_log.write_log(vlog_eventlog, vlog_file, vlog_table, True, "start_crypt()", "Prüfen", xmeldung)
            Exit Function
        End If
        Dim xdatei_eingabe As String = f.datei.Text

        If Class_h_file.exists(xdatei_eingabe) = False Then
            xmeldung = "Die Datei '" & xdatei_eingabe & "' wurde nicht gefunden."
            status_fehler_show(xmeldung, True)
            Class_h_log.write_log(vlog_eventlog, vlog_file, vlog_table, True, "start_crypt()", "Prüfen", xmeldung)
            Exit Function
        End If
        ' The target sits next to the source with "_crypt" inserted before the extension, so
        ' "report.txt" becomes "report_crypt.txt".
        Dim xdatei_ziel As String = Class_h_file.directory_get(xdatei_eingabe) & Class_h_file.filename_without_extension_get(xdatei_eingabe) & "_crypt" & Class_h_file.extension_get(xdatei_eingabe)
        If Class_h_file.exists(xdatei_ziel) Then
            ' DefaultButton2 makes No the default answer, so pressing Enter keeps the existing
            ' file. Answering No clears both labels and stops.
            xantwort = MsgBox("Die Datei '" & xdatei_ziel & "' existiert bereits." & vbCrLf & _
                   "Soll sie überschrieben werden?", _
                  MsgBoxStyle.YesNo Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2, vcaption)
            If xantwort = MsgBoxResult.No Then
                status_show("", True)
                status_fehler_show("", True)
                Exit Function
            End If
        End If
        Dim xkey As String = ""
        Dim xInitVect As String = ""
        ' An IV is required only when a key was entered. With an empty key, any text in the IV
        ' field is ignored and a built-in pair is used further down.
        If Len(f.crypt_key.Text) > 0 Then

            If Len(f.crypt_IV.Text) = 0 Then
                xmeldung = "'Initialization Vector' wurde nicht eingegeben."
                status_fehler_show(xmeldung, True)
                Class_h_log.write_log(vlog_eventlog, vlog_file, vlog_table, True, "start_crypt()", "Prüfen", xmeldung)
                Exit Function
            End If

            xkey = f.crypt_key.Text
            xInitVect = f.crypt_IV.Text
        End If

        status_show("", False)
        ' DoEvents lets the cleared status label repaint before the file checks and the encryption
        ' block the UI thread.
        Application.DoEvents()


        'Quelldatei anmelden
        If Class_h_file.InUse(xdatei_eingabe) = True Then
            status_fehler_show("Die Datei '" & xdatei_eingabe & "' ist geöffnet.", True)
            Class_h_log.write_log(vlog_eventlog, vlog_file, vlog_table, True, "start_crypt()", "Prüfen", "File.InUse(" & xdatei_eingabe & ")=true")
            Exit Function
        End If

        'Zieldatei anmelden
        If Class_h_file.InUse(xdatei_ziel) = True Then
            status_fehler_show("Die Datei '" & xdatei_ziel & "' ist geöffnet.", True)
            Class_h_log.write_log(vlog_eventlog, vlog_file, vlog_table, True, "start_crypt()", "Prüfen", "File.InUse(" & xdatei_ziel & ")=true")
            Exit Function
        End If
        Dim xcrypt_typ As String = "Crypt-Key"

        ' With no user key, the key and IV are built from vspecialversion. For "chr15" the base
        ' strings stay unchanged. Any other non-empty value is prefixed to both, and an empty
        ' value selects the fixed fallback strings.
        If xkey = "" Then
            xcrypt_typ = xcrypt_typ & " automatisch (specialversion=" & vspecialversion & ")."
            xkey = "<DEFAULT_CRYPT_KEY>"
            xInitVect = "<DEFAULT_CRYPT_IV>"
            Select Case vspecialversion
                Case "chr15"
                Case Else
                    If vspecialversion <> "" Then
                        xkey = "%1" & vspecialversion & xkey
                        xInitVect = "§2" & vspecialversion & xInitVect
                    Else
                        xkey = "K3y_N0_5p3cialvers!on"
                        xInitVect = "!V_N0_5p3cialvers!on"
                    End If
            End Select
        Else
            xcrypt_typ = xcrypt_typ & " vom Benutzer eingegeben."
        End If
        ' The length limits are in characters. ASCII mode allows 32 key and 16 IV characters.
        ' UTF-16 mode allows 16 and 8, which at two bytes per character also gives 32 and 16
        ' bytes.
        Dim xkey_length As Integer = 32
        xlength_iv = 16
        If f.crypt_utf16.Checked Then
            xkey_length = 16
            xlength_iv = 8
        End If
        ' Left only shortens the strings; shorter strings are padded with "*" inside EnCrypt_File.
        xkey = Microsoft.VisualBasic.Left(xkey, xkey_length)
        xInitVect = Microsoft.VisualBasic.Left(xInitVect, xlength_iv)
        Dim xunicode_utf16 As Boolean = f.crypt_utf16.Checked
        Class_h_log.write_log(vlog_eventlog, vlog_file, vlog_table, True, "start_crypt()", "Crypt", xcrypt_typ)
        If EnCrypt_File(xdatei_eingabe, xdatei_ziel, xkey, xInitVect, xunicode_utf16) = False Then
            Exit Function
        Else
            status_show("Die Datei '" & xdatei_eingabe & "' wurde verschlüsselt.", False)
            status_fehler_show("Gespeichert unter '" & xdatei_ziel & "'.", False)
        End If


    End Function
    '---------------------------------------------------------------------------------------------------------------------------


    '-------------------------------------------------------------------------------------------
    'sub Methods
    'function Methods
    Function EnCrypt_File(ByVal sSource As String, ByVal sTarget As String, ByVal xkey As String, ByVal xIV As String, ByVal xunicode_utf16 As Boolean, Optional BufferSize As Long = 4096&) As Boolean
        ' Returns True only after every stream has been closed without an exception. Any failure
        ' is logged, shown in the error label and reported as False.
        Dim Verschluesselt As Boolean = False

        ' The progress bar stays hidden until its Maximum is set. If the size cannot be read or
        ' does not fit an Integer, CInt throws, the empty Catch swallows it and the bar stays
        ' hidden.
        f.ProgressBar1.Visible = False
        status_show("Datei '" & Class_h_file.filename_get(sSource) & "' verschlüsseln ...", False)
        Try
            Dim FileSize As Long = Class_h_file.size_get(sSource) '| is the source file length
            f.ProgressBar1.Maximum = CInt(FileSize)
            f.ProgressBar1.Visible = True
        Catch ex As Exception

        End Try

        Dim iBytesRead As Long
        Dim iBytesTotal As Long
        Try
            Dim xkey_byte As Byte()
            Dim xIV_byte As Byte()
            ' Both branches produce a 32-byte key and a 16-byte IV. For example, key "abc" in
            ' ASCII mode becomes "abc" plus 29 "*" characters, which is 32 bytes. In UTF-16 mode,
            ' 16 characters times 2 bytes is also 32.
            If xunicode_utf16 Then
                xkey_byte = New System.Text.UnicodeEncoding().GetBytes(xkey.PadRight(16, "*"c))
                xIV_byte = New System.Text.UnicodeEncoding().GetBytes(xIV.PadRight(8, "*"c))
            Else
                xkey_byte = System.Text.Encoding.ASCII.GetBytes(xkey.PadRight(32, "*"c))
                xIV_byte = System.Text.Encoding.ASCII.GetBytes(xIV.PadRight(16, "*"c))
            End If


            Dim xFileStreamRead As FileStream = New FileStream(sSource, FileMode.Open)
            ' FileMode.Create creates the target or truncates an existing one, so the overwrite
            ' decision must already have been made.
            Dim xFileStreamWrite As FileStream = New FileStream(sTarget, FileMode.Create)
            ' Write the encrypted data to a stream.
            Dim xRijndaelManaged As System.Security.Cryptography.RijndaelManaged = New System.Security.Cryptography.RijndaelManaged()
            ' RijndaelManaged defaults to CBC mode, a 16-byte block and PKCS7 padding, which
            ' always adds at least one byte. A 10000-byte file therefore encrypts to 10016 bytes.
            Dim xCryptoStream As CryptoStream = New CryptoStream(xFileStreamWrite, _
                        xRijndaelManaged.CreateEncryptor(xkey_byte, xIV_byte), _
                        CryptoStreamMode.Write)
            ' In VB the array bound is an upper index, so this array has BufferSize + 1 elements;
            ' only the first BufferSize are filled and written.
            Dim xBuffer As Byte() = New Byte(BufferSize) {}
            Dim FileSize As Long = xFileStreamRead.Length

            ' Full chunks are copied while more than one buffer remains, and the rest goes to the
            ' tail step. For FileSize 10000 and BufferSize 4096, the loop runs at totals 0 and
            ' 4096 and stops at 8192, leaving 1808 bytes. Files of 4096 bytes or less skip the
            ' loop entirely.
            While iBytesTotal < FileSize - BufferSize
                iBytesRead = xFileStreamRead.Read(xBuffer, 0, BufferSize)
                xCryptoStream.Write(xBuffer, 0, BufferSize)
                iBytesTotal = iBytesTotal + iBytesRead

                ' Progress errors are swallowed so that a display problem cannot abort the
                ' encryption.
                Try
                    f.ProgressBar1.Value = CInt(iBytesTotal)
                    f.ProgressBar1.Update()

                    Application.DoEvents()
                Catch ex As Exception

                End Try

            End While

            'Read till the end of the file
            xBuffer = New Byte(FileSize - iBytesTotal) {}
            ' Whatever remains after the loop, from zero bytes up to one buffer, is read and
            ' encrypted here.
            iBytesRead = xFileStreamRead.Read(xBuffer, 0, CInt(FileSize - iBytesTotal))
            xCryptoStream.Write(xBuffer, 0, CInt(iBytesRead))

            'Liese and destroy
            xFileStreamRead.Close()
            ' Closing the CryptoStream writes the final padded block into the target, so it must
            ' happen before the target stream is closed.
            xCryptoStream.Close()
            xFileStreamWrite.Close()
            Verschluesselt = True

            status_show("Datei '" & Class_h_file.filename_get(sSource) & "' wurde verschlüsselt.", False)
            f.ProgressBar1.Value = 0
            f.ProgressBar1.Visible = False
        Catch
            ' Err.Description carries the message of the exception caught here. The failure is
            ' logged, shown in red and returned as False.
            Class_h_log.write_log(vlog_eventlog, vlog_file, vlog_table, True, "EnCrypt_File()", "Crypt", [Err].Description)
            status_fehler_show([Err].Description, True)
            Verschluesselt = False
            f.ProgressBar1.Visible = False
        End Try

        Return Verschluesselt
    End Function
    ''' <summary>
    ''' Interval is in milliseconds, hence the factor of 1000. A value of 0 gives an interval of 0,
    ''' which a Forms timer rejects with an exception.
    ''' </summary>
    Sub status_ausblenden(ByVal xsekunden As Integer)
        f.Timer_status_ausblenden.Interval = xsekunden * 1000
        f.Timer_status_ausblenden.Enabled = True
    End Sub
    Sub status_show(ByVal xtext As String, ByVal xerror As Boolean)

        ' Red marks an error and navy marks normal progress. DoEvents repaints the label at once,
        ' even while long work runs on the UI thread.
        If xerror = True Then
            f.Status.ForeColor = Color.Red
        Else
            f.Status.ForeColor = Color.Navy
        End If
        f.Status.Text = xtext

        Application.DoEvents()
    End Sub
    Sub status_fehler_show(ByVal xtext As String, ByVal xerror As Boolean)

        ' Same colour rule as status_show, applied to the second label that holds errors and
        ' result details.
        If xerror = True Then
            f.status_fehler.ForeColor = Color.Red
        Else
            f.status_fehler.ForeColor = Color.Navy
        End If
        f.status_fehler.Text = xtext

        Application.DoEvents()
    End Sub
    Function ini_write() As Boolean
        ' This local caption shadows any outer vcaption for the message boxes in this function
        ' only.
        Dim vcaption As String = "INI-Datei neu erstellen"
        Dim Antwort As Integer
        ' DefaultButton2 makes No the default, so the INI file is only rewritten after an explicit
        ' Yes.
        Antwort = MsgBox("Soll die INI-Datei wirklich neu erstellt werden?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2, vcaption)
        If Antwort = MsgBoxResult.No Then
            Exit Function
        End If
        status_show("Einstellungen prüfen ...", False)
        status_fehler_show("", True)
        If Len(f.datei.Text) = 0 Then
            status_fehler_show("Es wurde kein Dateiname eingegeben.", True)
            Exit Function
        End If

        Dim xdatei_eingabe As String = f.datei.Text
        If Class_h_file.exists(xdatei_eingabe) = False Then
            Antwort = MsgBox("Die Datei '" & xdatei_eingabe & "' wurde nicht gefunden.", MsgBoxStyle.Critical, vcaption)

            Exit Function
        End If
        Dim xkey As String = ""
        ' An empty key or IV is still written, as an empty value, so earlier entries are
        ' overwritten with blanks.
        If Len(f.crypt_key.Text) <> 0 Then
            xkey = f.crypt_key.Text
        End If

        Dim xiv As String = ""
        If Len(f.crypt_IV.Text) <> 0 Then
            xiv = f.crypt_IV.Text
        End If
        Dim xutf As String = ""
        If f.crypt_utf16.Checked Then
            xutf = "1"
        Else
            xutf = "0"
        End If
        Dim xok As Boolean = Class_h.ini_schreiben(vini_datei, "Datei", xdatei_eingabe)
        ' VB's And does not short-circuit, and the call sits on its left anyway, so all four
        ' entries are written even after one fails. xok ends up False if any write failed. Each
        ' call rewrites the whole INI file.
        xok = Class_h.ini_schreiben(vini_datei, "crypt_key", xkey) And xok
        xok = Class_h.ini_schreiben(vini_datei, "crypt_iv", xiv) And xok
        xok = Class_h.ini_schreiben(vini_datei, "crypt_utf16", xutf) And xok
        If xok = False Then
            ' error_description holds the text of the most recent failed write.
            status_fehler_show("Die INI-Datei '" & vini_datei & "' konnte nicht geschrieben werden (" & Class_h.error_description & ").", True)
            Exit Function
        End If
        status_show("Die INI-datei wurde neu erstellt.", False)
    End Function
#End Region 'Methods
End Class
