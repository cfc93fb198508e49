<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEPS
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
    Public WithEvents txtVoltage As System.Windows.Forms.TextBox
    Public WithEvents btnClose As System.Windows.Forms.Button
    Public WithEvents cmdAbort As System.Windows.Forms.Button
    Public WithEvents cmdFire As System.Windows.Forms.Button
    Public WithEvents Label1 As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEPS))
        Me.txtVoltage = New System.Windows.Forms.TextBox
        Me.btnClose = New System.Windows.Forms.Button
        Me.cmdAbort = New System.Windows.Forms.Button
        Me.cmdFire = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'txtVoltage
        '
        Me.txtVoltage.AcceptsReturn = True
        Me.txtVoltage.BackColor = System.Drawing.SystemColors.Window
        Me.txtVoltage.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtVoltage.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtVoltage.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtVoltage.Location = New System.Drawing.Point(139, 22)
        Me.txtVoltage.MaxLength = 0
        Me.txtVoltage.Name = "txtVoltage"
        Me.txtVoltage.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtVoltage.Size = New System.Drawing.Size(53, 20)
        Me.txtVoltage.TabIndex = 3
        Me.txtVoltage.Text = "1"
        '
        'btnClose
        '
        Me.btnClose.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnClose.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnClose.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnClose.Location = New System.Drawing.Point(353, 64)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnClose.Size = New System.Drawing.Size(69, 26)
        Me.btnClose.TabIndex = 2
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'cmdAbort
        '
        Me.cmdAbort.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAbort.Enabled = False
        Me.cmdAbort.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAbort.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAbort.Location = New System.Drawing.Point(17, 57)
        Me.cmdAbort.Name = "cmdAbort"
        Me.cmdAbort.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAbort.Size = New System.Drawing.Size(308, 40)
        Me.cmdAbort.TabIndex = 1
        Me.cmdAbort.Text = "Abort"
        Me.cmdAbort.UseVisualStyleBackColor = True
        '
        'cmdFire
        '
        Me.cmdFire.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdFire.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdFire.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdFire.Location = New System.Drawing.Point(198, 12)
        Me.cmdFire.Name = "cmdFire"
        Me.cmdFire.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdFire.Size = New System.Drawing.Size(127, 40)
        Me.cmdFire.TabIndex = 0
        Me.cmdFire.Text = "Fire Pulse"
        Me.cmdFire.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(14, 25)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(119, 17)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Pulse Amplitude (V)"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'frmEPS
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(434, 109)
        Me.Controls.Add(Me.txtVoltage)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.cmdAbort)
        Me.Controls.Add(Me.cmdFire)
        Me.Controls.Add(Me.Label1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(111, 103)
        Me.Name = "frmEPS"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "EPS-100 Main Menu"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region 
End Class
