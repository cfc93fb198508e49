' Stand-in for the host application's shared library Q97Shared, which cannot be had: only the
' interface that clsESD implements and the validation bit that it reads.

''' <summary>
''' What the host expects of an ESD pulse source option.
''' </summary>
Public Interface iESDOption
    ReadOnly Property ESDMax() As Single
    ReadOnly Property ESDMin() As Single
    ReadOnly Property ESDInc() As Single
    Property FireSinglePulse() As Single
    ReadOnly Property PulseModuleType() As String
    Function initialize(ByRef dev As String) As String
    Sub terminate()
    Sub AdjustResistance(ByRef aimedRes As Single, ByRef Before As Boolean)
    Function ConfirmModuleType() As Boolean
    Sub PrepareForFire()
    Sub PrepareForQST()
End Interface

''' <summary>
''' Bits of an option's ValidateOption: a set bit validates the call without acting on the hardware.
''' </summary>
Public Enum ValidationEnum
    VOESDPULSE = 1
End Enum
