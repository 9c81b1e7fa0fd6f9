''' <summary>
''' Wraps System.IO.Directory existence checks, creation and deletion so each returns a Boolean
''' instead of throwing, and derives a parent path by string handling. Every exception becomes False
''' or an empty string, so callers learn that something failed but not why. The functions share no
''' state.
''' </summary>
Public Class class_h_directory
    Public Shared Function exists(ByVal xverz As String) As Boolean
        Dim rueck As Boolean = False

        '-- Hier wird geprobt, ob Zugriff möglich ist
        Try
            If System.IO.Directory.Exists(xverz) Then
                rueck = True
            End If
        Catch ex As Exception
            rueck = False
        End Try

        exists = rueck
    End Function

    Public Shared Function create(ByVal xverz As String) As Boolean
        Dim rueck As Boolean = False

        Try
            System.IO.Directory.CreateDirectory(xverz)
            rueck = True
        Catch ex As Exception
            rueck = False
        End Try

        create = rueck
    End Function

   Public Shared Function delete(ByVal xverz As String, ByVal xrecursive As Boolean) As Boolean
      Dim rueck As Boolean = False

      Try
         System.IO.Directory.Delete(xverz, xrecursive)
         rueck = True
      Catch ex As Exception
         rueck = False
      End Try

      delete = rueck
   End Function

   ''' <summary>
   ''' A trailing backslash is dropped first, and Left up to InStrRev keeps the last backslash, so
   ''' "C:\a\b\" yields "C:\a\". Paths starting with \\ compare allg.instr_count against 3 instead
   ''' of 1; when it is not exceeded the result is "".
   ''' </summary>
   Public Shared Function get_upper_dir(ByVal xverz As String) As String
      Dim rueck As String = ""

      Try
         Dim allg As New Class_Allgemein

            If Right(xverz, 1) = "\" Then
                xverz = Left(xverz, Len(xverz) - 1)
            End If

            Dim count As Integer = 1
            If Left(xverz, 2) = "\\" Then
                count = 3
            End If

            If allg.instr_count(xverz, "\") > count Then
                rueck = Left(xverz, InStrRev(xverz, "\"))
            End If

      Catch ex As Exception
         rueck = ""
      End Try

      get_upper_dir = rueck
   End Function

End Class
