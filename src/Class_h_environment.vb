Imports System.IO

Public Class Class_h_environment
    ''' <summary>
    ''' Machine name via My.Computer.Name; any exception yields an empty string, which Domainname
    ''' compares against.
    ''' </summary>
    Public Shared Function computer()
        Try
            Return My.Computer.Name
        Catch ex As Exception
            Return ""
        End Try

    End Function
    Public Shared Function User()
        Try
            Return Environment.UserName
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' On success this returns the OperatingSystem object itself, not a string; only the failure
    ''' path returns "". Without an As clause each of these functions returns Object.
    ''' </summary>
    Public Shared Function OSVersion()
        Try
            Return Environment.OSVersion
        Catch ex As Exception
            Return ""
        End Try
    End Function

    Public Shared Function specialfolder_temp() As String
        specialfolder_temp = System.IO.Path.GetTempPath()
    End Function

    Public Shared Function specialfolder_system32() As String
        specialfolder_system32 = System.Environment.GetFolderPath(System.Environment.SpecialFolder.System)
    End Function

    ''' <summary>
    ''' GetEnvironmentVariable gives Nothing when the variable is not defined in the process, so
    ''' this and the next three functions can return Nothing rather than a path.
    ''' </summary>
    Public Shared Function specialfolder_userprofile() As String
        specialfolder_userprofile = System.Environment.GetEnvironmentVariable("userprofile")
    End Function

    Public Shared Function specialfolder_windir() As String
        specialfolder_windir = System.Environment.GetEnvironmentVariable("windir")
    End Function

    Public Shared Function specialfolder_ProgramFiles_x86() As String
        specialfolder_ProgramFiles_x86 = System.Environment.GetEnvironmentVariable("ProgramFiles(x86)")
    End Function

    Public Shared Function specialfolder_ProgramFiles() As String
        specialfolder_ProgramFiles = System.Environment.GetEnvironmentVariable("ProgramFiles")
    End Function

    Public Shared Function Domainname()
        Try
            Dim domain As String = Environment.UserDomainName
            ' When the domain equals the machine name, as for a local account, "" is returned.
            If domain = computer() Then
                Return ""
            Else
                Return domain
            End If
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Returns how many processes match, not a flag: 0 means none. The compare is case-insensitive
    ''' on ProcessName, which has no ".exe" suffix, so pass e.g. "notepad", not "notepad.exe".
    ''' </summary>
    Public Shared Function Process_is_running(ByVal xprocess_name As String) As Integer
        Process_is_running = 0

        Dim count As Integer = 0
        Dim namelist As Process() = System.Diagnostics.Process.GetProcesses
        For i As Integer = 0 To namelist.Length - 1
            Try
                If (LCase(xprocess_name) = LCase(namelist(i).ProcessName)) Then
                    count = count + 1
                End If
            Catch ex As InvalidOperationException
                ' the process has ended while the list was read: not counted
            End Try
        Next i

        Return count
    End Function

End Class
