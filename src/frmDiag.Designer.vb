<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDiag
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub
    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(Disposing)
    End Sub
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
#End Region

    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents mnuPrintPreview As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuPrint As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MainMenu1 As System.Windows.Forms.MenuStrip
    Public WithEvents cmdTestIOSpeed As System.Windows.Forms.Button
    Public WithEvents cmdToggleRelay As System.Windows.Forms.Button
    Public WithEvents chkAllowEEPromCheck As System.Windows.Forms.CheckBox
    Public WithEvents cmdCalibrate As System.Windows.Forms.Button
    Public WithEvents btnPrepareForFire As System.Windows.Forms.Button
    Public WithEvents btnPrepareForQST As System.Windows.Forms.Button
    Public WithEvents btnSweep As System.Windows.Forms.Button
    Public WithEvents txtInc As System.Windows.Forms.TextBox
    Public WithEvents txtTo As System.Windows.Forms.TextBox
    Public WithEvents txtFrom As System.Windows.Forms.TextBox
    Public WithEvents txtFireIter As System.Windows.Forms.TextBox
    Public WithEvents btnFirePulse As System.Windows.Forms.Button
    Public WithEvents txtRawAmp As System.Windows.Forms.TextBox
    Public WithEvents btnReadStatusReg As System.Windows.Forms.Button
    Public WithEvents txtVoltage As System.Windows.Forms.TextBox
    Public WithEvents btnCopy As System.Windows.Forms.Button
    Public WithEvents btnClose As System.Windows.Forms.Button
    Public WithEvents btnEERead As System.Windows.Forms.Button
    Public WithEvents btnEEWrite As System.Windows.Forms.Button
    Public WithEvents lblIOSpeed As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents lblFrom As System.Windows.Forms.Label
    Public WithEvents lblFireIter As System.Windows.Forms.Label
    Public WithEvents lblRawAmp As System.Windows.Forms.Label
    Public WithEvents lblStatusReg As System.Windows.Forms.Label
    Public WithEvents lblVoltage As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDiag))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.MainMenu1 = New System.Windows.Forms.MenuStrip
        Me.mnuPrintPreview = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuPrint = New System.Windows.Forms.ToolStripMenuItem
        Me.cmdTestIOSpeed = New System.Windows.Forms.Button
        Me.cmdToggleRelay = New System.Windows.Forms.Button
        Me.chkAllowEEPromCheck = New System.Windows.Forms.CheckBox
        Me.cmdCalibrate = New System.Windows.Forms.Button
        Me.btnPrepareForFire = New System.Windows.Forms.Button
        Me.btnPrepareForQST = New System.Windows.Forms.Button
        Me.btnSweep = New System.Windows.Forms.Button
        Me.txtInc = New System.Windows.Forms.TextBox
        Me.txtTo = New System.Windows.Forms.TextBox
        Me.txtFrom = New System.Windows.Forms.TextBox
        Me.txtFireIter = New System.Windows.Forms.TextBox
        Me.btnFirePulse = New System.Windows.Forms.Button
        Me.txtRawAmp = New System.Windows.Forms.TextBox
        Me.btnReadStatusReg = New System.Windows.Forms.Button
        Me.txtVoltage = New System.Windows.Forms.TextBox
        Me.btnCopy = New System.Windows.Forms.Button
        Me.btnClose = New System.Windows.Forms.Button
        Me.btnEERead = New System.Windows.Forms.Button
        Me.btnEEWrite = New System.Windows.Forms.Button
        Me.lblIOSpeed = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblFrom = New System.Windows.Forms.Label
        Me.lblFireIter = New System.Windows.Forms.Label
        Me.lblRawAmp = New System.Windows.Forms.Label
        Me.lblStatusReg = New System.Windows.Forms.Label
        Me.lblVoltage = New System.Windows.Forms.Label
        Me.cmbEEPROM = New System.Windows.Forms.ComboBox
        Me.grdEEPROM = New System.Windows.Forms.DataGridView
        Me.Field = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Write = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Read = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.grdCtlReg = New System.Windows.Forms.DataGridView
        Me.Register = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Value = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.DataGridView3 = New System.Windows.Forms.DataGridView
        Me.grdRelays = New System.Windows.Forms.DataGridView
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewCheckBoxColumn1 = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.grdAuxilary = New System.Windows.Forms.DataGridView
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewCheckBoxColumn2 = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.chkApplyWaveformCal = New System.Windows.Forms.CheckBox
        Me.btnToggleRPlus = New System.Windows.Forms.Button
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.MainMenu1.SuspendLayout()
        CType(Me.grdEEPROM, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grdCtlReg, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridView3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grdRelays, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grdAuxilary, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MainMenu1
        '
        Me.MainMenu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuPrintPreview, Me.mnuPrint})
        Me.MainMenu1.Location = New System.Drawing.Point(0, 0)
        Me.MainMenu1.Name = "MainMenu1"
        Me.MainMenu1.Size = New System.Drawing.Size(820, 24)
        Me.MainMenu1.TabIndex = 32
        '
        'mnuPrintPreview
        '
        Me.mnuPrintPreview.Name = "mnuPrintPreview"
        Me.mnuPrintPreview.Size = New System.Drawing.Size(91, 20)
        Me.mnuPrintPreview.Text = "&Print Preview!"
        '
        'mnuPrint
        '
        Me.mnuPrint.Name = "mnuPrint"
        Me.mnuPrint.Size = New System.Drawing.Size(47, 20)
        Me.mnuPrint.Text = "P&rint!"
        '
        'cmdTestIOSpeed
        '
        Me.cmdTestIOSpeed.BackColor = System.Drawing.SystemColors.Control
        Me.cmdTestIOSpeed.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdTestIOSpeed.Location = New System.Drawing.Point(306, 510)
        Me.cmdTestIOSpeed.Name = "cmdTestIOSpeed"
        Me.cmdTestIOSpeed.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdTestIOSpeed.Size = New System.Drawing.Size(99, 21)
        Me.cmdTestIOSpeed.TabIndex = 30
        Me.cmdTestIOSpeed.Text = "Test IO Speed"
        Me.cmdTestIOSpeed.UseVisualStyleBackColor = True
        '
        'cmdToggleRelay
        '
        Me.cmdToggleRelay.BackColor = System.Drawing.SystemColors.Control
        Me.cmdToggleRelay.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdToggleRelay.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdToggleRelay.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdToggleRelay.Location = New System.Drawing.Point(473, 415)
        Me.cmdToggleRelay.Name = "cmdToggleRelay"
        Me.cmdToggleRelay.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdToggleRelay.Size = New System.Drawing.Size(33, 31)
        Me.cmdToggleRelay.TabIndex = 29
        Me.cmdToggleRelay.Text = "Rep"
        Me.cmdToggleRelay.UseVisualStyleBackColor = True
        '
        'chkAllowEEPromCheck
        '
        Me.chkAllowEEPromCheck.BackColor = System.Drawing.SystemColors.Control
        Me.chkAllowEEPromCheck.Checked = True
        Me.chkAllowEEPromCheck.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAllowEEPromCheck.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkAllowEEPromCheck.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAllowEEPromCheck.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkAllowEEPromCheck.Location = New System.Drawing.Point(511, 326)
        Me.chkAllowEEPromCheck.Name = "chkAllowEEPromCheck"
        Me.chkAllowEEPromCheck.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkAllowEEPromCheck.Size = New System.Drawing.Size(161, 19)
        Me.chkAllowEEPromCheck.TabIndex = 28
        Me.chkAllowEEPromCheck.Text = "Allow EEPROM Check"
        Me.chkAllowEEPromCheck.UseVisualStyleBackColor = False
        '
        'cmdCalibrate
        '
        Me.cmdCalibrate.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCalibrate.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCalibrate.Location = New System.Drawing.Point(688, 33)
        Me.cmdCalibrate.Name = "cmdCalibrate"
        Me.cmdCalibrate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCalibrate.Size = New System.Drawing.Size(77, 23)
        Me.cmdCalibrate.TabIndex = 27
        Me.cmdCalibrate.Text = "Calibrate"
        Me.cmdCalibrate.UseVisualStyleBackColor = True
        '
        'btnPrepareForFire
        '
        Me.btnPrepareForFire.BackColor = System.Drawing.SystemColors.Control
        Me.btnPrepareForFire.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnPrepareForFire.Location = New System.Drawing.Point(306, 437)
        Me.btnPrepareForFire.Name = "btnPrepareForFire"
        Me.btnPrepareForFire.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnPrepareForFire.Size = New System.Drawing.Size(161, 31)
        Me.btnPrepareForFire.TabIndex = 26
        Me.btnPrepareForFire.Text = "Prepare For Fire"
        Me.btnPrepareForFire.UseVisualStyleBackColor = True
        '
        'btnPrepareForQST
        '
        Me.btnPrepareForQST.BackColor = System.Drawing.SystemColors.Control
        Me.btnPrepareForQST.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnPrepareForQST.Location = New System.Drawing.Point(306, 400)
        Me.btnPrepareForQST.Name = "btnPrepareForQST"
        Me.btnPrepareForQST.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnPrepareForQST.Size = New System.Drawing.Size(161, 31)
        Me.btnPrepareForQST.TabIndex = 25
        Me.btnPrepareForQST.Text = "Prepare For QST"
        Me.btnPrepareForQST.UseVisualStyleBackColor = True
        '
        'btnSweep
        '
        Me.btnSweep.BackColor = System.Drawing.SystemColors.Control
        Me.btnSweep.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnSweep.Location = New System.Drawing.Point(306, 474)
        Me.btnSweep.Name = "btnSweep"
        Me.btnSweep.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnSweep.Size = New System.Drawing.Size(161, 31)
        Me.btnSweep.TabIndex = 24
        Me.btnSweep.Text = "Sweep"
        Me.btnSweep.UseVisualStyleBackColor = True
        '
        'txtInc
        '
        Me.txtInc.AcceptsReturn = True
        Me.txtInc.BackColor = System.Drawing.SystemColors.Window
        Me.txtInc.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtInc.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtInc.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtInc.Location = New System.Drawing.Point(570, 474)
        Me.txtInc.MaxLength = 0
        Me.txtInc.Name = "txtInc"
        Me.txtInc.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtInc.Size = New System.Drawing.Size(65, 20)
        Me.txtInc.TabIndex = 23
        Me.txtInc.Text = "1"
        '
        'txtTo
        '
        Me.txtTo.AcceptsReturn = True
        Me.txtTo.BackColor = System.Drawing.SystemColors.Window
        Me.txtTo.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtTo.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtTo.Location = New System.Drawing.Point(570, 445)
        Me.txtTo.MaxLength = 0
        Me.txtTo.Name = "txtTo"
        Me.txtTo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtTo.Size = New System.Drawing.Size(65, 20)
        Me.txtTo.TabIndex = 21
        Me.txtTo.Text = "100"
        '
        'txtFrom
        '
        Me.txtFrom.AcceptsReturn = True
        Me.txtFrom.BackColor = System.Drawing.SystemColors.Window
        Me.txtFrom.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtFrom.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFrom.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtFrom.Location = New System.Drawing.Point(570, 415)
        Me.txtFrom.MaxLength = 0
        Me.txtFrom.Name = "txtFrom"
        Me.txtFrom.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtFrom.Size = New System.Drawing.Size(65, 20)
        Me.txtFrom.TabIndex = 19
        Me.txtFrom.Text = "0"
        '
        'txtFireIter
        '
        Me.txtFireIter.AcceptsReturn = True
        Me.txtFireIter.BackColor = System.Drawing.SystemColors.Window
        Me.txtFireIter.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtFireIter.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFireIter.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtFireIter.Location = New System.Drawing.Point(569, 358)
        Me.txtFireIter.MaxLength = 0
        Me.txtFireIter.Name = "txtFireIter"
        Me.txtFireIter.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtFireIter.Size = New System.Drawing.Size(65, 20)
        Me.txtFireIter.TabIndex = 17
        Me.txtFireIter.Text = "10"
        '
        'btnFirePulse
        '
        Me.btnFirePulse.BackColor = System.Drawing.SystemColors.Control
        Me.btnFirePulse.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnFirePulse.Location = New System.Drawing.Point(306, 363)
        Me.btnFirePulse.Name = "btnFirePulse"
        Me.btnFirePulse.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnFirePulse.Size = New System.Drawing.Size(161, 31)
        Me.btnFirePulse.TabIndex = 15
        Me.btnFirePulse.Text = "Fire Pulse"
        Me.btnFirePulse.UseVisualStyleBackColor = True
        '
        'txtRawAmp
        '
        Me.txtRawAmp.AcceptsReturn = True
        Me.txtRawAmp.BackColor = System.Drawing.SystemColors.Window
        Me.txtRawAmp.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtRawAmp.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtRawAmp.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtRawAmp.Location = New System.Drawing.Point(605, 35)
        Me.txtRawAmp.MaxLength = 0
        Me.txtRawAmp.Name = "txtRawAmp"
        Me.txtRawAmp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtRawAmp.Size = New System.Drawing.Size(65, 20)
        Me.txtRawAmp.TabIndex = 13
        Me.txtRawAmp.Text = "8000"
        '
        'btnReadStatusReg
        '
        Me.btnReadStatusReg.BackColor = System.Drawing.SystemColors.Control
        Me.btnReadStatusReg.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnReadStatusReg.Location = New System.Drawing.Point(306, 318)
        Me.btnReadStatusReg.Name = "btnReadStatusReg"
        Me.btnReadStatusReg.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnReadStatusReg.Size = New System.Drawing.Size(161, 31)
        Me.btnReadStatusReg.TabIndex = 10
        Me.btnReadStatusReg.Text = "Read Status Register (Hex)"
        Me.btnReadStatusReg.UseVisualStyleBackColor = True
        '
        'txtVoltage
        '
        Me.txtVoltage.AcceptsReturn = True
        Me.txtVoltage.BackColor = System.Drawing.SystemColors.Window
        Me.txtVoltage.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtVoltage.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtVoltage.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtVoltage.Location = New System.Drawing.Point(402, 35)
        Me.txtVoltage.MaxLength = 0
        Me.txtVoltage.Name = "txtVoltage"
        Me.txtVoltage.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtVoltage.Size = New System.Drawing.Size(65, 20)
        Me.txtVoltage.TabIndex = 7
        Me.txtVoltage.Text = "0"
        '
        'btnCopy
        '
        Me.btnCopy.BackColor = System.Drawing.SystemColors.Control
        Me.btnCopy.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnCopy.Location = New System.Drawing.Point(9, 477)
        Me.btnCopy.Name = "btnCopy"
        Me.btnCopy.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnCopy.Size = New System.Drawing.Size(273, 23)
        Me.btnCopy.TabIndex = 5
        Me.btnCopy.TabStop = False
        Me.btnCopy.Text = "Copy Read to Write"
        Me.btnCopy.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnClose.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnClose.Location = New System.Drawing.Point(688, 490)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnClose.Size = New System.Drawing.Size(109, 45)
        Me.btnClose.TabIndex = 3
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnEERead
        '
        Me.btnEERead.BackColor = System.Drawing.SystemColors.Control
        Me.btnEERead.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnEERead.Location = New System.Drawing.Point(159, 505)
        Me.btnEERead.Name = "btnEERead"
        Me.btnEERead.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnEERead.Size = New System.Drawing.Size(123, 27)
        Me.btnEERead.TabIndex = 2
        Me.btnEERead.Text = "Read EEPROM"
        Me.btnEERead.UseVisualStyleBackColor = True
        '
        'btnEEWrite
        '
        Me.btnEEWrite.BackColor = System.Drawing.SystemColors.Control
        Me.btnEEWrite.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnEEWrite.Location = New System.Drawing.Point(9, 505)
        Me.btnEEWrite.Name = "btnEEWrite"
        Me.btnEEWrite.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnEEWrite.Size = New System.Drawing.Size(123, 27)
        Me.btnEEWrite.TabIndex = 1
        Me.btnEEWrite.Text = "Write EEPROM"
        Me.btnEEWrite.UseVisualStyleBackColor = True
        '
        'lblIOSpeed
        '
        Me.lblIOSpeed.BackColor = System.Drawing.SystemColors.Window
        Me.lblIOSpeed.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblIOSpeed.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblIOSpeed.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblIOSpeed.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblIOSpeed.Location = New System.Drawing.Point(420, 512)
        Me.lblIOSpeed.Name = "lblIOSpeed"
        Me.lblIOSpeed.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblIOSpeed.Size = New System.Drawing.Size(47, 20)
        Me.lblIOSpeed.TabIndex = 31
        Me.lblIOSpeed.Text = "0"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(490, 482)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(73, 19)
        Me.Label2.TabIndex = 22
        Me.Label2.Text = "Inc (V):"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(490, 452)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(73, 19)
        Me.Label1.TabIndex = 20
        Me.Label1.Text = "To (V):"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblFrom
        '
        Me.lblFrom.BackColor = System.Drawing.SystemColors.Control
        Me.lblFrom.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblFrom.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFrom.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFrom.Location = New System.Drawing.Point(490, 422)
        Me.lblFrom.Name = "lblFrom"
        Me.lblFrom.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblFrom.Size = New System.Drawing.Size(73, 19)
        Me.lblFrom.TabIndex = 18
        Me.lblFrom.Text = "From (V):"
        Me.lblFrom.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblFireIter
        '
        Me.lblFireIter.AutoSize = True
        Me.lblFireIter.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblFireIter.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFireIter.Location = New System.Drawing.Point(508, 363)
        Me.lblFireIter.Name = "lblFireIter"
        Me.lblFireIter.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblFireIter.Size = New System.Drawing.Size(53, 13)
        Me.lblFireIter.TabIndex = 16
        Me.lblFireIter.Text = "Iterations:"
        Me.lblFireIter.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblRawAmp
        '
        Me.lblRawAmp.BackColor = System.Drawing.SystemColors.Control
        Me.lblRawAmp.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblRawAmp.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRawAmp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblRawAmp.Location = New System.Drawing.Point(510, 35)
        Me.lblRawAmp.Name = "lblRawAmp"
        Me.lblRawAmp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblRawAmp.Size = New System.Drawing.Size(89, 19)
        Me.lblRawAmp.TabIndex = 14
        Me.lblRawAmp.Text = "Raw Amp 0x"
        Me.lblRawAmp.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblStatusReg
        '
        Me.lblStatusReg.BackColor = System.Drawing.SystemColors.Control
        Me.lblStatusReg.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblStatusReg.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatusReg.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblStatusReg.Location = New System.Drawing.Point(482, 318)
        Me.lblStatusReg.Name = "lblStatusReg"
        Me.lblStatusReg.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblStatusReg.Size = New System.Drawing.Size(57, 23)
        Me.lblStatusReg.TabIndex = 11
        '
        'lblVoltage
        '
        Me.lblVoltage.BackColor = System.Drawing.SystemColors.Control
        Me.lblVoltage.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblVoltage.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblVoltage.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblVoltage.Location = New System.Drawing.Point(301, 35)
        Me.lblVoltage.Name = "lblVoltage"
        Me.lblVoltage.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblVoltage.Size = New System.Drawing.Size(92, 19)
        Me.lblVoltage.TabIndex = 6
        Me.lblVoltage.Text = "Norm Amp (V):"
        Me.lblVoltage.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cmbEEPROM
        '
        Me.cmbEEPROM.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbEEPROM.FormattingEnabled = True
        Me.cmbEEPROM.Location = New System.Drawing.Point(9, 33)
        Me.cmbEEPROM.Name = "cmbEEPROM"
        Me.cmbEEPROM.Size = New System.Drawing.Size(273, 21)
        Me.cmbEEPROM.TabIndex = 33
        '
        'grdEEPROM
        '
        Me.grdEEPROM.AllowUserToAddRows = False
        Me.grdEEPROM.AllowUserToDeleteRows = False
        Me.grdEEPROM.AllowUserToResizeRows = False
        Me.grdEEPROM.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdEEPROM.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Field, Me.Write, Me.Read})
        Me.grdEEPROM.Location = New System.Drawing.Point(9, 61)
        Me.grdEEPROM.Name = "grdEEPROM"
        Me.grdEEPROM.RowHeadersVisible = False
        Me.grdEEPROM.RowTemplate.Height = 18
        Me.grdEEPROM.Size = New System.Drawing.Size(273, 410)
        Me.grdEEPROM.TabIndex = 34
        '
        'Field
        '
        Me.Field.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.Field.DataPropertyName = "Field"
        Me.Field.FillWeight = 25.0!
        Me.Field.HeaderText = "Field"
        Me.Field.Name = "Field"
        Me.Field.ReadOnly = True
        Me.Field.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Write
        '
        Me.Write.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.Write.DataPropertyName = "Write"
        Me.Write.FillWeight = 50.0!
        Me.Write.HeaderText = "Write"
        Me.Write.Name = "Write"
        Me.Write.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Write.Width = 38
        '
        'Read
        '
        Me.Read.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.Read.DataPropertyName = "Read"
        Me.Read.FillWeight = 50.0!
        Me.Read.HeaderText = "Read"
        Me.Read.Name = "Read"
        Me.Read.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Read.Width = 39
        '
        'grdCtlReg
        '
        Me.grdCtlReg.AllowUserToAddRows = False
        Me.grdCtlReg.AllowUserToDeleteRows = False
        Me.grdCtlReg.AllowUserToResizeRows = False
        Me.grdCtlReg.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdCtlReg.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Register, Me.Value})
        Me.grdCtlReg.Location = New System.Drawing.Point(306, 99)
        Me.grdCtlReg.Name = "grdCtlReg"
        Me.grdCtlReg.RowHeadersVisible = False
        Me.grdCtlReg.RowTemplate.Height = 18
        Me.grdCtlReg.Size = New System.Drawing.Size(111, 214)
        Me.grdCtlReg.TabIndex = 35
        '
        'Register
        '
        Me.Register.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.Register.DataPropertyName = "Register"
        Me.Register.HeaderText = "Register"
        Me.Register.Name = "Register"
        Me.Register.ReadOnly = True
        '
        'Value
        '
        Me.Value.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.Value.DataPropertyName = "Value"
        Me.Value.HeaderText = "Value"
        Me.Value.Name = "Value"
        '
        'DataGridView3
        '
        Me.DataGridView3.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView3.Location = New System.Drawing.Point(1068, 240)
        Me.DataGridView3.Name = "DataGridView3"
        Me.DataGridView3.Size = New System.Drawing.Size(111, 166)
        Me.DataGridView3.TabIndex = 35
        '
        'grdRelays
        '
        Me.grdRelays.AllowUserToAddRows = False
        Me.grdRelays.AllowUserToDeleteRows = False
        Me.grdRelays.AllowUserToResizeRows = False
        Me.grdRelays.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdRelays.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn1, Me.DataGridViewCheckBoxColumn1})
        Me.grdRelays.Location = New System.Drawing.Point(437, 99)
        Me.grdRelays.Name = "grdRelays"
        Me.grdRelays.RowHeadersVisible = False
        Me.grdRelays.RowTemplate.Height = 18
        Me.grdRelays.Size = New System.Drawing.Size(111, 214)
        Me.grdRelays.TabIndex = 35
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DataGridViewTextBoxColumn1.DataPropertyName = "Register"
        Me.DataGridViewTextBoxColumn1.HeaderText = "Register"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        '
        'DataGridViewCheckBoxColumn1
        '
        Me.DataGridViewCheckBoxColumn1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DataGridViewCheckBoxColumn1.DataPropertyName = "Value"
        Me.DataGridViewCheckBoxColumn1.HeaderText = "Value"
        Me.DataGridViewCheckBoxColumn1.Name = "DataGridViewCheckBoxColumn1"
        '
        'grdAuxilary
        '
        Me.grdAuxilary.AllowUserToAddRows = False
        Me.grdAuxilary.AllowUserToDeleteRows = False
        Me.grdAuxilary.AllowUserToResizeRows = False
        Me.grdAuxilary.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdAuxilary.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn2, Me.DataGridViewCheckBoxColumn2})
        Me.grdAuxilary.Location = New System.Drawing.Point(570, 99)
        Me.grdAuxilary.Name = "grdAuxilary"
        Me.grdAuxilary.RowHeadersVisible = False
        Me.grdAuxilary.RowTemplate.Height = 18
        Me.grdAuxilary.Size = New System.Drawing.Size(111, 214)
        Me.grdAuxilary.TabIndex = 35
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DataGridViewTextBoxColumn2.DataPropertyName = "Register"
        Me.DataGridViewTextBoxColumn2.HeaderText = "Register"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.ReadOnly = True
        '
        'DataGridViewCheckBoxColumn2
        '
        Me.DataGridViewCheckBoxColumn2.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DataGridViewCheckBoxColumn2.DataPropertyName = "Value"
        Me.DataGridViewCheckBoxColumn2.HeaderText = "Value"
        Me.DataGridViewCheckBoxColumn2.Name = "DataGridViewCheckBoxColumn2"
        '
        'chkApplyWaveformCal
        '
        Me.chkApplyWaveformCal.AutoSize = True
        Me.chkApplyWaveformCal.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkApplyWaveformCal.Location = New System.Drawing.Point(311, 61)
        Me.chkApplyWaveformCal.Name = "chkApplyWaveformCal"
        Me.chkApplyWaveformCal.Size = New System.Drawing.Size(156, 17)
        Me.chkApplyWaveformCal.TabIndex = 36
        Me.chkApplyWaveformCal.Text = "Apply Waveform Calibration"
        Me.chkApplyWaveformCal.UseVisualStyleBackColor = True
        '
        'btnToggleRPlus
        '
        Me.btnToggleRPlus.BackColor = System.Drawing.SystemColors.Control
        Me.btnToggleRPlus.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnToggleRPlus.Location = New System.Drawing.Point(650, 358)
        Me.btnToggleRPlus.Name = "btnToggleRPlus"
        Me.btnToggleRPlus.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnToggleRPlus.Size = New System.Drawing.Size(67, 41)
        Me.btnToggleRPlus.TabIndex = 37
        Me.btnToggleRPlus.Text = "Toggle R+"
        Me.btnToggleRPlus.UseVisualStyleBackColor = True
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(511, 380)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(122, 20)
        Me.ProgressBar1.TabIndex = 38
        '
        'frmDiag
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(820, 546)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.btnToggleRPlus)
        Me.Controls.Add(Me.chkApplyWaveformCal)
        Me.Controls.Add(Me.DataGridView3)
        Me.Controls.Add(Me.grdAuxilary)
        Me.Controls.Add(Me.grdRelays)
        Me.Controls.Add(Me.grdCtlReg)
        Me.Controls.Add(Me.grdEEPROM)
        Me.Controls.Add(Me.cmbEEPROM)
        Me.Controls.Add(Me.cmdTestIOSpeed)
        Me.Controls.Add(Me.cmdToggleRelay)
        Me.Controls.Add(Me.chkAllowEEPromCheck)
        Me.Controls.Add(Me.cmdCalibrate)
        Me.Controls.Add(Me.btnPrepareForFire)
        Me.Controls.Add(Me.btnPrepareForQST)
        Me.Controls.Add(Me.btnSweep)
        Me.Controls.Add(Me.txtInc)
        Me.Controls.Add(Me.txtTo)
        Me.Controls.Add(Me.txtFrom)
        Me.Controls.Add(Me.txtFireIter)
        Me.Controls.Add(Me.btnFirePulse)
        Me.Controls.Add(Me.txtRawAmp)
        Me.Controls.Add(Me.btnReadStatusReg)
        Me.Controls.Add(Me.txtVoltage)
        Me.Controls.Add(Me.btnCopy)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnEERead)
        Me.Controls.Add(Me.btnEEWrite)
        Me.Controls.Add(Me.lblIOSpeed)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblFrom)
        Me.Controls.Add(Me.lblFireIter)
        Me.Controls.Add(Me.lblRawAmp)
        Me.Controls.Add(Me.lblStatusReg)
        Me.Controls.Add(Me.lblVoltage)
        Me.Controls.Add(Me.MainMenu1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(122, 147)
        Me.Name = "frmDiag"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text = "EPS-100 Diagnostics"
        Me.MainMenu1.ResumeLayout(False)
        Me.MainMenu1.PerformLayout()
        CType(Me.grdEEPROM, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grdCtlReg, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridView3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grdRelays, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grdAuxilary, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmbEEPROM As System.Windows.Forms.ComboBox
    Friend WithEvents grdEEPROM As System.Windows.Forms.DataGridView
    Friend WithEvents Field As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Write As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Read As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents grdCtlReg As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridView3 As System.Windows.Forms.DataGridView
    Friend WithEvents grdRelays As System.Windows.Forms.DataGridView
    Friend WithEvents grdAuxilary As System.Windows.Forms.DataGridView
    Friend WithEvents Register As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Value As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewCheckBoxColumn1 As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewCheckBoxColumn2 As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents chkApplyWaveformCal As System.Windows.Forms.CheckBox
    Public WithEvents btnToggleRPlus As System.Windows.Forms.Button
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
End Class
