' Stand-in for the commercial grid control FarPoint Spread for ASP.NET (FarPoint.Web.SpreadJ).
' Written from its callers in this project only: the span and selection models of a sheet.

Namespace FarPoint.Web.Spread.Model

    ''' <summary>
    ''' A block of cells. A Column (or Row) of -1 with a count of -1 stands for every column (row):
    ''' a row selection is (row, -1, 1, -1).
    ''' </summary>
    <Serializable()>
    Public Class CellRange
        Private ReadOnly mRow As Integer
        Private ReadOnly mColumn As Integer
        Private ReadOnly mRowCount As Integer
        Private ReadOnly mColumnCount As Integer

        Public Sub New(ByVal intRow As Integer, ByVal intColumn As Integer, ByVal intRowCount As Integer, ByVal intColumnCount As Integer)
            mRow = intRow
            mColumn = intColumn
            mRowCount = intRowCount
            mColumnCount = intColumnCount
        End Sub

        Public ReadOnly Property Row As Integer
            Get
                Return mRow
            End Get
        End Property

        Public ReadOnly Property Column As Integer
            Get
                Return mColumn
            End Get
        End Property

        Public ReadOnly Property RowCount As Integer
            Get
                Return mRowCount
            End Get
        End Property

        Public ReadOnly Property ColumnCount As Integer
            Get
                Return mColumnCount
            End Get
        End Property

        Friend Function Contains(ByVal intRow As Integer, ByVal intColumn As Integer) As Boolean
            Dim blnRow As Boolean = (mRowCount < 0) OrElse (intRow >= mRow AndAlso intRow < mRow + mRowCount)
            Dim blnColumn As Boolean = (mColumnCount < 0) OrElse (intColumn >= mColumn AndAlso intColumn < mColumn + mColumnCount)
            Return blnRow AndAlso blnColumn
        End Function

        Friend Function Overlaps(ByVal objOther As CellRange) As Boolean
            Return mRow < objOther.mRow + objOther.mRowCount AndAlso objOther.mRow < mRow + mRowCount AndAlso
                mColumn < objOther.mColumn + objOther.mColumnCount AndAlso objOther.mColumn < mColumn + mColumnCount
        End Function
    End Class

    Public Interface ISheetSpanModel
        Sub Add(ByVal intRow As Integer, ByVal intColumn As Integer, ByVal intRowCount As Integer, ByVal intColumnCount As Integer)
        Function Find(ByVal intRow As Integer, ByVal intColumn As Integer) As CellRange
        Sub Clear()
    End Interface

    Public Interface ISheetSelectionModel
        ReadOnly Property Count As Integer
        Default ReadOnly Property Item(ByVal intIndex As Integer) As CellRange
        Sub ClearSelection()
        Sub AddSelection(ByVal intRow As Integer, ByVal intColumn As Integer, ByVal intRowCount As Integer, ByVal intColumnCount As Integer)
    End Interface

    ''' <summary>Merged cells. A new span replaces the spans it overlaps.</summary>
    <Serializable()>
    Public Class DefaultSheetSpanModel
        Implements ISheetSpanModel

        Private ReadOnly mRanges As New List(Of CellRange)

        Friend ReadOnly Property Ranges As List(Of CellRange)
            Get
                Return mRanges
            End Get
        End Property

        Public Sub Add(ByVal intRow As Integer, ByVal intColumn As Integer, ByVal intRowCount As Integer, ByVal intColumnCount As Integer) Implements ISheetSpanModel.Add
            Dim objRange As New CellRange(intRow, intColumn, intRowCount, intColumnCount)
            mRanges.RemoveAll(Function(objOld) objOld.Overlaps(objRange))
            mRanges.Add(objRange)
        End Sub

        ''' <summary>The span that covers the cell, or Nothing.</summary>
        Public Function Find(ByVal intRow As Integer, ByVal intColumn As Integer) As CellRange Implements ISheetSpanModel.Find
            Return mRanges.Find(Function(objRange) objRange.Contains(intRow, intColumn))
        End Function

        Public Sub Clear() Implements ISheetSpanModel.Clear
            mRanges.Clear()
        End Sub

        Friend Sub RemoveFromRow(ByVal intRow As Integer)
            mRanges.RemoveAll(Function(objRange) objRange.Row >= intRow)
        End Sub
    End Class

    <Serializable()>
    Public Class DefaultSheetSelectionModel
        Implements ISheetSelectionModel

        Private ReadOnly mRanges As New List(Of CellRange)

        Public ReadOnly Property Count As Integer Implements ISheetSelectionModel.Count
            Get
                Return mRanges.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal intIndex As Integer) As CellRange Implements ISheetSelectionModel.Item
            Get
                Return mRanges(intIndex)
            End Get
        End Property

        Public Sub ClearSelection() Implements ISheetSelectionModel.ClearSelection
            mRanges.Clear()
        End Sub

        Public Sub AddSelection(ByVal intRow As Integer, ByVal intColumn As Integer, ByVal intRowCount As Integer, ByVal intColumnCount As Integer) Implements ISheetSelectionModel.AddSelection
            mRanges.Add(New CellRange(intRow, intColumn, intRowCount, intColumnCount))
        End Sub

        Friend Sub RemoveFromRow(ByVal intRow As Integer)
            mRanges.RemoveAll(Function(objRange) objRange.Row >= intRow)
        End Sub

        Friend Function IsSelected(ByVal intRow As Integer, ByVal intColumn As Integer) As Boolean
            Return mRanges.Exists(Function(objRange) objRange.Contains(intRow, intColumn))
        End Function

        ''' <summary>The client form of the selection: "row,column,rowCount,columnCount" joined by ";".</summary>
        Friend Function ToClientValue() As String
            Dim lstParts As New List(Of String)
            For Each objRange As CellRange In mRanges
                lstParts.Add(String.Join(",", objRange.Row, objRange.Column, objRange.RowCount, objRange.ColumnCount))
            Next
            Return String.Join(";", lstParts)
        End Function
    End Class

    ''' <summary>Which headers SaveExcel writes. The callers pass 1: the column header rows.</summary>
    <Flags()>
    Public Enum IncludeHeaders
        None = 0
        ColumnHeaders = 1
    End Enum

End Namespace
