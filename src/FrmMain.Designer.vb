<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmMain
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
        Me.GrpWhen = New System.Windows.Forms.GroupBox()
        Me.CbxWinamp = New System.Windows.Forms.CheckBox()
        Me.TimePicker = New System.Windows.Forms.DateTimePicker()
        Me.DatePicker = New System.Windows.Forms.DateTimePicker()
        Me.GrpWhat = New System.Windows.Forms.GroupBox()
        Me.LstActions = New System.Windows.Forms.ListBox()
        Me.BtnOK = New System.Windows.Forms.Button()
        Me.NotifyIcon1 = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ÜberPoweroffToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GrpWhen.SuspendLayout()
        Me.GrpWhat.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GrpWhen
        '
        Me.GrpWhen.Controls.Add(Me.CbxWinamp)
        Me.GrpWhen.Controls.Add(Me.TimePicker)
        Me.GrpWhen.Controls.Add(Me.DatePicker)
        Me.GrpWhen.Location = New System.Drawing.Point(8, 27)
        Me.GrpWhen.Name = "GrpWhen"
        Me.GrpWhen.Size = New System.Drawing.Size(305, 83)
        Me.GrpWhen.TabIndex = 0
        Me.GrpWhen.TabStop = False
        Me.GrpWhen.Text = "Wann?"
        '
        'CbxWinamp
        '
        Me.CbxWinamp.AutoSize = True
        Me.CbxWinamp.Location = New System.Drawing.Point(21, 56)
        Me.CbxWinamp.Name = "CbxWinamp"
        Me.CbxWinamp.Size = New System.Drawing.Size(65, 17)
        Me.CbxWinamp.TabIndex = 4
        Me.CbxWinamp.Text = "Winamp"
        Me.CbxWinamp.UseVisualStyleBackColor = True
        '
        'TimePicker
        '
        Me.TimePicker.Enabled = False
        Me.TimePicker.Format = System.Windows.Forms.DateTimePickerFormat.Time
        Me.TimePicker.Location = New System.Drawing.Point(223, 29)
        Me.TimePicker.Name = "TimePicker"
        Me.TimePicker.ShowUpDown = True
        Me.TimePicker.Size = New System.Drawing.Size(67, 20)
        Me.TimePicker.TabIndex = 3
        '
        'DatePicker
        '
        Me.DatePicker.Checked = False
        Me.DatePicker.Location = New System.Drawing.Point(17, 29)
        Me.DatePicker.Name = "DatePicker"
        Me.DatePicker.ShowCheckBox = True
        Me.DatePicker.Size = New System.Drawing.Size(200, 20)
        Me.DatePicker.TabIndex = 2
        '
        'GrpWhat
        '
        Me.GrpWhat.Controls.Add(Me.LstActions)
        Me.GrpWhat.Location = New System.Drawing.Point(8, 120)
        Me.GrpWhat.Name = "GrpWhat"
        Me.GrpWhat.Size = New System.Drawing.Size(305, 111)
        Me.GrpWhat.TabIndex = 1
        Me.GrpWhat.TabStop = False
        Me.GrpWhat.Text = "Was?"
        '
        'LstActions
        '
        Me.LstActions.FormattingEnabled = True
        Me.LstActions.Items.AddRange(New Object() {"Benutzer abmelden", "Computer neustarten", "Computer herunterfahren", "Computer sperren", "Ruhezustand/Standby"})
        Me.LstActions.Location = New System.Drawing.Point(17, 30)
        Me.LstActions.Name = "LstActions"
        Me.LstActions.Size = New System.Drawing.Size(273, 69)
        Me.LstActions.TabIndex = 0
        '
        'BtnOK
        '
        Me.BtnOK.Location = New System.Drawing.Point(122, 239)
        Me.BtnOK.Name = "BtnOK"
        Me.BtnOK.Size = New System.Drawing.Size(75, 23)
        Me.BtnOK.TabIndex = 2
        Me.BtnOK.Text = "OK"
        Me.BtnOK.UseVisualStyleBackColor = True
        '
        'NotifyIcon1
        '
        Me.NotifyIcon1.Text = "NotifyIcon1"
        Me.NotifyIcon1.Visible = True
        '
        'Timer1
        '
        Me.Timer1.Interval = 250
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ExitToolStripMenuItem, Me.ÜberPoweroffToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(319, 24)
        Me.MenuStrip1.TabIndex = 3
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(65, 20)
        Me.ExitToolStripMenuItem.Text = "Beenden"
        '
        'ÜberPoweroffToolStripMenuItem
        '
        Me.ÜberPoweroffToolStripMenuItem.Name = "ÜberPoweroffToolStripMenuItem"
        Me.ÜberPoweroffToolStripMenuItem.Size = New System.Drawing.Size(118, 20)
        Me.ÜberPoweroffToolStripMenuItem.Text = "Info über Poweroff"
        '
        'FrmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(319, 269)
        Me.Controls.Add(Me.BtnOK)
        Me.Controls.Add(Me.GrpWhat)
        Me.Controls.Add(Me.GrpWhen)
        Me.Controls.Add(Me.MenuStrip1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MaximizeBox = False
        Me.Name = "FrmMain"
        Me.Text = "Poweroff"
        Me.GrpWhen.ResumeLayout(False)
        Me.GrpWhen.PerformLayout()
        Me.GrpWhat.ResumeLayout(False)
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GrpWhen As System.Windows.Forms.GroupBox
    Friend WithEvents DatePicker As System.Windows.Forms.DateTimePicker
    Friend WithEvents GrpWhat As System.Windows.Forms.GroupBox
    Friend WithEvents TimePicker As System.Windows.Forms.DateTimePicker
    Friend WithEvents LstActions As System.Windows.Forms.ListBox
    Friend WithEvents BtnOK As System.Windows.Forms.Button
    Friend WithEvents NotifyIcon1 As System.Windows.Forms.NotifyIcon
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ÜberPoweroffToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CbxWinamp As System.Windows.Forms.CheckBox

End Class
