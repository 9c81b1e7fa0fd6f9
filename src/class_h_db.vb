Imports System.Data
Imports System.Data.Oledb

''' <summary>
'''Zuständig für das Handling von MS Access/SQL-Server
'''</summary>
Public Class class_h_db

        ''' <summary>
        ''' Selects the connection string in db_open: 1 is Access via Jet, 2 is SQL Server via
        ''' SQLOLEDB, and any other value leaves the string empty. An Integer set to Nothing is 0,
        ''' and db_open treats 0 as not set and loads the defaults.
        ''' </summary>
        Private Shared xdb_typ As Integer = Nothing
        ''' <summary>
        ''' These settings are shared by every call; db_close reloads them from Allgemein, so
        ''' whatever db_set put here lasts only until the next close. For Access xdb_name is the
        ''' database file path, for SQL Server the catalog name.
        ''' </summary>
        Private Shared xdb_name As String = ""
        Private Shared xdb_user As String = ""
        Private Shared xdb_pwd As String = ""
        Private Shared xdb_server As String = ""
        ''' <summary>
        '''Connection-Objekt für Arbeiten mit DB
        '''</summary>
        Private Shared xdb As New OleDbConnection

        ''' <summary>
        ''' Copies the five settings from Allgemein but leaves the shared connection object
        ''' untouched, unlike db_set.
        ''' </summary>
        Public Shared Sub db_set_default()
            xdb_name = Allgemein.v_db_name
            xdb_typ = Allgemein.v_db_typ
            xdb_user = Allgemein.v_db_user
            xdb_pwd = Allgemein.v_db_pwd
            xdb_server = Allgemein.v_db_server
        End Sub


        ''' <summary>
        ''' Points the next operation at another database and replaces the shared connection with a
        ''' new closed one, so db_open can assign the new string. Since the getters and db_execute
        ''' without xopen call db_close, which reloads the defaults, call this again before each
        ''' such operation.
        ''' </summary>
        Public Shared Sub db_set(ByVal db_typ As Integer, ByVal db_name As String, ByVal db_user As String, ByVal db_pwd As String, ByVal db_server As String)
            xdb_name = db_name
            xdb_typ = db_typ
            xdb_user = db_user
            xdb_pwd = db_pwd
            xdb_server = db_server
            xdb = New OleDbConnection
        End Sub

        ''' <summary>
        ''' Uses the late-bound ADOX.Catalog COM object to create an empty Jet 4.0 database file.
        ''' Nothing is caught here, so any COM error from Create reaches the caller; True is
        ''' returned only when Create completed.
        ''' </summary>
        Public Shared Function db_create_AccessDB(ByVal xfilename As String) As Boolean
            '-- Create Access Database programmatically
            Dim cat = CreateObject("ADOX.Catalog")
            cat.create("Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & xfilename)
            db_create_AccessDB = True
        End Function


        ''' <summary>
        '''Zuständig für das Öffnen einer Accessdatenbank
        '''</summary>
        Public Shared Function db_open() As Boolean
            '*****************************************************************************
            '**             Anbindung zur Datenbank ermöglichen
            '*****************************************************************************

            '-- Wenn Datenbanktyp nicht gesetzt ==> Defaulteinstellung verwenden
            If xdb_typ = Nothing Then
                db_set_default()
            End If

            Dim conString As String = ""

            '-- Connection String zusammenbauen (Access oder SQL-Server)
            Select Case xdb_typ
                Case 1
                    '-- MS Access
                    conString = "Provider=Microsoft.Jet.OLEDB.4.0;Data source=" & xdb_name
                Case 2
                    '-- SQL-Server
                    If xdb_user = "" Then
                    ' No user name: Windows integrated authentication with the account running the
                    ' program.
                    conString = "Provider=SQLOLEDB;Data Source=" & xdb_server & ";Initial Catalog=" & xdb_name & ";Integrated Security=SSPI"
                    ElseIf xdb_pwd = "" Then
                        ' User without password: no Password key is added to the string.
                        conString = "Provider=SQLOLEDB;Data Source=" & xdb_server & ";Initial Catalog=" & xdb_name & ";User Id=" & xdb_user
                    Else
                        conString = "Provider=SQLOLEDB;Data Source=" & xdb_server & ";Initial Catalog=" & xdb_name & ";User Id=" & xdb_user & ";Password=" & xdb_pwd
                    End If
            End Select
            '-- Connection öffnen
            Try
                ' The shared connection must be closed here: OleDbConnection refuses a new
                ' ConnectionString while open, which ends in the catch with False. The getters
                ' ignore this Boolean, so a failed open surfaces as an exception from the command
                ' that follows.
                xdb.ConnectionString = conString
                If xdb.State <> ConnectionState.Open Then
                    xdb.Open()
                End If
                ' Failure returns False through the function name, and the message stays in
                ' Class_h.error_description for the caller to read.
                Return True
            Catch ex As Exception
                db_open = False
                Class_h.error_description = Err.Description
            Finally
            End Try
        End Function

        ''' <summary>
        '''Schliessen einer bestehenden Accessdatenbank
        '''</summary>
        Public Shared Function db_close() As Boolean
            '******************************************************************************
            '*              Verbindung mit Datenbank beenden
            '******************************************************************************

            '-- Connection schliessen
            Try
                ' Closing an already closed connection is skipped; after closing, the defaults are
                ' reloaded, but if Close throws they are not, and False is returned.
                If xdb.State <> ConnectionState.Closed Then
                    xdb.Close()
                End If
                '-- Defaulteinstellungen setzen
                db_set_default()
                db_close = True
            Catch ex As Exception
                Return False
            Finally
            End Try
        End Function

        ''' <summary>
        ''' Returns max(id) + 1 for the table via get_double: ids 1 to 41 give 42, and an empty
        ''' table gives 0 + 1 = 1. If the query fails, get_double's -1 is passed back unchanged,
        ''' since only values of 0 or more are incremented.
        ''' </summary>
        Public Shared Function get_next_id(ByVal xtabelle As String) As Long
            Dim rueck As Long
            ' The table name is put in square brackets, so names with spaces work; the table needs
            ' a column named id.
            Dim xsql As String = "select max(id) as max1 from [" & xtabelle & "]"

            rueck = get_double(xsql)
            If rueck >= 0 Then
                rueck = rueck + 1
            End If

            Return rueck
        End Function

        ''' <summary>
        '''Hinzufügen eines Datensatzes mit Übernahmen der ID
        '''</summary>
        ''' <remarks>Datensatz über Dataview hinzufügen</remarks>
        Public Shared Function add_new_db_dt(ByVal xtabelle As String, ByVal dt As DataTable) As Long
            '******************************************************************************
            '* Datensatz neu erstellen und mit id zurückgeben (-1 = Fehler)
            '* Dataset kann beliebig sein, wobei das Datum, wenn nur in der Tabelle erstellt
            '* minimal in der View vorhanden sein muss, damit über den Aufruf von dv_to_db()
            '* die Werte von der View zurück geschrieben werden
            '*****************************************************************************

            Try
                Dim rueck As Integer
                Dim next_id As Long
                Dim xsql As String
                Dim row As DataRow

                ' Rückgabewert für den Fall, dass Fehler
                add_new_db_dt = -1
                ' The id lookup and the insert each open and close their own connection.
                next_id = get_next_id(xtabelle)

                '-- Datensatz vorbereiten
                xsql = "INSERT INTO [" & xtabelle & "] (ID) VALUES (" & next_id & ")"
                '-- Datensatz in der DB speichern
                rueck = db_execute(xsql, False)
                ' db_execute gives the affected row count, or -1 on error; only at least one
                ' inserted row counts as success. The new DataTable row carries just the ID; the
                ' other columns keep their defaults until the caller fills them and writes them
                ' back with dv_to_db or dt_to_db.
                If rueck > 0 Then
                    '-- Datensatz in der DT übernehmen
                    row = dt.NewRow
                    ' dt must have a column named ID; otherwise the exception is caught and -1
                    ' returned even though the database row was already inserted.
                    row.Item("ID") = next_id
                    dt.Rows.Add(row)
                    '-- Id zurückgeben
                    add_new_db_dt = next_id
                Else
                    add_new_db_dt = -1
                End If
            Catch ex As Exception
                add_new_db_dt = -1
            End Try
        End Function

        ''' <summary>
        '''Ergibt einen Double-Wert zurück
        '''</summary>
        Public Shared Function get_double(ByVal xsql As String) As Double
            '***************************************************************************
            '*              Ein Wert als Double auslesen
            '***************************************************************************
            get_double = -1

            ' -1 is returned when the query or the conversion fails, so -1 marks an error only for
            ' queries whose real result cannot be -1.
            Try
                '-- Datenbank öffnen
                db_open()
                Dim cmd As New OleDbCommand
                cmd.CommandText = xsql
                cmd.Connection = xdb
                '-- Über DatenReader aus SQL füllen
                If IsDBNull(cmd.ExecuteScalar) Then
                    ' A NULL result, as max() gives on an empty table, becomes 0; get_next_id
                    ' relies on this.
                    get_double = 0
                Else
                    ' ExecuteScalar runs the query again to fetch the value, which is converted to
                    ' Double; a value that does not convert throws and leaves the initial -1.
                    get_double = cmd.ExecuteScalar
                End If
            Catch ex As Exception
                Class_h.error_description = Err.Description
                ' Errors are logged with the function name and the SQL text; the caller only sees
                ' the default return value.
                Class_h_log.write_log(Allgemein.vlog_eventlog, Allgemein.vlog_file, Allgemein.vlog_table, True, "get_double()", xsql, Err.Description)
            Finally
                ' Closing here also reloads the default settings, so each call starts from the
                ' Allgemein values unless db_set was called just before.
                db_close()
            End Try
        End Function

        ''' <summary>
        '''Ergibt einen Boolean-Wert zurück
        '''</summary>
        Public Shared Function get_boolean(ByVal xsql As String) As Boolean
            '***************************************************************************
            '*              Ein Wert als Boolean auslesen
            '***************************************************************************
            get_boolean = False

            ' False is both the NULL result and the error result, so callers cannot tell them
            ' apart by the return value.
            Try
                '-- Datenbank öffnen
                db_open()
                Dim cmd As New OleDbCommand
                cmd.CommandText = xsql
                cmd.Connection = xdb
                '-- Über DatenReader aus SQL füllen
                If IsDBNull(cmd.ExecuteScalar) Then
                    get_boolean = False
                Else
                    ' The scalar is converted implicitly: a number gives False for 0 and True
                    ' otherwise, and the texts True and False convert as expected.
                    get_boolean = cmd.ExecuteScalar
                End If
            Catch ex As Exception
                Class_h.error_description = Err.Description
                Class_h_log.write_log(Allgemein.vlog_eventlog, Allgemein.vlog_file, Allgemein.vlog_table, True, "get_boolean()", xsql, Err.Description)
            Finally
                db_close()
            End Try
        End Function

        ''' <summary>
        '''Ergibt einen Date-Wert zurück
        '''</summary>
        Public Shared Function get_date(ByVal xsql As String) As Date
            '***************************************************************************
            '*              Ein Wert als Date auslesen
            '***************************************************************************
            get_date = #1/1/1900#

            ' A NULL result and an error both leave the initial default date; only a non-null
            ' value overwrites it, converted to Date.
            Try
                '-- Datenbank öffnen
                db_open()
                Dim cmd As New OleDbCommand
                cmd.CommandText = xsql
                cmd.Connection = xdb
                '-- Über DatenReader aus SQL füllen
                If IsDBNull(cmd.ExecuteScalar) Then
                Else
                    get_date = cmd.ExecuteScalar
                End If
            Catch ex As Exception
                Class_h.error_description = Err.Description
                Class_h_log.write_log(Allgemein.vlog_eventlog, Allgemein.vlog_file, Allgemein.vlog_table, True, "get_date()", xsql, Err.Description)
            Finally
                db_close()
                db_set_default()
            End Try
        End Function

        ''' <summary>
        '''Ergibt einen String-Wert zurück
        '''</summary>
        Public Shared Function get_string(ByVal xsql As String) As String
            '***************************************************************************
            '*              Ein Wert als String auslesen
            '***************************************************************************
            get_string = ""

            Try
                '-- Datenbank öffnen
                db_open()
                Dim cmd As New OleDbCommand
                cmd.CommandText = xsql
                cmd.Connection = xdb
                '-- Über DatenReader aus SQL füllen
                If IsDBNull(cmd.ExecuteScalar) Then
                    get_string = ""
                Else
                    ' Trim removes leading and trailing spaces, such as the padding of
                    ' fixed-length char columns; 'abc  ' comes back as 'abc'.
                    get_string = Trim(cmd.ExecuteScalar)
                End If
            Catch ex As Exception
                Class_h.error_description = Err.Description
                Class_h_log.write_log(Allgemein.vlog_eventlog, Allgemein.vlog_file, Allgemein.vlog_table, True, "get_sring()", xsql, Err.Description)
            Finally
                db_close()
            End Try
        End Function

        ''' <summary>
        ''' Returns Nothing on any error, otherwise a DataTable holding the result of xsql; with
        ''' xsilent False the error is also shown in a message box titled xcaption, so pass True
        ''' from code that must not block on a dialog.
        ''' </summary>
        Public Shared Function db_to_dt(ByVal xsql As String, ByVal xsilent As Boolean, ByVal xcaption As String) As DataTable
            '***************************************************************************
            '*              Übergebener Sql-String an Datenbank senden und Result 
            '*              in DataTable zurückgeben (nichts = Fehler)
            '***************************************************************************

            db_to_dt = Nothing
            Try
                '-- Datenbank öffnen
                db_open()
                Dim da As New OleDbDataAdapter
                Dim cmd As New OleDbCommand

                cmd.Connection = xdb
                cmd.CommandText = xsql
                da.SelectCommand = cmd

                '-- Hier werden die Datensätze abgelegt
                Dim dt As New DataTable
                ' FillSchema first copies column types, constraints and the primary key from the
                ' source before Fill loads the rows, so column DataType names are the ones
                ' dt_to_db and dv_to_db switch on.
                da.FillSchema(dt, SchemaType.Source)
                da.Fill(dt)
                '-- Rückgabewert zuordnen
                db_to_dt = dt
                ' Close and default reset run on the success path here and again in the catch, as
                ' the Finally block is empty.
                db_close()
                db_set_default()
            Catch ex As Exception
                Class_h.error_description = Err.Description

                If xsilent = False Then
                    MsgBox("Function db_to_dt():" + vbCrLf + "SQL: " + xsql + vbCrLf + " Err: " + Err.Description, MsgBoxStyle.Critical, xcaption)
                End If
                Class_h_log.write_log(Allgemein.vlog_eventlog, Allgemein.vlog_file, Allgemein.vlog_table, True, "db_to_dt()", xsql, Err.Description)
                db_close()
            Finally
            End Try
        End Function

        ''' <summary>
        '''Ergibt einen übergebenen Default-Wert, wenn Null
        '''</summary>
        Public Shared Function nz(ByVal dt As DataTable, ByVal xrow As Integer, ByVal xcolumn As String, ByVal xnullvalue As Object) As Object
            '******************************************************************************
            '* liefert den Inhalt von der Datatable-Zelle (xrow/zeile, xcolumn/spalte) oder xnullvalue
            '* , wenn der Zellinhalt Null ist
            '* Die Datatable muss dabei mittels sql "select * from ..." bestückt sein.
            '******************************************************************************

            Dim rueck As Object

            ' Returns the cell value, or xnullvalue when it is DBNull. A row index outside the
            ' table or an unknown column name throws; the catch keeps the message and also returns
            ' xnullvalue, so an error looks like a null cell. Example: nz(dt, 0, "Name", "") gives
            ' "" for a NULL name.
            rueck = xnullvalue
            Try
                If IsDBNull(dt.Rows.Item(xrow).Item(xcolumn)) = True Then     ' Prüfen ob Null
                    rueck = xnullvalue
                   Return rueck
                Else                                                                          ' Nicht Null
                    rueck = dt.Rows.Item(xrow).Item(xcolumn)
                End If

            Catch ex As Exception
                Class_h.error_description = Err.Description
            End Try
            Return rueck
        End Function

        ''' <summary>
        '''Führt BulkUpdate (Insert, Update, Delete) aus
        '''</summary>
        Public Shared Function db_execute(ByVal xsql As String, ByVal xopen As Boolean) As Integer
            '******************************************************************************
            '* Ruft db und führt Sql-String aus und gibt die Anzahl der betroffenen
            '* Informationen zurück
            '******************************************************************************

            Db_execute = -1
            Try
                ' xopen True means the caller already holds the shared connection open and wants
                ' it kept: no open here and no close or default reset in Finally. With False, each
                ' call opens, runs and closes by itself.
                If xopen = False Then
                    db_open()
                End If
                Dim cmd As New OleDbCommand
                cmd.Connection = xdb
                cmd.CommandText = xsql
                ' The timeout is 6 seconds, so longer statements fail, return -1 and are logged.
                cmd.CommandTimeout = 6
                ' ExecuteNonQuery gives the number of rows affected; an UPDATE that matches
                ' nothing returns 0, which dt_to_db and dv_to_db do not treat as an error.
                Db_execute = cmd.ExecuteNonQuery()

            Catch ex As Exception
                Class_h_log.write_log(Allgemein.vlog_eventlog, Allgemein.vlog_file, Allgemein.vlog_table, True, "dv_execute()", "SQL: " + xsql, Err.Description)
                Class_h.error_description = Err.Description
                Db_execute = -1
                If xopen = False Then
                    db_set_default()
                End If
            Finally
                If xopen = False Then
                    db_close()
                End If
            End Try
        End Function

        ''' <summary>
        '''Überträgt die Datatable in die Datenbank
        '''</summary>
        Public Shared Function dt_to_db(ByVal dt As DataTable, ByVal xtabelle As String, ByVal xid_feld As String) As Boolean
            '*************************************************************************
            '* Sichert die Daten von der DataTable in die Tabelle
            '*************************************************************************

            dt_to_db = False
            ' Each DataTable row becomes one UPDATE of all non-id columns, keyed by the id
            ' column's value; rows are written in table order, each in its own connection, and the
            ' loop ends at the first statement that returns -1, leaving False with the earlier
            ' rows already written.
            Try
                Dim xsql As String
                Dim xsqlteil1 As String
                Dim xsqlteil2 As String
                Dim xupdateblock As String
                Dim row As Integer
                Dim col As Integer
                Dim datum As Date
                Dim str As String

                xupdateblock = ""
                '-- Schleife durch alle Datensätze
                For row = 0 To dt.Rows.Count - 1
                    xsqlteil1 = ""
                    xsqlteil2 = ""
                    xupdateblock = ""
                    '-- Schleife durch alle Spalten
                    For col = 0 To dt.Columns.Count - 1
                        xsqlteil1 = dt.Columns.Item(col).ColumnName
                        '-- Id-Feld nicht aktualisieren
                        If LCase(xsqlteil1) <> LCase(xid_feld) Then
                            ' The SQL literal depends on the column's .NET type: DateTime goes
                            ' through sql_datum with time, String through sql_string, and anything
                            ' else through sql_zahl with two decimals, so a Boolean True becomes
                            ' -1.00 and an Integer 7 becomes 7.00. DBNull becomes Null in every
                            ' branch.
                            Select Case dt.Columns.Item(col).DataType.Name
                                Case "DateTime"
                                    If IsDBNull(dt.Rows.Item(row).Item(col)) = True Then
                                        xsqlteil2 = " Null,"
                                    Else
                                        datum = dt.Rows.Item(row).Item(col)
                                        xsqlteil2 = sql_datum(datum, False) & ","
                                    End If
                                Case "String"
                                    If IsDBNull(dt.Rows.Item(row).Item(col)) = True Then
                                        xsqlteil2 = " Null,"
                                    Else
                                        str = dt.Rows.Item(row).Item(col).ToString
                                        ' sql_string turns an empty string into Null as well, so
                                        ' "" and DBNull are stored alike.
                                        xsqlteil2 = sql_string(str) & ","
                                    End If
                                Case Else
                                    If IsDBNull(dt.Rows.Item(row).Item(col)) = True Then
                                        xsqlteil2 = " Null,"
                                    Else
                                        xsqlteil2 = sql_zahl(dt.Rows.Item(row).Item(col), 2) & ","
                                    End If
                            End Select
                            '-- Wenn nicht Idfeld ==> Update-String
                            '-- Idfeld: Where-Bedingung und Inhalt Identfeld
                            xupdateblock = xupdateblock & xsqlteil1 & " = " & xsqlteil2
                        End If
                    Next col
                    '-- Letztes Komma wegschneiden
                    xupdateblock = Left(xupdateblock, Len(xupdateblock) - 1)
                    '-- Baue komplette Updatezeile zusammen
                    xsql = "UPDATE " & xtabelle & " SET " & xupdateblock
                    ' Example with columns ID, Name and Price and id field ID: UPDATE t SET Name =
                    ' 'x', Price = 2.50 WHERE ID = 5. The id value goes in without quotes, so it
                    ' must be numeric. If ID is the only column the SET list is empty, trimming
                    ' its last character throws, and the catch leaves False.
                    xsql = xsql & " WHERE " & xid_feld & " = " & dt.Rows.Item(row).Item(xid_feld)
                    '-- Datensatz updaten
                    If db_execute(xsql, False) = -1 Then Exit Function
                Next row

                dt_to_db = True
            Catch ex As Exception
                Class_h.error_description = Err.Description
                Class_h_log.write_log(Allgemein.vlog_eventlog, Allgemein.vlog_file, Allgemein.vlog_table, True, "dt_to_db()", xtabelle, Err.Description)
            End Try
        End Function

        ''' <summary>
        '''Überträgt die gefilterte DataView in die Datenbank
        '''</summary>
        '''<remarks>Je Datensatz wird ein Update-Statement abgesetzt</remarks>
        Public Shared Function dv_to_db(ByVal dv As DataView, ByVal xtabelle As String, ByVal xid_feld As String) As Boolean
            '*************************************************************************
            '* Sichert die Daten vom Dataview ins Datafield und in die Tabelle
            '*************************************************************************

            dv_to_db = False
            Try
                Dim xsql As String
                Dim xsqlteil1 As String
                Dim xsqlteil2 As String
                Dim xupdateblock As String
                Dim row As Integer
                Dim col As Integer
                Dim dt As DataTable
                Dim datum As Date
                Dim str As String

                xupdateblock = ""

                ' Works like dt_to_db but only on the rows visible through the view's filter and
                ' sort, in view order; column names and types still come from the underlying
                ' table.
                dt = dv.Table
                '-- Schleife durch alle Zeilen
                For row = 0 To dv.Count - 1
                    xsqlteil1 = ""
                    xsqlteil2 = ""
                    xupdateblock = ""
                    '-- Schleife durch alle Spalten
                    For col = 0 To dt.Columns.Count - 1
                        xsqlteil1 = dt.Columns.Item(col).ColumnName
                        '-- Id-Feld nicht aktualisieren
                        If LCase(xsqlteil1) <> LCase(xid_feld) Then
                            Select Case dt.Columns.Item(col).DataType.Name
                                Case "DateTime"
                                    If IsDBNull(dv.Item(row).Item(col)) = True Then
                                        xsqlteil2 = " Null,"
                                    Else
                                        datum = dv.Item(row).Item(col)
                                        xsqlteil2 = sql_datum(datum, False) & ","
                                    End If
                                Case "String"
                                    If IsDBNull(dv.Item(row).Item(col)) = True Then
                                        xsqlteil2 = " Null,"
                                    Else
                                        str = dv.Item(row).Item(col).ToString
                                        xsqlteil2 = sql_string(str) & ","
                                    End If
                                Case Else
                                    If IsDBNull(dv.Item(row).Item(col)) = True Then
                                        xsqlteil2 = " Null,"
                                    Else
                                        xsqlteil2 = sql_zahl(dv.Item(row).Item(col), 2) & ","
                                    End If
                            End Select
                            '-- Wenn nicht Idfeld ==> Update-String
                            '-- Idfeld: Where-Bedingung und Inhalt Identfeld
                            xupdateblock = xupdateblock & xsqlteil1 & " = " & xsqlteil2
                        End If
                    Next col
                    '-- Letztes Komma der Field-Aufzählung wegschneiden
                    xupdateblock = Left(xupdateblock, Len(xupdateblock) - 1)
                    '-- Baue komplette Updatezeile zusammen
                    xsql = "UPDATE " & xtabelle & " SET " & xupdateblock
                    ' The key value is read through the view row, so filtered-out rows are neither
                    ' updated nor affect the result.
                    xsql = xsql & " WHERE " & xid_feld & " = " & dv.Item(row).Item(xid_feld)
                    '-- Datensatz updaten
                    If db_execute(xsql, False) = -1 Then Exit Function
                Next row

                dv_to_db = True
            Catch ex As Exception
                Class_h.error_description = Err.Description
                Class_h_log.write_log(Allgemein.vlog_eventlog, Allgemein.vlog_file, Allgemein.vlog_table, True, "dv_to_db()", xtabelle, Err.Description)
            End Try
        End Function

        ''' <summary>
        '''Formatiert einen String als SQL-String - Return = "'" & string & "'"
        '''</summary>
        ''' <remarks>Access 2003: Max. Länge 255 Zeichen, Max. Anzahl Selects 50</remarks>
        Public Shared Function sql_string(ByVal xstring As String) As String

            ' An empty or Nothing string becomes the unquoted keyword Null, since Len of Nothing
            ' is 0. Otherwise apostrophes become acute accents and percent signs become spaces
            ' before quoting, so the stored text differs from the input: it's 50% becomes 'it´s 50
            ' '.
            If Len(xstring) = 0 Then
                sql_string = "Null"
            Else
                xstring = Replace(xstring, "'", "´")                   ' Hochkommata könnten zu Fehler in short SQL führen
                xstring = Replace(xstring, "%", " ")                   ' Prozentzeichen = Jokerzeichen, ebenfalls könnte zu Laufzeitfehlern kommen
                sql_string = "'" & xstring & "'"
            End If
        End Function

        ''' <summary>
        '''Gibt einen formatierten Booleanwert zurück (1/0)
        '''</summary>
        Public Shared Function sql_boolean(ByVal xboolean As Boolean) As String

            ' Padded with spaces so the result can be concatenated straight into SQL text.
            If xboolean = True Then
                sql_boolean = " 1 "
            Else
                sql_boolean = " 0 "
            End If
        End Function
        ''' <summary>
        ''' Same as sql_boolean but True is -1, the value CInt(True) gives in VB.
        ''' </summary>
        Public Shared Function sql_boolean_int(ByVal xboolean As Boolean) As String

            If xboolean = True Then
                sql_boolean_int = " -1 "
            Else
                sql_boolean_int = " 0 "
            End If
        End Function

        ''' <summary>
        ''' Formats a number with a fixed count of decimals and a dot as decimal mark whatever the
        ''' culture. Under a German culture 1234.5 with 2 decimals formats as 1234,50; the group
        ''' separator '.' is removed first, then ',' becomes '.', giving 1234.50.
        ''' </summary>
        Public Shared Function sql_zahl(ByVal xzahl As Double, ByVal xkommastellen As Byte) As String

            Dim rueck As String
            Dim str_format As String = ""
            ' Decimals outside 0 to 5 leave the format string empty.
            Select Case xkommastellen
                Case 0
                    str_format = "0"
                Case 1
                    str_format = "0.0"
                Case 2
                    str_format = "0.00"
                Case 3
                    str_format = "0.000"
                Case 4
                    str_format = "0.0000"
                Case 5
                    str_format = "0.00000"
            End Select

            rueck = Format(xzahl, str_format)
            ' Group separators are removed before the decimal separator is replaced, so a culture
            ' that groups with '.' cannot leave extra dots in the result.
            rueck = Replace(rueck, System.Globalization.NumberFormatInfo.CurrentInfo.NumberGroupSeparator, "")
            rueck = Replace(rueck, System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator, ".")

            sql_zahl = rueck
        End Function

        ''' <summary>
        ''' Builds a quoted day-month-year literal in the form 'dd-MM-yyyy HH:mm:ss' with a 24-hour
        ''' clock; with xnull_uhr True the time is written as 00:00:00, dropping the time of day.
        ''' </summary>
        Public Shared Function sql_datum(ByVal xdate As Date, ByVal xnull_uhr As Boolean) As String

            Dim rueck As String = ""

            If xnull_uhr = False Then
                rueck = "'" & Format(xdate, "dd") & "-" & Format(xdate, "MM") & "-" & Format(xdate, "yyyy") & _
                " " & Format(xdate, "HH") & ":" & Format(xdate, "mm") & ":" & Format(xdate, "ss") & "'"
            Else
                rueck = "'" & Format(xdate, "dd") & "-" & Format(xdate, "MM") & "-" & Format(xdate, "yyyy") & " 00:00:00'"
            End If

            Return rueck
        End Function


        ''' <summary>
        ''' Produces a BETWEEN clause covering whole days, from 00:00:00 on xvon to 23:59:59 on
        ''' xbis, ignoring both times of day; the caller supplies the column and the leading text,
        ''' e.g. "WHERE datum" &amp; sql_datum_von_bis(a, b).
        ''' </summary>
        Public Shared Function sql_datum_von_bis(ByVal xvon As Date, ByVal xbis As Date) As String
            Dim rueck As String

            rueck = " BETWEEN '" & Format(xvon, "dd") & "-" & Format(xvon, "MM") & "-" & Format(xvon, "yyyy") & " 00:00:00'"
            rueck = rueck & " AND '" & Format(xbis, "dd") & "-" & Format(xbis, "MM") & "-" & Format(xbis, "yyyy") & " 23:59:59' "

            Return rueck
        End Function

        ''' <summary>
        ''' The same clause for a single day: both ends use xam, from 00:00:00 to 23:59:59.
        ''' </summary>
        Public Shared Function sql_datum_am(ByVal xam As Date) As String
            Dim rueck As String

            rueck = " BETWEEN '" & Format(xam, "dd") & "-" & Format(xam, "MM") & "-" & Format(xam, "yyyy") & " 00:00:00'"
            rueck = rueck & " AND '" & Format(xam, "dd") & "-" & Format(xam, "MM") & "-" & Format(xam, "yyyy") & " 23:59:59' "

            Return rueck
        End Function

    End Class
