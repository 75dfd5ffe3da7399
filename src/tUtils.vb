''' <summary>
''' Searches a control tree depth-first by Name. RecursiveFindControl returns the first match,
''' checking a root before its children. RecursiveFindAllControls collects every match in the same
''' order. Exact mode compares names case-sensitively; otherwise a case-insensitive substring test
''' is used, so "btn" matches "OkBtn".
''' </summary>
Module tUtils
    Public Function RecursiveFindControl( _
        ByVal pRoot As Control, _
        ByVal pName As String, _
        Optional pExactMatch As Boolean = True) _
    As Control
        ' And and Or evaluate both sides, so pName.ToUpper runs even in exact mode, and pName must
        ' not be Nothing.
        If (Not pExactMatch And pRoot.Name.ToUpper.Contains(pName.ToUpper)) Or _
            (pExactMatch And String.Compare(pRoot.Name, pName) = 0) Then
            Return pRoot
        Else
            Dim lChild As Control
            Dim lTheOne As Control
            For Each lChild In pRoot.Controls
                lTheOne = RecursiveFindControl(lChild, pName, pExactMatch)
                If Not lTheOne Is Nothing Then
                    Return lTheOne
                End If
            Next
            Return Nothing
        End If
    End Function

    Public Sub RecursiveFindAllControls( _
        ByRef pTheList As List(Of Control), _
        ByVal pRoot As Control, _
        ByVal pName As String, _
        Optional pExactMatch As Boolean = True)
        ' The list is passed ByRef so that a Nothing list is replaced by one the caller receives.
        ' An existing list is appended to, not cleared.
        If pTheList Is Nothing Then pTheList = New List(Of Control)
        If (Not pExactMatch And pRoot.Name.ToUpper.Contains(pName.ToUpper)) Or _
           (pExactMatch And String.Compare(pRoot.Name, pName) = 0) Then
            pTheList.Add(pRoot)
        End If
        Dim lChild As Control
        For Each lChild In pRoot.Controls
            RecursiveFindAllControls(pTheList, lChild, pName, pExactMatch)
        Next
    End Sub

End Module
