' Stand-in for the NI-DAQmx driver of the digital I/O card, which cannot be had: only the members
' that clsDAQCom calls. The cards come from the setting EPS100SIM_CARDS ("Dev1=PCI-6503;Dev2=PCI-6221",
' by default one PCI-6503 named Dev1), each with a simulated EPS-100 (Eps100Box) on its ports.

Public Enum ChannelLineGrouping
    OneChannelForAllLines
End Enum

Public Enum SampleTimingType
    OnDemand
End Enum

Public Class DaqSystem
    Public Shared ReadOnly Property Local As New DaqSystem

    ''' <summary>Name and product type of each card in EPS100SIM_CARDS, in its order.</summary>
    Private Shared Function Cards() As Dictionary(Of String, String)
        Dim setting As String = If(Environment.GetEnvironmentVariable("EPS100SIM_CARDS"), "Dev1=PCI-6503")
        Dim found As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        For Each card As String In setting.Split(";"c)
            Dim parts() As String = card.Split("="c)
            If parts(0).Trim() <> "" Then found(parts(0).Trim()) = If(parts.Length > 1, parts(1).Trim(), "")
        Next
        Return found
    End Function

    Public ReadOnly Property Devices As String()
        Get
            Return Cards().Keys.ToArray()
        End Get
    End Property

    Public Function LoadDevice(ByVal deviceName As String) As Device
        Dim product As String = Nothing
        If Not Cards().TryGetValue(deviceName, product) Then Throw New ArgumentException("Device not found: " & deviceName)
        Return New Device(product)
    End Function
End Class

Public Class Device
    Public ReadOnly Property ProductType As String

    Friend Sub New(ByVal product As String)
        ProductType = product
    End Sub
End Class

''' <summary>Ports of one card taken by one task, in the order their channels were created.</summary>
Public Class ChannelCollection
    Friend Box As Eps100Box
    Friend ReadOnly Ports As New List(Of Integer)

    ''' <summary>lines is "Dev1/port0": the card's name, then the port's number.</summary>
    Public Sub CreateChannel(ByVal lines As String, ByVal nameToAssign As String, ByVal grouping As ChannelLineGrouping)
        Dim parts() As String = lines.Split("/"c)
        DaqSystem.Local.LoadDevice(parts(0))
        Box = Eps100Box.OnCard(parts(0))
        Ports.Add(Integer.Parse(parts(1).Substring(4)))
    End Sub
End Class

Public Class Timing
    Public Property SampleTimingType As SampleTimingType
End Class

Public Class DaqStream
    Friend ReadOnly Channels As ChannelCollection

    Friend Sub New(ByVal channels As ChannelCollection)
        Me.Channels = channels
    End Sub
End Class

Public Class Task
    Implements IDisposable

    Public ReadOnly Property DOChannels As New ChannelCollection
    Public ReadOnly Property DIChannels As ChannelCollection
        Get
            Return DOChannels
        End Get
    End Property
    Public ReadOnly Property Timing As New Timing

    Public ReadOnly Property Stream As DaqStream
        Get
            Return New DaqStream(DOChannels)
        End Get
    End Property

    Public Sub Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub
End Class

Public Class DigitalMultiChannelWriter
    Private ReadOnly channels As ChannelCollection

    Public Sub New(ByVal stream As DaqStream)
        channels = stream.Channels
    End Sub

    ''' <summary>data(channel, sample): each sample puts one value on every channel's port at once.</summary>
    Public Sub WriteMultiSamplePort(ByVal autoStart As Boolean, ByVal data(,) As Byte)
        For sample As Integer = 0 To data.GetUpperBound(1)
            For channel As Integer = 0 To data.GetUpperBound(0)
                channels.Box.Port(channels.Ports(channel)) = data(channel, sample)
            Next
            channels.Box.Update()
        Next
    End Sub

    Public Sub WriteSingleSamplePort(ByVal autoStart As Boolean, ByVal data() As Byte)
        Dim samples(data.Length - 1, 0) As Byte
        For channel As Integer = 0 To data.Length - 1
            samples(channel, 0) = data(channel)
        Next
        WriteMultiSamplePort(autoStart, samples)
    End Sub
End Class

Public Class DigitalMultiChannelReader
    Private ReadOnly channels As ChannelCollection

    Public Sub New(ByVal stream As DaqStream)
        channels = stream.Channels
    End Sub

    Public Function ReadSingleSamplePortByte() As Byte()
        Return channels.Ports.Select(Function(p) channels.Box.Port(p)).ToArray()
    End Function
End Class
