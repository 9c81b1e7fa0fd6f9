Imports System

''' <summary>
''' Groups the helper classes as nested subclasses so callers can reach them as Class_h.file,
''' Class_h.log and so on. The nested classes add no members of their own. The shared methods below
''' record failures in error_description instead of throwing.
''' </summary>
Public Class Class_h

    Public Class printer
        Inherits Crypt_File.Class_h_print


    End Class

    Public Class [file]
        Inherits Crypt_File.class_h_file


    End Class

    Public Class Datum
        Inherits h_datum


    End Class

    Public Class [Form]
        Inherits Crypt_File.Class_h_Form


    End Class

    Public Class [directory]
        Inherits Crypt_File.class_h_directory


    End Class

    Public Class [environment]
        Inherits Crypt_File.Class_h_environment


    End Class

    Public Class log
        Inherits Crypt_File.Class_h_log


    End Class

    Public Class db
        Inherits class_h_db

    End Class

#Region "Variables"
    '-------------------------------------------------------------------------------------------
    '---------------------------------------------------------------------------------------------------------------------------
    'Properties
    Public Shared Property error_description() As String
        Get
            Return error_description_value
        End Get
        Set(ByVal newError_description As String)
            error_description_value = newError_description
        End Set
    End Property
    ''' <summary>
    ''' Backing store for error_description. It is only assigned in catch blocks and never cleared
    ''' on success, so it should be read right after a call has reported failure.
    ''' </summary>
    Public Shared error_description_value As String

    '---------------------------------------------------------------------------------------------------------------------------
#End Region 'Variables

#Region "Methods"
    '-------------------------------------------------------------------------------------------
    Public Shared Function aes_encryt(ByVal xkey As String, ByVal xtext As String) As String

        ' The output is Base64 of the 16-byte IV followed by the ciphertext; aes_decryt expects
        ' exactly this layout. Any exception returns "" instead of throwing.
        Try
            Dim rm As New System.Security.Cryptography.RijndaelManaged
            Dim md5 As New System.Security.Cryptography.MD5CryptoServiceProvider
            ' The key is the 16-byte MD5 hash of the UTF-8 passphrase, so every passphrase of any
            ' length yields a 128-bit key.
            Dim passPhrase As Byte() = md5.ComputeHash(System.Text.Encoding.UTF8.GetBytes(xkey))
            md5.Clear()
            rm.Key = passPhrase
            ' A fresh random IV is generated on each call, so the same text and key give different
            ' output each time. The IV is stored in front of the ciphertext so the decryptor can
            ' recover it.
            rm.GenerateIV()
            Dim iv As Byte() = rm.IV
            Dim msEncrypt As New System.IO.MemoryStream
            msEncrypt.Write(iv, 0, iv.Length)
            Dim encrypt As New System.Security.Cryptography.CryptoStream( _
              msEncrypt, rm.CreateEncryptor, _
              System.Security.Cryptography.CryptoStreamMode.Write)
            Dim xPlain As Byte() = System.Text.Encoding.UTF8.GetBytes(xtext)
            encrypt.Write(xPlain, 0, xPlain.Length)
            ' FlushFinalBlock writes the padded last block into the memory stream; it must come
            ' before ToArray or the output would be incomplete.
            encrypt.FlushFinalBlock()
            Dim Pack As Byte() = msEncrypt.ToArray
            ' Worked sizes: a 5-byte text pads to 16 cipher bytes, plus the 16-byte IV gives 32
            ' bytes, which encode as 44 Base64 characters.
            Dim Transport As String = Convert.ToBase64String(Pack)
            encrypt.Close()
            rm.Clear()
            Return Transport

        Catch ex As Exception
            Return ""
        End Try

    End Function
    Public Shared Function aes_decryt(ByVal xkey As String, ByVal xtext As String) As String

        Try
            Dim rm As New System.Security.Cryptography.RijndaelManaged
            ' 16 is the IV length, equal to RijndaelManaged's default 128-bit block, and matches
            ' the prefix written by aes_encryt.
            Dim length As Integer = 16 'Blocklaenge Schluessel
            Dim md5 As New System.Security.Cryptography.MD5CryptoServiceProvider
            Dim passPhrase As Byte() = _
              md5.ComputeHash(System.Text.Encoding.UTF8.GetBytes(xkey))
            md5.Clear()
            Dim Pack As Byte() = System.Convert.FromBase64String(xtext)
            Dim msDecrypt As New System.IO.MemoryStream(Pack)
            Dim iv As Byte() = New Byte(length - 1) {}
            ' Reading the IV advances the memory stream, so the CryptoStream below starts at the
            ' first ciphertext byte.
            msDecrypt.Read(iv, 0, length)
            rm.IV = iv
            rm.Key = passPhrase
            Dim decrypt As New System.Security.Cryptography.CryptoStream( _
              msDecrypt, rm.CreateDecryptor, _
              System.Security.Cryptography.CryptoStreamMode.Read)
            ' The buffer holds Length - 16 + 1 bytes because VB array bounds are upper indexes.
            ' Plaintext is never longer than the ciphertext, so one buffer is enough. For 32
            ' packed bytes the buffer has 17 elements and a 5-byte text is read back.
            Dim xPlain As Byte() = New Byte(msDecrypt.Length - length) {}
            ' len is the number of bytes actually decrypted; only those are decoded, which drops
            ' the unused tail of the buffer.
            Dim len As Integer = decrypt.Read(xPlain, 0, xPlain.Length)
            Dim plainText As String = System.Text.Encoding.UTF8. _
                                      GetString(xPlain, 0, len)
            decrypt.Close()
            rm.Clear()
            Return plainText
        Catch ex As Exception
            error_description = [Err].Description
            Return Nothing 'falscher Key oder beschaedigte Daten: nicht "" wie ein leerer Klartext
        End Try

    End Function

    Public Shared Function shell_run_short(ByVal xprogramm As String, ByVal xsilent As Boolean, ByVal xcaption As String) As Boolean
        Dim xok As Boolean = False
        Try
            ' Process.Start with a single string also accepts documents and URLs. The result is
            ' True whenever starting did not throw; the process is not awaited.
            Process.Start(xprogramm)
            xok = True
        Catch ex As Exception
            error_description = [Err].Description
        End Try
        Return xok
    End Function
    Public Shared Sub clipboard_copy_text(ByVal xtext As String)
        Try
            ' Clipboard.SetText throws for an empty string. That case, like any clipboard failure,
            ' only ends up in error_description.
            System.Windows.Forms.Clipboard.Clear()
            System.Windows.Forms.Clipboard.SetText(xtext)
        Catch ex As Exception
            error_description = [Err].Description
        End Try
    End Sub
    Public Shared Function shell_run(ByVal xprogramm As String, ByVal xarguments As String, _
                    ByVal xworkingdirectory As String, _
                    ByVal xWaitForExit As Boolean, _
                   ByVal xsilent As Boolean, ByVal xcaption As String) As Integer
        Try
            Dim xexitcode As Integer
            ' Returns the exit code when xWaitForExit is True.
            Dim p As New Process         ' Creates a process
            p.StartInfo.FileName = xprogramm
            p.StartInfo.Arguments = xarguments
            p.StartInfo.WorkingDirectory = xworkingdirectory
            p.Start()
            If xWaitForExit = True Then
                p.WaitForExit()
            End If
            ' ExitCode throws while the process is still running, so without waiting the result is
            ' usually 0.
            Try
                xexitcode = p.ExitCode
            Catch ex As Exception
                xexitcode = 0
            End Try
            p.Dispose()
            Return xexitcode
        Catch ex As Exception
            ' On failure a message box appears unless xsilent is True. The function then ends
            ' without Return, so the caller also receives 0.
            If xsilent = False Then
                MsgBox([Err].Description, MsgBoxStyle.Critical, vcaption)
            End If
            error_description = [Err].Description
        End Try
    End Function

    Public Shared Function ini_einlesen(ByVal xdatei As String, ByVal xeintrag As String) As String
        Dim xwert As String = ""
        Dim xzeile As String
        Dim sr As System.IO.StreamReader
        Dim fs As System.IO.FileStream
        ' Returns the value of the first line whose key matches xeintrag, ignoring case. A missing
        ' file or a missing key gives "".
        Try
            fs = New System.IO.FileStream(xdatei, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.Read)
            sr = New System.IO.StreamReader(fs, System.Text.Encoding.Default)
            xeintrag = LCase(xeintrag)
            While sr.Peek() <> -1
                xzeile = sr.ReadLine()
                ' The key must start the line, and the next character after the key, ignoring tabs
                ' and spaces, must be "=". So "crypt_key=" matches "crypt_key", while
                ' "crypt_key2=" and an indented key do not.
                If LCase(Microsoft.VisualBasic.Left(xzeile, Microsoft.VisualBasic.Len(xeintrag))) = xeintrag AndAlso Microsoft.VisualBasic.Left(Trim(Replace(Microsoft.VisualBasic.Mid(xzeile, Microsoft.VisualBasic.Len(xeintrag) + 1), Chr(9), "")), 1) = "=" Then
                    xzeile = Microsoft.VisualBasic.Mid(xzeile, Microsoft.VisualBasic.Len(xeintrag) + 1)
                    ' An apostrophe starts a comment, so it and everything after it are dropped.
                    ' This also cuts values that contain one. Example: "crypt_key = abc ' x"
                    ' yields "abc".
                    If InStr(xzeile, "'") > 0 Then
                        xzeile = Microsoft.VisualBasic.Left(xzeile, InStr(xzeile, "'") - 1)
                    End If
                    xzeile = Replace(xzeile, Chr(9), "")
                    xzeile = Trim(xzeile)
                    If Microsoft.VisualBasic.Left(xzeile, 1) = "=" Then
                        xzeile = Microsoft.VisualBasic.Mid(xzeile, 2)
                    End If
                    xzeile = Trim(xzeile)
                    If IsNothing(xzeile) Then
                        xzeile = ""
                    End If
                    xwert = xzeile
                    sr.Close()
                    fs.Close()
                    ' Exit Try skips the closing calls after the loop, which is why the readers
                    ' are closed right here.
                    Exit Try  'eintrag wurde gefunden und muss nicht weitersucht werden
                End If
            End While
            sr.Close()
            fs.Close()
        Catch ex As Exception

        End Try
        Return xwert
    End Function

    Public Shared Function programm_verzeichnis() As String
        Dim xPath As String = System.Windows.Forms.Application.ExecutablePath
        ' Keeps the path up to and including the last backslash, so "C:\Tools\app.exe" gives
        ' "C:\Tools\".
        Dim fString As String = Microsoft.VisualBasic.Left(xPath, InStrRev(xPath, "\"))
        Return fString
    End Function
    Public Shared Function programm_datei() As String
        Dim xPath As String
        Dim xwert As String = ""
        Try
            xPath = System.Windows.Forms.Application.ExecutablePath
            ' Only the executable's file name without its extension is returned; on any exception
            ' the result is "".
            xwert = Class_h_file.filename_without_extension_get(xPath)
        Catch ex As Exception

        End Try
        Return xwert
    End Function
    Public Shared Function ini_schreiben(ByVal xdatei As String, ByVal xeintrag As String, ByVal xwert_neu As String) As Boolean
        Dim xwert_alt As String = ""
        ' Reads the whole INI file into an ordered list, replaces or appends one entry, and
        ' rewrites the file. Returns True on success. On an exception it returns the default False
        ' and fills error_description, and because the rewrite comes after all parsing, a parse
        ' failure leaves the file unchanged.
        Try

            Dim xXml As New System.Xml.XmlDocument()

            Dim xEintrag_gefunden As Boolean = False
            Dim xNode As System.Xml.XmlNode
            ' The attributes of this unattached element serve as an ordered list of lines. Each
            ' attribute name is a key and each value is the rest of the line.
            Dim xNodeRoot As System.Xml.XmlNode = xXml.CreateNode(Xml.XmlNodeType.Element, "ScheissXML", "")
            Dim fs As System.IO.FileStream
            Dim xzeile As String

            'Alle Attribute Lesen und übernehmen

            If Class_h_file.exists(xdatei) Then
                fs = New System.IO.FileStream(xdatei, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.Read)
                Using sr As New System.IO.StreamReader(fs, System.Text.Encoding.Default)


                    xeintrag = LCase(xeintrag)
                    While sr.Peek() <> -1
                        xzeile = sr.ReadLine()
                        ' Only the first "=" splits the line, so values may themselves contain
                        ' "=".
                        Dim xpos As Integer = InStr(xzeile, "=")
                        If xpos > 0 Then
                            xwert_alt = LCase(Trim(Left(xzeile, xpos - 1)))
                            ' Attribute names must be valid XML names. A key containing a space,
                            ' starting with a digit or empty throws here, which aborts the whole
                            ' write.
                            xNode = xXml.CreateNode(Xml.XmlNodeType.Attribute, xwert_alt, "")

                            If xwert_alt = LCase(xeintrag) Then
                                xwert_alt = xwert_neu
                                xEintrag_gefunden = True
                            Else
                                ' Other values are kept exactly as read, including leading spaces
                                ' after "=". Their keys, however, are rewritten trimmed and in
                                ' lower case.
                                xwert_alt = Mid(xzeile, xpos + 1)
                            End If
                            xNode.Value = xwert_alt
                            ' Appending an attribute whose name already exists removes the earlier
                            ' one and adds the new one at the end. Duplicate keys therefore
                            ' collapse to their last occurrence.
                            xNodeRoot.Attributes.Append(CType(xNode, System.Xml.XmlAttribute))
                        Else 'Kommentar, Abschnitt oder Leerzeile unveraendert behalten (Grossbuchstaben: kein eingelesener Eintrag heisst so)
                            xNode = xXml.CreateNode(Xml.XmlNodeType.Attribute, "Zeile_" & xNodeRoot.Attributes.Count, "")
                            xNode.Value = xzeile
                            xNodeRoot.Attributes.Append(CType(xNode, System.Xml.XmlAttribute))
                        End If
                    End While
                End Using
            End If

            ' A key not found in the file, or any key when the file does not exist, is appended as
            ' the last line.
            If xEintrag_gefunden = False Then
                xNode = xXml.CreateNode(Xml.XmlNodeType.Attribute, xeintrag, "")
                xNode.Value = xwert_neu
                xNodeRoot.Attributes.Append(CType(xNode, System.Xml.XmlAttribute))
            End If
            xXml.AppendChild(xNodeRoot)

            Dim sw As System.IO.StreamWriter
            ' FileMode.Create truncates the file, and the whole content is rebuilt from the
            ' attribute list.
            fs = New System.IO.FileStream(xdatei, System.IO.FileMode.Create, System.IO.FileAccess.Write, System.IO.FileShare.Write)
            sw = New System.IO.StreamWriter(fs, System.Text.Encoding.Default)

            For i As Integer = 0 To xXml.FirstChild.Attributes.Count - 1
                xzeile = LCase(xXml.FirstChild.Attributes(i).Name)
                xzeile = xzeile & "="
                xzeile = xzeile & xXml.FirstChild.Attributes(i).InnerText
                ' Stored comment, section and blank lines are written back verbatim, without a
                ' "key=" prefix.
                If xXml.FirstChild.Attributes(i).Name.StartsWith("Zeile_") Then xzeile = xXml.FirstChild.Attributes(i).InnerText
                sw.WriteLine(xzeile)
            Next

            sw.Close()
            fs.Close()
            ini_schreiben = True

        Catch ex As System.Exception
            error_description = [Err].Description
        End Try
    End Function
    '---------------------------------------------------------------------------------------------------------------------------

#End Region 'Methods

End Class
