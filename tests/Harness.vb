Imports System.Reflection
Imports NationalInstruments.DAQmx

''' <summary>
''' The host's part in the tests: a listener of clsHOption that keeps what it is told and answers
''' UserMsgBox from Answers (Cancel when it has none).
''' </summary>
Public Class TestHost
    Public ReadOnly Messages As New List(Of String)
    Public ReadOnly Prompts As New List(Of String)
    Public ReadOnly Events As New List(Of String)
    Public ReadOnly Answers As New Queue(Of MsgBoxResult)

    Public WriteOnly Property Message As String
        Set(ByVal value As String)
            Messages.Add(value)
        End Set
    End Property

    Public Property Progress As Short

    Public Sub DoEvent(ByVal sender As Object, ByVal eventName As String, ByVal value As Object)
        Events.Add(eventName & "=" & CStr(value))
    End Sub

    Public Function UserMsgBox(ByVal Prompt As String, ByVal style As MsgBoxStyle, ByVal title As String, ByVal n As Integer) As MsgBoxResult
        Prompts.Add(Prompt)
        Return If(Answers.Count > 0, Answers.Dequeue(), MsgBoxResult.Cancel)
    End Function
End Class

''' <summary>
''' Each test gets a simulated EPS-100 of its own: a new folder with the shipped EEPROM images
''' (an EPS MAIN board and an EPS-HBM module), on the one card Dev1.
''' </summary>
Public MustInherit Class BoxTest
    Implements IDisposable

    Protected ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "eps100test-" & Guid.NewGuid().ToString("N"))
    Protected ReadOnly Host As New TestHost
    Protected ReadOnly Box As Eps100Box = Eps100Box.OnCard("Dev1")
    Protected HOption As EPS100Lib.clsHOption

    ''' <summary>Where the running plug-in keeps its parameters and its report files.</summary>
    Protected Shared ReadOnly AppData As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData),
        GetType(EPS100Lib.clsHOption).Assembly.GetCustomAttribute(Of AssemblyCompanyAttribute)().Company, "EPS100Lib")

    Protected Sub New()
        Directory.CreateDirectory(Folder)
        For Each image In Directory.GetFiles(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "box"))
            File.Copy(image, Path.Combine(Folder, Path.GetFileName(image)))
        Next
        Environment.SetEnvironmentVariable("EPS100SIM_DIR", Folder)
        Environment.SetEnvironmentVariable("EPS100SIM_CARDS", Nothing)
        Box.Log.Clear()
    End Sub

    ''' <summary>What the host does first: create clsHOption, listen to it and initialize it.</summary>
    Protected Sub Start()
        HOption = New EPS100Lib.clsHOption
        HOption.AddNotifier(Host)
        HOption.Initialize3("*", Host)
        Box.Log.Clear()
    End Sub

    ''' <summary>Starts and opens the diagnostics window as the host's ShowDiagnostics does.</summary>
    Protected Function OpenDiagnostics() As Form
        Start()
        HOption.ShowDiagnostics()
        Return OpenForm("frmDiag")
    End Function

    Protected Sub PowerOff(ByVal off As Boolean)
        If off Then File.WriteAllText(Path.Combine(Folder, "power.off"), "") Else File.Delete(Path.Combine(Folder, "power.off"))
    End Sub

    ''' <summary>Rewrites the module EEPROM's Board ID, as when another module is plugged in.</summary>
    Protected Sub ChangeModule(ByVal boardID As String)
        Dim image() As Byte = File.ReadAllBytes(Path.Combine(Folder, "pulse.eeprom"))
        Text.Encoding.ASCII.GetBytes(boardID.PadRight(8)).CopyTo(image, 0)
        File.WriteAllBytes(Path.Combine(Folder, "pulse.eeprom"), image)
    End Sub

    ''' <summary>Writes a module EEPROM through the plug-in's own layout and EESend.</summary>
    Protected Sub WriteModule(ByVal oldStyle As Boolean, ByVal ParamArray fields() As String)
        Dim pulseModule = HOption.Hardware().ptrPulseMod
        If oldStyle Then pulseModule.InitOldModuleEEPROM() Else pulseModule.InitNewModuleEEPROM()
        For i As Short = 0 To CShort(fields.Length - 1)
            If fields(i) IsNot Nothing Then pulseModule.PulseModEE.EESetField(i, fields(i))
        Next
        pulseModule.PulseModEE.EESend()
    End Sub

    ''' <summary>The DAC values loaded since the log was last cleared.</summary>
    Protected Function DacLoads() As List(Of String)
        Return Box.Log.Where(Function(l) l.StartsWith("DAC")).Select(Function(l) l.Substring(6)).ToList()
    End Function

    ''' <summary>How many pulses were fired: relay 7 (bit 6) went on.</summary>
    Protected Function Pulses() As Integer
        Dim count As Integer, before As Integer
        For Each line In Box.Log.Where(Function(l) l.StartsWith("relays"))
            Dim now As Integer = Convert.ToInt32(line.Substring(9), 16)
            If (now And &H40) <> 0 AndAlso (before And &H40) = 0 Then count += 1
            before = now
        Next
        Return count
    End Function

    Protected Shared Function Find(ByVal form As Form, ByVal name As String) As Object
        Return form.Controls.Find(name, True).FirstOrDefault()
    End Function

    Protected Shared Function OpenForm(ByVal name As String) As Form
        Return Application.OpenForms.Cast(Of Form)().Last(Function(f) f.Name = name)
    End Function

    Public Overridable Sub Dispose() Implements IDisposable.Dispose
        For Each form In Application.OpenForms.Cast(Of Form)().ToList()
            form.Close()
        Next
        If HOption IsNot Nothing AndAlso HOption.Hardware() IsNot Nothing Then HOption.Terminate()
        Directory.Delete(Folder, True)
    End Sub
End Class

''' <summary>Works the plug-in's windows as a user does: keys, and answers to its dialogs.</summary>
Public Module UserActions
    Public Sub PressKey(ByVal target As Control, ByVal key As Keys)
        Dim onKeyUp = GetType(Control).GetMethod("OnKeyUp", BindingFlags.NonPublic Or BindingFlags.Instance)
        onKeyUp.Invoke(target, {New KeyEventArgs(key)})
    End Sub

    ''' <summary>A click with the mouse, where PerformClick is not to be had.</summary>
    Public Sub ClickOn(ByVal target As Control)
        Dim onClick = GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance)
        onClick.Invoke(target, {EventArgs.Empty})
    End Sub

    ''' <summary>A click on a grid cell's content, such as its check box.</summary>
    Public Sub ClickOnCell(ByVal grid As DataGridView, ByVal row As Integer, ByVal column As Integer)
        grid.CurrentCell = grid.Rows(row).Cells(column)
        Dim onCellContentClick = GetType(DataGridView).GetMethod("OnCellContentClick", BindingFlags.NonPublic Or BindingFlags.Instance)
        onCellContentClick.Invoke(grid, {New DataGridViewCellEventArgs(column, row)})
    End Sub

    Public Sub TypeEnter(ByVal box As Control, ByVal text As String)
        box.Text = text
        Dim onKeyPress = GetType(Control).GetMethod("OnKeyPress", BindingFlags.NonPublic Or BindingFlags.Instance)
        onKeyPress.Invoke(box, {New KeyPressEventArgs(ChrW(13))})
    End Sub

    ''' <summary>
    ''' Calls answer with each dialog that opens over owner while action runs, until it is closed.
    ''' </summary>
    Public Sub WithDialogs(ByVal owner As Form, ByVal answer As Action(Of Form), ByVal action As Action)
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick,
            Sub()
                Dim dialog = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Modal AndAlso f.Visible AndAlso f IsNot owner)
                If dialog IsNot Nothing Then answer(dialog)
            End Sub
        timer.Start()
        Try
            action()
        Finally
            timer.Dispose()
        End Try
    End Sub
End Module
