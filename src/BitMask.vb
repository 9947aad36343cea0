''' <summary>
''' A 32-bit flags field of a plugin's bitmask32 value; bits are numbered from 0, the lowest.
''' </summary>
Public Class BitMask
    Private value As Integer

    Public Sub New(ByVal value As Integer)
        Me.value = value
    End Sub

    Public Function BitOn(ByVal bit As Integer) As Boolean
        Return (value And (1 << bit)) <> 0
    End Function

    Public Sub ToggleBit(ByVal bit As Integer)
        value = value Xor (1 << bit)
    End Sub

    Public Function ToInt() As Integer
        Return value
    End Function
End Class
