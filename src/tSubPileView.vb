' Shows one subpile as a 3D Nevron range-bar chart inside a panel and lets the user select it. The
' constructor builds the chart under a lock. It then sizes the panel as the subpile's share of its
' parent yard-part view's width, and keeps that share in Tag so OnResize can apply it again.
' UpdateGraph starts a background thread whose body is passed to the UI thread; that body rebuilds
' the bar data and fill colours and sets a done flag, which lets a later call start a new thread.
' Clicks on the panel or its chart go to the graph panel's selection, and OnPaint colours the
' padding as a border that depends on IsSelected.
Imports Nevron.Chart
Imports Nevron.GraphicsCore
Imports Nevron.Chart.WinForm

Public Class tSubPileView
    Inherits Panel

    Protected fSubPile As tSubPile
    Protected fPositionInYP As Integer
    Protected fParentYP As tYardPartView
    Protected fChartControl As NChartControl

    Protected fChart As NChart
    Protected fRangeSeries As NRangeSeries

    Protected fUpdateGraphThread As Threading.Thread
    ''' <summary>
    ''' Set at the end of each update body; UpdateGraph and Dispose join and drop the thread only
    ''' when it is set, so an UpdateGraph call made while a run is pending starts nothing.
    ''' </summary>
    Protected fUpdateGraphThreadDone As Boolean = False

    ''' <summary>
    ''' Held by CreateGraph and by the update body, so building the chart and refilling its series
    ''' don't overlap.
    ''' </summary>
    Protected fLockForChart As Object = New Object()

    Public Sub New(ByVal pSubPile As tSubPile, Optional ByVal pParentYP As tYardPartView = Nothing, Optional ByVal pPositionInYardPart As Integer = 0)
        If pSubPile Is Nothing Then Throw New ArgumentNullException("pSubPile")
        fSubPile = pSubPile
        fParentYP = pParentYP
        fPositionInYP = pPositionInYardPart
        ' The chart is built before sizing because setting Width in PlaceAndResize raises
        ' OnResize, which reads fChartControl and fChart.
        CreateGraph()
        PlaceAndResize()
    End Sub

    Public Overrides Function ToString() As String
        Return String.Format("{0} : {1}", Me.GetType().ToString(), If(fSubPile IsNot Nothing, fSubPile.FullName, "<no subpile>"))
    End Function

    Public Shared Operator =(ByVal spv1 As tSubPileView, ByVal spv2 As tSubPileView)
        ' Views are equal when both are Nothing or when their subpiles compare equal through
        ' tSubPile's = operator.
        If (spv1 Is Nothing) Xor (spv2 Is Nothing) Then Return False
        If spv1 Is Nothing And spv2 Is Nothing Then Return True
        Return spv1.SubPile = spv2.SubPile
    End Operator
    Public Shared Operator <>(ByVal spv1 As tSubPileView, ByVal spv2 As tSubPileView)
        Return Not (spv1 = spv2)
    End Operator


#Region ". PlaceAndResize"
    ''' <summary>
    ''' Sizes the panel to the subpile's share of the yard part's X span, which CInt rounds first.
    ''' Example: DimMinX 0, DimMaxX 200 and CellWidth 50 give 0.25, so an 800-pixel yard-part view
    ''' gets a 200-pixel subpile view. Without a parent view nothing changes and Tag keeps its old
    ''' value.
    ''' </summary>
    Public Sub PlaceAndResize()
        If ParentYP Is Nothing Then
            Return
        End If
        Dim yardPWidth As Integer = CInt(ParentYP.YardPart.DimMaxX.Value - ParentYP.YardPart.DimMinX.Value)
        Name = String.Format("pnlSubPile_{0}", SubPile.Name)
        Dock = DockStyle.Right
        Dim relativeWidthOfSP As Double = SubPile.CellWidth / yardPWidth
        ' OnResize reads this ratio back to rescale the width each time the panel is resized.
        Tag = relativeWidthOfSP
        Width = CType(relativeWidthOfSP * ParentYP.Width, Integer)
        BorderStyle = BorderStyle.None
        ' The padding leaves a strip around the filled chart control, and OnPaint colours that
        ' strip as the selection border.
        Padding = New Padding(SKIN_SUBPILE_BORDER_WIDTH)
    End Sub
#End Region

#Region ". update graph data"
    ''' <summary>
    ''' Starts a background refresh unless one is pending. When the previous run has set the done
    ''' flag, its thread is joined and dropped first; when a thread exists and the flag is not set,
    ''' the call does nothing.
    ''' </summary>
    Public Sub UpdateGraph()
        If Threading.Interlocked.Read(fUpdateGraphThreadDone) Then
            If fUpdateGraphThread IsNot Nothing Then fUpdateGraphThread.Join()
            fUpdateGraphThread = Nothing
        End If
        If fUpdateGraphThread Is Nothing Then
            ' Cleared before Start so that the new run is the one that sets it again.
            fUpdateGraphThreadDone = False
            fUpdateGraphThread = New Threading.Thread(AddressOf UpdateGraphThreadPayload)
            fUpdateGraphThread.Name = String.Format("UpdateGraphData_{0}", If(fSubPile IsNot Nothing, fSubPile.Name, "??"))
            ' A background thread doesn't keep the process alive at exit.
            fUpdateGraphThread.IsBackground = True
            fUpdateGraphThread.Start()
        End If

    End Sub
#End Region

#Region ". event handlers"
    Protected Overrides Sub OnClick(ByVal e As System.EventArgs)
        MyBase.OnClick(e)
        If ParentYP Is Nothing OrElse ParentYP.ParentGP Is Nothing Then
            Return
        End If
        ' Selection goes through the graph panel rather than being set here; this view then
        ' repaints to show its border.
        ParentYP.ParentGP.SelectedSubpile = SubPile
        Invalidate()
    End Sub

    Protected Overrides Sub OnDoubleClick(ByVal e As System.EventArgs)
        MyBase.OnDoubleClick(e)
        ' A double click selects just as a click does, and raises Click a second time for
        ' listeners.
        OnClick(e)
    End Sub


    Protected Overrides Sub OnResize(ByVal eventargs As System.EventArgs)
        MyBase.OnResize(eventargs)
        ' Rescales from the stored ratio only when this panel sits in its parent yard-part view or
        ' has no parent; under any other parent it takes that parent's full width. And and Or
        ' evaluate both sides.
        Dim canResizeBasedOnParent As Boolean = ParentYP IsNot Nothing And _
                                                ((Parent IsNot Nothing AndAlso Equals(ParentYP, Parent)) Or (Parent Is Nothing))
        If (canResizeBasedOnParent) Then
            Width = CType(Tag, Double) * ParentYP.Width
        Else
            If Parent IsNot Nothing Then
                Width = Parent.Width
            End If
        End If
        ' The chart keeps a fixed depth of 50 and a width that follows the control's aspect ratio:
        ' a 300 by 150 control gives a width of 100.
        Dim newAspectRatio As Double = fChartControl.Width / fChartControl.Height
        fChart.Width = CType(newAspectRatio * 50, Single) ' top level units are centimeters
        fChart.Depth = 50 ' top level units are centimeters
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)
        Dim BorderColor As Color = If(IsSelected,
            Globals.SKIN_SUBPILE_SELECTED_BORDER_COLOR,
            Globals.SKIN_SUBPILE_UNSELECTED_BORDER_COLOR)
        ' The back colour shows only in the padding, because the chart control fills the rest, so
        ' it acts as the border.
        Me.BackColor = BorderColor
        ' Restores the border padding if something changed it.
        If (Padding.All <> SKIN_SUBPILE_BORDER_WIDTH) Then Padding = New Padding(SKIN_SUBPILE_BORDER_WIDTH)
    End Sub
    ''' <summary>
    ''' Clicks on the chart land on the chart control, so they are forwarded to reach the selection
    ''' logic in OnClick.
    ''' </summary>
    Protected Sub Chart_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        OnClick(e)
    End Sub
    Protected Sub Chart_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)
        OnDoubleClick(e)
    End Sub

#End Region

#Region ". create graph"

    Protected Sub CreateGraph()
        SyncLock fLockForChart

            fChartControl = New NChartControl()
            fChartControl.Charts.Clear()
            fChartControl.Panels.Clear()
            fChartControl.Name = String.Format("chartControl_{0}", fSubPile.ToString())
            fChartControl.Dock = DockStyle.Fill
            fChartControl.Margin = New Padding(0)
            fChartControl.Padding = New Padding(0)
            fChartControl.BackgroundStyle.FrameStyle.Visible = False
            AddHandler fChartControl.Click, AddressOf Chart_Click
            AddHandler fChartControl.DoubleClick, AddressOf Chart_DoubleClick


            Dim intMinZValue As Integer = CInt(fSubPile.Parent.DimMinZ.Value)
            ' CInt rounds a fractional maximum as it does the minimum. The +2 is headroom:
            ' with min 0 and max 10, the axis runs from 0 to 12 and the height is 12.
            Dim intMaxZValue As Integer = CInt(fSubPile.Parent.DimMaxZ.Value) + 2

            fChart = New Nevron.Chart.NCartesianChart()
            fChartControl.Panels.Add(fChart)
            fChart.Series.Clear()
            fChart.Enable3D = True
            fChart.Name = String.Format("nChart_{0}", fSubPile.ToString())
            fChart.Projection.SetPredefinedProjection(CType(9, PredefinedProjection))

            fChart.LightModel.SetPredefinedLightModel(CType(0, PredefinedLightModel))

            fChart.BackgroundFillStyle = New NColorFillStyle(Color.Pink)
            fChart.Dock = DockStyle.Fill
            fChart.Location = New NPointL(0, 0)
            fChart.BoundsMode = CType(1, BoundsMode)
            fChart.Padding = New NMarginsL(0)
            fChart.Margins = New NMarginsL(0)
            ' Height is set to the same span as the Y axis range on the next line.
            fChart.Height = intMaxZValue - intMinZValue
            fChart.Axes(0).View = New Nevron.Chart.NRangeAxisView(New NRange1DD(intMinZValue, intMaxZValue))

            ' Walls and axes are hidden so that only the bars show against the background.
            For Each w As NChartWall In fChart.Walls
                w.Visible = False
                w.Width = 0
            Next w

            ' Uses the same aspect-ratio sizing as OnResize, taken from the control's size before
            ' it is added to this panel.
            Dim aspectRatio As Double = fChartControl.Width / fChartControl.Height
            fChart.Width = CType(aspectRatio * 50, Single) ' top level units are centimeters
            fChart.Depth = 50 ' top level units are centimeters


            For Each a As NCartesianAxis In fChart.Axes
                a.Visible = False
            Next a

            fRangeSeries = New NRangeSeries()
            fRangeSeries.Name = String.Format("nRangeSeries_{0}", fSubPile.ToString())

            fRangeSeries.InflateMargins = False
            fRangeSeries.DataLabelStyle.Visible = False
            fRangeSeries.Legend.Mode = SeriesLegendMode.None
            fRangeSeries.BorderStyle.Width = New NLength(0)
            ' Explicit X and Z values place each bar, and X2, Y2 and Z2 give its far edges,
            ' instead of placing bars by their index.
            fRangeSeries.UseXValues = True
            fRangeSeries.UseZValues = True


            fRangeSeries.Shape = BarShape.Bar

            fChart.Series.Add(fRangeSeries)
            ' The chart control joins the panel last, still inside the lock, with the series
            ' already attached.
            Me.Controls.Add(fChartControl)
        End SyncLock
    End Sub


    ''' <summary>
    ''' Worker body. Once the view has a window, the run is handed to the UI thread, which paints and
    ''' resizes the chart. It holds the chart lock for the whole run. A caught exception is
    ''' swallowed and still reaches the done flag below.
    ''' </summary>
    Protected Sub UpdateGraphThreadPayload()
        ' Called on the worker, the body re-enters itself on the UI thread through Invoke, which
        ' blocks until that run finishes; the worker then returns without touching the chart.
        If InvokeRequired Then
            Try
                Invoke(New MethodInvoker(AddressOf UpdateGraphThreadPayload))
            Catch ex As Exception

            End Try
            Return
        End If
        SyncLock fLockForChart
            Try
                ' A view that is not placed under a yard-part view with a graph panel draws
                ' nothing, but it still reaches the done flag.
                If ParentYP Is Nothing OrElse ParentYP.ParentGP Is Nothing Then
                    Exit Try
                End If

                If fRangeSeries IsNot Nothing Then
                    Dim vals As List(Of Double) = New List(Of Double)()
                    Dim vals2 As List(Of Double) = New List(Of Double)()
                    Dim xVals As List(Of Double) = New List(Of Double)()
                    Dim xVals2 As List(Of Double) = New List(Of Double)()
                    Dim zVals As List(Of Double) = New List(Of Double)()
                    Dim zVals2 As List(Of Double) = New List(Of Double)()

                    Dim k As Integer = 0
                    Dim y As Double = 0
                    Dim yMax As Double = 40
                    Dim z As Double = 10
                    Dim zMax As Double = 10


                    ' Bar columns are laid out by subpile ID; any other ID leaves both bounds at
                    ' 0, which gives one column at x 0.
                    Dim xMin, xMax As Double
                    Select Case SubPile.ID
                        Case "subP1"
                            xMin = 0
                            xMax = 50
                        Case "subP2"
                            xMin = 51
                            xMax = 100
                        Case "subP3"
                            xMin = 101
                            xMax = 200
                    End Select

                    ' The loops include both bounds. Y runs from 0 to 40 and z takes only 10, so
                    ' each x gets 41 bars: subP1 gives 51 columns and 2091 bars, and subP3 gives
                    ' 100 columns and 4100 bars. Each bar spans value 10 to 12, x to x+1, and
                    ' depth yStep to yStep+1.
                    For x As Double = xMin To xMax
                        For yStep As Double = y To yMax
                            For zStep As Double = z To zMax
                                vals.Add(zStep)
                                vals2.Add(zStep + 2)

                                xVals.Add(x)

                                xVals2.Add(x + 1)

                                zVals.Add(yStep)
                                zVals2.Add(yStep + 1)

                                ' Fill styles are keyed by bar index k: existing entries are
                                ' recoloured and missing ones are added, so repeated runs reuse
                                ' the earlier styles.
                                If k > fRangeSeries.FillStyles.Count - 1 Then
                                    ' Red grows with yStep and green equals x: yStep 40 gives 120
                                    ' + 127.5 = 247.5, which CType rounds to even, 248.
                                    fRangeSeries.FillStyles.Add(k, New NColorFillStyle(Color.FromArgb(255, CType(120 + 3.1875 * (yStep), Integer), CType((x), Integer), 0)))
                                Else
                                    Dim fs2 As NColorFillStyle = CType(fRangeSeries.FillStyles(k), NColorFillStyle)
                                    If fs2 IsNot Nothing Then
                                        fs2.Color = Color.FromArgb(255, CType(120 + 3.1875 * (yStep), Integer), CType((x), Integer), 0)
                                    End If
                                End If

                                k += 1
                            Next zStep
                        Next yStep
                    Next x


                    ' All six lists are cleared and refilled together, so the series keeps one
                    ' entry per bar in each.
                    fRangeSeries.Values.Clear()
                    fRangeSeries.Y2Values.Clear()
                    fRangeSeries.XValues.Clear()
                    fRangeSeries.X2Values.Clear()
                    fRangeSeries.ZValues.Clear()
                    fRangeSeries.Z2Values.Clear()


                    fRangeSeries.Values.AddRange(vals)
                    fRangeSeries.Y2Values.AddRange(vals2)
                    fRangeSeries.XValues.AddRange(xVals)
                    fRangeSeries.X2Values.AddRange(xVals2)
                    fRangeSeries.ZValues.AddRange(zVals)
                    fRangeSeries.Z2Values.AddRange(zVals2)
                End If

                ' The depth axis is inverted for subpiles outside the top yard part and left as it
                ' is otherwise, including when no subpile is set.
                fChart.Axis(StandardAxis.Depth).ScaleConfigurator.Invert = (fSubPile IsNot Nothing) AndAlso Not fSubPile.IsInTopYardPart

                If fChartControl IsNot Nothing Then
                    fChartControl.ResumeLayout()
                End If
                If fChartControl IsNot Nothing Then
                    ' Refresh repaints at once rather than waiting for a later paint message.
                    fChartControl.Refresh()
                End If
            Catch ex As Exception

            End Try
            ' Also reached after the early exit, so a view without parents still lets the next
            ' UpdateGraph start a thread.
            System.Threading.Interlocked.Exchange(fUpdateGraphThreadDone, True)
        End SyncLock
    End Sub
#End Region

#Region ". properties"
    Public Property SubPile() As tSubPile
        Get
            Return fSubPile
        End Get
        Set(ByVal value As tSubPile)
            fSubPile = value
        End Set
    End Property

    Public Property PositionInYardPart() As Integer
        Get
            Return fPositionInYP
        End Get
        Set(ByVal value As Integer)
            fPositionInYP = value
        End Set
    End Property

    Public Property ParentYP() As tYardPartView
        Get
            Return fParentYP
        End Get
        Set(ByVal value As tYardPartView)
            fParentYP = value
        End Set
    End Property

    ''' <summary>
    ''' True when this view's subpile is the one the parent's yard part holds as selected, compared
    ''' through tSubPile's = operator.
    ''' </summary>
    Public ReadOnly Property IsSelected() As Boolean
        Get
            If fParentYP Is Nothing OrElse fParentYP.YardPart Is Nothing Then
                Return False
            End If
            Return fParentYP.YardPart.SelectedSubPile = fSubPile
        End Get
    End Property
#End Region

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try

            ' The thread is joined only after its run has set the done flag.
            If Threading.Interlocked.Read(fUpdateGraphThreadDone) Then
                If fUpdateGraphThread IsNot Nothing Then fUpdateGraphThread.Join()
                fUpdateGraphThread = Nothing
            End If

            ' The chart control is disposed and then every child. Errors are swallowed so that the
            ' base disposal still runs.
            If fChartControl IsNot Nothing Then
                fChartControl.Dispose()
            End If
            For Each control As Control In Me.Controls
                control.Dispose()
            Next control
            Me.Controls.Clear()
        Catch ex As Exception

        End Try
        MyBase.Dispose(disposing)
    End Sub

End Class
