Option Strict Off
Option Explicit On
''' <summary>
''' Exposed to COM with an AutoDual class interface, so host clients can late-bind to these public
''' members.
''' </summary>
<System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual), System.Runtime.InteropServices.ComVisible(True)> Public Class clsHOption
	
	Private Const ErrModID As String = "clsHOption: "
	
	''' <summary>
	''' Values are powers of two so they can be combined with Or, as in EventInterests.
	''' </summary>
	Private Enum eEventInt
		eCheckHealth = 1
		eRecover = 2 '= 1 * 2
		eStartStop = 4 '= 2 * 2
		eConnectHead = 8 '= 4 * 2
		eSetupOpenClose = 16 '= 8 * 2
	End Enum
	
	''' <summary>
	''' Bit flags; Status combines Missing and Suspended with Or, e.g. 1 Or 4 = 5.
	''' </summary>
	Private Enum HDWOptStat As Short
		Missing = 1
		DeadUnrec = 2
		Suspended = 4
		SkipCheckHealth = 8
		AppBusy = 16
	End Enum

    Private Notifier As New Collections.Generic.List(Of Object)

	''' <summary>
	''' Sixteen entries, indices 0 to 15; channel numbers outside that range throw
	''' IndexOutOfRangeException in SetChannels and isMyChannel.
	''' </summary>
	Private channelLUT(15) As Boolean
	Private PeriphName As String
	Private HDWSuspended As Short
	
	Private objFrmDiag As New frmDiag
	Private objFrmUser As New frmEPS
    ''' <summary>
    ''' WithEvents makes the new clsESD assigned in Initialize3 raise UpdateUserProgress into the
    ''' handler below.
    ''' </summary>
    Private WithEvents curHDW As clsESD
    Private mvarChannels() As Short 'local copy
	
	Public Sub AddNotifier(ByRef obj As Object)
		' Guards against double registration so each listener is notified once per update.
		If Notifier.Contains(obj) = False Then
			Notifier.Add(obj)
		End If
	End Sub
	
	Public Sub RemoveNotifier(ByRef obj As Object)
		If Notifier.Contains(obj) = True Then
			Notifier.Remove(obj)
		End If
    End Sub
	
	Public Sub SetChannels(ByRef Channels() As Short)
		Dim i As Integer
		
        ' Copies the caller's array so later changes to it do not alter the channel map. An empty
        ' array gives an empty copy and an all-False map.
        ReDim mvarChannels(UBound(Channels))
		Array.Copy(Channels, mvarChannels, Channels.Length)

		' Clears the whole map first so channels from a previous call do not stay assigned.
		For i = 0 To UBound(channelLUT)
			channelLUT(i) = False
		Next i

		For i = 0 To UBound(mvarChannels)
			' Duplicate channel numbers are harmless; each one just sets True again.
			channelLUT(mvarChannels(i)) = True
		Next i
	End Sub
	
	''' <summary>
	''' Property columns start at 1 because the index is the count after the add; column 0 is left
	''' empty. propDetails must be Nothing or already have rows 0 to 4, since ReDim Preserve may
	''' change only the last dimension.
	''' </summary>
	Private Sub AddCustomProperty(ByVal UsrName As String, ByVal PropName As String, ByVal RestrChoice As Boolean, ByVal availlist As String, ByVal seqstress As Boolean, ByVal colobjects As ArrayList, ByRef propDetails(,) As String, ByVal objptr As Object)
		'with private temporary variables to add both property data elements and
		'a collection of objects for the options to dynamically link additional properties to
		Dim iIndx As Integer
		colobjects.Add(objptr)
		iIndx = colobjects.Count
		
		' First call: Count = 1, the array becomes (4, 1) and the data goes in column 1.
		ReDim Preserve propDetails(4, colobjects.Count)
		
		propDetails(0, iIndx) = UsrName 'name as seen by user for property
		propDetails(1, iIndx) = PropName 'name internally used for property
		propDetails(2, iIndx) = RestrChoice.ToString() 'HDWOption properties can only have values from a list of choices (cbo)
		propDetails(3, iIndx) = availlist 'list of choices seperated by ; if Choice is TRUE.
		propDetails(4, iIndx) = seqstress.ToString() 'property should be read only during experiment sequence
	End Sub
	
	'function to expose the device ptr. Clients should exercise care when using
	'this pointer, testing for destroyed objects at all time.
	Public Function Hardware() As clsESD
		Hardware = curHDW
	End Function
	
	'optional User control embedded onto the EPS's extended ActiveX property page.
	'default VB6 interface is not supported due to lack of strong naming in that
	'technology.
	Public Function GetUserControlClass() As String
        GetUserControlClass = ""
	End Function
	
	'Service routine can be called by Q98E Manager. This is more likely to be
	'instantly available during a stop experiment or non-active state than the
	'GetUserControlClass
	Public Sub ShowDiagnostics()
		' A modeless form that has been closed is disposed and cannot be shown again, so a new one
		' is created.
		If objFrmDiag.IsDisposed Then
			objFrmDiag = New frmDiag
		End If
		
		' Requires Initialize3 to have set curHDW; otherwise this throws NullReferenceException.
		objFrmDiag.DeviceObj = curHDW.ptrPulseMod
		objFrmDiag.Show()
		objFrmDiag.BringToFront()
	End Sub
	
	'Service routine can be called by Q98E Manager.
	'For E phys electrode selection
	Public Sub ShowUserMenu()
        If objFrmUser.IsDisposed Then
            objFrmUser = New frmEPS
        End If

        objFrmUser.DeviceObj = curHDW
        objFrmUser.Show()
        objFrmUser.BringToFront()
	End Sub
	
	'Update user on initialization/termination/error conditions etc.
	Public Sub UpdateUserFeedback(ByRef lastUserFeeback As String, ByVal prg As Short)
		'do the following for all registered clients
        Dim lstner As Object
        ' The Try wraps the whole loop, so one listener that throws stops the remaining listeners
        ' from being updated. Listeners are late bound and need Message and Progress members.
        Try
            For Each lstner In Notifier
                lstner.Message = lastUserFeeback
                lstner.Progress = prg
            Next lstner
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "UpdateUserFeedback")
        End Try
    End Sub
	
	'returns Options ID (1-512). Typically different objects should use a different
	'ID but in some cases various instances may submit the same ID number. For example
	'an HDWOption could be loaded twice for use in two different ports where the
	'designer expects the same device be present between the two. In this case the
	'Option (ptr) returned is to two different objects by ID is the same.
	Public Function ID() As String
        ID = "EPS100Lib.clsHOption"
	End Function
	
	Public ReadOnly Property EventInterests() As Integer
		'IMPORTANT: Setting this value to the default (RECOMMENDED) value of 3 (eCheckHealth+eRecover)
		'negates the need for returning values in both CheckHealth and Recover methods of this
		'class
		Get
            ' Evaluates to 3.
            EventInterests = eEventInt.eCheckHealth Or eEventInt.eRecover
		End Get
	End Property
	
	'returns current physical presence of HDWOption. HDWOption must set this
	'flag as appropriate upon initialization.
	Public ReadOnly Property Present() As Boolean
		Get
            Present = curHDW.Present
		End Get
	End Property
	
	'Routine to check the HDWOption's health when DoEvent BRCV message is
	'sent. DONOT reset this. If HO is unable to handle the problem, it
	'should set status as returned in the ByVal arg and send a notification to
	'registered clients and set Present to FALSE.
	'
	'return value must be able to be combined using bitwise i.e. powers of 2
	'e.g. some thing like 1,2,4,8,32,64.... and less than i.e. max 16000 or so.
	'use some mod value of -1 (999) to minimizing the possibility of overlap with other
	'HO return values
	
	'PartLoadedState indicates state of acquisition
	'0=Not loadded
	'1=Loaded and ready for trial
	'2=Executing trial that produced intermediate data
	'3=executing that produced sequence data corresponding to interSequence
	'interreg data)
	'
	Public Function CheckHealth(ByRef usrDescr As String, ByVal PartLoadedState As Byte) As Short
		' The function value is never assigned when power verifies, so it returns 0 in that case.
		On Error Resume Next
		
		If curHDW.ptrDaQObj.VerifyPower(True) = False Then
			CheckHealth = HDWOptStat.DeadUnrec
			usrDescr = "Power loss has been detected"
			gUserMsgBox(usrDescr, MsgBoxStyle.Critical, "EPS100Lib")

			Dim lstner As Object
            For Each lstner In Notifier
                    ' Listeners must expose DoEvent; under Resume Next, a listener that fails is
                    ' skipped.
                    lstner.DoEvent(Me, "SuspendFlag", True) 'tell the client who is managing things
			Next lstner
			
            objFrmDiag.Close()
            objFrmUser.Close()

			' Recorded so Recover knows the device must be re-initialized.
			HDWSuspended = HDWOptStat.DeadUnrec
		End If
	End Function
	
	'Routine called to recover the device after power was re-established
	'This is called after program changes mode of acquisition when in acquisition.
	'This is not called when program is in inactive mode ie in Edit or other modes.
	Public Function Recover(ByRef usrDescr As String) As Short
		Dim lstner As Object
		
		' Reinitializes only after a power loss, using the name stored by Initialize3.
		If HDWSuspended = HDWOptStat.DeadUnrec Then
            curHDW.Initialize(PeriphName)
            For Each lstner In Notifier
                lstner.DoEvent(Me, "SuspendFlag", False)
            Next lstner

            HDWSuspended = 0
		End If
		
		' Not on a Boolean converted to Short gives 0 when present and -1 when missing.
		Recover = Not (Present) 'set this if you want EPS 100 Manager to call recover in as-yet-unencountered cases
    End Function
	
	'Optional property
	'Use with property pages in Element_Properties and Q97_Scan_Engine_ x
	'and all sequence controlling objects.
	'This property determines whether your devs
	'should be visible or not see Q97History.xtr (c:\q97devs\rev\q97historyAndtools)
	Public ReadOnly Property Status() As Short
		Get
			Status = 0
			If Present = False Then
                Status = Status Or HDWOptStat.Missing
			End If
			' Any nonzero value, including DeadUnrec (2), is reported as the Suspended flag (4).
			If HDWSuspended Then
                Status = Status Or HDWOptStat.Suspended
			End If
		End Get
	End Property
	
	'optional: Do all the cleanup work
	Public Sub Terminate()
		Notifier.Clear()
		' Device references are cleared before the forms close and before the device terminates.
		' After this, members that use curHDW throw.
		objFrmDiag.DeviceObj = Nothing 'Remove dependancy
		objFrmUser.DeviceObj = Nothing
		objFrmDiag.Close()
		objFrmUser.Close()
		curHDW.Terminate()
		curHDW = Nothing
	End Sub
	
	Private Function isMyChannel(ByVal ch As Short) As Boolean
		'lookup index for given channel number
		'check assignment
        isMyChannel = channelLUT(ch)
    End Function

    Private Sub curHDW_UpdateUserProgress(ByRef state As String, ByRef prog As Short) Handles curHDW.UpdateUserProgress
        'pass on EPS progress to all registered client objects
        UpdateUserFeedback(state, prog)
    End Sub

    'should never be called for E stim
    Public Sub CurrentHeadInitiate(ByRef hdnum As Short)
    End Sub

    Public Sub CurrentHeadTerminate(ByVal hdNum As Short)

    End Sub

    'The host application can scan and detect devices based on user specified
    'device type. For example, National Instruments cards or
    'CED1401s etc.
    'Called to request detection of new devices installed on this
    'computer. Devs1Based is the number of the device considered
    'to be device 1. This could be the first device in the PCI bus
    'for example.
    Public Sub DetectAllNew(ByRef Devs1Based() As String)
        Try
            ' A new detector is created on each call; detection errors are reported, not rethrown.
            Dim NIPCI As New clsDAQCom
            NIPCI.DetectAll(Devs1Based)
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "DetectAllNew")
        End Try
    End Sub

    'Not called. The host application uses channel info from config file
    'This is obsolete for EPS.
    'Called to get all channels for a new trial. Not called if there is
    'only one channel for this option.
    Public Sub GetChannels(ByRef Channels() As Short)
    End Sub

    'The host application overrides this to connect or disconnect a head. Not called for EPS.
    Public Sub ConnectHead(ByRef doConnect As Byte)

    End Sub

    'The host application does not call this. It eamulates information processing
    'by calling UpdateUserFeedback
    Public Sub NotifyOptionsUpdated()

    End Sub

    'The host application does not call this. So user control may be used without permitting EPS to
    'start/stop
    'Only EPS's main user forms call start and stops
    Public Sub StartStop(ByRef doStart As Boolean)

    End Sub

#Region " A&E Callback functions"

    ''Routine called once after uploading. This gives the
    'ao a handle to the Neuro Host callback routine. This is VB6 specific and applies only
    'to VB6 clients. VB6 does not support object references so in order to get a callback
    'option in a VB6 client can expose an event associated with its ptr. The Host can pass
    'those ptr here as Objects.
    'By default this is set to not implemented. A.O. should not set its InterestEventMask for
    'recognizing this Implicitly when using VB6 clients
    Public WriteOnly Property NetHostCallBack() As Object
        Set(ByVal obj As Object)
        End Set
    End Property

    'Allows the host application to know when Option changes
    Public Sub SetupOpenClose(ByVal DoOpen As Boolean)

    End Sub


#End Region

#Region " IHelperOptions 2.0 Update"
    Public Function GetNewProperties2(ByRef propDetails(,) As String) As Object
		Dim colobjects As ArrayList
		colobjects = New ArrayList
        ' The choice list is "ESDMin;ESDMax". RestrChoice is False, so the value is not limited to
        ' a list.
        AddCustomProperty("Fire Pulse (V)", "FireSinglePulse", False, CStr(curHDW.ESDMin) & ";" & curHDW.ESDMax, False, colobjects, propDetails, curHDW)

        GetNewProperties2 = colobjects
    End Function

    Public Sub Initialize3(ByVal InstanceName As String, ByRef AppPtr As Object)
        Try
            ' The host's UserMsgBox answers every message from here on.
            QST = AppPtr
            ' Main runs before any device work.
            Main()

            ' Stored for Recover, which reinitializes with the same name.
            PeriphName = InstanceName
            curHDW = New clsESD
            UpdateUserFeedback("Initializing hardware", 0)
            curHDW.Initialize(InstanceName)
        Catch ex As Exception
            ' Errors are reported, not rethrown, so curHDW may be set even though Initialize
            ' failed.
            ExceptionHandler(ex, ErrModID, "Initialize")
        End Try
    End Sub

    'returns Options User Control. Expects to receive a hDC of the
    'Property page's picture frame. Here the client container property
    'page picframe Tag must be set to "USERCONTROL". Hence a client's
    'Supported() method can be called for USERCONTROL property to check if there is
    'a control at all. After this control is returned by the Options, the property page
    'then resizes this embedded control as it wishes(and the controls container usernames
    'this information to the control).
    Public ReadOnly Property UserControl() As String
        Get
            UserControl = ""
        End Get
    End Property


#End Region

End Class
