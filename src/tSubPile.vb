''' <summary>
''' Represents a named sub-pile belonging to a parent tYardPart, bounded by a minimum and a maximum
''' corner cell. Equality and identity come from the string ID alone. On disposal it disposes both
''' corner cells it was given, so it owns them. A cell shared between two sub-piles is therefore
''' disposed along with either one.
''' </summary>
Public Class tSubPile
    Implements IDisposable

    Protected fID As String
    Protected fName As String
    Protected fFullName As String
    Protected fInStacking As Boolean = False
    Protected fInReclaiming As Boolean = False
    Protected fParent As tYardPart
    ''' <summary>
    ''' Set only from outside through IsInTopYardPart; it is never derived from fParent.
    ''' </summary>
    Protected fIsInTopYardPart As Boolean
    ''' <summary>
    ''' Only CellX of the two corners is read here, in CellWidth.
    ''' </summary>
    Protected fCellDMin As tCell
    Protected fCellDMax As tCell

    Public Sub New( _
        ByVal pId As String, _
        ByVal pName As String, _
        ByVal pFullName As String, _
        ByVal pCellDMin As tCell, ByVal pCellDMax As tCell, _
        ByVal pParent As tYardPart)
        fID = pId
        fName = pName
        fFullName = pFullName
        fCellDMin = pCellDMin
        fCellDMax = pCellDMax
        fParent = pParent
    End Sub

    Public Overrides Function ToString() As String
        Return Name
    End Function

    ''' <summary>
    ''' Compares ID only, so Name, FullName, parent and corners are ignored. Under VB string
    ''' equality, a Nothing ID equals an empty ID.
    ''' </summary>
    Public Shared Operator =( _
        ByVal sp1 As tSubPile, ByVal sp2 As tSubPile) _
        As Object
        If sp1 Is Nothing Xor sp2 Is Nothing Then
            Return False
        ElseIf sp1 Is Nothing And sp2 Is Nothing Then
            Return True
        Else
            Return sp1.ID = sp2.ID
        End If
    End Operator

    Public Shared Operator <>( _
        ByVal sp1 As tSubPile, ByVal sp2 As tSubPile) _
        As Object
        Return Not sp1 = sp2
    End Operator

    Public ReadOnly Property ID() As String
        Get
            Return fID
        End Get
    End Property
    Public ReadOnly Property Name() As String
        Get
            Return fName
        End Get
    End Property
    Public ReadOnly Property FullName() As String
        Get
            Return fFullName
        End Get
    End Property
    Public ReadOnly Property Parent() As tYardPart
        Get
            Return fParent
        End Get
    End Property
    ''' <summary>
    ''' Nothing in this class checks this flag against Parent, so the caller must keep the two
    ''' consistent.
    ''' </summary>
    Public Property IsInTopYardPart() As Boolean
        Get
            Return fIsInTopYardPart
        End Get
        Set(value As Boolean)
            fIsInTopYardPart = value
        End Set
    End Property
    Public ReadOnly Property CellDMin() As tCell
        Get
            Return fCellDMin
        End Get
    End Property
    Public ReadOnly Property CellDMax() As tCell
        Get
            Return fCellDMax
        End Get
    End Property
    ''' <summary>
    ''' Counts cells inclusively along X. For example, a min CellX of 3 and a max CellX of 7 give 7
    ''' - 3 + 1 = 5. If either corner is missing, the width is 0.
    ''' </summary>
    Public ReadOnly Property CellWidth() As Integer
        Get
            If CellDMax Is Nothing Or CellDMin Is Nothing Then
                Return 0
            Else
                ' Assigning to the property name sets the getter's return value.
                CellWidth = CellDMax.CellX - CellDMin.CellX + 1
            End If
        End Get
    End Property

#Region "IDisposable Support"
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                ' Each corner is checked separately because either may have been passed as
                ' Nothing.
                If Not fCellDMin Is Nothing Then fCellDMin.Dispose()
                If Not fCellDMax Is Nothing Then fCellDMax.Dispose()
            End If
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
