''' <summary>
''' Holds a grid cell with an integer ID, three integer coordinates and a double value. All five are
''' set only in the constructor and exposed read-only. Equality compares all five fields.
''' </summary>
Public Class tCell
    Implements IDisposable

    Private fID As Integer
    Private fCellX As Integer
    Private fCellY As Integer
    Private fCellZ As Integer
    Private fValue As Double

    Public Sub New( _
        ByVal id As Integer, _
        ByVal cellX As Integer, ByVal cellY As Integer, ByVal cellZ As Integer, _
        Optional value As Double = 0)

        fID = id
        fCellX = cellX
        fCellY = cellY
        fCellZ = cellZ
        fValue = value
    End Sub

    ''' <summary>
    ''' The result type is Object, not Boolean, so uses of = and &lt;&gt; on cells rely on late
    ''' binding. Two Nothing references are equal, and exactly one Nothing is unequal.
    ''' </summary>
    Public Shared Operator =( _
        ByVal cell1 As tCell, ByVal cell2 As tCell) _
        As Object
        If cell1 Is Nothing Xor cell2 Is Nothing Then
            Return False
        ElseIf cell1 Is Nothing And cell2 Is Nothing Then
            Return True
        Else
            ' Value uses exact double equality, so a cell holding NaN is not equal even to itself,
            ' and 0.1 + 0.2 differs from 0.3.
            Return cell1.fID = cell2.fID And _
                cell1.fCellX = cell2.fCellX And _
                cell1.fCellY = cell2.fCellY And _
                cell1.fCellZ = cell2.fCellZ And _
                cell1.fValue = cell2.fValue
        End If
    End Operator

    Public Shared Operator <>( _
        ByVal cell1 As tCell, ByVal cell2 As tCell) _
        As Object
        ' Applying Not to the boxed Object result of = needs late binding to work.
        Return Not cell1 = cell2
    End Operator

    Public Overrides Function ToString() As String
        ' Only the ID is shown, so cells at different coordinates with the same ID print alike.
        Return String.Format("Cell #{0}", ID)
    End Function

    Public ReadOnly Property ID() As Integer
        Get
            Return fID
        End Get
    End Property
    Public ReadOnly Property CellX() As Integer
        Get
            Return fCellX
        End Get
    End Property
    Public ReadOnly Property CellY() As Integer
        Get
            Return fCellY
        End Get
    End Property
    Public ReadOnly Property CellZ() As Integer
        Get
            Return fCellZ
        End Get
    End Property
    Public ReadOnly Property Value() As Double
        Get
            Return fValue
        End Get
    End Property

#Region "IDisposable Support"
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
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
