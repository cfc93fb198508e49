Imports System.Math
<System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual), System.Runtime.InteropServices.ComVisible(True)> _
Public Class clsEPS

    ''' <summary>
    ''' These indices must match the order of the AddItem calls in InitEEPROM.
    ''' </summary>
    Enum EPSEEFLDS As Short
        BRDID = 0
        BRDREV = 1
        BRDSN = 2
        BRDVSTEPS = 3
        BRDU8 = 4
        BRDUF = 5
        BRDCRC = 6
    End Enum
    Public EpsEE As clsEEPROM
    Public DAQobj As clsDAQCom
    Const ErrModID As String = "clsEPS: "
    Event UpdateProgress(ByRef state As String, ByRef prg As Short)
    Dim mvarPresent As Boolean

    Dim mvarVoltage As Single
    Dim mvarRelays(8) As Byte
    Dim mvarAuxilaries(8) As Byte

    Public Sub New()
    End Sub
    Readonly Property Present As Boolean
        Get
            Return mvarPresent
        End Get
    End Property

    Property Voltage() As Single
        Get
            Return mvarVoltage
        End Get
        Set(ByVal value As Single)
            ' Voltage is mapped onto the DAC from the three EEPROM values. With the defaults
            ' Voltage Steps=65536, U8=0, Uf=90: 45 gives 65536*(315/1440+0.5)=47104, 0 gives
            ' midscale 32768, -100 gives 910, 100 gives 64626. Results are clamped to 0..65535.
            Dim UfVoltage, U8Voltage, VoltageSteps As Single
            Dim dacVal As Integer

            VoltageSteps = Single.Parse(EpsEE.EEGetField(EPSEEFLDS.BRDVSTEPS))
            U8Voltage = Single.Parse(EpsEE.EEGetField(EPSEEFLDS.BRDU8))
            UfVoltage = Single.Parse(EpsEE.EEGetField(EPSEEFLDS.BRDUF))

            dacVal = VoltageSteps * ((7 * (value - U8Voltage)) / (16 * (UfVoltage - U8Voltage)) + 0.5)
            If dacVal < 0 Then
                dacVal = 0
            End If
            If dacVal > 65535 Then
                dacVal = 65535
            End If

            DAQobj.VoltageDAC = dacVal
            mvarVoltage = value
            ' Give the converter time to settle before the caller fires.
            GtimerWait(100)
        End Set
    End Property
    Default Property Relay(ByVal RelIdx As Short) As Byte
        Get
            Return (mvarRelays(RelIdx))
        End Get
        Set(ByVal Value As Byte)
            ' Relay indices are 1-based and map to bit RelIdx-1 of serial register 1. Auxilary
            ' indices are 0-based bits of register 2. Both caches hold indices 0..8.
            DAQobj.SetSerRegBits(clsDAQCom.REGADDR.REGRLEN, RelIdx - 1, 1, Value)
            mvarRelays(RelIdx) = Value
        End Set
    End Property
    Property Auxilary(ByVal AuxIdx As Short) As Byte
        Get
            Return mvarAuxilaries(AuxIdx)
        End Get
        Set(ByVal Value As Byte)
            DAQobj.SetSerRegBits(clsDAQCom.REGADDR.REGAC, AuxIdx, 1, Value)
            mvarAuxilaries(AuxIdx) = Value
        End Set
    End Property

    Public Sub InitEEPROM()
        Try
            'create the EEPROM Object 2=CS bit 0=Si bit; 1=SO bit 
            EpsEE = New clsEEPROM(2, 0, 1)
            With EpsEE
                .DAQobj = DAQobj
                .ID = "EPS Main Board EEPROM"
                .AddItem("Board ID", "EPS MAIN")
                .AddItem("Board Rev.", "A-A")
                .AddItem("Board SN.", "001") 'numeric 3 chars
                .AddItem("Voltage Steps", "65536")
                .AddItem("U8", "0") 'Analog Device number format n.nn
                .AddItem("Uf", "90") 'Analog Device number format n.nn
                .AddItem("CRC", "0") 'CRC should always be last field
                ' Must point at the CRC row, index 6, for the checksum to skip it.
                .CRCField = EPSEEFLDS.BRDCRC
            End With
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "InitEEPROM")
        End Try
    End Sub
    Public Sub Initialize(ByRef lDaqObj As clsDAQCom)
        Try
            DAQobj = lDaqObj
            InitEEPROM() 'Set up the EEPROM Formatting
            EpsEE.EEReceive() 'Get a copy of information for MAIN from EEPROM

            'Set Available to True if ID matches
            If EpsEE.EEGetReadField(EPSEEFLDS.BRDID) = "EPS MAIN" Then
                EpsEE.EEImageCopyReadToWrite()
                mvarPresent = True
            Else
                mvarPresent = False
            End If

            ' Needs EpsEE set up first, since the setter reads the scaling fields.
            Voltage = 0
            DAQobj.SetSerRegBits(clsDAQCom.REGADDR.REGAC, clsDAQCom.ACREG.AC7, 1, 1)    ' Configure:
            DAQobj.SetSerRegBits(clsDAQCom.REGADDR.REGAC, clsDAQCom.ACREG.AC1, 1, 0)    'Chip Disable

        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "Initialize")
        End Try

    End Sub
    Public Sub Terminate()
        Voltage = 0 'a good practice
        DAQobj.SetRegBits(clsDAQCom.REGADDR.REGCTL, clsDAQCom.CTLREG.RLEN, 1, 0)   'no alternate enab
        DAQobj.SetSerRegBits(clsDAQCom.REGADDR.REGAC, clsDAQCom.ACREG.AC7, 1, 0)    'Master ("MAIN") enable= 0
        DAQobj.SetSerRegBits(clsDAQCom.REGADDR.REGAC, clsDAQCom.ACREG.AC1, 1, 0) 'Disable
        ' Any later Voltage, Relay or Auxilary write needs Initialize to run again.
        DAQobj = Nothing
    End Sub

End Class
