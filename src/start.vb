' Provides a start form that fades in and out through opacity timers, starts encryption and INI
' saving through Class_crypt, and lets the user pick an Access database file. Edits to the file
' path, key or UTF-16 option reveal Button_ini and Label_INI, so the user is prompted to save
' settings. A separate timer fades the Status label toward white and then clears it.
Imports System.IO

Public Class start

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim cry As New Class_crypt

        cry.start_crypt()
    End Sub

    ''' <summary>
    ''' Standard-Timer für die Startbildschirmanzeige
    ''' </summary>
    Private Sub Timer_start_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer_start.Tick
        ' Each tick raises opacity by 0.05, so a form starting at 0 needs about 20 ticks to reach
        ' full opacity and stop the timer.
        Me.Opacity = Me.Opacity + 0.05

        If Me.Opacity = 1 Then
            Timer_start.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Timer, welcher das Anwendungs-Ende regelt
    ''' </summary>
    Private Sub Timer_ende_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer_ende.Tick
        ' This mirrors the fade-in: it lowers opacity by 0.05 per tick, and the application closes
        ' and exits only once opacity reaches 0.
        Me.Opacity = Me.Opacity - 0.05

        If Me.Opacity = 0 Then
            Me.Close()
            System.Windows.Forms.Application.Exit()
            System.Windows.Forms.Application.DoEvents()
            Exit Sub
        End If
    End Sub

    Private Sub Timer_update_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer_update.Tick
        ' The timer disables itself first, so it fires only once per enabling and then lets
        ' pending UI messages run.
        Timer_update.Enabled = False

        System.Windows.Forms.Application.DoEvents() 'Formular aktualisieren
    End Sub

    Private Sub Button_ini_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_ini.Click
        Dim ini As Class_crypt
        ini = New Class_crypt

        ini.ini_write()
    End Sub

    Private Sub datei_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles datei.TextChanged
        ' The Focused check limits this to edits the user types; text set from code while the box
        ' lacks focus does not reveal the save button.
        If datei.Focused = True Then
            '-- wenn vorher keine datei eingetragen wurde, dann "" eintragen zum vergleichen

            Dim vdatei As String = ""
            If Len(datei.Text) > 0 Then
                vdatei = datei.Text
            End If

            ' An empty box is compared as "", so a change is flagged whenever the text differs
            ' from Allgemein.vdatei.
            If vdatei <> Allgemein.vdatei Then
                Button_ini.Visible = True
                Label_INI.Visible = True
            End If
        End If
    End Sub

    Private Sub datei_btn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles datei_btn.Click
        Dim o_starter As String = ""

        Try
            ' The dialog opens in the folder of the current path if that folder exists; otherwise
            ' it falls back to the current working directory.
            If Len(Allgemein.f.datei.Text) > 0 Then
                o_starter = IO.Path.GetDirectoryName(Allgemein.f.datei.Text)
            End If

            ' A path that is not valid, a directory that no longer exists, or any error while
            ' checking, falls back to the current directory.
            If o_starter <> "" Then
                If class_h_directory.exists(o_starter) = False Then
                    o_starter = ""
                End If
            End If
        Catch ex As Exception
            o_starter = ""
        End Try


        Dim LoadDatei As New OpenFileDialog


        With LoadDatei
            If o_starter = "" Then
                .InitialDirectory = System.IO.Directory.GetCurrentDirectory()
            Else
                .InitialDirectory = o_starter
            End If
            .Filter = "Access-Dateien (*.mdb, *.accdb) | *.mdb;*.accdb; |Alle Dateien (*.*) | *.*"
            ' FilterIndex is 1-based, so 1 preselects the Access entry in the filter.
            .FilterIndex = 1
        End With

        If LoadDatei.ShowDialog() = DialogResult.OK Then

            '-- wenn vorher keine datei eingetragen wurde, dann "" eintragen zum vergleichen

            Dim vdatei As String = ""
            If Len(datei.Text) > 0 Then
                vdatei = datei.Text
            End If

            ' The comparison runs before datei.Text is assigned, so choosing the same file again
            ' does not reveal the save button.
            If vdatei <> LoadDatei.FileName Then
                Button_ini.Visible = True
                Label_INI.Visible = True
            End If

            datei.Text = LoadDatei.FileName
        End If

    End Sub

    Private Sub crypt_key_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles crypt_key.TextChanged
        ' As with the path box, only user edits made while the control has focus mark the settings
        ' as changed.
        If crypt_key.Focused = True Then
            Button_ini.Visible = True
            Label_INI.Visible = True
        End If
    End Sub

    Private Sub crypt_utf16_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles crypt_utf16.CheckedChanged
        If crypt_utf16.Focused = True Then
            Button_ini.Visible = True
            Label_INI.Visible = True
        End If
    End Sub


    Private Sub Timer_status_ausblenden_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer_status_ausblenden.Tick
        Try
            Dim var_rot As Integer
            Dim var_gruen As Integer
            Dim var_blau As Integer
            ' Each step adds 5 to R, G and B every 15 ms. Starting from black (0,0,0), the 51st
            ' tick reaches 255 on all three channels, which stops the timer and clears the text.
            Timer_status_ausblenden.Interval = 15

            var_rot = Status.ForeColor.R
            var_gruen = Status.ForeColor.G
            var_blau = Status.ForeColor.B

            var_blau = var_blau + 5
            var_rot = var_rot + 5
            var_gruen = var_gruen + 5

            If var_blau >= 255 And var_gruen >= 255 And var_rot >= 255 Then
                Timer_status_ausblenden.Enabled = False
                Status.Text = ""
                System.Windows.Forms.Application.DoEvents() 'Formular aktualisieren
                Exit Sub
            End If


            ' These caps apply only when some channels reach 255 before the others, keeping each
            ' value in the 0–255 range that Color.FromArgb accepts.
            If var_blau > 255 Then
                var_blau = 255
            End If

            If var_rot > 255 Then
                var_rot = 255
            End If

            If var_gruen > 255 Then
                var_gruen = 255
            End If


            Status.ForeColor = Color.FromArgb(0, var_rot, var_gruen, var_blau)
            System.Windows.Forms.Application.DoEvents() 'Formular aktualisieren

        Catch ex As Exception

        End Try
    End Sub
End Class
