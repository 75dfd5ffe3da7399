''' <summary>
''' Represents a yard section with an ID, name, yard, index tag, min and max extents per axis as
''' tValue, and two further IDs. It holds a lazily created list of tSubPile objects and one selected
''' sub-pile. Equality uses the ID alone. Selection accepts only sub-piles found in the list by ID.
''' Disposal disposes every listed sub-pile and the selected one, so the yard part owns them.
''' </summary>
Public Class tYardPart
    Implements IDisposable

    Protected fID As String
    Protected fIndexTag As Integer
    Protected fName As String
    Protected fYard As String
    Protected fIsTopYardPart As Boolean
    Protected fDisplayMap As Boolean
    ''' <summary>
    ''' Stays Nothing until SubPiles is first read or set; the SelectedSubPile setter reads this
    ''' field directly.
    ''' </summary>
    Protected fSubPiles As List(Of tSubPile)
    Protected fSelectedSubPile As tSubPile
    Protected fDimMinX As tValue
    Protected fDimMinY As tValue
    Protected fDimMinZ As tValue
    Protected fDimMaxX As tValue
    Protected fDimMaxY As tValue
    Protected fDimMaxZ As tValue
    Protected fBel1ID As String
    Protected fBel2ID As String

    ''' <summary>
    ''' The tValue arguments are kept as references. Because tValue is mutable, later changes
    ''' through the caller's objects show up here.
    ''' </summary>
    Public Sub New( _
    ByVal pId As String, _
    ByVal pIndexTag As Integer, _
    ByVal pName As String, _
    ByVal pYard As String, _
    ByVal pDisplayMap As Boolean, _
    ByVal pDimMinX As tValue, ByVal pDimMinY As tValue, ByVal pDimMinZ As tValue, _
    ByVal pDimMaxX As tValue, ByVal pDimMaxY As tValue, ByVal pDimMaxZ As tValue, _
    ByVal pBel1ID As String, ByVal pBel2ID As String)
        fID = pId
        fIndexTag = pIndexTag
        fName = pName
        fYard = pYard
        fDisplayMap = pDisplayMap
        fDimMinX = pDimMinX
        fDimMinY = pDimMinY
        fDimMinZ = pDimMinZ
        fDimMaxX = pDimMaxX
        fDimMaxY = pDimMaxY
        fDimMaxZ = pDimMaxZ
        fBel1ID = pBel1ID
        fBel2ID = pBel2ID
    End Sub

    Public Overrides Function ToString() As String
        Return Name
    End Function

    Public Shared Operator =( _
        ByVal yp1 As tYardPart, ByVal yp2 As tYardPart) _
        As Object
        If yp1 Is Nothing Xor yp2 Is Nothing Then
            Return False
        ElseIf yp1 Is Nothing And yp2 Is Nothing Then
            Return True
        Else
            ' Compares IDs only, and a Nothing ID equals an empty one. Two Nothing yard parts are
            ' equal, and exactly one Nothing is unequal.
            Return yp1.ID = yp2.ID
        End If
    End Operator

    Public Shared Operator <>( _
        ByVal yp1 As tYardPart, ByVal yp2 As tYardPart) _
        As Object
        Return Not yp1 = yp2
    End Operator

    Public ReadOnly Property ID() As String
        Get
            Return fID
        End Get
    End Property
    Public ReadOnly Property IndexTag() As Integer
        Get
            Return fIndexTag
        End Get
    End Property
    Public ReadOnly Property Name() As String
        Get
            Return fName
        End Get
    End Property
    Public ReadOnly Property Yard() As String
        Get
            Return fYard
        End Get
    End Property
    Public ReadOnly Property DisplayMap() As Boolean
        Get
            Return fDisplayMap
        End Get
    End Property
    ''' <summary>
    ''' Assigning a new list neither disposes the old sub-piles nor clears SelectedSubPile.
    ''' Assigning Nothing makes the next read create an empty list.
    ''' </summary>
    Public Property SubPiles() As List(Of tSubPile)
        Get
            If fSubPiles Is Nothing Then fSubPiles = New List(Of tSubPile)
            Return fSubPiles
        End Get
        Set(ByVal value As List(Of tSubPile))
            fSubPiles = value
        End Set
    End Property
    Public Property SelectedSubPile() As tSubPile
        Get
            Return fSelectedSubPile
        End Get
        Set(pSelectedSubPile As tSubPile)
            ' Assigning Nothing clears the selection. So does any assignment while the list was
            ' never created, because this checks the field rather than the SubPiles getter.
            If pSelectedSubPile Is Nothing OrElse fSubPiles Is Nothing Then
                fSelectedSubPile = Nothing
            ElseIf fSubPiles.Exists(Function(sp As tSubPile) sp = pSelectedSubPile) Then
                ' The selection is replaced only when Names differ, compared case-sensitively. A
                ' candidate whose Name matches the current one is ignored even if its ID differs.
                If fSelectedSubPile Is Nothing OrElse _
                    String.Compare(pSelectedSubPile.Name, fSelectedSubPile.Name) <> 0 Then
                    fSelectedSubPile = pSelectedSubPile
                End If
            End If
        End Set
    End Property
    Public ReadOnly Property DimMinX() As tValue
        Get
            Return fDimMinX
        End Get
    End Property
    Public ReadOnly Property DimMinY() As tValue
        Get
            Return fDimMinY
        End Get
    End Property
    Public ReadOnly Property DimMinZ() As tValue
        Get
            Return fDimMinZ
        End Get
    End Property
    Public ReadOnly Property DimMaxX() As tValue
        Get
            Return fDimMaxX
        End Get
    End Property
    Public ReadOnly Property DimMaxY() As tValue
        Get
            Return fDimMaxY
        End Get
    End Property
    Public ReadOnly Property DimMaxZ() As tValue
        Get
            Return fDimMaxZ
        End Get
    End Property
    Public ReadOnly Property Bel1ID() As String
        Get
            Return fBel1ID
        End Get
    End Property
    Public ReadOnly Property Bel2ID() As String
        Get
            Return fBel2ID
        End Get
    End Property

#Region "IDisposable Support"
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                If Not fSubPiles Is Nothing Then
                    Dim lSubPile As tSubPile
                    For Each lSubPile In fSubPiles
                        lSubPile.Dispose()
                    Next
                End If
                ' The selected sub-pile is usually also in the list and so gets Dispose twice;
                ' tSubPile's disposedValue flag makes the second call skip its cleanup.
                If Not fSelectedSubPile Is Nothing Then fSelectedSubPile.Dispose()
            End If

            ' This runs whether or not disposing is True. Afterwards, reading SubPiles yields a
            ' new empty list.
            fSubPiles = Nothing
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
