''' <summary>
''' Pairs a value string with a unit string. A Nothing or empty unit from the constructor is stored
''' as String.Empty. FullValue joins the two with one space: "5" and "m" give "5 m", while no unit
''' leaves "5 " with a trailing space.
''' </summary>
Public Class tValue
    Protected fValue As String
    Protected fUnit As String

    Public Sub New(ByVal value As String, Optional ByVal unit As String = "")
        fValue = value
        If String.IsNullOrEmpty(unit) Then
            fUnit = String.Empty
        Else
            fUnit = unit
        End If
    End Sub

    Public Overrides Function ToString() As String
        Return FullValue
    End Function

    Public ReadOnly Property FullValue() As String
        Get
            Return Value + " " + Unit
        End Get
    End Property

    Public Property Value() As String
        Get
            Return fValue
        End Get
        Set(ByVal value As String)
            fValue = value
        End Set
    End Property

    Public Property Unit() As String
        Get
            Return fUnit
        End Get
        Set(ByVal value As String)
            ' Unlike the constructor, this setter stores Nothing as given; + treats it as empty.
            fUnit = value
        End Set
    End Property
End Class
