<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Main
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Main))
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CreateNewCorrectionFactorTableToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ViewTableToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteAllAvailableCorrectionFactorTablesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextHelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StatusBar1 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripProgressBar1 = New System.Windows.Forms.ToolStripProgressBar()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.AR_Logo = New System.Windows.Forms.PictureBox()
        Me.Frame3 = New System.Windows.Forms.GroupBox()
        Me.RevDisplay = New System.Windows.Forms.TextBox()
        Me.ConnStat = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Connect = New System.Windows.Forms.Button()
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.RemoveAllPC = New System.Windows.Forms.Button()
        Me.RemovePC = New System.Windows.Forms.Button()
        Me.add = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.CalfacPC = New System.Windows.Forms.ListBox()
        Me.Frame2 = New System.Windows.Forms.GroupBox()
        Me.RemoveAll = New System.Windows.Forms.Button()
        Me.removeFM = New System.Windows.Forms.Button()
        Me.refreshFM = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.CalFacFM = New System.Windows.Forms.ListBox()
        Me.PC_FMcopy = New System.Windows.Forms.Button()
        Me.FM_PCcopy = New System.Windows.Forms.Button()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer3 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer4 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer5 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer6 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer7 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer8 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer9 = New System.Windows.Forms.Timer(Me.components)
        Me.TimeDelay = New System.Windows.Forms.Timer(Me.components)
        Me.filelist = New Microsoft.VisualBasic.Compatibility.VB6.FileListBox()
        Me.tablelist = New System.Windows.Forms.ListBox()
        Me.Datatosave = New System.Windows.Forms.ListBox()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.MenuStrip1.SuspendLayout()
        Me.StatusBar1.SuspendLayout()
        CType(Me.AR_Logo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Frame3.SuspendLayout()
        Me.Frame1.SuspendLayout()
        Me.Frame2.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.HelpToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.MenuStrip1.Size = New System.Drawing.Size(678, 24)
        Me.MenuStrip1.TabIndex = 0
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CreateNewCorrectionFactorTableToolStripMenuItem, Me.ViewTableToolStripMenuItem, Me.DeleteAllAvailableCorrectionFactorTablesToolStripMenuItem, Me.ExitToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(37, 20)
        Me.FileToolStripMenuItem.Text = "File"
        '
        'CreateNewCorrectionFactorTableToolStripMenuItem
        '
        Me.CreateNewCorrectionFactorTableToolStripMenuItem.Name = "CreateNewCorrectionFactorTableToolStripMenuItem"
        Me.CreateNewCorrectionFactorTableToolStripMenuItem.Size = New System.Drawing.Size(307, 22)
        Me.CreateNewCorrectionFactorTableToolStripMenuItem.Text = "Create New Correction Factor Table"
        '
        'ViewTableToolStripMenuItem
        '
        Me.ViewTableToolStripMenuItem.Name = "ViewTableToolStripMenuItem"
        Me.ViewTableToolStripMenuItem.Size = New System.Drawing.Size(307, 22)
        Me.ViewTableToolStripMenuItem.Text = "View Table"
        '
        'DeleteAllAvailableCorrectionFactorTablesToolStripMenuItem
        '
        Me.DeleteAllAvailableCorrectionFactorTablesToolStripMenuItem.Name = "DeleteAllAvailableCorrectionFactorTablesToolStripMenuItem"
        Me.DeleteAllAvailableCorrectionFactorTablesToolStripMenuItem.Size = New System.Drawing.Size(307, 22)
        Me.DeleteAllAvailableCorrectionFactorTablesToolStripMenuItem.Text = "Delete All Available Correction Factor Tables"
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(307, 22)
        Me.ExitToolStripMenuItem.Text = "Exit"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ContextHelpToolStripMenuItem, Me.AboutToolStripMenuItem})
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(44, 20)
        Me.HelpToolStripMenuItem.Text = "Help"
        '
        'ContextHelpToolStripMenuItem
        '
        Me.ContextHelpToolStripMenuItem.Name = "ContextHelpToolStripMenuItem"
        Me.ContextHelpToolStripMenuItem.Size = New System.Drawing.Size(143, 22)
        Me.ContextHelpToolStripMenuItem.Text = "Context Help"
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.Size = New System.Drawing.Size(143, 22)
        Me.AboutToolStripMenuItem.Text = "About"
        '
        'StatusBar1
        '
        Me.StatusBar1.BackColor = System.Drawing.Color.FromArgb(CType(CType(236, Byte), Integer), CType(CType(233, Byte), Integer), CType(CType(216, Byte), Integer))
        Me.StatusBar1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripProgressBar1, Me.ToolStripStatusLabel1})
        Me.StatusBar1.Location = New System.Drawing.Point(0, 478)
        Me.StatusBar1.Name = "StatusBar1"
        Me.StatusBar1.Size = New System.Drawing.Size(678, 22)
        Me.StatusBar1.TabIndex = 1
        Me.StatusBar1.Text = "StatusStrip1"
        '
        'ToolStripProgressBar1
        '
        Me.ToolStripProgressBar1.Maximum = 12
        Me.ToolStripProgressBar1.Name = "ToolStripProgressBar1"
        Me.ToolStripProgressBar1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ToolStripProgressBar1.Size = New System.Drawing.Size(100, 16)
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(236, Byte), Integer), CType(CType(233, Byte), Integer), CType(CType(216, Byte), Integer))
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(36, 17)
        Me.ToolStripStatusLabel1.Text = "Blank"
        '
        'AR_Logo
        '
        Me.AR_Logo.Image = CType(resources.GetObject("AR_Logo.Image"), System.Drawing.Image)
        Me.AR_Logo.Location = New System.Drawing.Point(0, 27)
        Me.AR_Logo.Name = "AR_Logo"
        Me.AR_Logo.Size = New System.Drawing.Size(678, 81)
        Me.AR_Logo.TabIndex = 2
        Me.AR_Logo.TabStop = False
        '
        'Frame3
        '
        Me.Frame3.Controls.Add(Me.RevDisplay)
        Me.Frame3.Controls.Add(Me.ConnStat)
        Me.Frame3.Controls.Add(Me.Label5)
        Me.Frame3.Controls.Add(Me.Connect)
        Me.Frame3.Location = New System.Drawing.Point(227, 115)
        Me.Frame3.Name = "Frame3"
        Me.Frame3.Size = New System.Drawing.Size(225, 94)
        Me.Frame3.TabIndex = 3
        Me.Frame3.TabStop = False
        Me.Frame3.Text = "Connection Status"
        '
        'RevDisplay
        '
        Me.RevDisplay.Enabled = False
        Me.RevDisplay.Location = New System.Drawing.Point(108, 60)
        Me.RevDisplay.Name = "RevDisplay"
        Me.RevDisplay.Size = New System.Drawing.Size(91, 20)
        Me.RevDisplay.TabIndex = 5
        Me.RevDisplay.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'ConnStat
        '
        Me.ConnStat.AutoSize = True
        Me.ConnStat.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConnStat.Location = New System.Drawing.Point(84, 26)
        Me.ConnStat.Name = "ConnStat"
        Me.ConnStat.Size = New System.Drawing.Size(136, 16)
        Me.ConnStat.TabIndex = 4
        Me.ConnStat.Text = "Connection Status:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(6, 63)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(96, 13)
        Me.Label5.TabIndex = 1
        Me.Label5.Text = "Software Revision:"
        '
        'Connect
        '
        Me.Connect.Location = New System.Drawing.Point(6, 20)
        Me.Connect.Name = "Connect"
        Me.Connect.Size = New System.Drawing.Size(72, 29)
        Me.Connect.TabIndex = 0
        Me.Connect.Text = "Connect"
        Me.Connect.UseVisualStyleBackColor = True
        '
        'Frame1
        '
        Me.Frame1.Controls.Add(Me.RemoveAllPC)
        Me.Frame1.Controls.Add(Me.RemovePC)
        Me.Frame1.Controls.Add(Me.add)
        Me.Frame1.Controls.Add(Me.Label1)
        Me.Frame1.Controls.Add(Me.CalfacPC)
        Me.Frame1.Location = New System.Drawing.Point(12, 215)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Size = New System.Drawing.Size(279, 250)
        Me.Frame1.TabIndex = 7
        Me.Frame1.TabStop = False
        Me.Frame1.Text = "Available Correction Factor Tables"
        '
        'RemoveAllPC
        '
        Me.RemoveAllPC.Location = New System.Drawing.Point(198, 206)
        Me.RemoveAllPC.Name = "RemoveAllPC"
        Me.RemoveAllPC.Size = New System.Drawing.Size(72, 38)
        Me.RemoveAllPC.TabIndex = 11
        Me.RemoveAllPC.Text = "Remove All"
        Me.RemoveAllPC.UseVisualStyleBackColor = True
        '
        'RemovePC
        '
        Me.RemovePC.Location = New System.Drawing.Point(103, 206)
        Me.RemovePC.Name = "RemovePC"
        Me.RemovePC.Size = New System.Drawing.Size(72, 38)
        Me.RemovePC.TabIndex = 10
        Me.RemovePC.Text = "Remove"
        Me.RemovePC.UseVisualStyleBackColor = True
        '
        'add
        '
        Me.add.Location = New System.Drawing.Point(6, 206)
        Me.add.Name = "add"
        Me.add.Size = New System.Drawing.Size(72, 38)
        Me.add.TabIndex = 9
        Me.add.Text = "Add"
        Me.add.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 25)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(244, 13)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "Serial # - Calibration Date - (File Modification Date)"
        '
        'CalfacPC
        '
        Me.CalfacPC.FormattingEnabled = True
        Me.CalfacPC.Location = New System.Drawing.Point(7, 41)
        Me.CalfacPC.Name = "CalfacPC"
        Me.CalfacPC.Size = New System.Drawing.Size(264, 160)
        Me.CalfacPC.TabIndex = 5
        '
        'Frame2
        '
        Me.Frame2.Controls.Add(Me.RemoveAll)
        Me.Frame2.Controls.Add(Me.removeFM)
        Me.Frame2.Controls.Add(Me.refreshFM)
        Me.Frame2.Controls.Add(Me.Label4)
        Me.Frame2.Controls.Add(Me.CalFacFM)
        Me.Frame2.Location = New System.Drawing.Point(387, 215)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Size = New System.Drawing.Size(279, 250)
        Me.Frame2.TabIndex = 8
        Me.Frame2.TabStop = False
        Me.Frame2.Text = "Correction Factor Tables on Device"
        '
        'RemoveAll
        '
        Me.RemoveAll.Location = New System.Drawing.Point(198, 206)
        Me.RemoveAll.Name = "RemoveAll"
        Me.RemoveAll.Size = New System.Drawing.Size(72, 38)
        Me.RemoveAll.TabIndex = 11
        Me.RemoveAll.Text = "Remove All"
        Me.RemoveAll.UseVisualStyleBackColor = True
        '
        'removeFM
        '
        Me.removeFM.Location = New System.Drawing.Point(103, 206)
        Me.removeFM.Name = "removeFM"
        Me.removeFM.Size = New System.Drawing.Size(72, 38)
        Me.removeFM.TabIndex = 10
        Me.removeFM.Text = "Remove"
        Me.removeFM.UseVisualStyleBackColor = True
        '
        'refreshFM
        '
        Me.refreshFM.Location = New System.Drawing.Point(6, 206)
        Me.refreshFM.Name = "refreshFM"
        Me.refreshFM.Size = New System.Drawing.Size(72, 38)
        Me.refreshFM.TabIndex = 9
        Me.refreshFM.Text = "Refresh"
        Me.refreshFM.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 25)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(127, 13)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "Serial #   Calibration Data"
        '
        'CalFacFM
        '
        Me.CalFacFM.FormattingEnabled = True
        Me.CalFacFM.Location = New System.Drawing.Point(7, 41)
        Me.CalFacFM.Name = "CalFacFM"
        Me.CalFacFM.Size = New System.Drawing.Size(264, 160)
        Me.CalFacFM.TabIndex = 5
        '
        'PC_FMcopy
        '
        Me.PC_FMcopy.Location = New System.Drawing.Point(303, 274)
        Me.PC_FMcopy.Name = "PC_FMcopy"
        Me.PC_FMcopy.Size = New System.Drawing.Size(72, 38)
        Me.PC_FMcopy.TabIndex = 10
        Me.PC_FMcopy.Text = "Copy >>"
        Me.PC_FMcopy.UseVisualStyleBackColor = True
        '
        'FM_PCcopy
        '
        Me.FM_PCcopy.Location = New System.Drawing.Point(303, 378)
        Me.FM_PCcopy.Name = "FM_PCcopy"
        Me.FM_PCcopy.Size = New System.Drawing.Size(72, 38)
        Me.FM_PCcopy.TabIndex = 11
        Me.FM_PCcopy.Text = "<< Copy"
        Me.FM_PCcopy.UseVisualStyleBackColor = True
        '
        'Timer1
        '
        Me.Timer1.Interval = 200
        '
        'Timer2
        '
        Me.Timer2.Interval = 200
        '
        'Timer3
        '
        Me.Timer3.Interval = 200
        '
        'Timer4
        '
        Me.Timer4.Interval = 200
        '
        'Timer5
        '
        Me.Timer5.Interval = 500
        '
        'Timer6
        '
        Me.Timer6.Interval = 200
        '
        'Timer7
        '
        Me.Timer7.Interval = 200
        '
        'Timer8
        '
        Me.Timer8.Interval = 200
        '
        'Timer9
        '
        Me.Timer9.Interval = 2000
        '
        'filelist
        '
        Me.filelist.FormattingEnabled = True
        Me.filelist.Location = New System.Drawing.Point(12, 507)
        Me.filelist.Name = "filelist"
        Me.filelist.Pattern = "*.txt"
        Me.filelist.Size = New System.Drawing.Size(175, 43)
        Me.filelist.TabIndex = 13
        Me.filelist.TabStop = False
        '
        'tablelist
        '
        Me.tablelist.FormattingEnabled = True
        Me.tablelist.Location = New System.Drawing.Point(199, 507)
        Me.tablelist.Name = "tablelist"
        Me.tablelist.Size = New System.Drawing.Size(176, 43)
        Me.tablelist.TabIndex = 14
        Me.tablelist.TabStop = False
        '
        'Datatosave
        '
        Me.Datatosave.FormattingEnabled = True
        Me.Datatosave.Location = New System.Drawing.Point(396, 507)
        Me.Datatosave.Name = "Datatosave"
        Me.Datatosave.Size = New System.Drawing.Size(270, 43)
        Me.Datatosave.TabIndex = 15
        Me.Datatosave.TabStop = False
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'Main
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(236, Byte), Integer), CType(CType(233, Byte), Integer), CType(CType(216, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(678, 500)
        Me.Controls.Add(Me.Datatosave)
        Me.Controls.Add(Me.tablelist)
        Me.Controls.Add(Me.filelist)
        Me.Controls.Add(Me.FM_PCcopy)
        Me.Controls.Add(Me.PC_FMcopy)
        Me.Controls.Add(Me.Frame2)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.Frame3)
        Me.Controls.Add(Me.AR_Logo)
        Me.Controls.Add(Me.StatusBar1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MaximizeBox = False
        Me.Name = "Main"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Table Loader"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.StatusBar1.ResumeLayout(False)
        Me.StatusBar1.PerformLayout()
        CType(Me.AR_Logo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Frame3.ResumeLayout(False)
        Me.Frame3.PerformLayout()
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        Me.Frame2.ResumeLayout(False)
        Me.Frame2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CreateNewCorrectionFactorTableToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ViewTableToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteAllAvailableCorrectionFactorTablesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextHelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AboutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StatusBar1 As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripProgressBar1 As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents AR_Logo As System.Windows.Forms.PictureBox
    Friend WithEvents Frame3 As System.Windows.Forms.GroupBox
    Friend WithEvents RevDisplay As System.Windows.Forms.TextBox
    Friend WithEvents ConnStat As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Connect As System.Windows.Forms.Button
    Friend WithEvents Frame1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents CalfacPC As System.Windows.Forms.ListBox
    Friend WithEvents RemoveAllPC As System.Windows.Forms.Button
    Friend WithEvents RemovePC As System.Windows.Forms.Button
    Friend WithEvents add As System.Windows.Forms.Button
    Friend WithEvents Frame2 As System.Windows.Forms.GroupBox
    Friend WithEvents RemoveAll As System.Windows.Forms.Button
    Friend WithEvents removeFM As System.Windows.Forms.Button
    Friend WithEvents refreshFM As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents CalFacFM As System.Windows.Forms.ListBox
    Friend WithEvents PC_FMcopy As System.Windows.Forms.Button
    Friend WithEvents FM_PCcopy As System.Windows.Forms.Button
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Timer2 As System.Windows.Forms.Timer
    Friend WithEvents Timer3 As System.Windows.Forms.Timer
    Friend WithEvents Timer4 As System.Windows.Forms.Timer
    Friend WithEvents Timer5 As System.Windows.Forms.Timer
    Friend WithEvents Timer6 As System.Windows.Forms.Timer
    Friend WithEvents Timer7 As System.Windows.Forms.Timer
    Friend WithEvents Timer8 As System.Windows.Forms.Timer
    Friend WithEvents Timer9 As System.Windows.Forms.Timer
    Friend WithEvents TimeDelay As System.Windows.Forms.Timer
    Friend WithEvents filelist As Microsoft.VisualBasic.Compatibility.VB6.FileListBox
    Friend WithEvents tablelist As System.Windows.Forms.ListBox
    Friend WithEvents Datatosave As System.Windows.Forms.ListBox
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog

End Class
