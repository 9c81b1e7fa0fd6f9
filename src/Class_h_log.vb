''' <summary>
''' Writes one message, joined from three text parts, to any mix of three targets, each chosen by
''' its own flag: the Windows event log, an appended text file, and the shared in-memory table
''' dt_log. Each target is tried in its own Try block. A failure in one target still lets the others
''' be written, and it never reaches the caller.
''' </summary>
Public Class Class_h_log
    '-- Protokoll in Ereignisanzeige, Datei und/oder Tabelle dt_log; Fehler beim Protokollieren werden ignoriert
    Public Shared Sub write_log(ByVal xeventlog As Boolean, ByVal xfile As Boolean, ByVal xtable As Boolean, ByVal xerror As Boolean, ByVal xtext1 As String, ByVal xtext2 As String, ByVal xtext3 As String)
        ' The parts are joined with " | ", so "a", "b", "c" becomes "a | b | c".
        Dim xtext As String = xtext1 & " | " & xtext2 & " | " & xtext3

        If xeventlog = True Then
            Try
                ' The source name is vcaption, and xerror selects an Error or Information entry.
                System.Diagnostics.EventLog.WriteEntry(vcaption, xtext, If(xerror, EventLogEntryType.Error, EventLogEntryType.Information))
            Catch ex As Exception
            End Try
        End If

        If xfile = True Then
            Try
                ' Each line is a timestamp in yyyy-MM-dd HH:mm:ss form, then " FEHLER" on errors
                ' only, then " | " and the text, then CRLF.
                System.IO.File.AppendAllText(Allgemein.vlog_file_name, Format(Now, "yyyy-MM-dd HH:mm:ss") & If(xerror, " FEHLER", "") & " | " & xtext & vbCrLf)
            Catch ex As Exception
            End Try
        End If

        If xtable = True Then
            Try
                ' The table is created on the first table write. The values passed to Rows.Add
                ' must follow the column order datum, fehler, text.
                If dt_log Is Nothing Then
                    dt_log = New DataTable("log")
                    dt_log.Columns.Add("datum", GetType(Date))
                    dt_log.Columns.Add("fehler", GetType(Boolean))
                    dt_log.Columns.Add("text", GetType(String))
                End If
                dt_log.Rows.Add(Now, xerror, xtext)
            Catch ex As Exception
            End Try
        End If
    End Sub

End Class
