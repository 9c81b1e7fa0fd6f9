<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class start
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(start))
        Me.datei = New System.Windows.Forms.TextBox()
        Me.Status = New System.Windows.Forms.Label()
        Me.status_fehler = New System.Windows.Forms.Label()
        Me.Timer_start = New System.Windows.Forms.Timer(Me.components)
        Me.Timer_ende = New System.Windows.Forms.Timer(Me.components)
        Me.Timer_update = New System.Windows.Forms.Timer(Me.components)
        Me.Label_version = New System.Windows.Forms.Label()
        Me.Label_INI = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.crypt_key_text = New System.Windows.Forms.Label()
        Me.crypt_key = New System.Windows.Forms.TextBox()
        Me.crypt_iv_text = New System.Windows.Forms.Label()
        Me.crypt_IV = New System.Windows.Forms.TextBox()
        Me.datei_btn = New System.Windows.Forms.Button()
        Me.Button_ini = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.crypt_utf16 = New System.Windows.Forms.CheckBox()
        Me.Timer_status_ausblenden = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'datei
        '
        Me.datei.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.datei.Location = New System.Drawing.Point(18, 29)
        Me.datei.Name = "datei"
        Me.datei.Size = New System.Drawing.Size(530, 21)
        Me.datei.TabIndex = 1
        '
        'Status
        '
        Me.Status.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Status.Location = New System.Drawing.Point(18, 176)
        Me.Status.Name = "Status"
        Me.Status.Size = New System.Drawing.Size(570, 21)
        Me.Status.TabIndex = 5
        '
        'status_fehler
        '
        Me.status_fehler.Location = New System.Drawing.Point(18, 197)
        Me.status_fehler.Name = "status_fehler"
        Me.status_fehler.Size = New System.Drawing.Size(571, 67)
        Me.status_fehler.TabIndex = 6
        '
        'Timer_start
        '
        Me.Timer_start.Enabled = True
        Me.Timer_start.Interval = 25
        '
        'Timer_ende
        '
        '
        'Timer_update
        '
        Me.Timer_update.Interval = 1000
        '
        'Label_version
        '
        Me.Label_version.Font = New System.Drawing.Font("Verdana", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_version.ForeColor = System.Drawing.Color.Gray
        Me.Label_version.Location = New System.Drawing.Point(523, 288)
        Me.Label_version.Name = "Label_version"
        Me.Label_version.Size = New System.Drawing.Size(66, 18)
        Me.Label_version.TabIndex = 7
        Me.Label_version.Text = "Label1"
        Me.Label_version.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label_INI
        '
        Me.Label_INI.Font = New System.Drawing.Font("Verdana", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_INI.ForeColor = System.Drawing.Color.Gray
        Me.Label_INI.Location = New System.Drawing.Point(391, 176)
        Me.Label_INI.Name = "Label_INI"
        Me.Label_INI.Size = New System.Drawing.Size(157, 19)
        Me.Label_INI.TabIndex = 11
        Me.Label_INI.Text = "INI-Datei neu erstellen"
        Me.Label_INI.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.Label_INI.Visible = False
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Verdana", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Gray
        Me.Label2.Location = New System.Drawing.Point(16, 9)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(66, 18)
        Me.Label2.TabIndex = 14
        Me.Label2.Text = "Datei"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'crypt_key_text
        '
        Me.crypt_key_text.Font = New System.Drawing.Font("Verdana", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.crypt_key_text.ForeColor = System.Drawing.Color.Gray
        Me.crypt_key_text.Location = New System.Drawing.Point(276, 65)
        Me.crypt_key_text.Name = "crypt_key_text"
        Me.crypt_key_text.Size = New System.Drawing.Size(66, 18)
        Me.crypt_key_text.TabIndex = 17
        Me.crypt_key_text.Text = "Key"
        Me.crypt_key_text.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'crypt_key
        '
        Me.crypt_key.ForeColor = System.Drawing.Color.Silver
        Me.crypt_key.Location = New System.Drawing.Point(275, 86)
        Me.crypt_key.Name = "crypt_key"
        Me.crypt_key.Size = New System.Drawing.Size(155, 21)
        Me.crypt_key.TabIndex = 16
        '
        'crypt_iv_text
        '
        Me.crypt_iv_text.Font = New System.Drawing.Font("Verdana", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.crypt_iv_text.ForeColor = System.Drawing.Color.Gray
        Me.crypt_iv_text.Location = New System.Drawing.Point(445, 65)
        Me.crypt_iv_text.Name = "crypt_iv_text"
        Me.crypt_iv_text.Size = New System.Drawing.Size(72, 18)
        Me.crypt_iv_text.TabIndex = 19
        Me.crypt_iv_text.Text = "IV"
        Me.crypt_iv_text.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'crypt_IV
        '
        Me.crypt_IV.ForeColor = System.Drawing.Color.Silver
        Me.crypt_IV.Location = New System.Drawing.Point(444, 86)
        Me.crypt_IV.Name = "crypt_IV"
        Me.crypt_IV.Size = New System.Drawing.Size(142, 21)
        Me.crypt_IV.TabIndex = 18
        '
        'datei_btn
        '
        Me.datei_btn.Cursor = System.Windows.Forms.Cursors.Hand
        Me.datei_btn.Image = Global.Crypt_File.My.Resources.Resources.folder
        Me.datei_btn.Location = New System.Drawing.Point(554, 27)
        Me.datei_btn.Name = "datei_btn"
        Me.datei_btn.Size = New System.Drawing.Size(32, 23)
        Me.datei_btn.TabIndex = 15
        Me.datei_btn.UseVisualStyleBackColor = True
        '
        'Button_ini
        '
        Me.Button_ini.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button_ini.Image = Global.Crypt_File.My.Resources.Resources.disk_blue
        Me.Button_ini.Location = New System.Drawing.Point(557, 171)
        Me.Button_ini.Name = "Button_ini"
        Me.Button_ini.Size = New System.Drawing.Size(32, 23)
        Me.Button_ini.TabIndex = 10
        Me.Button_ini.UseVisualStyleBackColor = True
        Me.Button_ini.Visible = False
        '
        'Button1
        '
        Me.Button1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button1.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button1.Image = Global.Crypt_File.My.Resources.Resources.lock
        Me.Button1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button1.Location = New System.Drawing.Point(18, 65)
        Me.Button1.Name = "Button1"
        Me.Button1.Padding = New System.Windows.Forms.Padding(45, 0, 25, 0)
        Me.Button1.Size = New System.Drawing.Size(238, 94)
        Me.Button1.TabIndex = 0
        Me.Button1.Text = "Crypt starten"
        Me.Button1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button1.UseVisualStyleBackColor = True
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(18, 205)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(569, 29)
        Me.ProgressBar1.TabIndex = 20
        Me.ProgressBar1.Visible = False
        '
        'crypt_utf16
        '
        Me.crypt_utf16.AutoSize = True
        Me.crypt_utf16.Cursor = System.Windows.Forms.Cursors.Hand
        Me.crypt_utf16.Font = New System.Drawing.Font("Verdana", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.crypt_utf16.ForeColor = System.Drawing.Color.Gray
        Me.crypt_utf16.Location = New System.Drawing.Point(277, 119)
        Me.crypt_utf16.Name = "crypt_utf16"
        Me.crypt_utf16.Size = New System.Drawing.Size(111, 16)
        Me.crypt_utf16.TabIndex = 21
        Me.crypt_utf16.Text = "Unicode (UTF16)"
        Me.crypt_utf16.UseVisualStyleBackColor = True
        '
        'Timer_status_ausblenden
        '
        '
        'start
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(600, 317)
        Me.Controls.Add(Me.crypt_utf16)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.crypt_iv_text)
        Me.Controls.Add(Me.crypt_IV)
        Me.Controls.Add(Me.crypt_key_text)
        Me.Controls.Add(Me.crypt_key)
        Me.Controls.Add(Me.datei_btn)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label_INI)
        Me.Controls.Add(Me.Button_ini)
        Me.Controls.Add(Me.Label_version)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.datei)
        Me.Controls.Add(Me.Status)
        Me.Controls.Add(Me.status_fehler)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "start"
        Me.Opacity = 0R
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "start"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents datei As System.Windows.Forms.TextBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Status As System.Windows.Forms.Label
    Friend WithEvents status_fehler As System.Windows.Forms.Label
    Friend WithEvents Timer_start As System.Windows.Forms.Timer
    Friend WithEvents Timer_ende As System.Windows.Forms.Timer
    Friend WithEvents Timer_update As System.Windows.Forms.Timer
    Friend WithEvents Label_version As System.Windows.Forms.Label
    Friend WithEvents Button_ini As System.Windows.Forms.Button
    Friend WithEvents Label_INI As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents datei_btn As System.Windows.Forms.Button
    Friend WithEvents crypt_key_text As System.Windows.Forms.Label
    Friend WithEvents crypt_key As System.Windows.Forms.TextBox
    Friend WithEvents crypt_iv_text As System.Windows.Forms.Label
    Friend WithEvents crypt_IV As System.Windows.Forms.TextBox
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents crypt_utf16 As System.Windows.Forms.CheckBox
    Friend WithEvents Timer_status_ausblenden As System.Windows.Forms.Timer

End Class
