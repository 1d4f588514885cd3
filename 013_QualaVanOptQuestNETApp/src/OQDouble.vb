''' <summary>
''' A double compared with a tolerance, so that values that differ only by rounding count as
''' equal.
''' </summary>
Public Class OQDouble

    Public Const Tolerance As Double = 0.000000001

    Private m_Value As Double

    Public Sub New(ByVal value As Double)
        m_Value = value
    End Sub

    Public ReadOnly Property Value() As Double
        Get
            Return m_Value
        End Get
    End Property

    Public Function RoundToNPlaces(ByVal places As Integer) As Double
        Return Math.Round(m_Value, places)
    End Function

    Public Function EQ(ByVal other As Double) As Boolean
        Return Math.Abs(m_Value - other) <= Tolerance * Math.Max(1.0, Math.Abs(other))
    End Function

End Class
