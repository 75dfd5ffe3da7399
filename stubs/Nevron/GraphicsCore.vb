' A stand-in for the Nevron chart library's style and geometry types, written from the program's
' calls. They keep what they are given; nothing is rendered from them but the background colour.
Namespace Nevron.GraphicsCore

    Public Class NColorFillStyle
        Public Property Color As Color

        Public Sub New(ByVal color As Color)
            Me.Color = color
        End Sub
    End Class

    Public Class NLength
        Public ReadOnly Property Value As Single

        Public Sub New(ByVal value As Single)
            Me.Value = value
        End Sub
    End Class

    Public Class NPointL
        Public ReadOnly Property X As Integer
        Public ReadOnly Property Y As Integer

        Public Sub New(ByVal x As Integer, ByVal y As Integer)
            Me.X = x
            Me.Y = y
        End Sub
    End Class

    Public Class NMarginsL
        Public ReadOnly Property All As Integer

        Public Sub New(ByVal all As Integer)
            Me.All = all
        End Sub
    End Class

    Public Class NRange1DD
        Public ReadOnly Property Begin As Double
        Public ReadOnly Property [End] As Double

        Public Sub New(ByVal begin As Double, ByVal [end] As Double)
            Me.Begin = begin
            Me.End = [end]
        End Sub
    End Class

    Public Class NFrameStyle
        Public Property Visible As Boolean = True
    End Class

    Public Class NBackgroundStyle
        Public ReadOnly Property FrameStyle As New NFrameStyle()
    End Class

End Namespace
