''' <summary>
''' Form for firing a single pulse at the voltage typed in txtVoltage, and for aborting it, through
''' the shared DeviceObj. The caller must assign DeviceObj before the form loads, since Load and
''' every button handler dereference it. Fire first confirms the module type, then swaps the button
''' states around the blocking Fire_Pulse call. Escape and Enter reuse the Abort and Fire handlers.
''' </summary>
Friend Class frmEPS
    Public DeviceObj As clsESD

    Private Sub btnClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub cmdAbort_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAbort.Click
        DeviceObj.PrepareForQST()

        cmdFire.Enabled = True
    End Sub

    Private Sub cmdFire_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdFire.Click
        If DeviceObj.ConfirmModuleType Then
            cmdFire.Enabled = False
            cmdAbort.Enabled = True

            ' Val reads only the leading number, so "12abc" gives 12 and text with no number gives
            ' 0; the buttons stay swapped until this call returns.
            Call DeviceObj.Fire_Pulse(Val(txtVoltage.Text), 1)

            cmdFire.Enabled = True
            cmdAbort.Enabled = False
        Else
            gUserMsgBox("Module type was changed, without restarting software. Firing will not commence." + vbCr + "Please restart the software.", MsgBoxStyle.Exclamation, "EPS100Lib")
        End If
    End Sub

    Private Sub frmEPS_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        Select Case eventArgs.KeyCode
            Case System.Windows.Forms.Keys.Escape
                ' Calling the click handlers directly runs the same code as the buttons.
                cmdAbort_Click(cmdAbort, New System.EventArgs())
            Case System.Windows.Forms.Keys.Enter
                cmdFire_Click(cmdFire, New System.EventArgs())
        End Select
    End Sub

    Private Sub frmEPS_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        If DeviceObj.ptrEPS IsNot Nothing Then
            Me.Text = "EPS-100 " + CStr(My.Application.Info.Version.Major) + "." + CStr(My.Application.Info.Version.Minor) + "." + CStr(My.Application.Info.Version.Revision) + " " + My.Application.Info.Description + " | Module Type <" + DeviceObj.ptrPulseMod.PulseModuleType + ">"
        End If
    End Sub

End Class
