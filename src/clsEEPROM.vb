Imports System.Text

<System.Runtime.InteropServices.ComVisible(True), System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)> _
Public Class clsEEPROM
    Protected Const FILLERCHAR As Byte = 32
    Public EETable As DataTable
    Const ErrModID As String = "clsEEPROM: "
    Public DAQobj As clsDAQCom

    Private noCRC As Boolean 'for testing without CRC
    Private Const EEFIELDWIDTH As Short = 8
    Private Const EEDEPTH As Short = 256
    Private CS, SO, SI As Short
    Dim _CRCField As Short

    Dim _ID As String

    Dim _Initialized As EEINIT
    Enum EEINIT
        SUCCESS = 1
        FAILED
    End Enum
    ''' <summary>
    ''' Waveform module fields by index: the pulse length in milliseconds is "Time Const ms"
    ''' (clsPulseModule.PMNEWEEFLDS.BRDTC).
    ''' </summary>
    Enum PulseModEEField As Short
        ffRCtlPlsLeng = 3
    End Enum

    Property CRCField As Short
        Get
            Return _CRCField
        End Get
        Set(ByVal value As Short)
            _CRCField = value
        End Set
    End Property
    Property ID As String
        Get
            Return _ID
        End Get
        Set(ByVal value As String)
            _ID = value
        End Set
    End Property


    Property Initialized As EEINIT
        Get
            Return _Initialized
        End Get
        Set(ByVal value As EEINIT)
            _Initialized = value
        End Set
    End Property

    Private Enum EEOPCODES
        EEWREN = 6
        EEWRDI = 4
        EERDSR = 5
        EEWRSR = 1
        EEREAD = 3
        EEWRITE = 2
        EEWRHIADDR = 10
        EERDHIADDR = 11
    End Enum

    Protected Shared Ascii As New ASCIIEncoding()
    ''' <summary>
    ''' The read column starts as "-1" and stays so until EEReceive fills it.
    ''' </summary>
    Public Sub AddItem(ByRef name As String, ByRef DefaultValue As String)
        'setup a Field- add it to the Table
        '0 = Field Name, 1 = write Value, 2 = Read Value

        EETable.Rows.Add(New Object() {name, DefaultValue, "-1"})

    End Sub
    ''' <summary>
    ''' Send values in Write Column from 0 to AddrMax location in EEPROM 
    ''' up to 256 bytes = 32 fields x 8 bytes in length
    ''' CRC is caclulated automatically and stored in CRC Field
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub EESend()
        Dim addr As Short
        Dim bctr As Short
        Dim i As Short
        Dim AddrMax As Short
        Dim j As Short
        Dim Bytes As Byte()
        Dim str As String
        Try
            ' This must run first, because it rewrites numeric write values and fills the CRC row
            ' that is sent below.
            EESetCRC() 'Set CRC value before saving
            addr = 0
            AddrMax = EETable.Rows.Count - 1
            For i = 0 To AddrMax 'Process field by field

                ' Write-enable goes in its own chip-select cycle before every field, as serial
                ' EEPROMs clear the enable latch after each write.
                DAQobj.SetRegBits(clsDAQCom.REGADDR.REGCTL, CS, 1, 1)
                DAQobj.SerialWrite(SI, 8, EEOPCODES.EEWREN)

                DAQobj.SetRegBits(clsDAQCom.REGADDR.REGCTL, CS, 1, 0)

                DAQobj.SetRegBits(clsDAQCom.REGADDR.REGCTL, CS, 1, 1)
                ' bctr counts bytes already sent. From byte 256 on, EEWRHIADDR is used with only
                ' the low 8 address bits, e.g. byte 264 goes out as address 8.
                If (bctr < EEDEPTH) Then
                    DAQobj.SerialWrite(SI, 8, EEOPCODES.EEWRITE)
                Else
                    addr = addr And 255
                    DAQobj.SerialWrite(SI, 8, EEOPCODES.EEWRHIADDR)
                End If

                DAQobj.SerialWrite(SI, 8, addr) 'SI set to 8 bits

                str = EETable.Rows(i)(1).ToString()
                Bytes = Ascii.GetBytes(str)

                ' Every field takes exactly 8 bytes: shorter text is padded with spaces and longer
                ' text is cut to its first 8 characters.
                For j = 1 To EEFIELDWIDTH
                    If j <= Len(str) Then
                        DAQobj.SerialWrite(SI, 8, Bytes(j - 1))
                    Else
                        DAQobj.SerialWrite(SI, 8, FILLERCHAR) 'send blank spaces if not enough- clean FIFO
                    End If
                Next j
                DAQobj.SetRegBits(clsDAQCom.REGADDR.REGCTL, CS, 1, 0)
                ' Let the write cycle finish after chip select drops, before the next
                ' write-enable.
                GtimerWait(10)  'needs this delay to complete

                ' Field i starts at byte i*8, e.g. field 3 at address 24.
                addr = addr + EEFIELDWIDTH
                bctr = bctr + EEFIELDWIDTH
            Next i
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "EESend")
        End Try
    End Sub
    ''' <summary>
    ''' Retrieve all fields and put them in the Read column, 8 bytes each
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub EEReceive()
        Dim i As Short
        Dim j As Short
        Dim addr As Short
        Dim addrMax As Short
        Try
            addr = 0
            ' One read command from address 0, then bytes are clocked out in order. Row order must
            ' therefore match the order EESend wrote.
            DAQobj.SetRegBits(clsDAQCom.REGADDR.REGCTL, CS, 1, 1)

            DAQobj.SerialWrite(SI, 8, EEOPCODES.EEREAD)

            DAQobj.SerialWrite(SI, 8, addr)

            addrMax = EETable.Rows.Count - 1
            For i = 0 To addrMax
                EETable.Rows(i)(2) = ""
                For j = 0 To EEFIELDWIDTH - 1
                    ' Raw bytes are kept with any padding; EEGetReadField trims them.
                    EETable.Rows(i)(2) = EETable.Rows(i)(2).ToString & Chr(DAQobj.SerialRead(SO, 8))
                Next j

            Next i 'loop back to fill constants
            DAQobj.SetRegBits(clsDAQCom.REGADDR.REGCTL, CS, 1, 0)

        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "EEReceive")
        End Try
    End Sub
    Public Sub New()
        EETable = New DataTable()
        EETable.Columns.Add("Field")
        EETable.Columns.Add("Write")
        EETable.Columns.Add("Read")

        ' Default pin bits. Callers with other wiring use the three-argument constructor.
        CS = 3
        SI = 0
        SO = 2
    End Sub
    Public Sub New(ByVal CSBit As Short, ByVal SIBit As Short, ByVal soBit As Short)
        Me.New()
        CS = CSBit
        SI = SIBit
        SO = soBit
    End Sub
    Private Function EECRCValidate() As Boolean
        'Calculate CRC during EEPROM Init
        Dim Crc As Integer

        Dim ReadCRCString As String
        Dim CalCrcString As String
        Dim DataString As String = ""
        Dim valid As Boolean = False
        Dim lResidual As Integer = &HFFF
        Dim Flds As Short
        ReadCRCString = EETable.Rows(CRCField)(2).ToString

        If ReadCRCString = (ChrW(255) & ChrW(255) & ChrW(255) & ChrW(255) & ChrW(255) & ChrW(255) & ChrW(255) & ChrW(255)) Or _
           ReadCRCString = (Chr(0) & Chr(0) & Chr(0) & Chr(0) & Chr(0) & Chr(0) & Chr(0) & Chr(0)) Then

            If (Asc(Left(ReadCRCString, 1)) > 32) And (Asc(Left(ReadCRCString, 1)) < 127) Then
                valid = True
            End If
        Else
            For Flds = 0 To EETable.Rows.Count - 1
                If Flds <> CRCField Then
                    DataString &= EEGetReadField(Flds)
                End If
            Next

            ' The CRC covers the trimmed read values of every field except the CRC row, starting
            ' from residual &HFFF.
            Crc = CalcCRC(DataString, Len(DataString), lResidual)

            ' Padded to 8 characters to match the space-filled field that EESend stores.
            CalCrcString = Str(Crc)
            While Len(CalCrcString) < EEFIELDWIDTH
                CalCrcString &= " "
            End While
            If ReadCRCString = CalCrcString Then
                valid = True
            End If
        End If
        If valid Then
            _Initialized = EEINIT.SUCCESS
        Else
            _Initialized = EEINIT.FAILED
        End If
        Return valid
    End Function
    Public Function EEGetField(ByRef Idx As Short) As String
        Try
            ' Errors are reported through ExceptionHandler, and "" is returned instead of
            ' throwing.
            If Idx > EETable.Rows.Count - 1 Then
                Err.Raise(9, ErrModID, "Invalid EE Field Idx: " & Idx)
            End If
            Return Trim(EETable.Rows(Idx)(1).ToString)
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "EEGetField")
            Return ""
        End Try
    End Function
    Public Sub EEImageCopyReadToWrite()
        Dim i As Integer
        Try
            For i = 0 To EETable.Rows.Count - 1
                ' A field read as eight 255 characters, as from erased cells, keeps its default
                ' write value.
                If EETable.Rows(i)(2).ToString <> (ChrW(255) & ChrW(255) & ChrW(255) & ChrW(255) & ChrW(255) & ChrW(255) & ChrW(255) & ChrW(255)) Then
                    EETable.Rows(i)(1) = EETable.Rows(i)(2)
                End If
            Next 'loop back to fill constants
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "EEImageCopyReadToWrite")
        End Try
    End Sub
    Private Sub EESetCRC()
        Dim lCrc16 As Integer
        Dim Flds As Short
        Dim DataString As String = ""
        Dim lResidual1 As Integer = &HFFF

        For Flds = 0 To EETable.Rows.Count - 1
            'Outside check of Length at 8 characters and add array value
            '------------------------------------------------------------
            If IsNumeric(EETable.Rows(Flds)(1)) Then
                EETable.Rows(Flds)(1) = Left(LTrim(Str(EETable.Rows(Flds)(1))), EEFIELDWIDTH)
            End If

            '-------------------
            'calculate CRC using all values except CRC field, as EESend stores them: the
            'first 8 characters
            If Flds <> CRCField Then
                DataString &= Left(EETable.Rows(Flds)(1).ToString, EEFIELDWIDTH)
            End If
        Next

        lCrc16 = CalcCRC(DataString, Len(DataString), lResidual1)
        ' When noCRC is set, the CRC row keeps whatever write value it already had.
        If noCRC = False Then
            EETable.Rows(CRCField)(1) = Str(lCrc16)
        End If
    End Sub
    ''' <summary>
    ''' Set the EEPROM record field value
    ''' </summary>

    Public Sub EESetField(ByRef Idx As Short, ByRef value As String)
        Try
            If Idx > EETable.Rows.Count - 1 Then
                Err.Raise(9, ErrModID, "Invalid EE Field Idx: " & Idx)
            End If
            EETable.Rows(Idx)(1) = value
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "EESetField")
        End Try
    End Sub
    Public Function EEGetReadField(ByRef Idx As Short) As String
        Try
            If Idx > EETable.Rows.Count - 1 Then
                Err.Raise(9, ErrModID, "Invalid EE Field Idx: " & Idx)
            End If
            Return Trim(EETable.Rows(Idx)(2).ToString)
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "EEGetReadField")
            Return ""
        End Try
    End Function
End Class
