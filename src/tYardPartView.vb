''' <summary>
''' Hosts one tSubPileView per subpile of a yard part and keeps their selection in step. Setting
''' YardPart disposes the old child views and creates new ones with this panel as their parent,
''' numbered from 1. Resizing the panel makes each child work out its width share again. Selection
''' is stored on the yard part itself: the SelectedSubpile setter looks up the views of the old and
''' new subpiles and invalidates both, so their OnPaint redraws the border.
''' </summary>
Public Class tYardPartView
    Inherits Panel

#Region ". members"
    Protected fYardPart As tYardPart
    Protected fParentGP As tGraphPanel
#End Region

#Region ". constructor(s)"
    Public Sub New(ByVal yardPart As tYardPart, Optional ByVal parentGP As tGraphPanel = Nothing)
        If yardPart Is Nothing Then Throw New ArgumentNullException("yardPart")
        fParentGP = parentGP
        Me.YardPart = yardPart
    End Sub
#End Region

#Region ". operators"
    ''' <summary>
    ''' Views are equal when both are Nothing, or when both their graph panels and their yard parts
    ''' compare equal.
    ''' </summary>
    Public Shared Operator =(ByVal ypv1 As tYardPartView, ByVal ypv2 As tYardPartView)
        If (ypv1 Is Nothing) Xor (ypv2 Is Nothing) Then Return False
        If (ypv1 Is Nothing) And (ypv2 Is Nothing) Then Return True
        Return ((ypv1.fParentGP = ypv2.fParentGP) And (ypv1.fYardPart = ypv2.fYardPart))
    End Operator
    Public Shared Operator <>(ByVal ypv1 As tYardPartView, ByVal ypv2 As tYardPartView)
        Return Not (ypv1 = ypv2)
    End Operator
#End Region

#Region ". ToString"
    Public Overrides Function ToString() As String
        Return String.Format("{0} : {1}", Me.GetType().ToString(), If(fYardPart IsNot Nothing, fYardPart.Name, "<no yardPart>"))
    End Function
#End Region

#Region ". subpile views"
    ''' <summary>
    ''' Does nothing for Nothing or for a view already hosted. ParentYP is set before adding so that
    ''' the view's Parent and ParentYP agree, which its OnResize checks before it uses its stored
    ''' width ratio.
    ''' </summary>
    Public Sub AddSubPileView(ByVal spv As tSubPileView)
        If spv Is Nothing Then Return
        If Not Controls.Contains(spv) Then
            spv.ParentYP = Me
            Controls.Add(spv)
        End If
    End Sub
    Public Sub RemoveSubPileView(ByVal spv As tSubPileView)
        If spv Is Nothing Then Return
        If Controls.Contains(spv) Then
            ' Clearing ParentYP makes the removed view's click handling and graph updates exit
            ' early.
            spv.ParentYP = Nothing
            Controls.Remove(spv)
        End If
    End Sub

#End Region

#Region ". subpile selection"
    Public Sub ClearSelectedSubpile()
        SelectedSubpile = Nothing
    End Sub
    ''' <summary>
    ''' Selects and returns the yard part's first subpile. When there is no yard part or it has no
    ''' subpiles, it returns Nothing and selects nothing.
    ''' </summary>
    Public Function SelectFirstSubpile() As tSubPile
        If fYardPart Is Nothing Then Return Nothing
        If fYardPart.SubPiles Is Nothing OrElse fYardPart.SubPiles.Count = 0 Then Return Nothing
        Dim firstSubpile As tSubPile = fYardPart.SubPiles(0)
        SelectedSubpile = firstSubpile
        Return firstSubpile
    End Function
#End Region

    Protected Overrides Sub OnResize(ByVal eventargs As System.EventArgs)
        MyBase.OnResize(eventargs)
        ' Each child takes its width from this panel's width, so all of them are rescaled here.
        For Each cntrl As tSubPileView In GetSubPileViewsAsList()
            cntrl.PlaceAndResize()
        Next
    End Sub
    Public Property YardPart() As tYardPart
        Get
            Return fYardPart
        End Get
        Set(ByVal value As tYardPart)
            ' Assigning an equal yard part keeps the existing views. The removal loop walks a
            ' snapshot, so changing Controls does not disturb it, and disposes the old views.
            If value <> fYardPart Then
                ' Assigned before the views are built, because each new view's PlaceAndResize
                ' reads this panel's YardPart.
                fYardPart = value

                For Each spv As tSubPileView In GetSubPileViewsAsList()
                    RemoveSubPileView(spv)
                    spv.Dispose()
                Next

                If fYardPart IsNot Nothing Then
                    Dim index As Integer = 0
                    For Each sp As tSubPile In fYardPart.SubPiles
                        ' Incremented first, so positions start at 1.
                        index += 1
                        Dim spv As tSubPileView = New tSubPileView(sp, Me, index)
                        AddSubPileView(spv)
                    Next
                End If
            End If
        End Set
    End Property

    Public Property ParentGP() As tGraphPanel
        Get
            Return fParentGP
        End Get
        Set(ByVal value As tGraphPanel)
            fParentGP = value
        End Set
    End Property

    Public Property SelectedSubpile() As tSubPile
        Get
            If fYardPart Is Nothing Then
                Return Nothing
            End If
            Return fYardPart.SelectedSubPile
        End Get
        Set(ByVal value As tSubPile)
            If fYardPart Is Nothing Then Return
            Dim oldSelectedSubpileV As tSubPileView = Nothing
            ' The old view is looked up before the selection changes, because afterwards it no
            ' longer matches the selected subpile.
            If fYardPart.SelectedSubPile IsNot Nothing Then oldSelectedSubpileV = GetSubPileViewFromSubPile(fYardPart.SelectedSubPile)
            fYardPart.SelectedSubPile = value
            If oldSelectedSubpileV IsNot Nothing Then oldSelectedSubpileV.Invalidate()
            Dim newSelectedSubpileV As tSubPileView = Nothing
            If fYardPart.SelectedSubPile IsNot Nothing Then newSelectedSubpileV = GetSubPileViewFromSubPile(fYardPart.SelectedSubPile)
            If newSelectedSubpileV IsNot Nothing Then newSelectedSubpileV.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Returns the first hosted view whose subpile compares equal, or Nothing.
    ''' </summary>
    Public Function GetSubPileViewFromSubPile(ByVal subpile As tSubPile)
        For Each spv As tSubPileView In GetSubPileViewsAsList()
            If spv.SubPile = subpile Then
                Return spv
            End If
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Builds a fresh list from Controls, so callers can add or remove views while walking it.
    ''' </summary>
    Public Function GetSubPileViewsAsList() As List(Of tSubPileView)
        Dim lst As List(Of tSubPileView) = New List(Of tSubPileView)
        For Each ctrl As Control In Me.Controls
            If TypeOf ctrl Is tSubPileView Then lst.Add(ctrl)
        Next ctrl
        Return lst
    End Function

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' A disposed control leaves Controls, so the loop walks a snapshot.
            For Each control As Control In Me.Controls.Cast(Of Control)().ToList()
                control.Dispose()
            Next control
            Me.Controls.Clear()
        Catch ex As Exception

        End Try

        ' Runs even when disposing a child throws.
        MyBase.Dispose(disposing)
    End Sub

End Class
