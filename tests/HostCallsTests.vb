Imports Q97Shared

''' <summary>The host's calls on clsHOption.</summary>
Public Class HostCallsTests
    Inherits BoxTest

    <Fact>
    Public Sub Initialize3_FindsMainBoardAndModule_TellsListenersButNotRemovedOnes()
        ' A second listener is added and then removed before Initialize3 runs, so its empty
        ' Messages list below shows that removal takes effect for every message sent during
        ' initialization.
        Dim removed As New TestHost
        HOption = New EPS100Lib.clsHOption
        HOption.AddNotifier(Host)
        HOption.AddNotifier(removed)
        HOption.RemoveNotifier(removed)
        HOption.Initialize3("*", Host)

        Assert.Equal("EPS-HBM", HOption.Hardware().PulseModuleType)
        Assert.True(HOption.Present)
        Assert.Equal(0, HOption.Status)
        ' One initialization against the shipped images sends exactly these three messages, in
        ' this order: the start, the EPS MAIN board and the new-style EPS-HBM module.
        Assert.Equal({"Initializing hardware", "EPS-100 Main Board Detected", "New Style 'EPS-HBM' Detected"}, Host.Messages)
        Assert.Empty(removed.Messages)
        Assert.Empty(Host.Prompts)
    End Sub

    <Fact>
    Public Sub Initialize3_OldStyleModule_IsReadWithTheOldLayout()
        Start()
        ' WriteModule rewrites the module EEPROM in the old layout with only field 0 set. The
        ' second Initialize3, on Dev1, must then pick the old layout from the image contents
        ' rather than keep the one Start found.
        WriteModule(True, "HBM")
        HOption.Initialize3("Dev1", Host)

        Dim pulseModule = HOption.Hardware().ptrPulseMod
        Assert.Contains("Old Style 'HBM' Detected", Host.Messages)
        Assert.False(pulseModule.NewPulseModule)
        ' The old layout gives 26 table rows, and BRDTC reads back as 10 although WriteModule set
        ' only the Board ID field.
        Assert.Equal(26, pulseModule.PulseModEE.EETable.Rows.Count)
        Assert.Equal("10", pulseModule.PulseModEE.EEGetReadField(clsPulseModule.PMOLDEEFLDS.BRDTC))
    End Sub

    <Fact>
    Public Sub Initialize3_WithoutModule_AsksTheHost_CancelLeavesItMissing()
        ' With the module EEPROM file gone the simulator finds no module. Host has no queued
        ' Answers, so UserMsgBox returns Cancel, the answer this test depends on.
        File.Delete(Path.Combine(Folder, "pulse.eeprom"))
        Start()

        Assert.Single(Host.Prompts, Function(p) p.StartsWith("Could not detect Waveform Module"))
        ' Only bit 0 of Status is checked; other bits are left free.
        Assert.Equal(1, HOption.Status And 1)
        Assert.False(HOption.Present)
    End Sub

    <Fact>
    Public Sub Initialize3_WithoutPower_AsksTheHost()
        ' The power.off marker in the simulator folder makes the box look unpowered to
        ' Initialize3.
        PowerOff(True)
        Start()

        Assert.Contains("EPS-100 Power is OFF or Interface Cable Not Connected.", Host.Prompts)
        Assert.False(HOption.Present)
    End Sub

    <Fact>
    Public Sub Initialize3_WithoutAppPtr_AsksThroughMsgBox()
        File.Delete(Path.Combine(Folder, "pulse.eeprom"))
        HOption = New EPS100Lib.clsHOption
        Dim titles As New List(Of String)
        ' No host is passed to Initialize3, so the prompt shows as a real modal dialog. With owner
        ' Nothing, WithDialogs checks every 100 ms for any visible modal form, records its title
        ' and closes it, which also lets Initialize3 return.
        WithDialogs(Nothing,
            Sub(dialog)
                titles.Add(dialog.Text)
                dialog.Close()
            End Sub,
            Sub() HOption.Initialize3("*", Nothing))

        ' Exactly one dialog opened, titled EPS100Lib, and Host heard nothing because it was never
        ' handed over.
        Assert.Equal({"EPS100Lib"}, titles)
        Assert.Empty(Host.Prompts)
    End Sub

    <Fact>
    Public Sub DetectAllNew_ListsOnlySupportedCardsFromIndexOne()
        ' Three simulated cards; only Dev2's model is dropped from the result.
        Environment.SetEnvironmentVariable("EPS100SIM_CARDS", "Dev1=PCI-6503;Dev2=PCI-6221;Dev3=PC-DIO24PNP")
        Dim cards() As String = Nothing
        Call New EPS100Lib.clsHOption().DetectAllNew(cards)

        ' Index 0 stays Nothing, and supported device names follow from index 1 in card order.
        Assert.Equal({Nothing, "Dev1", "Dev3"}, cards)
    End Sub

    <Fact>
    Public Sub Initialize3_OnAnUnsupportedCard_FindsNoBoard()
        ' The card list now holds only Dev2, a model DetectAllNew leaves out, so Initialize3 on
        ' Dev2 finds no supported interface board.
        Environment.SetEnvironmentVariable("EPS100SIM_CARDS", "Dev2=PCI-6221")
        HOption = New EPS100Lib.clsHOption
        HOption.AddNotifier(Host)
        HOption.Initialize3("Dev2", Host)

        Assert.Contains("Failed to identify an ESD specific NiDAQ interface board.", Host.Messages)
        Assert.False(HOption.Present)
    End Sub

    <Fact>
    Public Sub CheckHealth_FindsPowerLoss_RecoverInitializesAgain()
        Start()
        ' Both windows are opened so the power-loss check can be seen closing every open form.
        HOption.ShowUserMenu()
        HOption.ShowDiagnostics()
        Dim description As String = ""
        Assert.Equal(0, HOption.CheckHealth(description, 1))

        PowerOff(True)
        ' After power goes off, CheckHealth returns 2, fills the description, raises
        ' SuspendFlag=True once, sets Status to 4 and closes all forms.
        Assert.Equal(2, HOption.CheckHealth(description, 1))
        Assert.Equal("Power loss has been detected", description)
        Assert.Equal({"SuspendFlag=True"}, Host.Events)
        Assert.Equal(4, HOption.Status)
        Assert.Empty(Application.OpenForms)

        PowerOff(False)
        ' With power back, Recover returns 0, raises SuspendFlag=False after the earlier True and
        ' brings Status back to 0.
        Assert.Equal(0, HOption.Recover(description))
        Assert.Equal({"SuspendFlag=True", "SuspendFlag=False"}, Host.Events)
        Assert.Equal(0, HOption.Status)
    End Sub

    ''' <summary>Sets "Fire Pulse (V)" as the host does, on the object of the property list.</summary>
    Private Sub SetFirePulse(ByVal volts As Single)
        Dim properties(,) As String = Nothing
        ' Entries (0,1), (1,1) and (3,1) of the filled array give the property's label, the member
        ' name used with CallByName and its range. The first returned object owns that member, so
        ' setting it is what fires the pulse.
        Dim objects As ArrayList = HOption.GetNewProperties2(properties)
        Assert.Equal("Fire Pulse (V)", properties(0, 1))
        Assert.Equal("-100;100", properties(3, 1))
        CallByName(objects(0), properties(1, 1), CallType.Let, volts)
    End Sub

    <Fact>
    Public Sub FirePulseProperty_LoadsTheVoltage_FiresOnce_ReturnsToZero()
        Start()
        SetFirePulse(45)

        ' The first DAC load is the 45 V level. The second is 8000, the value the user menu loads
        ' for zero volts, so the output returns to zero after the single pulse and all relays end
        ' off.
        Assert.Equal({"B800", "8000"}, DacLoads())
        Assert.Equal(1, Pulses())
        Assert.Equal(0, Box.Relays)
    End Sub

    <Fact>
    Public Sub FirePulseProperty_OutOfRangeRaises1001_ValidationFiresNothing()
        Start()
        Dim number As Integer
        Try
            ' 100.5 lies outside -100;100, so the setter raises error 1001, which the Catch reads
            ' from Err.
            SetFirePulse(100.5)
        Catch ex As Exception
            number = Err.Number
        End Try
        Assert.Equal(1001, number)

        ' With ValidateOption set to VOESDPULSE, the same in-range set leaves the box untouched
        ' and the log empty.
        HOption.Hardware().ValidateOption = ValidationEnum.VOESDPULSE
        SetFirePulse(45)

        Assert.Empty(Box.Log)
    End Sub

    <Fact>
    Public Sub AdjustResistance_AddsAndRemovesTheDcdmResOffset()
        Start()
        ' This writes a new-style DCDM module with field 5 set to 12.5 and fields 2 to 4 left
        ' unset. Initialize3 runs again so the rewritten EEPROM is read.
        WriteModule(False, "EPS-DCDM", "C-A", Nothing, Nothing, Nothing, "12.5")
        HOption.Initialize3("*", Host)
        Dim device = HOption.Hardware()

        Dim resistance As Single = 100
        ' True adds the 12.5 offset, so 100 becomes 112.5; False subtracts it, back to 100.
        device.AdjustResistance(resistance, True)
        Assert.Equal(112.5!, resistance)
        device.AdjustResistance(resistance, False)
        Assert.Equal(100.0!, resistance)
    End Sub

    <Fact>
    Public Sub ConfirmModuleType_FailsOnceTheModuleEepromChanges()
        Start()
        Assert.True(HOption.Hardware().ConfirmModuleType())

        ' ConfirmModuleType checks the EEPROM as it is now. Rewriting the Board ID to EPS-MM makes
        ' it return False without a new Initialize3.
        ChangeModule("EPS-MM")
        Assert.False(HOption.Hardware().ConfirmModuleType())
    End Sub

    <Fact>
    Public Sub SetChannels_ID_EventInterests_UserControl()
        Start()
        ' Channels 0, 3 and 15 are accepted, while 16 throws IndexOutOfRangeException.
        HOption.SetChannels({0S, 3S, 15S})
        Assert.Equal("EPS100Lib.clsHOption", HOption.ID())
        Assert.Equal(3, HOption.EventInterests)
        Assert.Equal("", HOption.UserControl)
        Assert.Equal("", HOption.GetUserControlClass())
        Assert.Throws(Of IndexOutOfRangeException)(Sub() HOption.SetChannels({16S}))
    End Sub

    <Fact>
    Public Sub Terminate_StoresTheParameters_ZeroesTheVoltage_DisablesTheBoard()
        Start()
        ' With the voltage at 10 first, Terminate must load 8000 into the DAC and clear bit 7 of
        ' Control and bits 0 and 6 of Auxiliary. It must also write a parameters file, holding
        ' AllowCheckEEPROM, into the shared AppData folder.
        HOption.Hardware().ptrEPS.Voltage = 10
        HOption.Terminate()

        Assert.Equal(&H8000, Box.DAC)
        Assert.Equal(0, Box.Control And &H80)
        Assert.Equal(0, Box.Auxiliary And &H41)
        Assert.Contains("AllowCheckEEPROM", File.ReadAllText(Path.Combine(AppData, "EPS100Lib Parameters.xml")))
    End Sub
End Class
