''' <summary>The user menu, frmEPS, as ShowUserMenu opens it.</summary>
Public Class UserMenuTests
    Inherits BoxTest

    Private Function OpenUserMenu() As Form
        Start()
        HOption.ShowUserMenu()
        Return OpenForm("frmEPS")
    End Function

    <Fact>
    Public Sub FireButtonAndEnter_FireAtTheTypedAmplitude_ThenReturnToZero()
        Dim menu = OpenUserMenu()
        ' The title ends with the detected module type.
        Assert.EndsWith("| Module Type <EPS-HBM>", menu.Text)
        Find(menu, "txtVoltage").Text = "45"

        Find(menu, "cmdFire").PerformClick()
        Assert.Equal({"B800", "8000"}, DacLoads())
        Assert.Equal(1, Pulses())

        Box.Log.Clear()
        ' Enter on the form fires the same way as the button, with the same two DAC loads and one
        ' pulse.
        PressKey(menu, Keys.Enter)
        Assert.Equal({"B800", "8000"}, DacLoads())
        Assert.Equal(1, Pulses())
    End Sub

    <Fact>
    Public Sub AmplitudeThatIsNotANumber_FiresAtZeroVolts()
        Dim menu = OpenUserMenu()
        Find(menu, "txtVoltage").Text = "ten"
        Find(menu, "cmdFire").PerformClick()

        ' Non-numeric text is taken as zero volts, so both loads are 8000.
        Assert.Equal({"8000", "8000"}, DacLoads())
        Assert.Equal(1, Pulses())
    End Sub

    <Fact>
    Public Sub ChangedModuleType_IsRefusedWithAMessage()
        Dim menu = OpenUserMenu()
        ' A module changed after the menu opened makes Fire refuse with a prompt and leave the box
        ' untouched.
        ChangeModule("EPS-MM")
        Find(menu, "cmdFire").PerformClick()

        Assert.Single(Host.Prompts, Function(p) p.StartsWith("Module type was changed"))
        Assert.Empty(Box.Log)
    End Sub

    <Fact>
    Public Sub EscapeAborts_ToQst_CloseClosesTheMenu()
        Dim menu = OpenUserMenu()
        HOption.Hardware().PrepareForFire()
        ' PrepareForFire leaves relays at B1; Escape on the menu then clears every relay.
        Assert.Equal(&HB1, Box.Relays)

        PressKey(menu, Keys.Escape)
        Assert.Equal(0, Box.Relays)

        Find(menu, "btnClose").PerformClick()
        Assert.True(menu.IsDisposed)
    End Sub
End Class
