''' <summary>The diagnostics window, frmDiag, as ShowDiagnostics opens it.</summary>
Public Class DiagnosticsTests
    Inherits BoxTest

    ''' <summary>
    ''' Index 1 of cmbEEPROM shows the pulse module's EEPROM table. Each row takes 8 bytes of the
    ''' image, padded with spaces, so row 2 sits at byte 16 and row 4 at byte 32.
    ''' </summary>
    <Fact>
    Public Sub ModuleEeprom_EditWriteReadAndCopy()
        Dim diag = OpenDiagnostics()
        Find(diag, "cmbEEPROM").SelectedIndex = 1
        Dim grid As DataGridView = Find(diag, "grdEEPROM")
        Dim table As DataTable = HOption.Hardware().ptrPulseMod.PulseModEE.EETable
        Assert.Same(table.DefaultView, grid.DataSource)

        grid.Rows(2).Cells(1).Value = "777"
        grid.EndEdit()
        Find(diag, "btnEEWrite").PerformClick()
        Dim image As String = Text.Encoding.ASCII.GetString(Box.EEPROM("pulse"))
        Assert.Equal("777     ", image.Substring(16, 8))
        Assert.Equal(table.Rows(4)(1).ToString().PadRight(8), image.Substring(32, 8))
        ' Row 4 is written from what the table holds, not left at this earlier content.
        Assert.NotEqual(" 2131   ", image.Substring(32, 8))

        Find(diag, "btnEERead").PerformClick()
        ' Reading fills column 2. Copy then moves column 2 into column 1, overwriting the 555.
        Assert.Equal("777     ", table.Rows(2)(2))

        table.Rows(2)(1) = "555"
        Find(diag, "btnCopy").PerformClick()
        Assert.Equal("777     ", table.Rows(2)(1))
    End Sub

    ''' <summary>
    ''' Row 2 keeps all eight digits. The eight bytes at 48 (row 6) must come out the same when the
    ''' values just read are copied back and written again.
    ''' </summary>
    <Fact>
    Public Sub MainEeprom_KeepsEightDigits_RewritingWhatWasReadKeepsTheCrc()
        Dim diag = OpenDiagnostics()
        Dim table As DataTable = HOption.Hardware().ptrEPS.EpsEE.EETable
        table.Rows(1)(1) = "A-A-LONGREV"
        table.Rows(2)(1) = "12345678"
        Find(diag, "btnEEWrite").PerformClick()
        Find(diag, "btnEERead").PerformClick()
        Assert.Equal("12345678", table.Rows(2)(2))
        Dim crc As String = Text.Encoding.ASCII.GetString(Box.EEPROM("main")).Substring(48, 8)

        Find(diag, "btnCopy").PerformClick()
        Find(diag, "btnEEWrite").PerformClick()
        Assert.Equal(crc, Text.Encoding.ASCII.GetString(Box.EEPROM("main")).Substring(48, 8))
    End Sub

    ''' <summary>
    ''' The expected loads are B800 for 45 V, 9C00 once waveform calibration with slope 2 is
    ''' applied, and the raw hex A000 sent unchanged.
    ''' </summary>
    <Fact>
    Public Sub Voltage_WithAndWithoutWaveformCal_AndRawDacInHex()
        Dim diag = OpenDiagnostics()
        HOption.Hardware().ptrPulseMod.PulseModEE.EESetField(clsPulseModule.PMNEWEEFLDS.HighPosSlp, "2")

        TypeEnter(Find(diag, "txtVoltage"), "45")
        ClickOn(Find(diag, "chkApplyWaveformCal"))
        TypeEnter(Find(diag, "txtRawAmp"), "A000")

        Assert.Equal({"B800", "9C00", "A000"}, DacLoads())
    End Sub

    <Fact>
    Public Sub Sweep_FiresAtEachStep()
        Dim diag = OpenDiagnostics()
        Find(diag, "txtFrom").Text = "0"
        Find(diag, "txtTo").Text = "2"
        Find(diag, "txtInc").Text = "1"
        Find(diag, "txtFireIter").Text = "2"
        Find(diag, "btnSweep").PerformClick()

        ' From 0 to 2 in steps of 1 gives three DAC loads, each fired twice: 3 × 2 = 6 pulses.
        Assert.Equal({"8000", "813F", "827D"}, DacLoads())
        Assert.Equal(6, Pulses())

        Box.Log.Clear()
        Find(diag, "txtTo").Text = "1"
        Find(diag, "txtInc").Text = "0.1"
        Find(diag, "btnSweep").PerformClick()
        ' Steps of 0.1 from 0 to 1 give 11 loads (0, 0.1 … 1.0); the last must equal the 1 V load
        ' of the first sweep, so the end point is reached despite rounding.
        Assert.Equal(11, DacLoads().Count)
        Assert.Equal("813F", DacLoads().Last())
    End Sub

    ''' <summary>
    ''' PrepareForFire sets relays 0xB1, and PrepareForQST clears them. Toggling the relay logs 0xB1
    ''' twice and ends at 0x00.
    ''' </summary>
    <Fact>
    Public Sub FirePulsePrepareAndRep_WorkTheRelays()
        Dim diag = OpenDiagnostics()
        Find(diag, "txtFireIter").Text = "2"
        Find(diag, "btnPrepareForFire").PerformClick()
        Assert.Equal(&HB1, Box.Relays)
        Find(diag, "btnFirePulse").PerformClick()
        Assert.Equal(2, Pulses())
        Find(diag, "btnPrepareForQST").PerformClick()
        Assert.Equal(0, Box.Relays)

        Box.Log.Clear()
        Find(diag, "cmdToggleRelay").PerformClick()
        Assert.Equal(2, Box.Log.Where(Function(l) l = "relays 0xB1").Count())
        Assert.Equal("relays 0x00", Box.Log.Last())
    End Sub

    <Fact>
    Public Sub ToggleRPlus_PressesAndReleasesEachTime()
        Dim diag = OpenDiagnostics()
        Find(diag, "txtFireIter").Text = ""
        ' An empty iteration count throws; with 3, bit 0x80 is set and cleared three times in
        ' turn.
        Assert.ThrowsAny(Of Exception)(Sub() Find(diag, "btnToggleRPlus").PerformClick())
        Find(diag, "txtFireIter").Text = "3"
        Find(diag, "btnToggleRPlus").PerformClick()

        Assert.Equal({"relays 0x80", "relays 0x00", "relays 0x80", "relays 0x00", "relays 0x80", "relays 0x00"}, Box.Log)
    End Sub

    <Fact>
    Public Sub RegisterTick_SetsThatBit_StatusShowsPower()
        Dim diag = OpenDiagnostics()
        ' Ticking row 2 sets bit 2 (0x04). On the auxiliary grid, row 0 gives 0x41, so 0x40 is
        ' already set there.
        ClickOnCell(Find(diag, "grdRelays"), 2, 1)
        Assert.Equal(&H4, Box.Relays)
        ClickOnCell(Find(diag, "grdAuxilary"), 0, 1)
        Assert.Equal(&H41, Box.Auxiliary)

        Find(diag, "btnReadStatusReg").PerformClick()
        ' 0x28 masks the status bits for power (0x20) and relay enable (0x08).
        Assert.Equal(&H28, CInt(Find(diag, "lblStatusReg").Text) And &H28)
    End Sub

    ''' <summary>
    ''' A cancelled prompt still gives the two DAC loads but leaves BRDU8 at "0". Answered prompts
    ''' take 88.5 first into BRDUF, then 0.5 into BRDU8.
    ''' </summary>
    <Fact>
    Public Sub Calibrate_StoresBothPromptsInU8AndUf_CancelStoresNothing()
        Dim diag = OpenDiagnostics()
        Dim mainEE = HOption.Hardware().ptrEPS.EpsEE
        WithDialogs(diag, Sub(dialog) CType(dialog.CancelButton, Button).PerformClick(),
            Sub() Find(diag, "cmdCalibrate").PerformClick())
        Assert.Equal({"F000", "8000"}, DacLoads())
        Assert.Equal("0", mainEE.EEGetField(clsEPS.EPSEEFLDS.BRDU8))

        Box.Log.Clear()
        Dim answers As New Queue(Of String)({"88.5", "0.5"})
        WithDialogs(diag,
            Sub(dialog)
                Dim input = dialog.Controls.OfType(Of TextBox)().First()
                input.Text = answers.Dequeue()
                CType(dialog.AcceptButton, Button).PerformClick()
            End Sub,
            Sub() Find(diag, "cmdCalibrate").PerformClick())

        Assert.Equal("0.5", mainEE.EEGetField(clsEPS.EPSEEFLDS.BRDU8))
        Assert.Equal("88.5", mainEE.EEGetField(clsEPS.EPSEEFLDS.BRDUF))
        Assert.Equal({"F000", "8000"}, DacLoads())
    End Sub

    <Fact>
    Public Sub TestIOSpeed_ShowsATime()
        Dim diag = OpenDiagnostics()
        Find(diag, "txtFireIter").Text = "3"
        Find(diag, "cmdTestIOSpeed").PerformClick()

        Assert.True(CDbl(Find(diag, "lblIOSpeed").Text) > 0)
    End Sub

    ''' <summary>
    ''' Unticking the check survives Terminate and reopening. With the check off, ConfirmModuleType
    ''' returns True even for module EPS-MM, and Finally ticks it again because the setting
    ''' persists.
    ''' </summary>
    <Fact>
    Public Sub AllowEepromCheck_IsKeptAcrossRuns()
        Dim diag = OpenDiagnostics()
        Dim allow As CheckBox = Find(diag, "chkAllowEEPromCheck")
        ClickOn(allow)
        HOption.Terminate()

        diag = OpenDiagnostics()
        allow = Find(diag, "chkAllowEEPromCheck")
        Try
            Assert.False(allow.Checked)
            ChangeModule("EPS-MM")
            Assert.True(HOption.Hardware().ConfirmModuleType())
        Finally
            ClickOn(allow)
        End Try
    End Sub
End Class
