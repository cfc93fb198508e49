' The simulated EPS-100 behind each card of this DAQmx stand-in (a device, not rebuilt: a plain
' model of what clsDAQCom, clsEEPROM, clsEPS and clsPulseModule expect of it).
' port0 is the data bus, port1 the control lines (BnWR, BnDSTB, BnRST, active low), port2 the input.
' The EEPROMs' bytes live in main.eeprom and pulse.eeprom in the folder EPS100SIM_DIR (by default
' eps100box in the current folder); a missing file reads all ones. A file power.off there switches
' the box off. Every DAC load, relay or auxiliary latch and EEPROM write goes to standard error and Log.

Public Class Eps100Box
    ' control register bits
    Private Const SDATA As Integer = 1, SCLK As Integer = 2, S1 As Integer = 4, S2 As Integer = 8
    Private Const S3 As Integer = 16, RLSTB As Integer = 32, ACSTB As Integer = 64, RLEN As Integer = 128
    ' control lines on port1
    Private Const BnWR As Integer = 8, BnDSTB As Integer = 2
    ' status register bits
    Private Const STSDATA1 As Integer = 2, STSDATA2 As Integer = 4, STRLEN As Integer = 8, STPWR As Integer = 32

    Private Shared ReadOnly boxes As New Dictionary(Of String, Eps100Box)(StringComparer.OrdinalIgnoreCase)

    Private ReadOnly name As String
    Private ReadOnly ports(2) As Byte
    Private lastControlLines As Byte = &HFF
    Private shifter As Integer
    Private ReadOnly mainEE As New SerialEEPROM("main", S1)
    Private ReadOnly pulseEE As New SerialEEPROM("pulse", S2)

    Public ReadOnly Property Control As Byte
    Public ReadOnly Property Relays As Byte
    Public ReadOnly Property Auxiliary As Byte
    Public ReadOnly Property DAC As Integer
    Public ReadOnly Property Log As New List(Of String)

    Private Sub New(ByVal card As String)
        name = card
    End Sub

    ''' <summary>The box on the named card; it keeps its registers for the whole run.</summary>
    Public Shared Function OnCard(ByVal card As String) As Eps100Box
        SyncLock boxes
            If Not boxes.ContainsKey(card) Then boxes(card) = New Eps100Box(card)
            Return boxes(card)
        End SyncLock
    End Function

    Public Shared ReadOnly Property Folder As String
        Get
            Return If(Environment.GetEnvironmentVariable("EPS100SIM_DIR"), Path.Combine(Environment.CurrentDirectory, "eps100box"))
        End Get
    End Property

    Public Shared ReadOnly Property Powered As Boolean
        Get
            Return Not File.Exists(Path.Combine(Folder, "power.off"))
        End Get
    End Property

    ''' <summary>The bytes of an EEPROM ("main" or "pulse"), 512 of them.</summary>
    Public Function EEPROM(ByVal which As String) As Byte()
        Return SerialEEPROM.Load(which)
    End Function

    Friend Property Port(ByVal number As Integer) As Byte
        Get
            If number <> 2 Then Return ports(number)
            ' A read cycle gives the status register; otherwise the data bus comes back through the cable.
            If (ports(1) And BnDSTB) = 0 AndAlso (ports(1) And BnWR) <> 0 Then Return Status()
            Return ports(0)
        End Get
        Set(ByVal value As Byte)
            ports(number) = value
        End Set
    End Property

    Private Function Status() As Byte
        Dim stat As Integer = Control And SDATA
        If mainEE.Output Then stat = stat Or STSDATA1
        If pulseEE.Output Then stat = stat Or STSDATA2
        If Powered Then
            stat = stat Or STPWR
            If (Control And RLEN) <> 0 Then stat = stat Or STRLEN
        End If
        Return CByte(stat)
    End Function

    ''' <summary>Takes the ports as they now stand: BnDSTB falling while BnWR is low is a write cycle.</summary>
    Friend Sub Update()
        If (lastControlLines And BnDSTB) <> 0 AndAlso (ports(1) And BnDSTB) = 0 AndAlso (ports(1) And BnWR) = 0 Then
            Latch(ports(0))
        End If
        lastControlLines = ports(1)
    End Sub

    Private Sub Latch(ByVal value As Byte)
        Dim before As Integer = Control
        _Control = value
        Dim rising = Function(bit As Integer) (before And bit) = 0 AndAlso (value And bit) <> 0
        Dim powered As Boolean = Eps100Box.Powered
        For Each ee As SerialEEPROM In {mainEE, pulseEE}
            If rising(ee.SelectBit) Then ee.Selected(powered)
            If (before And ee.SelectBit) <> 0 AndAlso (value And ee.SelectBit) = 0 Then Report(ee.Deselected())
        Next
        If rising(SCLK) Then
            Dim bit As Integer = value And SDATA
            shifter = ((shifter << 1) Or bit) And &HFFFF
            mainEE.Clock(bit)
            pulseEE.Clock(bit)
        End If
        If rising(RLSTB) Then
            _Relays = CByte(shifter And &HFF)
            Report("relays 0x" & Relays.ToString("X2"))
        End If
        If rising(ACSTB) Then
            _Auxiliary = CByte(shifter And &HFF)
            Report("auxiliary 0x" & Auxiliary.ToString("X2"))
        End If
        If rising(S3) Then
            _DAC = shifter
            Report("DAC 0x" & DAC.ToString("X4"))
        End If
    End Sub

    Private Sub Report(ByVal line As String)
        If line Is Nothing Then Return
        Log.Add(line)
        Console.Error.WriteLine("EPS-100 " & name & ": " & line)
    End Sub
End Class

''' <summary>
''' A serial EEPROM of 512 bytes: opcodes WREN (6), WRITE (2) and READ (3), each followed by an
''' address byte, bit 3 of the opcode being the ninth address bit. Written bytes are kept when chip
''' select drops after WREN. Its output is high unless it is being read.
''' </summary>
Friend Class SerialEEPROM
    Private Const WREN As Integer = 6, WRITE As Integer = 2, READ As Integer = 3, SIZE As Integer = 512
    Private Enum Phases
        Idle
        Opcode
        Address
        Writing
        Reading
    End Enum

    Friend ReadOnly SelectBit As Integer
    Private ReadOnly which As String
    Private phase As Phases = Phases.Idle
    Private memory() As Byte
    Private ReadOnly written As New SortedDictionary(Of Integer, Byte)
    Private writeEnabled As Boolean
    Private opcode, address, bits, shifted As Integer

    Friend Sub New(ByVal which As String, ByVal selectBit As Integer)
        Me.which = which
        Me.SelectBit = selectBit
    End Sub

    Friend Shared Function FileOf(ByVal which As String) As String
        Return Path.Combine(Eps100Box.Folder, which & ".eeprom")
    End Function

    Friend Shared Function Load(ByVal which As String) As Byte()
        Dim bytes(SIZE - 1) As Byte
        For i As Integer = 0 To SIZE - 1
            bytes(i) = &HFF
        Next
        If File.Exists(FileOf(which)) Then
            Dim stored() As Byte = File.ReadAllBytes(FileOf(which))
            Array.Copy(stored, bytes, Math.Min(stored.Length, SIZE))
        End If
        Return bytes
    End Function

    ''' <summary>An unpowered EEPROM takes no command.</summary>
    Friend Sub Selected(ByVal powered As Boolean)
        memory = Load(which)
        written.Clear()
        phase = If(powered, Phases.Opcode, Phases.Idle)
        bits = 0
        shifted = 0
    End Sub

    ''' <summary>Ends the command; returns the line to report for a write, else Nothing.</summary>
    Friend Function Deselected() As String
        Dim wasWrite As Boolean = phase = Phases.Writing
        phase = Phases.Idle
        If Not wasWrite OrElse Not writeEnabled OrElse written.Count = 0 Then Return Nothing
        writeEnabled = False
        For Each pair In written
            memory(pair.Key) = pair.Value
        Next
        ' Trailing erased bytes are left out of the file; they read as ones anyway.
        Dim length As Integer = SIZE
        While length > 0 AndAlso memory(length - 1) = &HFF
            length -= 1
        End While
        Directory.CreateDirectory(Eps100Box.Folder)
        File.WriteAllBytes(FileOf(which), memory.Take(length).ToArray())
        Return which & " EEPROM 0x" & written.Keys.First().ToString("X3") & ": """ &
            Text.Encoding.ASCII.GetString(written.Values.ToArray()) & """"
    End Function

    ''' <summary>Takes SDATA on SCLK's rising edge.</summary>
    Friend Sub Clock(ByVal bit As Integer)
        If phase = Phases.Idle Then Return
        bits += 1
        If phase = Phases.Reading Then
            If bits = 8 Then
                bits = 0
                address = (address + 1) Mod SIZE
            End If
            Return
        End If
        shifted = (shifted << 1) Or bit
        If bits < 8 Then Return
        Dim value As Integer = shifted And &HFF
        bits = 0
        shifted = 0
        Select Case phase
            Case Phases.Opcode
                opcode = value And Not 8
                address = (value And 8) << 5
                If opcode = WREN Then writeEnabled = True
                phase = If(opcode = READ OrElse opcode = WRITE, Phases.Address, Phases.Idle)
            Case Phases.Address
                address = address Or value
                phase = If(opcode = READ, Phases.Reading, Phases.Writing)
            Case Phases.Writing
                written(address) = CByte(value)
                address = (address + 1) Mod SIZE
        End Select
    End Sub

    ''' <summary>The bit being read, most significant first; high otherwise.</summary>
    Friend ReadOnly Property Output As Boolean
        Get
            If phase <> Phases.Reading Then Return True
            Return ((memory(address) >> (7 - bits)) And 1) <> 0
        End Get
    End Property
End Class
