Imports Nevron.Chart
Imports Nevron.Chart.WinForm

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' One test a job of the program, each through FormMain as the program builds it. They need a
''' display: the README's test command runs them under Xvfb.
''' </summary>
Public Class FormMainTests

    ''' <summary>
    ''' Handles pending events for a bounded number of rounds and returns how often the yard part
    ''' view was resized meanwhile. A layout that never settles keeps DoEvents busy for ever, so
    ''' past a bound the view is undocked, which ends it and lets the test fail instead of hang.
    ''' </summary>
    Private Shared Function Pump(ByVal form As FormMain) As Integer
        Dim ypView As tYardPartView = form.TGraphPanel1.TopYardPartView
        Dim resizes As Integer = 0
        Dim counter As EventHandler = Sub(sender, e)
                                          resizes += 1
                                          If resizes > 1000 Then ypView.Dock = DockStyle.None
                                      End Sub
        AddHandler ypView.Resize, counter
        For i As Integer = 1 To 50
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Next
        RemoveHandler ypView.Resize, counter
        Return resizes
    End Function

    Private Shared Function SubPileViews(ByVal form As FormMain) As List(Of tSubPileView)
        Return form.TGraphPanel1.TopYardPartView.GetSubPileViewsAsList().OrderBy(Function(v) v.Left).ToList()
    End Function

    Private Shared Function ChartControlOf(ByVal view As tSubPileView) As NChartControl
        Return view.Controls.OfType(Of NChartControl)().Single()
    End Function

    ''' <summary>
    ''' A yard part ten cells wide with one sub-pile, built as CreateGraphLayout builds its own.
    ''' </summary>
    Private Shared Function OneSubPileYardPart(ByVal id As String, ByVal maxZ As String) As tYardPart
        Dim yp As New tYardPart(id, 1, id, "", True, New tValue("0", ""), New tValue("0", ""), New tValue("0", ""), _
                                New tValue("10", ""), New tValue("40", ""), New tValue(maxZ, ""), "", "")
        yp.SubPiles.Add(New tSubPile(id & "SP", id & "SP", "sub-pile", New tCell(0, 0, 0, 0), New tCell(0, 10, 40, 0), yp))
        Return yp
    End Function

    Private Shared Sub ClickChart(ByVal view As tSubPileView)
        GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic) _
            .Invoke(ChartControlOf(view), New Object() {EventArgs.Empty})
    End Sub

    <Fact>
    Public Sub Start_PaintsThreeSubPileViewsInBlackBordersAndSettles()
        Using form As New FormMain()
            Dim views As List(Of tSubPileView) = SubPileViews(form)
            Dim painted As New HashSet(Of tSubPileView)()
            For Each v As tSubPileView In views
                AddHandler v.Paint, Sub(sender, e) painted.Add(DirectCast(sender, tSubPileView))
            Next
            form.Show()
            Assert.InRange(Pump(form), 0, 1000)
            Assert.Equal(0, Pump(form))

            Assert.True(Nevron.NLicenseManager.Instance.LockLicense)
            Assert.Equal({"subP1", "subP2", "subP3"}, views.Select(Function(v) v.SubPile.ID))
            Assert.Equal(3, painted.Count)
            For Each v As tSubPileView In views
                Assert.Equal(7, v.Padding.All)
                Assert.Equal(Color.Black.ToArgb(), v.BackColor.ToArgb())
            Next
        End Using

        ' A yard part whose top is no whole number still gets its view.
        Using view As New tSubPileView(OneSubPileYardPart("half", "12.5").SubPiles(0))
            Assert.Equal(14.0F, ChartControlOf(view).Panels(0).Height)
        End Using
    End Sub

    <Fact>
    Public Sub UpdateGraphs_FillsOneBarPerStepInEachSubPile()
        Using form As New FormMain()
            Dim expected As New Dictionary(Of String, Integer) From {{"subP1", 2091}, {"subP2", 2050}, {"subP3", 4100}}
            For Each v As tSubPileView In SubPileViews(form)
                Dim chart As NChart = ChartControlOf(v).Panels.Single()
                Dim series As NRangeSeries = chart.Series.Single()
                Dim bars As Integer = expected(v.SubPile.ID)
                Dim deadline As Date = Date.Now.AddSeconds(10)
                While series.Z2Values.Count < bars AndAlso Date.Now < deadline
                    Threading.Thread.Sleep(20)
                End While

                For Each values As List(Of Double) In {series.Values, series.Y2Values, series.XValues, series.X2Values, series.ZValues, series.Z2Values}
                    Assert.Equal(bars, values.Count)
                Next
                Assert.Equal(bars, series.FillStyles.Count)
                Assert.Equal(Not v.SubPile.IsInTopYardPart, chart.Axis(StandardAxis.Depth).ScaleConfigurator.Invert)
            Next
            ' The last bar of subP3 stands at x 200 and y 40: red 120 + 3.1875 * 40 rounds to 248.
            Dim lastStyle = ChartControlOf(SubPileViews(form)(2)).Panels(0).Series(0).FillStyles(4099)
            Assert.Equal(Color.FromArgb(255, 248, 200, 0), lastStyle.Color)

            ' A run without a graph panel still lets the next update start a worker.
            Dim ypView As tYardPartView = form.TGraphPanel1.TopYardPartView
            Dim first As tSubPileView = SubPileViews(form)(0)
            Dim firstSeries As NRangeSeries = ChartControlOf(first).Panels(0).Series(0)
            Threading.Thread.Sleep(100)
            ypView.ParentGP = Nothing
            first.UpdateGraph()
            Threading.Thread.Sleep(100)
            ypView.ParentGP = form.TGraphPanel1
            firstSeries.Values.Clear()
            Dim refillDeadline As Date = Date.Now.AddSeconds(5)
            While firstSeries.Values.Count = 0 AndAlso Date.Now < refillDeadline
                first.UpdateGraph()
                Threading.Thread.Sleep(20)
            End While
            Assert.Equal(2091, firstSeries.Values.Count)

            ' Once the chart has a window, the worker's refresh reaches it on the UI thread.
            form.Show()
            Pump(form)
            Dim refreshedOn As New Concurrent.ConcurrentBag(Of Integer)()
            AddHandler ChartControlOf(first).Invalidated, Sub(sender, e) refreshedOn.Add(Threading.Thread.CurrentThread.ManagedThreadId)
            first.UpdateGraph()
            Pump(form)
            Assert.NotEmpty(refreshedOn)
            Assert.All(refreshedOn, Sub(id) Assert.Equal(Threading.Thread.CurrentThread.ManagedThreadId, id))
        End Using
    End Sub

    <Fact>
    Public Sub Select_ClickOnAChartTurnsItsBorderGreenAndThePreviousOneBlack()
        Using form As New FormMain()
            form.Show()
            Pump(form)
            Dim views As List(Of tSubPileView) = SubPileViews(form)

            ClickChart(views(1))
            Pump(form)
            Assert.Equal("subP2", form.TGraphPanel1.SelectedSubpile.ID)
            Assert.Equal(SKIN_SUBPILE_SELECTED_BORDER_COLOR.ToArgb(), views(1).BackColor.ToArgb())

            ClickChart(views(2))
            Pump(form)
            Assert.Equal("subP3", form.TGraphPanel1.SelectedSubpile.ID)
            Assert.Equal(SKIN_SUBPILE_SELECTED_BORDER_COLOR.ToArgb(), views(2).BackColor.ToArgb())
            Assert.Equal(SKIN_SUBPILE_UNSELECTED_BORDER_COLOR.ToArgb(), views(1).BackColor.ToArgb())
        End Using
    End Sub

    <Fact>
    Public Sub Resize_SizesCaptionYardPartAndSubPileViewsAndSettles()
        Using form As New FormMain()
            form.Show()
            Pump(form)
            ' The form's padding is 20, so the graph panel becomes 800 by 560.
            form.ClientSize = New Size(840, 600)
            Assert.InRange(Pump(form), 0, 1000)
            Assert.Equal(0, Pump(form))
            Dim gp As tGraphPanel = form.TGraphPanel1
            Dim caption As Control = tUtils.RecursiveFindControl(gp, "pnlTopCaption_Demo")
            Dim ypView As tYardPartView = gp.TopYardPartView

            ' 560 / 15 rounds to 37; the yard part view is 560 - 20 - 18.5, rounded to even.
            Assert.Equal(37, caption.Height)
            Assert.Equal(18.0F, caption.Controls(0).Font.Size)
            Assert.Equal(522, ypView.Height)
            Assert.Equal(800, ypView.Width)
            ' 51, 50 and 100 of the yard's 200 cells.
            Assert.Equal({204, 200, 400}, SubPileViews(form).Select(Function(v) v.Width))
            For Each v As tSubPileView In SubPileViews(form)
                Dim cc As NChartControl = ChartControlOf(v)
                Assert.Equal(CSng(cc.Width / cc.Height * 50), cc.Panels(0).Width)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub Close_DisposesPanelsViewsAndCharts()
        Dim form As New FormMain()
        form.Show()
        Pump(form)
        Dim gp As tGraphPanel = form.TGraphPanel1
        Dim ypView As tYardPartView = gp.TopYardPartView
        Dim views As List(Of tSubPileView) = SubPileViews(form)
        Dim charts As List(Of NChartControl) = views.Select(AddressOf ChartControlOf).ToList()

        form.Close()

        Assert.True(form.IsDisposed)
        Assert.True(gp.IsDisposed)
        Assert.True(gp.PanelFullView.IsDisposed)
        Assert.True(ypView.IsDisposed)
        Assert.All(views, Sub(v) Assert.True(v.IsDisposed))
        Assert.All(charts, Sub(c) Assert.True(c.IsDisposed))

        ' A graph panel disposes every control it holds.
        Dim gpWithTwo As New tGraphPanel()
        gpWithTwo.Controls.AddRange(New Control() {New Panel(), New Panel()})
        Dim held As List(Of Control) = gpWithTwo.Controls.Cast(Of Control)().ToList()
        gpWithTwo.Dispose()
        Assert.All(held, Sub(c) Assert.True(c.IsDisposed))

        ' Views that a new yard part replaces are disposed too.
        Using ypv As New tYardPartView(OneSubPileYardPart("first", "10"))
            Dim replaced As List(Of tSubPileView) = ypv.GetSubPileViewsAsList()
            ypv.YardPart = OneSubPileYardPart("second", "10")
            Assert.All(replaced, Sub(v) Assert.True(v.IsDisposed))
        End Using
    End Sub

End Class
