''' <summary>
''' Shared helpers over System.IO that report whether a file exists, the parts of its path, its
''' size, and whether another process holds it open. Each works on the path string it is given and
''' keeps no state. InUse calls exists first, so a missing file never reaches the open attempt.
''' </summary>
Public Class class_h_file
    Public Shared Function exists(ByVal xdatei As String) As Boolean
        exists = System.IO.File.Exists(xdatei)
    End Function

    Public Shared Function filename_get(ByVal xdatei As String) As String
        filename_get = System.IO.Path.GetFileName(xdatei)
    End Function

    Public Shared Function filename_without_extension_get(ByVal xdatei As String) As String
        filename_without_extension_get = System.IO.Path.GetFileNameWithoutExtension(xdatei)
    End Function

    Public Shared Function extension_get(ByVal xdatei As String) As String
        extension_get = System.IO.Path.GetExtension(xdatei)
    End Function

    '-- Verzeichnis mit abschliessendem Trennzeichen ("" ohne Verzeichnis)
    Public Shared Function directory_get(ByVal xdatei As String) As String
        ' Cuts the file name off the end of the path. "C:\a\b.txt" (10 chars) minus "b.txt" (5)
        ' leaves "C:\a\". A path ending in a separator has an empty file name, so the whole path
        ' is returned.
        directory_get = Left(xdatei, Len(xdatei) - Len(filename_get(xdatei)))
    End Function

    Public Shared Function size_get(ByVal xdatei As String) As Long
        ' FileInfo.Length throws when the file is missing, so callers check exists first.
        size_get = New System.IO.FileInfo(xdatei).Length
    End Function

    '-- Datei von anderer Stelle geöffnet? (nicht vorhanden = False)
    Public Shared Function InUse(ByVal xdatei As String) As Boolean
        Dim rueck As Boolean = False

        If exists(xdatei) Then
            Try
                ' Any exception here counts as in use, including denied access. The handle is
                ' closed at once, so the check itself leaves nothing open.
                System.IO.File.Open(xdatei, System.IO.FileMode.Open, System.IO.FileAccess.ReadWrite, System.IO.FileShare.None).Close()
            Catch ex As Exception
                rueck = True
            End Try
        End If

        InUse = rueck
    End Function

End Class
