''' <summary>
''' The rules the jobs rest on: the control search, the equality operators, the cell width, the
''' selection rules, the layout figures and the value text.
''' </summary>
Public Class RulesTests

    ''' <summary>
    ''' Builds a named Panel that holds the given children in the given order, so each search test
    ''' works on a control tree whose visiting order is known.
    ''' </summary>
    Private Shared Function NamedPanel(ByVal name As String, ParamArray children() As Control) As Panel
        Dim p As New Panel() With {.Name = name}
        p.Controls.AddRange(children)
        Return p
    End Function

    <Fact>
    Public Sub ControlSearch_ExactOrNot_DepthFirst_AllMatches()
        Dim nested As Panel = NamedPanel("innerTOPYARDPART")
        Dim deep As Panel = NamedPanel("pnlTopYardPartGraph_Deep", nested)
        Dim shallow As Panel = NamedPanel("pnlTopYardPartGraph_Shallow")
        ' The tree is root, then branch, deep and nested below it, then shallow. Because branch
        ' comes before shallow, a depth-first search reaches deep and nested before shallow.
        Dim root As Panel = NamedPanel("root", NamedPanel("branch", deep), shallow)

        ' With exact matching off, the first depth-first hit is expected to win. Here that is
        ' deep: it is reached before its own child nested and before shallow, and both of those
        ' would match as well.
        Assert.Same(deep, tUtils.RecursiveFindControl(root, "TopYardPart", False))
        Assert.Same(shallow, tUtils.RecursiveFindControl(root, "pnlTopYardPartGraph_Shallow"))
        ' Exact matching is expected to be case-sensitive and to compare whole names. So the
        ' lower-cased name gives Nothing, and so does text that is only part of a name.
        Assert.Null(tUtils.RecursiveFindControl(root, "pnltopyardpartgraph_shallow"))
        Assert.Null(tUtils.RecursiveFindControl(root, "TopYardPart"))

        Dim found As List(Of Control) = Nothing
        ' found starts as Nothing. The call is expected to create the list and fill it with every
        ' case-blind partial match in depth-first order: deep, then nested under it, then shallow.
        tUtils.RecursiveFindAllControls(found, root, "topyardpart", False)
        Assert.Equal(New Control() {deep, nested, shallow}, found)
    End Sub

    <Fact>
    Public Sub Equality_TakesNothingOnEitherSideAndComparesSubPilesAndYardPartsByIDAlone()
        ' The two yard parts share only their ID, and every other argument differs, so a True from
        ' = can come from the ID alone.
        Dim yp As New tYardPart("yp", 1, "one", "", True, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, "", "")
        Dim sameIdYp As New tYardPart("yp", 2, "two", "other", False, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, "", "")
        Dim sp As New tSubPile("sp", "a", "sub-pile a", New tCell(0, 0, 0, 0), New tCell(0, 5, 0, 0), yp)
        ' This sub-pile has the same ID but no cells and no yard part, so = must not read those
        ' members.
        Dim sameIdSp As New tSubPile("sp", "b", "sub-pile b", Nothing, Nothing, Nothing)
        Dim otherSp As New tSubPile("other", "a", "sub-pile a", New tCell(0, 0, 0, 0), New tCell(0, 5, 0, 0), yp)
        Dim noSp As tSubPile = Nothing
        Dim noYp As tYardPart = Nothing

        Assert.True(sp = sameIdSp)
        Assert.True(sp <> otherSp)
        ' Nothing on either side of = or <> is expected to give a result rather than throw, and
        ' Nothing is expected to equal Nothing.
        Assert.True(sp <> noSp)
        Assert.True(noSp <> sp)
        Assert.True(noSp = noSp)
        Assert.True(yp = sameIdYp)
        Assert.True(yp <> noYp)
        Assert.True(noYp <> yp)
        Assert.True(noYp = noYp)
    End Sub

    <Fact>
    Public Sub CellWidth_CountsBothEndCellsAndIsZeroWithoutABound()
        ' The width counts both end cells: cells 3 to 7 give 7 - 3 + 1 = 5.
        Assert.Equal(5, New tSubPile("s", "s", "s", New tCell(0, 3, 0, 0), New tCell(0, 7, 0, 0), Nothing).CellWidth)
        ' A missing end cell is expected to give a width of 0 instead of failing.
        Assert.Equal(0, New tSubPile("s", "s", "s", New tCell(0, 3, 0, 0), Nothing, Nothing).CellWidth)
    End Sub

    <Fact>
    Public Sub YardPartSelection_TakesOnlyItsOwnSubPilesAndNothingClears()
        Dim yp As New tYardPart("yp", 1, "yp", "", True, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, "", "")
        Dim own As New tSubPile("own", "own", "own", Nothing, Nothing, yp)
        yp.SubPiles.Add(own)

        ' A sub-pile that is not in yp.SubPiles is ignored. From the empty state the selection
        ' stays Nothing, and once own is set a foreign sub-pile leaves own in place. Only Nothing
        ' clears the selection.
        yp.SelectedSubPile = New tSubPile("foreign", "foreign", "foreign", Nothing, Nothing, Nothing)
        Assert.Null(yp.SelectedSubPile)
        yp.SelectedSubPile = own
        Assert.Same(own, yp.SelectedSubPile)
        yp.SelectedSubPile = New tSubPile("foreign", "foreign", "foreign", Nothing, Nothing, Nothing)
        Assert.Same(own, yp.SelectedSubPile)
        yp.SelectedSubPile = Nothing
        Assert.Null(yp.SelectedSubPile)
    End Sub

    <Fact>
    Public Sub GraphPanelSelection_StartsAtTheFirstSubPileAndTakesOnlyTheTopYardPartsOwn()
        Using form As New FormMain()
            Dim gp As tGraphPanel = form.TGraphPanel1
            ' The graph panel of the program's own layout is expected to start with its first
            ' sub-pile selected.
            Assert.Equal("subP1", gp.SelectedSubpile.ID)

            ' subP9 is not among the top yard part's sub-piles, so the selection is expected to
            ' stay at subP1.
            gp.SelectedSubpile = New tSubPile("subP9", "subP9", "not in the top yard part", Nothing, Nothing, Nothing)
            Assert.Equal("subP1", gp.SelectedSubpile.ID)
            gp.SelectedSubpile = gp.TopYardPartView.YardPart.SubPiles(2)
            Assert.Equal("subP3", gp.SelectedSubpile.ID)
        End Using
    End Sub

    <Fact>
    Public Sub GraphLayoutConstants_FollowTheParentsHeight()
        Using form As New FormMain()
            ' Invoke copies the values of ByRef parameters back into this array. The test
            ' therefore reads the four integers and the two fonts from args after the call.
            Dim args() As Object = {New Panel() With {.Height = 416}, 0, 0, 0, 0, Nothing, Nothing}
            GetType(FormMain).GetMethod("GetGraphLayoutConstants", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic) _
                .Invoke(form, args)

            Assert.Equal(New Object() {40, 40, 28, 382}, args.Skip(1).Take(4))
            Assert.Equal(13.0F, DirectCast(args(5), Font).Size)
            Assert.Equal(14.0F, DirectCast(args(6), Font).Size)
        End Using
    End Sub

    <Fact>
    Public Sub FullValue_JoinsValueAndUnitWithASpace()
        Assert.Equal("12 m", New tValue("12", "m").FullValue)
        ' A Nothing unit still leaves the joining space, so the text ends in a space.
        Assert.Equal("12 ", New tValue("12", Nothing).FullValue)
    End Sub

End Class
