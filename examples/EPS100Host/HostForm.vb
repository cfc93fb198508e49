''' <summary>
''' The example host: creates clsHOption, listens to it (Message, Progress, DoEvent), answers its
''' messages (UserMsgBox) and calls it from one button a host call.
''' </summary>
Public Class HostForm
    Inherits Form

    ''' <summary>
    ''' The plug-in object every button calls into; it exists from the form's construction, but only
    ''' Initialize3 sets the initialized flag that OnFormClosed checks.
    ''' </summary>
    Private ReadOnly HOption As New EPS100Lib.clsHOption
    Private ReadOnly txtCard As New TextBox With {.Text = "*"}
    Private ReadOnly txtVolts As New TextBox With {.Text = "1"}
    Private ReadOnly lstLog As New ListBox With {.Dock = DockStyle.Fill, .IntegralHeight = False}
    ''' <summary>
    ''' Set only after Initialize3 returns without throwing, so OnFormClosed calls Terminate only on
    ''' a plug-in that was initialized.
    ''' </summary>
    Private initialized As Boolean

    Public Shared Sub Main()
        Application.EnableVisualStyles()
        Application.Run(New HostForm)
    End Sub

    Public Sub New()
        Text = "EPS100Lib example host"
        ClientSize = New Size(640, 420)
        Dim bar As New FlowLayoutPanel With {.Dock = DockStyle.Top, .AutoSize = True}
        bar.Controls.Add(New Label With {.Text = "Card:", .AutoSize = True, .Anchor = AnchorStyles.Left})
        bar.Controls.Add(txtCard)
        AddButton(bar, "DetectAllNew", AddressOf DetectAllNew)
        AddButton(bar, "Initialize3", AddressOf Initialize3)
        AddButton(bar, "ShowUserMenu", Sub() HOption.ShowUserMenu())
        AddButton(bar, "ShowDiagnostics", Sub() HOption.ShowDiagnostics())
        AddButton(bar, "CheckHealth", AddressOf CheckHealth)
        AddButton(bar, "Recover", AddressOf Recover)
        AddButton(bar, "Status", Sub() Log("Status " & HOption.Status & ", Present " & HOption.Present))
        AddButton(bar, "Fire Pulse (V)", AddressOf FirePulse)
        bar.Controls.Add(txtVolts)
        Controls.Add(lstLog)
        Controls.Add(bar)
        ' Registers the form itself with the plug-in; the public members in the region below take
        ' its messages, progress, events and message boxes.
        HOption.AddNotifier(Me)
    End Sub

    Private Sub AddButton(ByVal bar As Control, ByVal caption As String, ByVal action As Action)
        Dim button As New Button With {.Text = caption, .AutoSize = True}
        ' The lambda drops Click's sender and arguments so any parameterless Action can serve as
        ' the handler.
        AddHandler button.Click, Sub() action()
        bar.Controls.Add(button)
    End Sub

    Private Sub Log(ByVal line As String)
        lstLog.Items.Add(line)
        ' Scrolls the list so the newest line stays in view.
        lstLog.TopIndex = lstLog.Items.Count - 1
    End Sub

#Region " What the plug-in calls back "
    Public WriteOnly Property Message As String
        Set(ByVal value As String)
            Log("Message: " & value)
        End Set
    End Property

    Public WriteOnly Property Progress As Short
        Set(ByVal value As Short)
            Log("Progress: " & value)
        End Set
    End Property

    Public Sub DoEvent(ByVal sender As Object, ByVal eventName As String, ByVal value As Object)
        Log("DoEvent: " & eventName & " = " & CStr(value))
    End Sub

    Public Function UserMsgBox(ByVal Prompt As String, ByVal style As MsgBoxStyle, ByVal title As String, ByVal n As Integer) As MsgBoxResult
        Log("UserMsgBox: " & Prompt)
        ' The log line is written before the modal box opens, and the button the user presses is
        ' returned to the plug-in as the result.
        Return MsgBox(Prompt, style, title)
    End Function
#End Region

    Private Sub DetectAllNew()
        Dim cards() As String = Nothing
        HOption.DetectAllNew(cards)
        ' DetectAllNew fills cards through its ByRef argument; element 0 is left out of the logged
        ' list.
        Log("Cards: " & String.Join(", ", cards.Skip(1)))
    End Sub

    Private Sub Initialize3()
        ' Passes the card name as typed (default "*") and the form; if this throws, initialized
        ' stays False.
        HOption.Initialize3(txtCard.Text, Me)
        initialized = True
        Log("Module type: " & HOption.Hardware().PulseModuleType)
    End Sub

    Private Sub CheckHealth()
        Dim description As String = ""
        Log("CheckHealth " & HOption.CheckHealth(description, 0) & " " & description)
    End Sub

    Private Sub Recover()
        Dim description As String = ""
        Log("Recover " & HOption.Recover(description))
    End Sub

    ''' <summary>Sets the host property list's Fire Pulse (V) on the object that it comes with.</summary>
    Private Sub FirePulse()
        Dim properties(,) As String = Nothing
        ' GetNewProperties2 fills properties as a two-dimensional array and returns the objects;
        ' only column 1 is used, with row 0 as the name shown in the log and row 1 as the property
        ' name set on objects(0).
        Dim objects As ArrayList = HOption.GetNewProperties2(properties)
        Try
            ' CallType.Let assigns the property by name; text that CSng cannot convert throws and
            ' lands in the Catch below.
            CallByName(objects(0), properties(1, 1), CallType.Let, CSng(txtVolts.Text))
            Log(properties(0, 1) & " " & txtVolts.Text & " fired")
        Catch ex As Exception
            ' Err.Number is set from the caught exception by the Visual Basic runtime.
            Log("Error " & Err.Number & ": " & ex.Message)
        End Try
    End Sub

    Protected Overrides Sub OnFormClosed(ByVal e As FormClosedEventArgs)
        If initialized Then HOption.Terminate()
        MyBase.OnFormClosed(e)
    End Sub
End Class
