' Drives an external register-based instrument through a digital I/O board using NI-DAQmx. Port0
' carries an 8-bit data bus, port1 carries the control lines, and port2 is read back as input.
' Register changes go through SetRegBits or SetRegByte into WriteData, which clocks the byte out
' as a short strobe sequence; status reads go through ReadData. Serial registers and the DAC are
' reached by toggling the data and clock bits of REGCTL in SerialWrite. RegImg and CtlByteImg hold
' the last written state, and Initialize must run first to pick the board, build the tasks, check
' the bus and reset the registers.
Imports System.Runtime.InteropServices
Imports NationalInstruments.DAQmx
''' <summary>
''' ComVisible with ClassInterfaceType.AutoDual exposes the public members to COM clients through a
''' generated dual interface.
''' </summary>
<ComVisible(True), ClassInterface(ClassInterfaceType.AutoDual)> _
Public Class clsDAQCom
    Const ErrModID As String = "clsDAQCom: "

    ''' <summary>
    ''' Device name chosen by Initialize from DetectAll's list; it stays "" when no matching board
    ''' is found.
    ''' </summary>
    Public NiDaqDevice As String

    ''' <summary>
    ''' The output task holds port0 then port1, so each written sample is a pair ordered data byte,
    ''' control byte; the input task holds only port2.
    ''' </summary>
    Private TaskDOut As NationalInstruments.DAQmx.Task
    Private taskDIN As NationalInstruments.DAQmx.Task
    Private writer As NationalInstruments.DAQmx.DigitalMultiChannelWriter
    Private reader As NationalInstruments.DAQmx.DigitalMultiChannelReader

    ''' <summary>
    ''' Result of the cable, data bus and power checks in Initialize; Present needs it as well as a
    ''' live reader and writer.
    ''' </summary>
    Private mvarDevResponding As Boolean

    Const PCDIO24PNP As Int16 = 65
    Const PCI6503 As Int16 = 256

#Region "Register Definitions"
    ''' <summary>
    ''' Index into RegImg; REGSTAT is the only register GetRegByte reads from hardware.
    ''' </summary>
    Enum REGADDR As Short
        REGCTL = 0
        REGRLEN
        REGAC
        REGSTAT
    End Enum

    'bit assignments in REGCTL
    Enum CTLREG As Short
        SDATA = 0
        SCLK = 1
        S1 = 2
        S2 = 3
        S3 = 4
        RLSTB = 5
        ACSTB = 6
        RLEN = 7
    End Enum
    'bit assignments in REGAC
    Enum ACREG As Short
        AC1 = 0
        AC2
        AC3
        AC4
        AC5
        AC6
        AC7
    End Enum
    ' bit assignments in REGSTAT
    Enum STATREG As Short
        SDATA = 0
        SDATA1
        SDATA2
        RLEN
        AD1
        PWR
    End Enum
    ' bit assignments for RLEN
    Enum RLYREG As Short
        EN1 = 0
        EN2
        EN3
        EN4
        EN5
        EN6
        EN7
        EN8
    End Enum
    ' control lines in control register
    Enum CTLBYTE As Byte
        ''' <summary>
        ''' Bit masks for the control byte on port1; WriteData and ReadData drop and restore BnWR
        ''' and BnDSTB, and Initialize pulses BnRST.
        ''' </summary>
        SP1 = &H80
        SP2 = &H40
        BnRST = &H20
        SP3 = &H10
        BnWR = &H8
        SP4 = &H4
        BnDSTB = &H2
        SP5 = &H1
    End Enum

#End Region

    ''' <summary>
    ''' Last value written to each register, indexed by REGADDR 0 to 3; bit updates
    ''' read-modify-write this image, not the device.
    ''' </summary>
    Dim RegImg(3) As Byte
    ''' <summary>
    ''' Kept between calls so bits set by Initialize survive each bus cycle's changes to BnWR and
    ''' BnDSTB.
    ''' </summary>
    Dim CtlByteImg As Byte
    Private mvarVoltageDAC As Integer

    Public Event UpdateUserFeedback(ByRef state As String, ByRef prg As Short)

    Public ReadOnly Property Present() As Boolean
        Get
            Return (Not reader Is Nothing) And (Not writer Is Nothing) And mvarDevResponding
        End Get
    End Property


    ''' <summary>
    ''' Treats a zero in status bit STATREG.RLEN as power off; with quiet it returns False at once,
    ''' otherwise it prompts Retry/Cancel and polls again on Retry.
    ''' </summary>
    Public Function VerifyPower(Optional ByVal quiet As Boolean = False) As Boolean
        Dim msg As String
        Dim status As MsgBoxResult
        Dim stat As Short

        Dim ok As Boolean

        ok = True
        Try
            Do
                ' status starts at zero, which is neither Retry nor Cancel, so this write only
                ' happens on passes after the user chose Retry.
                If status = MsgBoxResult.Retry Then
                    'Reset AD Ref to zero to clear potential short condition
                    SetRegBits(REGADDR.REGCTL, CTLREG.RLEN, 1, 1)

                End If

                ' Read status register to determine if power is on
                stat = GetRegBits(REGADDR.REGSTAT, STATREG.RLEN, 1)

                If stat = 0 Then
                    If quiet Then
                        ok = False
                        Return ok
                    End If
                    'sound a beep and notify user power is off
                    msg = "EPS-100 Power is OFF or Interface Cable Not Connected."
                    status = gUserMsgBox(msg, MsgBoxStyle.RetryCancel, modMain.AssyTitle)
                Else
                    ok = True
                    Return ok
                End If
            Loop While stat = 0 And status = MsgBoxResult.Retry

            ' Only a Cancel ends the loop here; a reading with power on has already returned True
            ' inside it.
            If status = MsgBoxResult.Cancel Then
                ok = False
                Return ok
            End If

        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "VerifyPower")
        End Try

        Return ok
    End Function

    Public Function VerifyCableConnected() As Boolean
        Dim rec As Short
        Dim tries As Boolean
        Dim wrt As Byte
        Dim ok As Boolean

        ok = False
        Try
            Do
                wrt = &H0
                SetIOLines(0, wrt)
                rec = reader.ReadSingleSamplePortByte()(0)

                If wrt <> rec Then
                    tries = (gUserMsgBox("Please Verify PC to EPS-100 Cable connection.", MsgBoxStyle.AbortRetryIgnore, "EPS100Lib") = MsgBoxResult.Retry)
                Else
                    tries = False
                End If
            Loop Until tries = False

            ok = (rec = wrt)

        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "VerifyCableConnected")
        End Try

        Return ok
    End Function

    ''' <summary>
    ''' The patterns 0x55 and 0xAA (01010101, 10101010) check every data line both high and low
    ''' against its neighbours; a mismatch adds text such as " Wrote: 55 Read: 54.".
    ''' </summary>
    Public Function VerifyDataBus() As Boolean
        Dim rec As Short
        Dim tries As Boolean
        Dim msg As String
        Dim status As MsgBoxResult
        Dim wrt As Byte

        VerifyDataBus = False
        Try
            Do
                msg = ""
                wrt = &H55
                SetIOLines(0, wrt)
                rec = reader.ReadSingleSamplePortByte()(0)

                If wrt <> rec Then
                    msg = "Wrote: " & Hex(wrt) & " Read: " & Hex(rec) & "."
                End If

                wrt = &HAA
                SetIOLines(0, wrt)
                rec = reader.ReadSingleSamplePortByte()(0)

                If wrt <> rec Then
                    msg &= " Wrote: " & Hex(wrt) & " Read: " & Hex(rec) & "."
                End If

                If msg <> "" Then
                    tries = (gUserMsgBox("Verify Data Bus Failed. " & msg, MsgBoxStyle.RetryCancel, "EPS100Lib") = MsgBoxResult.Retry)
                Else
                    tries = False
                End If
            Loop Until tries = False

            ' Only the last pass decides the result; if an exception is caught, the False set at
            ' the start is returned.
            VerifyDataBus = (msg = "") 'no msg means successful transaction

        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "VerifyDataBus")
        End Try
    End Function

    '******************************** Code to maintain compatability with AUTOCATOR code.
    ' Needed to accesses the validated module for registerReadWriteAddress.
#Region "Parrallel Bus Control Access. Register Blocks"
    ''' <summary>
    ''' value is ByRef and is masked in place, so a variable passed by the caller comes back
    ''' changed.
    ''' </summary>
    Sub SetRegBits(ByRef addr As Short, ByRef bitstrt As Short, ByRef bitlen As Short, ByRef value As Byte)
        Dim imgdata As Byte

        Try
            ' Example: bitstrt 5, bitlen 1 gives mask ((1 << 1) - 1) << 5 = &H20, so only bit 5 is
            ' cleared, and a value of 1 ORs &H20 back in.
            imgdata = RegImg(addr) And (Not (((1 << bitlen) - 1) << bitstrt)) 'clear unused bits
            value = value And ((1 << bitlen) - 1)                             'validate requested bit's value
            imgdata = imgdata Or (value << (bitstrt And 7))                  'update bit's register image
            SetRegByte(addr, imgdata)                                        'set data register to image w/changed data
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "SetRegBits")
        End Try

    End Sub

    ''' <summary>
    ''' Returns the field moved down to bit 0; for STATREG.RLEN (3), length 1, the mask is &amp;H08
    ''' and the shift is 3, giving 0 or 1. REGSTAT costs one hardware read.
    ''' </summary>
    Function GetRegBits(ByRef addr As Short, ByRef bitstrt As Short, ByRef bitlen As Short) As Short
        Dim val As Short

        val = GetRegByte(addr) And (((1 << bitlen) - 1) << (bitstrt And 15))
        val = val >> (bitstrt And 15)
        GetRegBits = val
    End Function

    ''' <summary>
    ''' addr only selects the image slot; WriteData puts just the byte on the bus.
    ''' </summary>
    Sub SetRegByte(ByRef addr As Short, ByRef data As Byte)
        RegImg(addr) = data 'update register image
        WriteData(data)
    End Sub

    Function GetRegByte(ByRef addr As Short) As Short
        'return register image
        If addr = REGADDR.REGSTAT Then
            GetRegByte = ReadData()
        Else
            GetRegByte = RegImg(addr)
        End If
    End Function

#End Region


#Region "Serial Bus Control Access. Register Blocks"

    ''' <summary>
    ''' Same read-modify-write as SetRegBits, but the new byte is shifted out serially by
    ''' SetSerRegByte instead of going onto the parallel bus.
    ''' </summary>
    Sub SetSerRegBits(ByRef addr As Short, ByRef bitstrt As Short, ByRef bitlen As Short, ByRef value As Byte)
        Dim imgdata As Byte

        Try
            imgdata = RegImg(addr) And Not (((1 << bitlen) - 1) << (bitstrt And 7)) ' Remove mask bits if set
            value = value And ((1 << bitlen) - 1)                                  ' And data to range and write to register
            RegImg(addr) = imgdata Or (value << (bitstrt And 7))
            SetSerRegByte(addr, RegImg(addr))
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "SetSerRegBits")
        End Try
    End Sub

    ''' <summary>
    ''' Reads the image only, so the result is whatever was last written.
    ''' </summary>
    Function GetSerRegBits(ByRef addr As Short, ByRef bitstrt As Short, ByRef bitlen As Short) As Short
        Dim val As Short

        val = RegImg(addr) And (((1 << bitlen) - 1) << (bitstrt And 15))
        val = val >> (bitstrt And 15)
        GetSerRegBits = val
    End Function

    ''' <summary>
    ''' The strobe is held low while the eight bits shift in MSB first, so its only rising edge
    ''' comes after the whole byte is in place; addresses other than REGRLEN and REGAC get the shift
    ''' but no strobe.
    ''' </summary>
    Sub SetSerRegByte(ByRef addr As Short, ByVal data As Byte)
        Try
            RegImg(addr) = data

            Select Case addr
                Case REGADDR.REGRLEN 'Set relay strobe to off
                    SetRegBits(REGADDR.REGCTL, CTLREG.RLSTB, 1, 0)
                Case REGADDR.REGAC 'Set AC strobe to off
                    SetRegBits(REGADDR.REGCTL, CTLREG.ACSTB, 1, 0)
            End Select

            ' Each bit costs three SetRegBits calls (data, clock high, clock low), each a full
            ' WriteData cycle, so one byte takes 24 bus writes.
            SerialWrite(CTLREG.SDATA, 8, data)
            Select Case addr
                Case REGADDR.REGRLEN 'clk serial bits into relay register
                    SetRegBits(REGADDR.REGCTL, CTLREG.RLSTB, 1, 1)
                    SetRegBits(REGADDR.REGCTL, CTLREG.RLSTB, 1, 0)
                Case REGADDR.REGAC 'clk serial bits into ac register
                    SetRegBits(REGADDR.REGCTL, CTLREG.ACSTB, 1, 1)
                    SetRegBits(REGADDR.REGCTL, CTLREG.ACSTB, 1, 0)
            End Select
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "SetSerRegByte")
        End Try
    End Sub


    Function GetSerRegByte(ByRef addr As Short) As Short
        'return register image
        GetSerRegByte = RegImg(addr)
    End Function
#End Region

    ''' <summary>
    ''' Example, bitlen 8, data &amp;HA5: the mask &amp;H80 finds bit 7 set, so 1 is sent; data
    ''' becomes &amp;H14A And &amp;HFF = &amp;H4A, whose bit 7 is 0, and so on for eight bits.
    ''' </summary>
    Sub SerialWrite(ByRef bitstrt As Short, ByRef bitlen As Short, ByVal data As Integer)
        'depends on Serial clk high(transition low to high) time with data present 
        ' during high time.

        Dim idx As Short

        Try
            'Do for bit length of character
            For idx = 1 To bitlen
                ' Check incoming most sig bit for 1 or 0
                If (data And (1 << (bitlen - 1))) Then
                    ' MSbit high
                    SetRegBits(REGADDR.REGCTL, bitstrt, 1, 1)
                Else
                    ' MSbit low
                    SetRegBits(REGADDR.REGCTL, bitstrt, 1, 0)
                End If
                ' Toggle clock line. Serial clock
                SetRegBits(REGADDR.REGCTL, CTLREG.SCLK, 1, 1)
                SetRegBits(REGADDR.REGCTL, CTLREG.SCLK, 1, 0)

                ' Doubling moves the next bit into the tested top position, and the mask drops the
                ' bit just sent; Integer keeps the 16-bit DAC word from overflowing.
                data = (data * 2) And ((1 << bitlen) - 1)
            Next idx
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "SerialWrite")
        End Try
    End Sub

    ''' <summary>
    ''' Always reads eight bits MSB first from status bit bitstrt, one hardware read and one SCLK
    ''' pulse per bit; bitlen only masks the result.
    ''' </summary>
    Function SerialRead(ByRef bitstrt As Short, ByRef bitlen As Short) As Short
        Dim bitval As Short
        Dim datain As Short
        Dim val As Short = 0

        Try
            For bitval = 7 To 0 Step -1
                ' Read in MSbit of byte string and convert to short var
                datain = GetRegBits(REGADDR.REGSTAT, bitstrt, 1)
                ' With bitlen below 8, the bits read first land above the mask and are discarded.
                datain = (datain << (bitval And 15)) And ((1 << (bitlen And 15)) - 1)
                val = val Or datain ' Sum value as haveing parallel input
                ' Toggle clock line. Serial clock
                ' Set to read 1 edge
                SetRegBits(REGADDR.REGCTL, CTLREG.SCLK, 1, 1)
                SetRegBits(REGADDR.REGCTL, CTLREG.SCLK, 1, 0)
            Next bitval
            SerialRead = val
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "SerialRead")
        End Try

    End Function

    ''' <summary>
    ''' Does nothing before the ports are configured. Five samples go out in one call: idle with
    ''' data 0, idle with data, BnWR cleared, BnDSTB also cleared, both restored; the byte is on
    ''' port0 before the strobes drop and still there when they rise.
    ''' </summary>
    Sub WriteData(ByVal data As Byte)
        Dim buffer(,) As Byte
        Try
            If writer Is Nothing Then Exit Sub

            ' Two rows (data, control) and zero columns; AddWord appends one sample column per
            ' call.
            ReDim buffer(1, -1)
            CtlByteImg = CtlByteImg Or CTLBYTE.BnWR Or CTLBYTE.BnDSTB

            ' prepare array to cycle reg addr
            AddWord(buffer, CtlByteImg, 0) ' control idx
            AddWord(buffer, CtlByteImg, data) ' serial value to set

            CtlByteImg = CtlByteImg And (Not CTLBYTE.BnWR)
            AddWord(buffer, CtlByteImg, data) ' serial value to set

            CtlByteImg = CtlByteImg And (Not CTLBYTE.BnDSTB) ' Change control byt
            AddWord(buffer, CtlByteImg, data) ' serial value to set

            CtlByteImg = CtlByteImg Or CTLBYTE.BnWR Or CTLBYTE.BnDSTB 'reset bits
            AddWord(buffer, CtlByteImg, data) ' serial value to set

            writer.WriteMultiSamplePort(True, buffer)

        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "WriteData")
        End Try
    End Sub


    ''' <summary>
    ''' Clears BnDSTB while BnWR stays set and samples the input, then restores both; returns 0 when
    ''' reader or writer is missing or on a caught exception.
    ''' </summary>
    Function ReadData() As Short
        Dim datain As Short
        Dim buffer(,) As Byte

        ReadData = 0

        Try
            If (writer Is Nothing) Or (reader Is Nothing) Then
                Exit Function
            End If


            ReDim buffer(1, -1)
            CtlByteImg = CtlByteImg Or CTLBYTE.BnWR Or CTLBYTE.BnDSTB

            AddWord(buffer, CtlByteImg, 0) ' Set Address Bus to Latch
            ' Prepare byte to clock latch command
            CtlByteImg = CtlByteImg And (Not CTLBYTE.BnDSTB) ' Clr Bit for strobe

            ' Add to array and write all parameters to port. Cycle Comand 1
            ' When function ends idle DIG IO line
            AddWord(buffer, CtlByteImg, 0)
            ' Only the set-up and strobe-open samples are written, so the input is read while
            ' BnDSTB is still clear.
            writer.WriteMultiSamplePort(True, buffer)

            datain = reader.ReadSingleSamplePortByte()(0)

            CtlByteImg = CtlByteImg Or CTLBYTE.BnWR Or CTLBYTE.BnDSTB 'reset bits
            SetIOLines(CtlByteImg, 0)

            ReadData = datain
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "ReadData")
        End Try

    End Function


    'Detect all boards via the National Instruments device manager.
    Sub DetectAll(ByRef col As String())
        ' Matches are stored from index 1 and index 0 stays empty; with no match col has one
        ' element, so Initialize's loop from 1 does not run.
        Dim i As Integer, product As String
        Dim devs() As String
        Dim cnt As Integer = 0

        devs = NationalInstruments.DAQmx.DaqSystem.Local.Devices
        If devs IsNot Nothing Then
            ' Sized for the case where every device matches, then trimmed by ReDim Preserve below.
            ReDim col(UBound(devs) + 1)
            For i = 0 To UBound(devs)
                product = NationalInstruments.DAQmx.DaqSystem.Local.LoadDevice(devs(i)).ProductType
                Select Case product
                    Case "PC-DIO24PNP", "PCI-6503"
                        cnt += 1
                        col(cnt) = devs(i)
                End Select
            Next i
            ReDim Preserve col(cnt)
        Else
            ReDim col(0)
        End If
    End Sub

    ''' <summary>
    ''' dev is a name from DetectAll or "*" for the first match. A failed cable or bus check does
    ''' not stop the later reset and register steps; it only leaves Present False.
    ''' </summary>
    Public Sub Initialize(ByRef dev As String)
        Dim col() As String = Nothing
        Dim i As Integer
        Try

            NiDaqDevice = ""

            writer = Nothing
            reader = Nothing
            DetectAll(col)
            If col IsNot Nothing Then
                For i = 1 To UBound(col)
                    If col(i) = dev Or dev = "*" Then
                        NiDaqDevice = col(i)
                        Exit For
                    End If
                Next i
            End If

            ' writer and reader stay Nothing here, so Present returns False.
            If NiDaqDevice = "" Then
                RaiseEvent UpdateUserFeedback("Failed to identify an ESD specific NiDAQ interface board.", 0)
                Exit Sub
            End If

            ConfigureNiDaqPorts()

            mvarDevResponding = VerifyCableConnected()
            If mvarDevResponding = True Then
                mvarDevResponding = VerifyDataBus()
            End If

            'Init Control Register to 5V level
            CtlByteImg = &HFF
            ' All bits high, then BnRST cleared and set again, gives one low pulse on the reset
            ' line while the other control bits stay high.
            SetIOLines(CtlByteImg, 0)
            ' Toggle bit to update all Relays
            CtlByteImg = CtlByteImg And (Not CTLBYTE.BnRST)
            SetIOLines(CtlByteImg, 0)
            'Init Control Register to normal mode
            CtlByteImg = CtlByteImg Or CTLBYTE.BnRST
            SetIOLines(CtlByteImg, 0)

            ' Shifts 0 into the relay enable and AC registers and strobes each, so both latch
            ' zero.
            SetSerRegByte(REGADDR.REGRLEN, 0)
            SetSerRegByte(REGADDR.REGAC, 0)
            'relay initially off & zero volts
            VoltageDAC = &H8000
            SetRegBits(REGADDR.REGCTL, CTLREG.RLEN, 1, 1) ' Enable Power

            ' Power is checked with prompts only after the bus checks passed.
            If mvarDevResponding Then mvarDevResponding = VerifyPower(False)
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "Initialize")
        End Try
    End Sub

    ''' <summary>
    ''' Row 0 takes vect for port0 and row 1 takes ctrl for port1; starting from ReDim (1, -1), the
    ''' first call gives i = 0.
    ''' </summary>
    Public Sub AddWord(ByRef uswrbuf(,) As Byte, ByVal ctrl As Byte, ByVal vect As Byte)
        Dim i As Integer

        i = 1 + UBound(uswrbuf, 2)

        ReDim Preserve uswrbuf(1, i)

        uswrbuf(0, i) = vect
        uswrbuf(1, i) = ctrl
    End Sub

    ''' <summary>
    ''' Writes one sample to both output ports at once; unlike WriteData it does not check writer
    ''' for Nothing.
    ''' </summary>
    Sub SetIOLines(ByVal ctrl As Byte, ByVal vect As Byte)
        Dim values(1) As Byte

        values(0) = vect
        values(1) = ctrl

        ' Writing outputs
        writer.WriteSingleSamplePort(True, values)
    End Sub

    ''' <summary>
    ''' Terminate disposes any earlier tasks first. On failure, reader and writer are set to
    ''' Nothing, so Present is False and WriteData and ReadData return without touching hardware.
    ''' </summary>
    Sub ConfigureNiDaqPorts()
        Try
            Terminate()
            TaskDOut = New NationalInstruments.DAQmx.Task()
            TaskDOut.DOChannels.CreateChannel(NiDaqDevice & "/port0", "dout", ChannelLineGrouping.OneChannelForAllLines)
            TaskDOut.DOChannels.CreateChannel(NiDaqDevice & "/port1", "ctrl", ChannelLineGrouping.OneChannelForAllLines)
            TaskDOut.Timing.SampleTimingType = SampleTimingType.OnDemand  'The type of task to create; made to match prior software.

            taskDIN = New NationalInstruments.DAQmx.Task()
            taskDIN.DIChannels.CreateChannel(NiDaqDevice & "/port2", "din", ChannelLineGrouping.OneChannelForAllLines)
            taskDIN.Timing.SampleTimingType = SampleTimingType.OnDemand  'The type of task to create; made to match prior software.

            writer = New NationalInstruments.DAQmx.DigitalMultiChannelWriter(TaskDOut.Stream)
            reader = New NationalInstruments.DAQmx.DigitalMultiChannelReader(taskDIN.Stream)

            TaskDOut.Start()
            taskDIN.Start()
            ' CtlByteImg is not changed here; Initialize sets it right after.
            SetIOLines(0, 0)
        Catch ex As Exception
            gUserMsgBox("Error in ConfiguraNIDAQPorts " & ex.Message, MsgBoxStyle.OkOnly, "EPS100Lib")
            writer = Nothing
            reader = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Get returns the cached value, not a reading. Set clears S3, shifts all 16 bits MSB first on
    ''' SDATA, then pulses S3 high and low to load the new value.
    ''' </summary>
    Public Property VoltageDAC() As Integer
        Get
            VoltageDAC = mvarVoltageDAC
        End Get
        Set(ByVal Value As Integer)
            Try
                SetRegBits(REGADDR.REGCTL, CTLREG.S3, 1, 0) ' Disable D/A Conveter Enabled
                SerialWrite(CTLREG.SDATA, 16, Value)
                SetRegBits(REGADDR.REGCTL, CTLREG.S3, 1, 1) ' Pulse chip select line
                SetRegBits(REGADDR.REGCTL, CTLREG.S3, 1, 0) ' to activate the new DAC value
                mvarVoltageDAC = Value
            Catch ex As Exception
                ExceptionHandler(ex, ErrModID, "VoltageDAC")
            End Try
        End Set
    End Property

    Public Sub Terminate()
        If Not taskDIN Is Nothing Then taskDIN.Dispose()
        If Not TaskDOut Is Nothing Then TaskDOut.Dispose()
    End Sub

End Class
