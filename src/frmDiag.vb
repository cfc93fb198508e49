''' <summary>
''' A diagnostics form that works a pulse module and its EPS board directly: it reads and writes two
''' EEPROM images, sets the DAC and voltage, fires pulses and toggles single register bits. Load
''' needs DeviceObj already assigned. It builds the EEPROM list that the combo box indexes, plus
''' three tables that mirror the control, auxiliary and relay registers one bit per row. Each
''' register grid keeps its register address in Tag, so RefreshGrid reads through it and
''' CurrentCellDirtyStateChanged writes one bit back through it. Several handlers parse txtFireIter
''' as an iteration count.
''' </summary>
Friend Class frmDiag

    Const ErrModId As String = "frmDiag: "

    Dim Abort As Boolean

    ''' <summary>
    ''' Filled in Load with EpsEE at index 0 and PulseModEE at index 1, in the same order as the
    ''' cmbEEPROM entries, so handlers index it with cmbEEPROM.SelectedIndex.
    ''' </summary>
    Dim EEPROMS As New List(Of clsEEPROM)
    Public DeviceObj As clsPulseModule
    ''' <summary>
    ''' Each register table has a Register name column and a Boolean Value column, with row i
    ''' standing for bit i of the register.
    ''' </summary>
    Public CtlRegList As New DataTable
    Public RelayRegList As New DataTable
    Public AuxRegList As New DataTable
    Public Property TestCycles() As Integer

    ''' <summary>
    ''' The three buttons are hidden rather than disabled, while the EEPROM grid is only disabled
    ''' and stays visible.
    ''' </summary>
    Public Sub EnableDiagnostics(ByVal doenable As Boolean)
        With Me
            .btnCopy.Visible = doenable
            .btnEEWrite.Visible = doenable
            .btnEERead.Visible = doenable
            .grdEEPROM.Enabled = doenable
        End With
    End Sub

    Private Sub btnClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub btnCopy_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnCopy.Click
        ' Copies the selected EEPROM's read image into its write image; the refresh makes the grid
        ' show the copied values.
        EEPROMS(cmbEEPROM.SelectedIndex).EEImageCopyReadToWrite()
        grdEEPROM.Refresh()
    End Sub

    Private Sub btnEERead_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnEERead.Click
        Try
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            ' Read and write are both disabled for the transfer so a second one cannot start, and
            ' Finally turns them back on even when the transfer throws.
            btnEERead.Enabled = False
            btnEEWrite.Enabled = False
            EEPROMS(cmbEEPROM.SelectedIndex).EEReceive()
            grdEEPROM.Refresh()
        Catch ex As Exception
            ExceptionHandler(ex, ErrModId, "btnEERead")
        Finally
            System.Windows.Forms.Cursor.Current = Cursors.Default
            btnEERead.Enabled = True
            btnEEWrite.Enabled = True
        End Try
    End Sub

    Private Sub btnEEWrite_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnEEWrite.Click
        Try
            btnEEWrite.Enabled = False
            btnEERead.Enabled = False
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            EEPROMS(cmbEEPROM.SelectedIndex).EESend()
            grdEEPROM.Refresh()
        Catch ex As Exception
            ExceptionHandler(ex, ErrModId, "btnEEWrite")
        Finally
            System.Windows.Forms.Cursor.Current = Cursors.Default
            btnEEWrite.Enabled = True
            btnEERead.Enabled = True
        End Try
    End Sub

    Private Sub btnFirePulse_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnFirePulse.Click
        Abort = False
        ' Integer.Parse throws on non-numeric text, and this handler has no Try, so the exception
        ' leaves the handler.
        Me.DeviceObj.FirePulse(Integer.Parse(txtFireIter.Text))
    End Sub

    Private Sub btnPrepareForFire_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnPrepareForFire.Click
        Me.DeviceObj.PrepareForFire()
        RefreshGrids()
    End Sub

    Private Sub btnPrepareForQST_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnPrepareForQST.Click
        Me.DeviceObj.PrepareForQST()
        RefreshGrids()
    End Sub

    Private Sub btnReadStatusReg_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnReadStatusReg.Click
        ' The status register byte is shown as a decimal number.
        lblStatusReg.Text = CStr(DeviceObj.EPS.DAQobj.GetRegByte(clsDAQCom.REGADDR.REGSTAT))
    End Sub

    Private Sub clrDAC_Click()
        ' Sets the DAC to half the BRDVSTEPS field; CInt rounds half to even, so a field of 4095
        ' gives 2047.5, which becomes 2048.
        DeviceObj.EPS.DAQobj.VoltageDAC = CInt(Integer.Parse(DeviceObj.EPS.EpsEE.EEGetField(clsEPS.EPSEEFLDS.BRDVSTEPS)) / 2)
    End Sub

    Private Sub btnSweep_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnSweep.Click
        DeviceObj.Sweep(Single.Parse(txtFrom.Text), Single.Parse(txtTo.Text), Single.Parse(txtInc.Text), Integer.Parse(txtFireIter.Text))
    End Sub

    Private Sub chkAllowEEPromCheck_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkAllowEEPromCheck.CheckStateChanged
        If (Not (DeviceObj Is Nothing)) Then
            DeviceObj.AllowCheckEEPROM = CShort(chkAllowEEPromCheck.CheckState)
        End If

    End Sub

    Private Sub cmdCalibrate_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCalibrate.Click
        Dim amp5 As Single
        Dim amp0 As Single
        Dim s As String

        ' U8 gets the reading at 8000 and Uf the reading at F000.
        DeviceObj.EPS.DAQobj.VoltageDAC = &HF000

        'prompt user for amplitude at 5 volt
        s = InputBox("Enter the output voltage at F000.")
        ' The DAC moves to 8000 before the cancel check, so cancelling the first prompt still
        ' leaves it at 8000; the second prompt is then read at this setting.
        DeviceObj.EPS.DAQobj.VoltageDAC = &H8000
        ' A cancelled prompt (empty answer) ends the calibration and stores nothing.
        If s = "" Then Exit Sub
        ' CSng throws on text that is not a number, and there is no Try here.
        amp5 = CSng(s)
        s = InputBox("Enter the output voltage at 8000.")
        If s = "" Then Exit Sub
        amp0 = CSng(s)
        ' Both readings are stored as strings: the 8000 reading goes into BRDU8 and the F000
        ' reading into BRDUF.
        DeviceObj.EPS.EpsEE.EESetField(clsEPS.EPSEEFLDS.BRDU8, CStr(amp0))
        DeviceObj.EPS.EpsEE.EESetField(clsEPS.EPSEEFLDS.BRDUF, CStr(amp5))
        grdEEPROM.Refresh()
    End Sub

    Private Sub cmdTestIOSpeed_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdTestIOSpeed.Click
        Dim Timer As New Stopwatch
        Try
            Timer.Start()
            ' The loop bounds are inclusive, so an entry of 10 gives 11 reads, and the label shows
            ' the total time for all of them.
            For i As Int16 = 0 To Short.Parse(txtFireIter.Text)
                Me.DeviceObj.PulseModEE.EEReceive()
            Next
            lblIOSpeed.Text = CStr(Timer.ElapsedMilliseconds)
        Catch ex As Exception
            ExceptionHandler(ex, ErrModId, "cmdTestIOSpeed")
        End Try
    End Sub

    Private Sub cmdToggleRelay_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdToggleRelay.Click
        Dim numtimes As Short
        Dim I As Short
        numtimes = Short.Parse(txtFireIter.Text)

        ' Each cycle ends in the QST state, and a count of zero or less runs no cycle.
        For I = 1 To numtimes
            Me.DeviceObj.PrepareForFire()
            Me.DeviceObj.PrepareForQST()
        Next I
    End Sub

    Private Sub frmDiag_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
        grdEEPROM.Refresh()
    End Sub

    Private Sub frmDiag_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Try
            With DeviceObj
                Me.chkAllowEEPromCheck.CheckState = .AllowCheckEEPROM

                ' Clearing first keeps a repeated Load from adding the EEPROMs a second time.
                EEPROMS.Clear()
                EEPROMS.Add(DeviceObj.EPS.EpsEE)
                EEPROMS.Add(DeviceObj.PulseModEE)
                cmbEEPROM.Items.Clear()
                For i As Int16 = 0 To EEPROMS.Count - 1
                    cmbEEPROM.Items.Add(EEPROMS.Item(i).ID)
                Next
                ' Setting the index raises SelectedIndexChanged, which binds grdEEPROM to the
                ' first EEPROM's table.
                cmbEEPROM.SelectedIndex = 0
            End With

            AuxRegList.Columns.Add("Register", GetType(String))
            AuxRegList.Columns.Add("Value", GetType(Boolean))
            RelayRegList.Columns.Add("Register", GetType(String))
            RelayRegList.Columns.Add("Value", GetType(Boolean))

            CtlRegList.Columns.Add("Register", GetType(String))
            CtlRegList.Columns.Add("Value", GetType(Boolean))

            ' Row order is bit order, from SDATA as bit 0 to RLEN as bit 7, because RefreshGrid
            ' and the bit write both use the row index as the bit number.
            CtlRegList.Rows.Add("SDATA", False)
            CtlRegList.Rows.Add("SCLK", False)
            CtlRegList.Rows.Add("S1", False)
            CtlRegList.Rows.Add("S2", False)
            CtlRegList.Rows.Add("S3", False)
            CtlRegList.Rows.Add("RLSTB", False)
            CtlRegList.Rows.Add("ACSTB", False)
            CtlRegList.Rows.Add("RLEN", False)

            AuxRegList.Clear()
            For i As Int16 = 0 To 7
                ' In VB, + binds tighter than &, so the names come out as AC1 to AC8, and the 0 is
                ' stored in the Boolean column as False.
                AuxRegList.Rows.Add("AC" & i + 1, 0)
            Next
            For i As Int16 = 0 To 7
                RelayRegList.Rows.Add("EN" & i + 1, 0)
            Next

            grdRelays.DataSource = RelayRegList.DefaultView
            ' The Tag holds the register address that RefreshGrids and the bit write read back
            ' with CShort.
            grdRelays.Tag = clsDAQCom.REGADDR.REGRLEN
            grdAuxilary.DataSource = AuxRegList.DefaultView
            grdAuxilary.Tag = clsDAQCom.REGADDR.REGAC
            grdCtlReg.DataSource = CtlRegList.DefaultView
            grdCtlReg.Tag = clsDAQCom.REGADDR.REGCTL

            RefreshGrids()
            ' The same handler also serves CellContentClick through its Handles clause, so a check
            ' box toggle reaches the hardware in either case.
            AddHandler grdCtlReg.CurrentCellDirtyStateChanged, AddressOf CurrentCellDirtyStateChanged
            AddHandler grdAuxilary.CurrentCellDirtyStateChanged, AddressOf CurrentCellDirtyStateChanged
            AddHandler grdRelays.CurrentCellDirtyStateChanged, AddressOf CurrentCellDirtyStateChanged

        Catch ex As Exception
            ExceptionHandler(ex, ErrModId, "Load")
        End Try

    End Sub

    Private Sub RefreshGrid(ByVal addr As Int16, ByVal ctl As DataTable)

        Dim i As Integer
        ' Reads all eight bits of the register, starting at bit 0.
        Dim myreg As Int16 = DeviceObj.EPS.DAQobj.GetRegBits(addr, 0, 8)
        For i = 0 To 7
            ' Masks out bit i and shifts it down to 0 or 1; for a register of 5, bit 2 gives (5
            ' And 4) \ 4 = 1, which is True, and bit 1 gives 0, which is False.
            ctl.Rows(i).Item(1) = (myreg And ((1 << i))) \ (1 << i)
        Next

    End Sub

    Private Sub RefreshGrids()
        RefreshGrid(CShort(grdCtlReg.Tag), CtlRegList)
        RefreshGrid(CShort(grdAuxilary.Tag), AuxRegList)
        RefreshGrid(CShort(grdRelays.Tag), RelayRegList)

    End Sub


    Private Sub grdEEProm_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        grdEEPROM.Update()

    End Sub
    Public Sub mnuPrint_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuPrint.Click
        ' The two print menu items differ only in the Boolean third argument, and both act on the
        ' EEPROM selected in the combo box.
        modMain.PrintEEPROM(DeviceObj, EEPROMS, False, CShort(cmbEEPROM.SelectedIndex))
    End Sub
    Public Sub mnuPrintPreview_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuPrintPreview.Click
        modMain.PrintEEPROM(DeviceObj, EEPROMS, True, CShort(cmbEEPROM.SelectedIndex))
    End Sub
    Private Sub txtRawAmp_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtRawAmp.KeyPress
        ' Enter applies the text as a hexadecimal DAC value, so "8000" sets 32768; a null
        ' character is marked handled.
        If eventArgs.KeyChar = ChrW(13) Then
            DeviceObj.EPS.DAQobj.VoltageDAC = Integer.Parse(txtRawAmp.Text, Globalization.NumberStyles.HexNumber)
        ElseIf eventArgs.KeyChar = ChrW(0) Then
            eventArgs.Handled = True
        End If
    End Sub


    ''' <summary>
    ''' Leaving the box also applies the value, so pressing Enter and then tabbing away writes the
    ''' same value twice.
    ''' </summary>
    Private Sub txtRawAmp_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtRawAmp.Leave
        DeviceObj.EPS.DAQobj.VoltageDAC = Integer.Parse(txtRawAmp.Text, Globalization.NumberStyles.HexNumber)
    End Sub

    Private Sub txtVoltage_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtVoltage.KeyPress
        If eventArgs.KeyChar = ChrW(13) Then
            SetESDVoltage()
        ElseIf eventArgs.KeyChar = ChrW(0) Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Runs on Leave, on Enter and whenever the calibration box is toggled, so toggling re-sends
    ''' the current text; empty or non-numeric text makes Single.Parse throw.
    ''' </summary>
    Private Sub SetESDVoltage() Handles txtVoltage.Leave
        Dim v As Single
        v = Single.Parse(txtVoltage.Text)
        If chkApplyWaveformCal.Checked = True Then
            v = DeviceObj.AdjustedVoltage(v)
        End If
        DeviceObj.EPS.Voltage = v
    End Sub

    Private Sub cmbEEPROM_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbEEPROM.SelectedIndexChanged
        ' SelectedIndex is -1 while the items are cleared, and indexing EEPROMS with it would
        ' fail.
        If cmbEEPROM.SelectedIndex = -1 Then Exit Sub
        grdEEPROM.DataSource = EEPROMS(cmbEEPROM.SelectedIndex).EETable.DefaultView
    End Sub

    ' A click on a check box cell comes here too, since Mono's grid raises no
    ' CurrentCellDirtyStateChanged for it.
    Private Sub CurrentCellDirtyStateChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles grdCtlReg.CellContentClick, grdAuxilary.CellContentClick, grdRelays.CellContentClick
        Dim dg As DataGridView
        dg = CType(sender, DataGridView)

        ' Only the Value column with rows 0 to 7 maps to register bits, so clicks on the name
        ' column are ignored.
        If dg.CurrentCell.ColumnIndex = 1 And dg.CurrentCell.RowIndex >= 0 And dg.CurrentCell.RowIndex <= 7 Then
            ' Committing first puts the new check state into the cell's Value; without it, the bit
            ' written would be the state from before the click.
            dg.CommitEdit(DataGridViewDataErrorContexts.Commit)
            ' Writes a single bit at the clicked row's position in the register whose address is
            ' held in the grid's Tag.
            DeviceObj.EPS.DAQobj.SetSerRegBits(CShort(dg.Tag), CShort(dg.CurrentCell.RowIndex), 1, CByte(dg.CurrentCell.Value))
        End If
    End Sub
    Private Sub chkApplyWaveformCal_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkApplyWaveformCal.CheckedChanged
        SetESDVoltage()
    End Sub

    Private Sub btnToggleRPlus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnToggleRPlus.Click
        ' The field comes back as text and is used as a sleep time in milliseconds.
        Dim rplusdelay As Integer = CInt(DeviceObj.PulseModEE.EEGetField(clsEEPROM.PulseModEEField.ffRCtlPlsLeng))
        Dim iters As Long = CLng(txtFireIter.Text)
        ' Disabled only once both values are read, so a bad one leaves the button usable.
        btnToggleRPlus.Enabled = False
        Dim pass As Long
        Dim progtime As Single
        progtime = 1000 'milliseconds
        Dim d As New Stopwatch
        d.Restart()
        ' Each pass holds play for rplusdelay and then releases it for rplusdelay, so a 50 ms
        ' field with 10 iterations takes about one second.
        For pass = 1 To iters
            DeviceObj.EPS(0) = 1 ' Press play
            System.Threading.Thread.Sleep(rplusdelay)
            DeviceObj.EPS(0) = 0  ' Release play
            System.Threading.Thread.Sleep(rplusdelay)
            ' The progress bar is updated at most about once a second; pass 30 of 120 shows 25.
            If d.ElapsedMilliseconds > progtime Then
                ProgressBar1.Value = CInt(100 * CSng(pass) / CSng(iters))
                ' DoEvents keeps the form responsive during the loop but can let it close, so the
                ' IsDisposed check stops the loop before it touches disposed controls.
                Application.DoEvents()
                If Me.IsDisposed Then Exit For
                d.Restart()
            End If
        Next
        btnToggleRPlus.Enabled = True
    End Sub
End Class
