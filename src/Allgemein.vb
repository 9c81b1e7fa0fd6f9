' Starts the program: main sets fixed defaults for caption, version, logging and Excel use, then
' runs start_01, start_05 and start_08 in that order and calls start_10 only if none returns
' False. The module-level fields hold the state these steps share. start_01 copies values from an
' INI file beside the executable into those fields and into controls of the form held in f.
' start_10 logs the start, labels that form and blocks in Application.Run until it closes.
Imports System.Data
Imports System.Data.Odbc
Imports System.Data.OleDb
Imports System.Drawing.Text
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms


Module Allgemein

    '--- Programmvariablen
    Public vcaption As String
    Public voffset_schatten As Integer

    '--- Logging
    Public vlog_eventlog As Boolean
    Public vlog_file As Boolean
    Public vlog_table As Boolean
    Public vlog_file_name As String
    Public dt_log As DataTable
    Public dt_maps As DataTable

    Public vini_datei As String

    '--- Excel
    Public vexcel_use As Boolean
    Public excelworksheet As Object

    '--- Datenbank
    Public v_db_server As String
    Public v_db_name As String
    Public v_db_typ As Integer

    '--- Programmkonstanten
    Public vversion As String = ""                      '--- Version des Programms

    '--- Textbausteine 
    Public xtext_fehler As String = ""

    Public vcopy As Boolean = False

    '--- Tabellen
    Public dt As New DataTable

    '--- Klassen
    Public cl_al As New Class_Allgemein
    Public cl_h As New Class_h

    '--- Formulare (Pointer)
    Public f As New start

    '--- neue Konstanten
    Public v_db_user As String = ""
    Public v_db_pwd As String = ""

    Public vdatei As String = ""
    Public vbezeichnung As String = ""
    Public vspecialversion As String = ""

    Public vcrypt As Boolean = True
    Public vcrypt_key As String = ""
    Public vcrypt_iv As String = ""
    Public vcrypt_utf16 As Boolean = False

    '------------------------------------------
    ' Einstiegspunkt des Programms
    '------------------------------------------
    Sub main()
        Dim x_step As Boolean

        '--- Versions-Nummer
        vversion = "0.01"

        '--- Caption
        vcaption = "Crypt"

        '--- Datenbank-Typ
        v_db_typ = 0


        '--- Excel
        vexcel_use = False

        '--- Logging
        vlog_eventlog = False
        vlog_file = True
        vlog_table = False

        ' Built as the program directory, plus the program file name with its extension removed,
        ' plus ".log". The INI path in start_01 keeps the full program file name instead.
        vlog_file_name = Class_h.programm_verzeichnis() & class_h_file.filename_without_extension_get(Class_h.programm_datei()) & ".log"

        '--- Visuelle Anpassungen
        Windows.Forms.Application.EnableVisualStyles()

        ' Each start step returns False to abort, in which case the application is told to exit
        ' and main returns before any later step or the form runs.
        x_step = start_01()
        If x_step = False Then
            Windows.Forms.Application.Exit()
            Exit Sub
        End If

        x_step = start_05()
        If x_step = False Then
            Windows.Forms.Application.Exit()
            Exit Sub
        End If

        x_step = start_08()
        If x_step = False Then
            Windows.Forms.Application.Exit()
            Exit Sub
        End If

        start_10()

    End Sub

    ''' <summary>
    ''' Returns False only when another instance is already running. A missing INI file is not an
    ''' error: the coded defaults stay in place and True is returned.
    ''' </summary>
    Function start_01() As Boolean
        Dim xreturn As Boolean = False
        Dim vverzeichnis As String

        vverzeichnis = Class_h.programm_verzeichnis()

        '------------------------------------------
        ' Programm schon geöffnet?
        '------------------------------------------
        If Class_h_environment.Process_is_running(Class_h.programm_datei) > 1 Then
            MsgBox("Das Programm läuft bereits.")
            Exit Function
        End If

        vini_datei = vverzeichnis & Class_h.programm_datei & ".ini"
        ' With no INI file, the empty branch leaves every field and control as set in code.
        If class_h_file.exists(vini_datei) = False Then

        Else

            '--- Datei 
            Dim v_datei As String = Class_h.ini_einlesen(vini_datei, "Datei")
            If v_datei <> "" Then
                ' The form object exists from module initialisation, so its controls can be filled
                ' here before Application.Run shows it.
                f.datei.Text = v_datei
                vdatei = v_datei
            End If

            '--- Specialversion
            Dim v_specialversion As String = Class_h.ini_einlesen(vini_datei, "specialversion")
            If v_specialversion <> "" Then
                vspecialversion = v_specialversion
            End If


            '--- crypt key
            Dim v_crypt_key As String = Class_h.ini_einlesen(vini_datei, "crypt_key")
            If v_crypt_key <> "" Then
                f.crypt_key.Text = v_crypt_key
            End If

            ' Unlike the file and special-version values, the key and IV fields are assigned even
            ' when the INI entry is empty, so they match the INI file exactly.
            vcrypt_key = v_crypt_key


            '--- crypt IV
            Dim v_crypt_iv As String = Class_h.ini_einlesen(vini_datei, "crypt_iv")
            If v_crypt_iv <> "" Then
                f.crypt_IV.Text = v_crypt_iv
            End If
            vcrypt_iv = v_crypt_iv


            '--- utf16
            Dim v_crypt_utf16 As String = Class_h.ini_einlesen(vini_datei, "crypt_utf16")
            ' Only the exact text 1 turns UTF-16 on; any other value keeps the False default, and
            ' the checkbox is set in both cases.
            If v_crypt_utf16 = "1" Then
                vcrypt_utf16 = True
            End If
            f.crypt_utf16.Checked = vcrypt_utf16

            '--- Bezeichnung
            Dim v_bezeichnung As String = Class_h.ini_einlesen(vini_datei, "bezeichnung")
            If v_bezeichnung <> "" Then
                vbezeichnung = v_bezeichnung
            End If



        End If

        xreturn = True

        start_01 = xreturn

    End Function

    Function start_05() As Boolean
        Dim xreturn As Boolean = False

        xreturn = True

        start_05 = xreturn
    End Function

    ''' <summary>
    ''' Creates an Excel automation object only when vexcel_use is set, which main sets to False. On
    ''' failure it shows the error, clears excelworksheet and returns the default False, so main
    ''' exits.
    ''' </summary>
    Function start_08() As Boolean
        Dim xreturn As Boolean = False

        If vexcel_use = True Then
            Try
                excelworksheet = CreateObject("Excel.application")

            Catch ex10 As Exception
                xtext_fehler = "MS Excel kann nicht initialisiert werden (" & Err.Description & ")."
                MsgBox(xtext_fehler, MsgBoxStyle.Critical, vcaption)
                excelworksheet = Nothing
                Exit Function
            End Try
        End If

        xreturn = True

        start_08 = xreturn

    End Function

    Sub start_10()

        ' Logs the version and special version before any display setup, then hides the INI save
        ' button and its label.
        Class_h_log.write_log(vlog_eventlog, vlog_file, vlog_table, False, "Start_10", "Start", "Version=" & vversion & " / Specialversion=" & vspecialversion)

        f.Button_ini.Visible = False
        f.Label_INI.Visible = False

        '--- Anzeige
        Dim xtooltip As New ToolTip()

        xtooltip.SetToolTip(f.Button_ini, "INI-Datei speichern")
        xtooltip.SetToolTip(f.Button1, "Verschlüsseln starten (AES/Rijndael)")
        xtooltip.SetToolTip(f.datei_btn, "Datei wählen")
        xtooltip.SetToolTip(f.datei, "Datei")
        xtooltip.SetToolTip(f.Label_version, "Version")
        xtooltip.SetToolTip(f.crypt_key, "Key (AES/Rijndael), 8 Zeichen")
        xtooltip.SetToolTip(f.crypt_IV, "Initialization Vector (AES/Rijndael), 8 Zeichen ")
        xtooltip.SetToolTip(f.crypt_utf16, "Unicode (UTF16)")

        f.Text = vcaption
        If vbezeichnung <> "" Then
            ' A configured description is appended in parentheses, e.g. Crypt (Test).
            f.Text = f.Text & " (" & vbezeichnung & ")"
        End If

        f.Label_version.Text = vversion

        '------------------------------------------
        ' Forms starten
        '------------------------------------------
        Try
            ' Application.Run blocks until the form closes. An exception escaping the message loop
            ' is shown in a message box, and main then ends.
            Application.Run(f)
        Catch ex10 As Exception
            MsgBox(Err.Description)
        End Try

    End Sub

End Module
