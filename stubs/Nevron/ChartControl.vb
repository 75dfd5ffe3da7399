' A stand-in for the Nevron chart library's WinForms control, written from the program's calls. It
' is a real Control; it paints only its chart's background colour, no bars, axes or 3D view.
Imports Nevron.GraphicsCore

Namespace Nevron.Chart.WinForm

    Public Class NChartControl
        Inherits Control

        Public ReadOnly Property Charts As New List(Of NChart)()
        Public ReadOnly Property Panels As New List(Of NChart)()
        Public ReadOnly Property BackgroundStyle As New NBackgroundStyle()

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            For Each chart As NChart In Panels
                If chart.BackgroundFillStyle IsNot Nothing Then
                    Using brush As New SolidBrush(chart.BackgroundFillStyle.Color)
                        e.Graphics.FillRectangle(brush, ClientRectangle)
                    End Using
                End If
            Next
        End Sub
    End Class

End Namespace
