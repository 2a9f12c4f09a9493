<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ConnWindow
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ConnWindow))
        Me.Connect = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.DeviceType1 = New System.Windows.Forms.RadioButton
        Me.DeviceType3 = New System.Windows.Forms.RadioButton
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.DeviceType2 = New System.Windows.Forms.RadioButton
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Connect
        '
        Me.Connect.Location = New System.Drawing.Point(165, 304)
        Me.Connect.Name = "Connect"
        Me.Connect.Size = New System.Drawing.Size(126, 41)
        Me.Connect.TabIndex = 0
        Me.Connect.Text = "Connect"
        Me.Connect.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(7, 33)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(420, 193)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "Instructions"
        '
        'DeviceType1
        '
        Me.DeviceType1.AutoSize = True
        Me.DeviceType1.Location = New System.Drawing.Point(7, 19)
        Me.DeviceType1.Name = "DeviceType1"
        Me.DeviceType1.Size = New System.Drawing.Size(133, 17)
        Me.DeviceType1.TabIndex = 2
        Me.DeviceType1.Text = "FM7004 (Field Monitor)"
        Me.DeviceType1.UseVisualStyleBackColor = True
        '
        'DeviceType3
        '
        Me.DeviceType3.AutoSize = True
        Me.DeviceType3.Location = New System.Drawing.Point(292, 19)
        Me.DeviceType3.Name = "DeviceType3"
        Me.DeviceType3.Size = New System.Drawing.Size(133, 17)
        Me.DeviceType3.TabIndex = 4
        Me.DeviceType3.Text = "FA7xxx (Field Analyzer)"
        Me.DeviceType3.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.DeviceType2)
        Me.GroupBox1.Controls.Add(Me.DeviceType3)
        Me.GroupBox1.Controls.Add(Me.DeviceType1)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(433, 49)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Device"
        '
        'DeviceType2
        '
        Me.DeviceType2.AutoSize = True
        Me.DeviceType2.Checked = True
        Me.DeviceType2.Location = New System.Drawing.Point(146, 19)
        Me.DeviceType2.Name = "DeviceType2"
        Me.DeviceType2.Size = New System.Drawing.Size(140, 17)
        Me.DeviceType2.TabIndex = 3
        Me.DeviceType2.TabStop = True
        Me.DeviceType2.Text = "FM7004A (Field Monitor)"
        Me.DeviceType2.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 67)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(433, 229)
        Me.GroupBox2.TabIndex = 5
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Instructions"
        '
        'ConnWindow
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(236, Byte), Integer), CType(CType(233, Byte), Integer), CType(CType(216, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(456, 357)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Connect)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "ConnWindow"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Establish Connection..."
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Connect As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents DeviceType1 As System.Windows.Forms.RadioButton
    Friend WithEvents DeviceType3 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents DeviceType2 As System.Windows.Forms.RadioButton
End Class
