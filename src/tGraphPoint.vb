''' <summary>
''' Holds three integer coordinates and a Double value, all set once in the constructor and exposed
''' through read-only properties; the value is 0 when omitted.
''' </summary>
Public Class tGraphPoint

#Region "Variables"

    Private fX As Integer
    Private fY As Integer
    Private fZ As Integer

    Private fValue As Double

#End Region

#Region "Methods"

    Public Sub New(ByVal x As Integer, ByVal y As Integer, ByVal z As Integer, Optional ByVal value As Double = 0)
        fX = x
        fY = y
        fZ = z
        fValue = value
    End Sub

    ''' <summary>
    ''' For example, New tGraphPoint(1, 2, 3) prints as Graph point (1, 2, 3) = 0.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return String.Format("Graph point ({0}, {1}, {2}) = {3}", fX, fY, fZ, fValue)
    End Function

#End Region

#Region "Properties"

    Public ReadOnly Property X() As Integer
        Get
            Return fX
        End Get
    End Property

    Public ReadOnly Property Y() As Integer
        Get
            Return fY
        End Get
    End Property

    Public ReadOnly Property Z() As Integer
        Get
            Return fZ
        End Get
    End Property

    Public ReadOnly Property Value() As Double
        Get
            Return fValue
        End Get
    End Property

#End Region

End Class
