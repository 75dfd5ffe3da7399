' A stand-in for the Nevron chart library's chart model, written from the program's calls. The
' chart, its series, axes and walls keep what the program sets; nothing draws bars, axes or a 3D view.
Imports Nevron.GraphicsCore

Namespace Nevron.Chart

    ' The program passes these three by number alone; the stand-in keeps the number it is given.
    Public Enum PredefinedProjection
        Unnamed
    End Enum

    Public Enum PredefinedLightModel
        Unnamed
    End Enum

    Public Enum BoundsMode
        Unnamed
    End Enum

    Public Enum SeriesLegendMode
        None
    End Enum

    Public Enum BarShape
        Bar
    End Enum

    ' The number is the axis's index in NChart.Axes.
    Public Enum StandardAxis
        Depth = 1
    End Enum

    Public Class NProjection
        Public Property Predefined As PredefinedProjection

        Public Sub SetPredefinedProjection(ByVal projection As PredefinedProjection)
            Predefined = projection
        End Sub
    End Class

    Public Class NLightModel
        Public Property Predefined As PredefinedLightModel

        Public Sub SetPredefinedLightModel(ByVal lightModel As PredefinedLightModel)
            Predefined = lightModel
        End Sub
    End Class

    Public Class NRangeAxisView
        Public ReadOnly Property Range As NRange1DD

        Public Sub New(ByVal range As NRange1DD)
            Me.Range = range
        End Sub
    End Class

    Public Class NScaleConfigurator
        Public Property Invert As Boolean
    End Class

    Public Class NCartesianAxis
        Public Property Visible As Boolean = True
        Public Property View As NRangeAxisView
        Public ReadOnly Property ScaleConfigurator As New NScaleConfigurator()
    End Class

    Public Class NChartWall
        Public Property Visible As Boolean = True
        Public Property Width As Single
    End Class

    Public Class NDataLabelStyle
        Public Property Visible As Boolean = True
    End Class

    Public Class NSeriesLegend
        Public Property Mode As SeriesLegendMode
    End Class

    Public Class NStrokeStyle
        Public Property Width As NLength
    End Class

    Public Class NRangeSeries
        Public Property Name As String
        Public Property InflateMargins As Boolean = True
        Public ReadOnly Property DataLabelStyle As New NDataLabelStyle()
        Public ReadOnly Property Legend As New NSeriesLegend()
        Public ReadOnly Property BorderStyle As New NStrokeStyle()
        Public Property UseXValues As Boolean
        Public Property UseZValues As Boolean
        Public Property Shape As BarShape
        ' One fill style per bar, looked up by the bar's index.
        Public ReadOnly Property FillStyles As New Dictionary(Of Integer, NColorFillStyle)()
        Public ReadOnly Property Values As New List(Of Double)()
        Public ReadOnly Property Y2Values As New List(Of Double)()
        Public ReadOnly Property XValues As New List(Of Double)()
        Public ReadOnly Property X2Values As New List(Of Double)()
        Public ReadOnly Property ZValues As New List(Of Double)()
        Public ReadOnly Property Z2Values As New List(Of Double)()
    End Class

    Public Class NChart
        Public Property Name As String
        Public Property Enable3D As Boolean
        Public ReadOnly Property Series As New List(Of NRangeSeries)()
        Public ReadOnly Property Projection As New NProjection()
        Public ReadOnly Property LightModel As New NLightModel()
        Public Property BackgroundFillStyle As NColorFillStyle
        Public Property Dock As DockStyle
        Public Property Location As NPointL
        Public Property BoundsMode As BoundsMode
        Public Property Padding As NMarginsL
        Public Property Margins As NMarginsL
        Public Property Width As Single
        Public Property Height As Single
        Public Property Depth As Single
        ' Axes(0) is the vertical axis and Axes(1) the depth axis.
        Public ReadOnly Property Axes As New List(Of NCartesianAxis) From {New NCartesianAxis(), New NCartesianAxis()}
        Public ReadOnly Property Walls As New List(Of NChartWall)()

        Public Function Axis(ByVal id As StandardAxis) As NCartesianAxis
            ' Only the numbers 0 and 1 reach an axis in this stub; any other StandardAxis value
            ' throws ArgumentOutOfRangeException from the list. The library's chart, by contrast,
            ' has an axis for each standard axis.
            Return Axes(id)
        End Function
    End Class

    Public Class NCartesianChart
        Inherits NChart
    End Class

End Namespace
