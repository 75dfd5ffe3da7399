' Builds the demo graph layout inside the form's graph panel when the form is constructed, and
' keeps that layout sized as its panels resize. The constructor runs the designer setup, activates
' the Nevron license, lets CreateGraphLayout build a full-view panel holding a caption strip and a
' yard part view, hands it to the graph panel, and then asks the panel to refresh its subpile
' graphs. Every size and font comes from GetGraphLayoutConstants, which both the layout builder
' and PanelGraph_Resize call, so initial and resized layouts follow the same formulas.
Partial Public Class FormMain
    Inherits System.Windows.Forms.Form

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Activate Nevron
        NevronLicense.ActivateNevron()

        ' Add any initialization after the InitializeComponent() call.
        CreateGraphLayout(TGraphPanel1)
        ' This runs only after PanelFullView is set, so the new yard part view is already inside
        ' the graph panel when the subpile graphs are refreshed.
        TGraphPanel1.UpdateGraphsAndCaption()
    End Sub

    Private Sub CreateGraphLayout(ByVal parent As tGraphPanel)
        If parent Is Nothing Then
            Exit Sub
        End If

        ' Obtain values based on the parent control's height
        Dim axisVWidth, axisHHeight, captionHeight, ypHeight As Integer
        Dim axisFont As Font = Nothing
        Dim captionFont As Font = Nothing

        GetGraphLayoutConstants(parent, axisVWidth, axisHHeight, captionHeight, ypHeight, axisFont, captionFont)

        ' Demo data: one yard part with three subpiles, each built with yp1 as its owner argument
        ' and added to its SubPiles list.
        Dim yp1 As New tYardPart("topYP", 1, "topYP", "", True, New tValue("0", ""), New tValue("0", ""), New tValue("0", ""), _
                             New tValue("200", ""), New tValue("40", ""), New tValue("100", ""), "", "")
        yp1.SubPiles.Add(New tSubPile("subP1", "subP1", "subpile 1", _
                                      New tCell(0, 0, 0, 0, 0), New tCell(0, 50, 40, 100, 0), yp1))
        yp1.SubPiles.Add(New tSubPile("subP2", "subP2", "subpile 2", _
                                      New tCell(0, 51, 0, 0, 0), New tCell(0, 100, 40, 100, 0), yp1))
        yp1.SubPiles.Add(New tSubPile("subP3", "subP3", "subpile 3", _
                                      New tCell(0, 101, 0, 0, 0), New tCell(0, 200, 40, 100, 0), yp1))

        Dim pnlFullView As New Panel()
        ' PanelGraph_Resize tells the wrappers apart by these name prefixes, so renaming a prefix
        ' here quietly turns off its resize rule.
        pnlFullView.Name = String.Format("pnlFullView_{0}", "Demo") ' some id is here
        pnlFullView.Dock = DockStyle.Fill
        pnlFullView.Width = parent.Width
        pnlFullView.Height = parent.Height
        AddHandler pnlFullView.Resize, AddressOf PanelGraph_Resize

        Dim pnlTopCaption As New Panel()
        pnlTopCaption.Name = String.Format("pnlTopCaption_{0}", "Demo") ' some id is here
        pnlTopCaption.Dock = DockStyle.Top
        pnlTopCaption.Height = captionHeight
        AddHandler pnlTopCaption.Resize, AddressOf PanelGraph_Resize

        Dim lblTopCaption As New Label()
        lblTopCaption.Name = String.Format("{0}_{1}", tGraphPanel.CAPTION_LABEL_NAME, "Demo") ' some id is here
        lblTopCaption.Dock = DockStyle.Fill
        lblTopCaption.TextAlign = ContentAlignment.MiddleCenter
        lblTopCaption.Font = captionFont
        pnlTopCaption.Controls.Add(lblTopCaption)

        Dim tpView As New tYardPartView(yp1, parent)
        ' With TOP_YARD_PART_NAME this gives pnlTopYardPartGraph_Demo, which matches the
        ' pnlTopYardPartGraph_ branch of the resize handler.
        tpView.Name = String.Format("pnl{0}Graph_{1}", tGraphPanel.TOP_YARD_PART_NAME, "Demo") ' some id is here
        tpView.Dock = DockStyle.Top
        tpView.Height = ypHeight
        tpView.Width = pnlFullView.Width - axisVWidth
        tpView.BackColor = SKIN_SUBPILE_UNSELECTED_BORDER_COLOR
        AddHandler tpView.Resize, AddressOf PanelGraph_Resize

        ' Order matters for docking: the control added last is docked first, so the caption takes
        ' the top strip and the yard part view docks below it.
        pnlFullView.Controls.Add(tpView)
        pnlFullView.Controls.Add(pnlTopCaption)

        parent.PanelFullView = pnlFullView
    End Sub

    Private Sub GetGraphLayoutConstants(ByVal parent As Control, _
                                        ByRef axisVWidth As Integer, _
                                        ByRef axisHHeight As Integer, _
                                        ByRef captionHeight As Integer, _
                                        ByRef ypHeight As Integer, _
                                        ByRef axisFont As Font, _
                                        ByRef captionFont As Font)
        If parent Is Nothing Then
            Exit Sub
        End If

        axisVWidth = 40 ' some constant from skin
        axisHHeight = 40 ' some constant from skin
        ' Dividing gives a Double that is rounded into the Integer; for a 600 pixel parent,
        ' captionHeight is 40 and ypHeight is 600 - 20 - 20 = 560.
        captionHeight = parent.Height / 15 ' some constant from skin
        ypHeight = parent.Height - (axisHHeight / 2) - (captionHeight / 2)
        ' Fonts are half the caption height, capped at 13 for axes and 18 for captions: a 300
        ' pixel parent gives captionHeight 20 and 10 point fonts, while a 600 pixel parent gives
        ' 13 and 18.
        axisFont = New Font(Me.Font.FontFamily, CSng(Math.Min(captionHeight / 2, 13)), Me.Font.Style)
        captionFont = New Font(Me.Font.FontFamily, CSng(Math.Min(captionHeight / 2, 18)), Me.Font.Style)
    End Sub

    Private Sub PanelGraph_Resize(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If sender Is Nothing Then
                Exit Sub
            End If
            Dim pnlGraphWrapper As Panel = TryCast(sender, Panel)
            If pnlGraphWrapper Is Nothing Then
                Exit Sub
            End If
            ' The sender's parent and grandparent must both be Panels; if either is another kind
            ' of control, no size changes.
            Dim pnlYardPartWrapper As Panel = TryCast(pnlGraphWrapper.Parent, Panel)
            If pnlYardPartWrapper Is Nothing Then
                Exit Sub
            End If
            Dim pnlBoundsView As Panel = TryCast(pnlYardPartWrapper.Parent, Panel)
            If pnlBoundsView Is Nothing Then
                Exit Sub
            End If

            ' Obtain values based on the parent control's height
            Dim axisVWidth, axisHHeight, captionHeight, ypHeight As Integer
            Dim axisFont As Font = Nothing
            Dim captionFont As Font = Nothing

            ' The full view takes its sizes from its direct parent, the graph panel, while the
            ' caption and yard part panels sit one level deeper and use their grandparent, so
            ' every branch measures the graph panel's height.
            If pnlGraphWrapper.Name.StartsWith("pnlFullView_") Then
                GetGraphLayoutConstants(pnlYardPartWrapper, axisVWidth, axisHHeight, captionHeight, ypHeight, axisFont, captionFont)
            Else
                GetGraphLayoutConstants(pnlBoundsView, axisVWidth, axisHHeight, captionHeight, ypHeight, axisFont, captionFont)
            End If

            If pnlGraphWrapper.Name.StartsWith("pnlFullView_") Then
                pnlGraphWrapper.Width = pnlYardPartWrapper.Width
                pnlGraphWrapper.Height = pnlYardPartWrapper.Height
            Else
                If pnlGraphWrapper.Name.StartsWith("pnlTopCaption_") Then
                    pnlGraphWrapper.Height = captionHeight
                    ' Controls(0) is the caption label added in CreateGraphLayout, so its font
                    ' follows the new caption height.
                    pnlGraphWrapper.Controls(0).Font = captionFont
                Else
                    If pnlGraphWrapper.Name.StartsWith("pnlTopYardPartGraph_") Then
                        pnlGraphWrapper.Height = ypHeight
                    Else
                        If pnlGraphWrapper.Name.StartsWith("pnlBottomYardPartGraph_") Then
                            pnlGraphWrapper.Height = ypHeight
                            pnlGraphWrapper.Width = pnlYardPartWrapper.Width - axisVWidth
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            Return
        End Try
    End Sub

End Class
