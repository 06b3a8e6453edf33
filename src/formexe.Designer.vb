<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class formexe
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(formexe))
        Me.srv = New System.Windows.Forms.Panel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.PW = New System.Windows.Forms.TextBox()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.user = New System.Windows.Forms.TextBox()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.database = New System.Windows.Forms.TextBox()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.driver = New System.Windows.Forms.ListBox()
        Me.Port = New System.Windows.Forms.TextBox()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.Host = New System.Windows.Forms.TextBox()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.MenuStrip2 = New System.Windows.Forms.MenuStrip()
        Me.QuitteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ChargementToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DémarrerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ArrêterToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.AutomatiqueToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CacherToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LangueToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FrançaisToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AnglaisToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EspagnolToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.AProposToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LogsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.VisualiseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EffaceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NotifyIcon2 = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.ContextMenu1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.MenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.TX = New System.Windows.Forms.Timer(Me.components)
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Last_TS = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Lastrec_noaa = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Tempo = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Statut = New System.Windows.Forms.PictureBox()
        Me.Frequence = New System.Windows.Forms.NumericUpDown()
        Me.ToolTip2 = New System.Windows.Forms.ToolTip(Me.components)
        Me.srv.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.MenuStrip2.SuspendLayout()
        Me.ContextMenu1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.Statut, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Frequence, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'srv
        '
        Me.srv.Controls.Add(Me.Panel1)
        Me.srv.Controls.Add(Me.PW)
        Me.srv.Controls.Add(Me.Label34)
        Me.srv.Controls.Add(Me.user)
        Me.srv.Controls.Add(Me.Label35)
        Me.srv.Controls.Add(Me.database)
        Me.srv.Controls.Add(Me.Label36)
        Me.srv.Controls.Add(Me.GroupBox6)
        Me.srv.Controls.Add(Me.Port)
        Me.srv.Controls.Add(Me.Label37)
        Me.srv.Controls.Add(Me.Host)
        Me.srv.Controls.Add(Me.Label38)
        resources.ApplyResources(Me.srv, "srv")
        Me.srv.Name = "srv"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Button1)
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Name = "Panel1"
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.Color.SandyBrown
        resources.ApplyResources(Me.Button1, "Button1")
        Me.Button1.Name = "Button1"
        Me.Button1.UseVisualStyleBackColor = False
        '
        'PW
        '
        Me.PW.AcceptsReturn = True
        Me.PW.BackColor = System.Drawing.SystemColors.Window
        Me.PW.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.PW.ForeColor = System.Drawing.SystemColors.WindowText
        resources.ApplyResources(Me.PW, "PW")
        Me.PW.Name = "PW"
        '
        'Label34
        '
        Me.Label34.BackColor = System.Drawing.Color.NavajoWhite
        Me.Label34.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label34.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.Label34, "Label34")
        Me.Label34.Name = "Label34"
        '
        'user
        '
        Me.user.AcceptsReturn = True
        Me.user.BackColor = System.Drawing.SystemColors.Window
        Me.user.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.user.ForeColor = System.Drawing.SystemColors.WindowText
        resources.ApplyResources(Me.user, "user")
        Me.user.Name = "user"
        '
        'Label35
        '
        Me.Label35.BackColor = System.Drawing.Color.NavajoWhite
        Me.Label35.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label35.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.Label35, "Label35")
        Me.Label35.Name = "Label35"
        '
        'database
        '
        Me.database.AcceptsReturn = True
        Me.database.BackColor = System.Drawing.SystemColors.Window
        Me.database.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.database.ForeColor = System.Drawing.SystemColors.WindowText
        resources.ApplyResources(Me.database, "database")
        Me.database.Name = "database"
        '
        'Label36
        '
        Me.Label36.BackColor = System.Drawing.Color.NavajoWhite
        Me.Label36.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label36.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.Label36, "Label36")
        Me.Label36.Name = "Label36"
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.driver)
        resources.ApplyResources(Me.GroupBox6, "GroupBox6")
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.TabStop = False
        '
        'driver
        '
        Me.driver.FormattingEnabled = True
        resources.ApplyResources(Me.driver, "driver")
        Me.driver.Name = "driver"
        '
        'Port
        '
        Me.Port.AcceptsReturn = True
        Me.Port.BackColor = System.Drawing.SystemColors.Window
        Me.Port.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Port.ForeColor = System.Drawing.SystemColors.WindowText
        resources.ApplyResources(Me.Port, "Port")
        Me.Port.Name = "Port"
        '
        'Label37
        '
        Me.Label37.BackColor = System.Drawing.Color.NavajoWhite
        Me.Label37.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label37.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.Label37, "Label37")
        Me.Label37.Name = "Label37"
        '
        'Host
        '
        Me.Host.AcceptsReturn = True
        Me.Host.BackColor = System.Drawing.SystemColors.Window
        Me.Host.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Host.ForeColor = System.Drawing.SystemColors.WindowText
        resources.ApplyResources(Me.Host, "Host")
        Me.Host.Name = "Host"
        '
        'Label38
        '
        Me.Label38.BackColor = System.Drawing.Color.NavajoWhite
        Me.Label38.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label38.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.Label38, "Label38")
        Me.Label38.Name = "Label38"
        '
        'MenuStrip2
        '
        Me.MenuStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.QuitteToolStripMenuItem, Me.ChargementToolStripMenuItem, Me.CacherToolStripMenuItem, Me.LangueToolStripMenuItem, Me.ToolStripMenuItem1})
        resources.ApplyResources(Me.MenuStrip2, "MenuStrip2")
        Me.MenuStrip2.Name = "MenuStrip2"
        '
        'QuitteToolStripMenuItem
        '
        Me.QuitteToolStripMenuItem.Name = "QuitteToolStripMenuItem"
        resources.ApplyResources(Me.QuitteToolStripMenuItem, "QuitteToolStripMenuItem")
        '
        'ChargementToolStripMenuItem
        '
        Me.ChargementToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DémarrerToolStripMenuItem, Me.ArrêterToolStripMenuItem, Me.ToolStripSeparator1, Me.AutomatiqueToolStripMenuItem})
        Me.ChargementToolStripMenuItem.Name = "ChargementToolStripMenuItem"
        resources.ApplyResources(Me.ChargementToolStripMenuItem, "ChargementToolStripMenuItem")
        '
        'DémarrerToolStripMenuItem
        '
        Me.DémarrerToolStripMenuItem.Name = "DémarrerToolStripMenuItem"
        resources.ApplyResources(Me.DémarrerToolStripMenuItem, "DémarrerToolStripMenuItem")
        '
        'ArrêterToolStripMenuItem
        '
        Me.ArrêterToolStripMenuItem.Name = "ArrêterToolStripMenuItem"
        resources.ApplyResources(Me.ArrêterToolStripMenuItem, "ArrêterToolStripMenuItem")
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        resources.ApplyResources(Me.ToolStripSeparator1, "ToolStripSeparator1")
        '
        'AutomatiqueToolStripMenuItem
        '
        Me.AutomatiqueToolStripMenuItem.CheckOnClick = True
        Me.AutomatiqueToolStripMenuItem.Name = "AutomatiqueToolStripMenuItem"
        resources.ApplyResources(Me.AutomatiqueToolStripMenuItem, "AutomatiqueToolStripMenuItem")
        '
        'CacherToolStripMenuItem
        '
        Me.CacherToolStripMenuItem.Name = "CacherToolStripMenuItem"
        resources.ApplyResources(Me.CacherToolStripMenuItem, "CacherToolStripMenuItem")
        '
        'LangueToolStripMenuItem
        '
        Me.LangueToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FrançaisToolStripMenuItem, Me.AnglaisToolStripMenuItem, Me.EspagnolToolStripMenuItem})
        Me.LangueToolStripMenuItem.Name = "LangueToolStripMenuItem"
        resources.ApplyResources(Me.LangueToolStripMenuItem, "LangueToolStripMenuItem")
        '
        'FrançaisToolStripMenuItem
        '
        Me.FrançaisToolStripMenuItem.Name = "FrançaisToolStripMenuItem"
        resources.ApplyResources(Me.FrançaisToolStripMenuItem, "FrançaisToolStripMenuItem")
        '
        'AnglaisToolStripMenuItem
        '
        Me.AnglaisToolStripMenuItem.Name = "AnglaisToolStripMenuItem"
        resources.ApplyResources(Me.AnglaisToolStripMenuItem, "AnglaisToolStripMenuItem")
        '
        'EspagnolToolStripMenuItem
        '
        Me.EspagnolToolStripMenuItem.Name = "EspagnolToolStripMenuItem"
        resources.ApplyResources(Me.EspagnolToolStripMenuItem, "EspagnolToolStripMenuItem")
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AProposToolStripMenuItem, Me.LogsToolStripMenuItem})
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        resources.ApplyResources(Me.ToolStripMenuItem1, "ToolStripMenuItem1")
        '
        'AProposToolStripMenuItem
        '
        Me.AProposToolStripMenuItem.Name = "AProposToolStripMenuItem"
        resources.ApplyResources(Me.AProposToolStripMenuItem, "AProposToolStripMenuItem")
        '
        'LogsToolStripMenuItem
        '
        Me.LogsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.VisualiseToolStripMenuItem, Me.EffaceToolStripMenuItem})
        Me.LogsToolStripMenuItem.Name = "LogsToolStripMenuItem"
        resources.ApplyResources(Me.LogsToolStripMenuItem, "LogsToolStripMenuItem")
        '
        'VisualiseToolStripMenuItem
        '
        Me.VisualiseToolStripMenuItem.Name = "VisualiseToolStripMenuItem"
        resources.ApplyResources(Me.VisualiseToolStripMenuItem, "VisualiseToolStripMenuItem")
        '
        'EffaceToolStripMenuItem
        '
        Me.EffaceToolStripMenuItem.Name = "EffaceToolStripMenuItem"
        resources.ApplyResources(Me.EffaceToolStripMenuItem, "EffaceToolStripMenuItem")
        '
        'NotifyIcon2
        '
        Me.NotifyIcon2.ContextMenuStrip = Me.ContextMenu1
        '
        'ContextMenu1
        '
        Me.ContextMenu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuItem1, Me.MenuItem2})
        Me.ContextMenu1.Name = "ContextMenuStrip1"
        resources.ApplyResources(Me.ContextMenu1, "ContextMenu1")
        '
        'MenuItem1
        '
        Me.MenuItem1.Name = "MenuItem1"
        resources.ApplyResources(Me.MenuItem1, "MenuItem1")
        '
        'MenuItem2
        '
        Me.MenuItem2.Name = "MenuItem2"
        resources.ApplyResources(Me.MenuItem2, "MenuItem2")
        '
        'TX
        '
        Me.TX.Enabled = True
        Me.TX.Interval = 1000
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 300000
        '
        'ToolTip1
        '
        Me.ToolTip1.AutomaticDelay = 200
        Me.ToolTip1.AutoPopDelay = 5000
        Me.ToolTip1.BackColor = System.Drawing.Color.Red
        Me.ToolTip1.ForeColor = System.Drawing.SystemColors.Info
        Me.ToolTip1.InitialDelay = 200
        Me.ToolTip1.IsBalloon = True
        Me.ToolTip1.ReshowDelay = 40
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Last_TS)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.Label17)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label20)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Lastrec_noaa)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.Tempo)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Statut)
        Me.GroupBox1.Controls.Add(Me.Frequence)
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'Last_TS
        '
        resources.ApplyResources(Me.Last_TS, "Last_TS")
        Me.Last_TS.Name = "Last_TS"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'Label17
        '
        resources.ApplyResources(Me.Label17, "Label17")
        Me.Label17.Name = "Label17"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'Label20
        '
        resources.ApplyResources(Me.Label20, "Label20")
        Me.Label20.Name = "Label20"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.NavajoWhite
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'Lastrec_noaa
        '
        resources.ApplyResources(Me.Lastrec_noaa, "Lastrec_noaa")
        Me.Lastrec_noaa.Name = "Lastrec_noaa"
        '
        'Label8
        '
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.Name = "Label8"
        '
        'Tempo
        '
        resources.ApplyResources(Me.Tempo, "Tempo")
        Me.Tempo.Name = "Tempo"
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.NavajoWhite
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'Statut
        '
        resources.ApplyResources(Me.Statut, "Statut")
        Me.Statut.Name = "Statut"
        Me.Statut.TabStop = False
        '
        'Frequence
        '
        Me.Frequence.Increment = New Decimal(New Integer() {5, 0, 0, 0})
        resources.ApplyResources(Me.Frequence, "Frequence")
        Me.Frequence.Maximum = New Decimal(New Integer() {240, 0, 0, 0})
        Me.Frequence.Minimum = New Decimal(New Integer() {5, 0, 0, 0})
        Me.Frequence.Name = "Frequence"
        Me.Frequence.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'formexe
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.NavajoWhite
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.MenuStrip2)
        Me.Controls.Add(Me.srv)
        Me.Name = "formexe"
        Me.srv.ResumeLayout(False)
        Me.srv.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.GroupBox6.ResumeLayout(False)
        Me.MenuStrip2.ResumeLayout(False)
        Me.MenuStrip2.PerformLayout()
        Me.ContextMenu1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.Statut, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Frequence, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents srv As Panel
    Friend WithEvents Panel1 As Panel
    Friend WithEvents Button1 As Button
    Public WithEvents PW As TextBox
    Public WithEvents Label34 As Label
    Public WithEvents user As TextBox
    Public WithEvents Label35 As Label
    Public WithEvents database As TextBox
    Public WithEvents Label36 As Label
    Friend WithEvents GroupBox6 As GroupBox
    Friend WithEvents driver As ListBox
    Public WithEvents Port As TextBox
    Public WithEvents Label37 As Label
    Public WithEvents Host As TextBox
    Public WithEvents Label38 As Label
    Friend WithEvents MenuStrip2 As MenuStrip
    Friend WithEvents QuitteToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ChargementToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents DémarrerToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ArrêterToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents AutomatiqueToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents CacherToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents AProposToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents LogsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents VisualiseToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents EffaceToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents NotifyIcon2 As NotifyIcon
    Friend WithEvents ContextMenu1 As ContextMenuStrip
    Friend WithEvents MenuItem1 As ToolStripMenuItem
    Friend WithEvents MenuItem2 As ToolStripMenuItem
    Friend WithEvents TX As Timer
    Friend WithEvents Timer1 As Timer
    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents ToolTip2 As ToolTip
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents Label1 As Label
    Friend WithEvents Label17 As Label
    Friend WithEvents Label20 As Label
    Public WithEvents Label2 As Label
    Friend WithEvents Lastrec_noaa As TextBox
    Friend WithEvents Label8 As Label
    Friend WithEvents Tempo As TextBox
    Public WithEvents Label4 As Label
    Friend WithEvents Statut As PictureBox
    Friend WithEvents Frequence As NumericUpDown
    Friend WithEvents Last_TS As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents LangueToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents FrançaisToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents AnglaisToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents EspagnolToolStripMenuItem As ToolStripMenuItem
End Class
