' Presents the EPS-100 hardware through the iESDOption interface. Initialize creates a DAQ link,
' then an EPS board object and a pulse module, in that order, because the pulse module is
' initialized from the EPS object. A pulse follows one sequence: optionally prepare the module for
' firing, set the EPS voltage to the module-adjusted value, fire, drop the voltage to 0, then
' return the module to QST. Terminate releases the objects in reverse order, and progress events
' from the DAQ link and the pulse module are raised again as UpdateUserProgress.
Imports Q97Shared

<System.Runtime.InteropServices.ComVisible(True), System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)> _
Public Class clsESD
    Implements Q97Shared.iESDOption
    Dim mvarID As String
    ''' <summary>
    ''' FireSinglePulse rejects requests outside this range with error 1001.
    ''' </summary>
    Dim _ESDMin As Single = -100
    Dim _ESDMax As Single = 100
    Dim _ESDInc As Single = 0.003

    Const ErrModID As String = "clsESD: "
#Region "Virtual ESD Tester Options"
    ''' <summary>
    ''' Bit mask; when the ValidationEnum.VOESDPULSE bit is set, FireSinglePulse returns without
    ''' touching the hardware.
    ''' </summary>
    Public ValidateOption As Integer
    ''' <summary>
    ''' When True, Fire_Pulse and FireSinglePulse skip PrepareForFire and PrepareForQST, so the
    ''' caller must switch the module itself.
    ''' </summary>
    Public Property DontPrepareinFirePulse As Boolean = False

#End Region
    Private WithEvents DAQobj As clsDAQCom
    Private WithEvents objEPS As clsEPS
    Private WithEvents objPulseMod As clsPulseModule

    Public Event UpdateUserProgress(ByRef state As String, ByRef prog As Int16)
    Public ReadOnly Property ptrDaQObj() As clsDAQCom
        Get
            Return DAQobj
        End Get
    End Property
    Public ReadOnly Property Present() As Boolean
        Get
            ' True only when the DAQ link, the EPS board and the pulse module all report present;
            ' the objects are created by Initialize.
            Return DAQobj.Present And objEPS.Present And objPulseMod.Present
        End Get
    End Property
    Public ReadOnly Property ptrPulseMod() As clsPulseModule
        Get
            Return objPulseMod
        End Get
    End Property
    Public ReadOnly Property ptrEPS() As clsEPS
        Get
            Return objEPS
        End Get
    End Property
    Public ReadOnly Property ID() As String
        Get
            Return mvarID
        End Get
    End Property
    Public ReadOnly Property ESDMax() As Single Implements iESDOption.ESDMax
        Get
            Return _ESDMax
        End Get
    End Property
    Public ReadOnly Property ESDMin() As Single Implements iESDOption.ESDMin
        Get
            Return _ESDMin
        End Get
    End Property
    Public ReadOnly Property ESDInc() As Single Implements iESDOption.ESDInc
        Get
            Return _ESDInc
        End Get
    End Property
    ''' <summary>
    ''' Unlike FireSinglePulse, this checks neither the ESD range nor ValidateOption, and passes
    ''' Iter through as the pulse count.
    ''' </summary>
    Public Sub Fire_Pulse(ByVal Voltage As Double, Optional ByVal Iter As Integer = 1)
        If Not DontPrepareinFirePulse Then objPulseMod.PrepareForFire()

        objEPS.Voltage = objPulseMod.AdjustedVoltage(Voltage)
        objPulseMod.FirePulse(Iter)
        objEPS.Voltage = 0
        If Not DontPrepareinFirePulse Then objPulseMod.PrepareForQST()

    End Sub
    Public Property FireSinglePulse() As Single Implements Q97Shared.iESDOption.FireSinglePulse
        Get
            ' Returns Nothing, which is 0 for a Single, so reading gives no information about the
            ' last pulse.
            Return Nothing
        End Get
        Set(ByVal value As Single)
            ' Zero means no pulse; e.g. 50 fires once at the adjusted 50, while 150 raises error
            ' 1001 before any hardware call.
            If value <> 0 Then
                If value < ESDMin Or value > ESDMax Then
                    Err.Raise(1001, ErrModID, "ESD Fire Pulse: Value must be within " & ESDMin.ToString & " .. " & ESDMax.ToString)
                End If


                If (ValidateOption And ValidationEnum.VOESDPULSE) <> 0 Then GoTo NoFire
                If Not DontPrepareinFirePulse Then objPulseMod.PrepareForFire()

                objEPS.Voltage = objPulseMod.AdjustedVoltage(value)
                objPulseMod.FirePulse(1)
                objEPS.Voltage = 0
                If Not DontPrepareinFirePulse Then objPulseMod.PrepareForQST()
            End If
NoFire:
        End Set
    End Property

    Public Function Initialize(ByRef dev As String) As String Implements iESDOption.initialize
        Dim retstr As String = ""
        Try
            ' Calling Initialize again first terminates the previous DAQ link.
            If DAQobj IsNot Nothing Then DAQobj.Terminate()

            DAQobj = New clsDAQCom()
            DAQobj.Initialize(dev)


            objEPS = New clsEPS()
            objPulseMod = New clsPulseModule()

            ' Must run before objPulseMod.Initialize, which receives the EPS object.
            objEPS.Initialize(DAQobj)


            If objEPS.Present Then
                RaiseEvent UpdateUserProgress("EPS-100 Main Board Detected", 0)
            Else
                RaiseEvent UpdateUserProgress("EPS-100 Main Board NOT FOUND", 0)
                ' Without the main board the result is "NONE"; when it is present, the pulse
                ' module type replaces it below.
                retstr = "NONE"
            End If

            objPulseMod.Initialize(objEPS)

            If objPulseMod.Present Then objPulseMod.PrepareForQST() 'Set Image for Pulse Module and cycle Tx/Rx driver


            If objEPS.Present Then retstr = objPulseMod.PulseModuleType

        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "Initialize")
        End Try

        Return retstr
    End Function
    Public Sub Terminate() Implements iESDOption.terminate

        If objPulseMod IsNot Nothing Then
            objPulseMod.Terminate()
            objPulseMod = Nothing
        End If

        If objEPS IsNot Nothing Then
            objEPS.Voltage = 0
            objEPS.Terminate()
        End If
        ' Cleared even when it was already Nothing, so Terminate can be called twice.
        objEPS = Nothing

        If DAQobj IsNot Nothing Then DAQobj.Terminate()
        DAQobj = Nothing
    End Sub
    Public Sub New()
        mvarID = "EPS100"

    End Sub
    Public Sub AdjustResistance(ByRef aimedRes As Single, ByRef Before As Boolean) Implements iESDOption.AdjustResistance
        If Before Then
            ' Before adds the module offset and After subtracts it, so for a fixed offset a pair
            ' restores the value: 100 with offset 2 gives 102, then 100.
            aimedRes += objPulseMod.ResOffset()
        Else
            aimedRes -= objPulseMod.ResOffset()
        End If
    End Sub
    Public Function ConfirmModuleType() As Boolean Implements iESDOption.ConfirmModuleType
        ' Without AllowCheckEEPROM the comparison uses the last copy read from the EEPROM.
        If objPulseMod.AllowCheckEEPROM Then
            objPulseMod.PulseModEE.EEReceive()
        End If
        ' Compares the board ID read from the module EEPROM with the expected value in the write
        ' column.
        If objPulseMod.PulseModEE.EEGetReadField(clsPulseModule.PMDEFEEFLDS.BRDID) <> objPulseMod.PulseModEE.EEGetField(clsPulseModule.PMDEFEEFLDS.BRDID) Then
            Return False
        Else
            Return True
        End If
    End Function
    Public Sub PrepareForFire() Implements iESDOption.PrepareForFire
        objPulseMod.PrepareForFire()
    End Sub

    Public Sub PrepareForQST() Implements iESDOption.PrepareForQST
        objPulseMod.PrepareForQST()

    End Sub
    ''' <summary>
    ''' One handler serves both event sources, so callers see a single progress stream.
    ''' </summary>
    Private Sub DAQobj_UpdateUserFeedback(ByRef state As String, ByRef prg As Short) Handles DAQobj.UpdateUserFeedback, objPulseMod.UpdateUserFeedback
        RaiseEvent UpdateUserProgress(state, prg)
    End Sub
    Readonly Property PulseModuleType As String Implements iESDOption.PulseModuleType
        Get
            Return objPulseMod.PulseModuleType
        End Get
    End Property
End Class
