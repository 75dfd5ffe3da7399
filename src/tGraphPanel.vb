''' <summary>
''' Holds a full-view child panel and caches one top yard part view together with its selected
''' subpile view. The top view is found by name on first use and kept in fTopYPView, which the
''' equality operators, the graph updates and subpile selection all read. UpdateGraphsAndCaption
''' walks that view's subpile views and updates each graph, moving the call to the UI thread when
''' needed. Selecting a subpile keeps the view's selection and the cached subpile view in step, and
''' Dispose releases the cached panels before the remaining children.
''' </summary>
Public Class tGraphPanel
    Inherits Panel

#Region "Variables"
    Protected fPanelFullView As Panel '//this is a main Panel that holds all graph panels

    Protected fTopYPView As tYardPartView

    Protected fSelectedSPView As tSubPileView

#End Region

#Region "Consts"
    Public Const TOP_YARD_PART_NAME As String = "TopYardPart"

    Public Const CAPTION_LABEL_NAME As String = "lblTopCaption"

    Public Const PANEL_GRAPH_ZOOM_NAME As String = "pnlGraphZoom"

#End Region


#Region "Methods"

    Public Shared Operator =(ByVal gp1 As tGraphPanel, _
                             ByVal gp2 As tGraphPanel)

        If (gp1 Is Nothing Xor gp2 Is Nothing) Then Return False
        If (gp1 Is Nothing And gp2 Is Nothing) Then Return True

        ' Two panels are equal when both are Nothing or when their cached top views are the same
        ' object; the field is read directly, so two panels whose views are not yet cached also
        ' compare equal.
        Return gp1.fTopYPView Is gp2.fTopYPView
    End Operator

    Public Shared Operator <>(ByVal gp1 As tGraphPanel, _
                         ByVal gp2 As tGraphPanel)

        Return Not (gp1 = gp2)
    End Operator

    Public Sub UpdateGraphsAndCaption()
        DoUpdateGraphs()
    End Sub

#End Region

#Region "Properties"

    Public Property TopYardPartView() As tYardPartView
        Get
            If fTopYPView Is Nothing Then
                ' A found view is cached, so the control tree is searched only until the first
                ' success; a failed search leaves the field Nothing and is tried again on the next
                ' read.
                fTopYPView = DirectCast(tUtils.RecursiveFindControl(Me, TOP_YARD_PART_NAME, False), tYardPartView)
            End If
            Return fTopYPView
        End Get
        Set(ByVal value As tYardPartView)
            ' Only a view that is not Nothing and whose name contains TopYardPart is accepted;
            ' anything else leaves the current view in place.
            If Not (value Is Nothing) AndAlso value.Name.Contains(TOP_YARD_PART_NAME) Then
            Else
                Exit Property
            End If
            Dim tpView As tYardPartView = TopYardPartView()
            If Not (tpView Is Nothing) Then
                ' The current view, looked up through the getter if not yet cached, is removed
                ' from this panel's own Controls before the new one is added and cached.
                Me.Controls.Remove(tpView)
            End If
            Me.Controls.Add(value)
            fTopYPView = value

        End Set
    End Property

    Protected Sub DoUpdateGraphs()
        Dim tpv As tYardPartView = Me.TopYardPartView

        If Not (tpv Is Nothing) Then
            For Each spv As tSubPileView In tpv.GetSubPileViewsAsList()
                SubpileViewUpdateGraph(spv)
            Next
        End If
    End Sub

    Public Property SelectedSubpile() As tSubPile
        Get
            If Not (Me.TopYardPartView Is Nothing) AndAlso Not (Me.TopYardPartView.SelectedSubpile Is Nothing) Then
                Return Me.TopYardPartView.SelectedSubpile
            Else

                ' With nothing selected yet, reading this property selects the top view's first
                ' subpile and caches its subpile view, so a plain read can change selection state.
                If Not (Me.TopYardPartView Is Nothing) Then
                    Dim sp As tSubPile = Me.TopYardPartView.SelectFirstSubpile()
                    ' Inside the getter this sets the value it returns; it does not call the setter.
                    SelectedSubpile = sp
                    fSelectedSPView = DirectCast(fTopYPView.GetSubPileViewFromSubPile(sp), tSubPileView)
                    Return sp
                Else
                    Return Nothing
                End If
            End If
        End Get
        Set(ByVal value As tSubPile)
            ' Comparing with the getter can itself select the first subpile; when the value equals
            ' the current selection, nothing changes.
            If value = Me.SelectedSubpile Then
            Else
                'change
                If Me.TopYardPartView Is Nothing OrElse Me.TopYardPartView.YardPart Is Nothing OrElse _
                    Me.TopYardPartView.YardPart.SubPiles Is Nothing OrElse Me.TopYardPartView.YardPart.SubPiles.Count = 0 Then
                    Exit Property
                End If

                ' The value is applied only if it is one of the top yard part's subpiles;
                ' otherwise the selection and the cached view stay as they were.
                If (Me.TopYardPartView.YardPart.SubPiles.Exists(Function(sp) sp = value)) Then ' check if the selected Subpile new value is actually belong to topYP
                    Me.TopYardPartView.SelectedSubpile = value

                    Dim spv As tSubPileView = DirectCast(Me.TopYardPartView.GetSubPileViewFromSubPile(value), tSubPileView)
                    ' The cached view is replaced only when a matching view is found, so a missing
                    ' view leaves the earlier one cached.
                    If Not (spv Is Nothing) Then
                        Me.SelectedSubpileView = spv
                    End If
                End If
            End If
        End Set
    End Property

    Protected Property SelectedSubpileView() As tSubPileView
        Get
            Return fSelectedSPView
        End Get
        Set(ByVal value As tSubPileView)
            fSelectedSPView = value
        End Set
    End Property

    Public Property PanelFullView() As Panel
        Get
            Return fPanelFullView
        End Get
        Set(ByVal value As Panel)
            If Not fPanelFullView Is Nothing Then
                Me.Controls.Remove(fPanelFullView)
            End If
            fPanelFullView = value
            ' Assigning Nothing only detaches the previous full view; the Contains check keeps a
            ' view from being added twice.
            If Not value Is Nothing Then
                If Not Me.Controls.Contains(value) Then
                    Me.Controls.Add(value)
                End If
            End If
        End Set
    End Property

#End Region

#Region "Subpileview update"
    Public Delegate Sub SubpileViewUpdateGraphCallback(ByVal spv As tSubPileView)
    Private Sub SubpileViewUpdateGraph(ByVal spv As tSubPileView)
        If (spv Is Nothing) Then
            Exit Sub
        End If
        Try
            ' From another thread, the call comes back into this method through Invoke on the
            ' panel's UI thread, where InvokeRequired is false and UpdateGraph runs directly.
            If spv.InvokeRequired Then
                Dim delg As New SubpileViewUpdateGraphCallback(AddressOf SubpileViewUpdateGraph)
                Me.Invoke(delg, New Object() {spv})
            Else
                spv.UpdateGraph()
            End If
        Catch ex As Exception

        End Try

    End Sub
#End Region

#Region "dispose added for Chart Graph resources release "
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' The cached full view and top view are disposed first; any children still left are
            ' then disposed one at a time, ignoring each failure so the rest are still released.
            If Not fPanelFullView Is Nothing Then
                fPanelFullView.Dispose()
            End If

            If Not fTopYPView Is Nothing Then
                fTopYPView.Dispose()
            End If

            Dim ctl As Control
            ' A disposed child leaves Controls, so the loop walks a snapshot.
            For Each ctl In Me.Controls.Cast(Of Control)().ToList()
                Try
                    ctl.Dispose()
                Catch ex As Exception

                End Try

            Next
            Me.Controls.Clear()
        Catch ex As Exception

        End Try
        MyBase.Dispose(disposing)


    End Sub

#End Region

End Class
