<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Edit_New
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Edit_New))
        Me.SaveButton = New System.Windows.Forms.Button()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveAsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CancelCloseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImportExistingCalibrationTableToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ClearAllDataFieldsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AddToPC = New System.Windows.Forms.Button()
        Me.Closeform = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.model = New System.Windows.Forms.TextBox()
        Me.serial = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.Composite = New System.Windows.Forms.RadioButton()
        Me.StandardView = New System.Windows.Forms.RadioButton()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.Table1 = New System.Windows.Forms.DataGridView()
        Me.tablefreq = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.tablex = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.tabley = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.tablez = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.caldate0 = New System.Windows.Forms.TextBox()
        Me.caldate1 = New System.Windows.Forms.TextBox()
        Me.caldate2 = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.MenuStrip1.SuspendLayout()
        Me.Frame1.SuspendLayout()
        CType(Me.Table1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SaveButton
        '
        Me.SaveButton.Location = New System.Drawing.Point(354, 558)
        Me.SaveButton.Name = "SaveButton"
        Me.SaveButton.Size = New System.Drawing.Size(102, 32)
        Me.SaveButton.TabIndex = 0
        Me.SaveButton.Text = "Save As"
        Me.SaveButton.UseVisualStyleBackColor = True
        '
        'Timer1
        '
        Me.Timer1.Interval = 500
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.EditToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.MenuStrip1.Size = New System.Drawing.Size(468, 24)
        Me.MenuStrip1.TabIndex = 4
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SaveAsToolStripMenuItem, Me.CancelCloseToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(37, 20)
        Me.FileToolStripMenuItem.Text = "File"
        '
        'SaveAsToolStripMenuItem
        '
        Me.SaveAsToolStripMenuItem.Name = "SaveAsToolStripMenuItem"
        Me.SaveAsToolStripMenuItem.Size = New System.Drawing.Size(150, 22)
        Me.SaveAsToolStripMenuItem.Text = "Save As"
        '
        'CancelCloseToolStripMenuItem
        '
        Me.CancelCloseToolStripMenuItem.Name = "CancelCloseToolStripMenuItem"
        Me.CancelCloseToolStripMenuItem.Size = New System.Drawing.Size(150, 22)
        Me.CancelCloseToolStripMenuItem.Text = "Cancel / Close"
        '
        'EditToolStripMenuItem
        '
        Me.EditToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ImportExistingCalibrationTableToolStripMenuItem, Me.ClearAllDataFieldsToolStripMenuItem})
        Me.EditToolStripMenuItem.Name = "EditToolStripMenuItem"
        Me.EditToolStripMenuItem.Size = New System.Drawing.Size(39, 20)
        Me.EditToolStripMenuItem.Text = "Edit"
        '
        'ImportExistingCalibrationTableToolStripMenuItem
        '
        Me.ImportExistingCalibrationTableToolStripMenuItem.Name = "ImportExistingCalibrationTableToolStripMenuItem"
        Me.ImportExistingCalibrationTableToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.ImportExistingCalibrationTableToolStripMenuItem.Text = "Import Existing Table"
        '
        'ClearAllDataFieldsToolStripMenuItem
        '
        Me.ClearAllDataFieldsToolStripMenuItem.Name = "ClearAllDataFieldsToolStripMenuItem"
        Me.ClearAllDataFieldsToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.ClearAllDataFieldsToolStripMenuItem.Text = "Clear All Data Fields"
        '
        'AddToPC
        '
        Me.AddToPC.Location = New System.Drawing.Point(354, 558)
        Me.AddToPC.Name = "AddToPC"
        Me.AddToPC.Size = New System.Drawing.Size(102, 32)
        Me.AddToPC.TabIndex = 5
        Me.AddToPC.Text = "Add"
        Me.AddToPC.UseVisualStyleBackColor = True
        '
        'Closeform
        '
        Me.Closeform.Location = New System.Drawing.Point(354, 558)
        Me.Closeform.Name = "Closeform"
        Me.Closeform.Size = New System.Drawing.Size(102, 32)
        Me.Closeform.TabIndex = 6
        Me.Closeform.Text = "Close"
        Me.Closeform.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(333, 90)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(123, 20)
        Me.Label5.TabIndex = 7
        Me.Label5.Text = "Model Number"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'model
        '
        Me.model.Location = New System.Drawing.Point(335, 113)
        Me.model.MaxLength = 8
        Me.model.Name = "model"
        Me.model.Size = New System.Drawing.Size(120, 20)
        Me.model.TabIndex = 8
        '
        'serial
        '
        Me.serial.Location = New System.Drawing.Point(336, 167)
        Me.serial.MaxLength = 8
        Me.serial.Name = "serial"
        Me.serial.Size = New System.Drawing.Size(119, 20)
        Me.serial.TabIndex = 9
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(333, 144)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(123, 20)
        Me.Label6.TabIndex = 10
        Me.Label6.Text = "Serial Number"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(333, 198)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(123, 20)
        Me.Label7.TabIndex = 12
        Me.Label7.Text = "Calibration Date"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Frame1
        '
        Me.Frame1.Controls.Add(Me.Composite)
        Me.Frame1.Controls.Add(Me.StandardView)
        Me.Frame1.Location = New System.Drawing.Point(336, 286)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Size = New System.Drawing.Size(119, 85)
        Me.Frame1.TabIndex = 13
        Me.Frame1.TabStop = False
        Me.Frame1.Text = "Table Type"
        '
        'Composite
        '
        Me.Composite.AutoSize = True
        Me.Composite.Location = New System.Drawing.Point(18, 51)
        Me.Composite.Name = "Composite"
        Me.Composite.Size = New System.Drawing.Size(74, 17)
        Me.Composite.TabIndex = 1
        Me.Composite.Text = "Composite"
        Me.Composite.UseVisualStyleBackColor = True
        '
        'StandardView
        '
        Me.StandardView.AutoSize = True
        Me.StandardView.Checked = True
        Me.StandardView.Location = New System.Drawing.Point(18, 28)
        Me.StandardView.Name = "StandardView"
        Me.StandardView.Size = New System.Drawing.Size(52, 17)
        Me.StandardView.TabIndex = 0
        Me.StandardView.TabStop = True
        Me.StandardView.Text = "X Y Z"
        Me.StandardView.UseVisualStyleBackColor = True
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'Table1
        '
        Me.Table1.AllowUserToAddRows = False
        Me.Table1.AllowUserToDeleteRows = False
        Me.Table1.AllowUserToResizeColumns = False
        Me.Table1.AllowUserToResizeRows = False
        Me.Table1.ColumnHeadersHeight = 20
        Me.Table1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.Table1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.tablefreq, Me.tablex, Me.tabley, Me.tablez})
        Me.Table1.Location = New System.Drawing.Point(12, 27)
        Me.Table1.MultiSelect = False
        Me.Table1.Name = "Table1"
        Me.Table1.RowHeadersWidth = 25
        Me.Table1.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.Table1.RowTemplate.DefaultCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.Table1.RowTemplate.DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Table1.RowTemplate.Height = 18
        Me.Table1.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Table1.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.Table1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.Table1.ShowEditingIcon = False
        Me.Table1.Size = New System.Drawing.Size(302, 563)
        Me.Table1.TabIndex = 1
        '
        'tablefreq
        '
        Me.tablefreq.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.tablefreq.HeaderText = "Freq (MHz)"
        Me.tablefreq.Name = "tablefreq"
        Me.tablefreq.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.tablefreq.Width = 80
        '
        'tablex
        '
        Me.tablex.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.tablex.HeaderText = "X"
        Me.tablex.Name = "tablex"
        Me.tablex.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.tablex.Width = 65
        '
        'tabley
        '
        Me.tabley.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.tabley.HeaderText = "Y"
        Me.tabley.Name = "tabley"
        Me.tabley.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.tabley.Width = 65
        '
        'tablez
        '
        Me.tablez.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.tablez.HeaderText = "Z"
        Me.tablez.Name = "tablez"
        Me.tablez.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.tablez.Width = 65
        '
        'caldate0
        '
        Me.caldate0.Location = New System.Drawing.Point(358, 221)
        Me.caldate0.MaxLength = 2
        Me.caldate0.Name = "caldate0"
        Me.caldate0.Size = New System.Drawing.Size(20, 20)
        Me.caldate0.TabIndex = 14
        '
        'caldate1
        '
        Me.caldate1.Location = New System.Drawing.Point(384, 221)
        Me.caldate1.MaxLength = 2
        Me.caldate1.Name = "caldate1"
        Me.caldate1.Size = New System.Drawing.Size(20, 20)
        Me.caldate1.TabIndex = 15
        '
        'caldate2
        '
        Me.caldate2.Location = New System.Drawing.Point(410, 221)
        Me.caldate2.MaxLength = 2
        Me.caldate2.Name = "caldate2"
        Me.caldate2.Size = New System.Drawing.Size(20, 20)
        Me.caldate2.TabIndex = 16
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(332, 244)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(123, 20)
        Me.Label8.TabIndex = 17
        Me.Label8.Text = "MM / DD / YY"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Edit_New
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(236, Byte), Integer), CType(CType(233, Byte), Integer), CType(CType(216, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(468, 604)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.caldate2)
        Me.Controls.Add(Me.caldate1)
        Me.Controls.Add(Me.caldate0)
        Me.Controls.Add(Me.Table1)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.serial)
        Me.Controls.Add(Me.model)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.SaveButton)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.AddToPC)
        Me.Controls.Add(Me.Closeform)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MaximizeBox = False
        Me.Name = "Edit_New"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Edit/New"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        CType(Me.Table1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents SaveButton As System.Windows.Forms.Button
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveAsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CancelCloseToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EditToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImportExistingCalibrationTableToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ClearAllDataFieldsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AddToPC As System.Windows.Forms.Button
    Friend WithEvents Closeform As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents model As System.Windows.Forms.TextBox
    Friend WithEvents serial As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Frame1 As System.Windows.Forms.GroupBox
    Friend WithEvents Composite As System.Windows.Forms.RadioButton
    Friend WithEvents StandardView As System.Windows.Forms.RadioButton
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Table1 As System.Windows.Forms.DataGridView
    Friend WithEvents tablefreq As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents tablex As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents tabley As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents tablez As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents caldate0 As System.Windows.Forms.TextBox
    Friend WithEvents caldate1 As System.Windows.Forms.TextBox
    Friend WithEvents caldate2 As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
End Class
