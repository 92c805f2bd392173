' Stand-in for the commercial grid control FarPoint Spread for ASP.NET (FarPoint.Web.SpreadJ).
' Written from its callers in this project only: the sheet and the sheet collection of the control.

Namespace FarPoint.Web.Spread

    ''' <summary>
    ''' One sheet: data rows and columns, cells, the column and row headers, spans, selection and
    ''' paging settings. DesignString takes the layout part of a sheet's design XML.
    ''' </summary>
    <Serializable()>
    Public Class SheetView
        Private ReadOnly mRows As New RowCollection(22)
        Private ReadOnly mColumns As New ColumnCollection(90)
        Private ReadOnly mCells As New CellCollection
        Private ReadOnly mColumnHeader As ColumnHeader
        Private ReadOnly mRowHeader As New RowHeader
        Private ReadOnly mSpanModel As New DefaultSheetSpanModel
        Private ReadOnly mColumnHeaderSpanModel As New DefaultSheetSpanModel
        Private ReadOnly mSelectionModel As New DefaultSheetSelectionModel
        Private ReadOnly mAlternatingRows As New AlternatingRowCollection
        Private mDesignString As String = String.Empty

        Public Sub New()
            mColumnHeader = New ColumnHeader(Me)
        End Sub

        Public Property SheetName As String = String.Empty
        Public Property AllowUserFormulas As Boolean
        Public Property OperationMode As OperationMode = OperationMode.Normal
        Public Property PageSize As Integer = 10
        Public Property AllowPage As Boolean = True
        Public Property GridLines As GridLines = GridLines.Both
        <ComponentModel.TypeConverter(GetType(SpreadColorConverter))>
        Public Property GridLineColor As Color = Color.Empty
        <ComponentModel.TypeConverter(GetType(SpreadColorConverter))>
        Public Property GroupBarBackColor As Color = Color.Empty
        <ComponentModel.TypeConverter(GetType(SpreadColorConverter))>
        Public Property SelectionBackColor As Color = Color.Empty
        <ComponentModel.TypeConverter(GetType(SpreadColorConverter))>
        Public Property BackColor As Color = Color.Empty
        Public Property StartingColumnNumber As Integer
        Public Property StartingRowNumber As Integer
        Public Property ActiveRow As Integer
        Public Property ActiveColumn As Integer
        Public Property TopRow As Integer
        Public Property Protect As Boolean = True

        Public Property ColumnHeaderAutoText As HeaderAutoText
            Get
                Return mColumnHeader.AutoText
            End Get
            Set(ByVal value As HeaderAutoText)
                mColumnHeader.AutoText = value
            End Set
        End Property

        Public Property RowHeaderAutoText As HeaderAutoText
            Get
                Return mRowHeader.AutoText
            End Get
            Set(ByVal value As HeaderAutoText)
                mRowHeader.AutoText = value
            End Set
        End Property

        Public Property ColumnHeaderVisible As Boolean
            Get
                Return mColumnHeader.Visible
            End Get
            Set(ByVal value As Boolean)
                mColumnHeader.Visible = value
            End Set
        End Property

        Public Property RowHeaderVisible As Boolean
            Get
                Return mRowHeader.Visible
            End Get
            Set(ByVal value As Boolean)
                mRowHeader.Visible = value
            End Set
        End Property

        Public Property DefaultColumnWidth As Integer
            Get
                Return mColumns.DefaultSize
            End Get
            Set(ByVal value As Integer)
                mColumns.DefaultSize = value
            End Set
        End Property

        Public Property DefaultRowHeight As Integer
            Get
                Return mRows.DefaultSize
            End Get
            Set(ByVal value As Integer)
                mRows.DefaultSize = value
            End Set
        End Property

        ''' <summary>Growing keeps the rows and cells there are; shrinking drops those past the end (and their spans and selection).</summary>
        Public Property RowCount As Integer
            Get
                Return mRows.Count
            End Get
            Set(ByVal value As Integer)
                mRows.SetCount(value)
                mCells.RemoveBeyond(mRows.Count, Integer.MaxValue)
                mRowHeader.Cells.RemoveBeyond(mRows.Count, Integer.MaxValue)
                mSpanModel.RemoveFromRow(mRows.Count)
                mSelectionModel.RemoveFromRow(mRows.Count)
            End Set
        End Property

        Public Property ColumnCount As Integer
            Get
                Return mColumns.Count
            End Get
            Set(ByVal value As Integer)
                mColumns.SetCount(value)
                mCells.RemoveBeyond(Integer.MaxValue, mColumns.Count)
                mColumnHeader.Cells.RemoveBeyond(Integer.MaxValue, mColumns.Count)
            End Set
        End Property

        Public ReadOnly Property Rows As RowCollection
            Get
                Return mRows
            End Get
        End Property

        Public ReadOnly Property Columns As ColumnCollection
            Get
                Return mColumns
            End Get
        End Property

        Public ReadOnly Property Cells As CellCollection
            Get
                Return mCells
            End Get
        End Property

        <PersistenceMode(PersistenceMode.InnerProperty)>
        Public ReadOnly Property ColumnHeader As ColumnHeader
            Get
                Return mColumnHeader
            End Get
        End Property

        <PersistenceMode(PersistenceMode.InnerProperty)>
        Public ReadOnly Property RowHeader As RowHeader
            Get
                Return mRowHeader
            End Get
        End Property

        Public ReadOnly Property SpanModel As ISheetSpanModel
            Get
                Return mSpanModel
            End Get
        End Property

        Public ReadOnly Property ColumnHeaderSpanModel As ISheetSpanModel
            Get
                Return mColumnHeaderSpanModel
            End Get
        End Property

        Public ReadOnly Property SelectionModel As ISheetSelectionModel
            Get
                Return mSelectionModel
            End Get
        End Property

        Public ReadOnly Property AlternatingRows As AlternatingRowCollection
            Get
                Return mAlternatingRows
            End Get
        End Property

        Friend ReadOnly Property DataSpans As DefaultSheetSpanModel
            Get
                Return mSpanModel
            End Get
        End Property

        Friend ReadOnly Property ColumnHeaderSpans As DefaultSheetSpanModel
            Get
                Return mColumnHeaderSpanModel
            End Get
        End Property

        Friend ReadOnly Property Selection As DefaultSheetSelectionModel
            Get
                Return mSelectionModel
            End Get
        End Property

        ''' <summary>
        ''' The sheet's design XML (markup gives it HTML-encoded). Read from it: the row and column
        ''' counts of the column header, row header and data area, the default and set sizes of rows,
        ''' columns and header rows, the column header cell texts and the spans. The rest is ignored.
        ''' </summary>
        Public Property DesignString As String
            Get
                Return mDesignString
            End Get
            Set(ByVal value As String)
                mDesignString = If(value, String.Empty)
                Dim strXml As String = mDesignString.Trim
                If strXml.StartsWith("&lt;") Then strXml = HttpUtility.HtmlDecode(strXml)
                If strXml.Length = 0 Then Exit Property
                Dim docDesign As New XmlDocument
                Try
                    docDesign.LoadXml(strXml)
                Catch ex As XmlException
                    Exit Property
                End Try
                ApplyDesign(docDesign.DocumentElement)
            End Set
        End Property

        Private Sub ApplyDesign(ByVal xmlSheet As XmlElement)
            Dim xmlNode As XmlElement

            xmlNode = TryCast(xmlSheet.SelectSingleNode("Data/DataArea"), XmlElement)
            If xmlNode IsNot Nothing Then
                ColumnCount = GetIntAttribute(xmlNode, "columns", ColumnCount)
                RowCount = GetIntAttribute(xmlNode, "rows", RowCount)
            End If
            xmlNode = TryCast(xmlSheet.SelectSingleNode("Data/RowHeader"), XmlElement)
            If xmlNode IsNot Nothing Then mRowHeader.Columns.SetCount(GetIntAttribute(xmlNode, "columns", mRowHeader.Columns.Count))
            xmlNode = TryCast(xmlSheet.SelectSingleNode("Data/ColumnHeader"), XmlElement)
            If xmlNode IsNot Nothing Then
                mColumnHeader.RowCount = GetIntAttribute(xmlNode, "rows", mColumnHeader.RowCount)
                For Each xmlCell As XmlElement In xmlNode.SelectNodes("Cells/Cell")
                    Dim intRow As Integer = GetIntAttribute(xmlCell, "row", -1)
                    Dim intColumn As Integer = GetIntAttribute(xmlCell, "column", -1)
                    Dim xmlData As XmlNode = xmlCell.SelectSingleNode("Data")
                    If xmlData IsNot Nothing AndAlso intRow < mColumnHeader.RowCount AndAlso intColumn < ColumnCount Then
                        mColumnHeader.Cells(intRow, intColumn).Text = xmlData.InnerText
                    End If
                Next
            End If

            ApplyAxis(xmlSheet.SelectSingleNode("Presentation/AxisModels/Row"), mRows, Nothing)
            ApplyAxis(xmlSheet.SelectSingleNode("Presentation/AxisModels/ColumnHeaderRow"), mColumnHeader.Rows, Nothing)
            ApplyAxis(xmlSheet.SelectSingleNode("Presentation/AxisModels/Column"), Nothing, mColumns)
            ApplyAxis(xmlSheet.SelectSingleNode("Presentation/AxisModels/RowHeaderColumn"), Nothing, mRowHeader.Columns)

            ApplySpans(xmlSheet.SelectNodes("Presentation/SpanModels/ColumnHeader/CellRange"), mColumnHeaderSpanModel)
            ApplySpans(xmlSheet.SelectNodes("Presentation/SpanModels/DataArea/CellRange"), mSpanModel)
        End Sub

        ''' <summary>defaultSize of an axis, then the sizes of its items (index -1 is the default).</summary>
        Private Shared Sub ApplyAxis(ByVal xmlAxis As XmlNode, ByVal objRows As RowCollection, ByVal objColumns As ColumnCollection)
            Dim xmlElement As XmlElement = TryCast(xmlAxis, XmlElement)
            If xmlElement Is Nothing Then Exit Sub
            Dim intDefault As Integer = GetIntAttribute(xmlElement, "defaultSize", -1)
            If intDefault >= 0 Then
                If objRows IsNot Nothing Then objRows.DefaultSize = intDefault
                If objColumns IsNot Nothing Then objColumns.DefaultSize = intDefault
            End If
            For Each xmlItem As XmlElement In xmlElement.SelectNodes("Items/Item")
                Dim intIndex As Integer = GetIntAttribute(xmlItem, "index", -1)
                Dim intSize As Integer
                Dim xmlSize As XmlNode = xmlItem.SelectSingleNode("Size")
                If intIndex < 0 OrElse xmlSize Is Nothing OrElse Not Integer.TryParse(xmlSize.InnerText, intSize) Then Continue For
                If objRows IsNot Nothing AndAlso intIndex < objRows.Count Then objRows(intIndex).Height = intSize
                If objColumns IsNot Nothing AndAlso intIndex < objColumns.Count Then objColumns(intIndex).Width = intSize
            Next
        End Sub

        Private Shared Sub ApplySpans(ByVal xmlRanges As XmlNodeList, ByVal objModel As DefaultSheetSpanModel)
            For Each xmlRange As XmlElement In xmlRanges
                objModel.Add(GetIntAttribute(xmlRange, "Row", 0), GetIntAttribute(xmlRange, "Column", 0),
                             GetIntAttribute(xmlRange, "RowCount", 1), GetIntAttribute(xmlRange, "ColumnCount", 1))
            Next
        End Sub

        Private Shared Function GetIntAttribute(ByVal xmlElement As XmlElement, ByVal strName As String, ByVal intDefault As Integer) As Integer
            Dim intValue As Integer
            If Integer.TryParse(xmlElement.GetAttribute(strName), intValue) Then Return intValue
            Return intDefault
        End Function
    End Class

    ''' <summary>
    ''' Markup colors: also takes "Empty" (an unset color), which the page compiler's own color
    ''' conversion refuses.
    ''' </summary>
    Public Class SpreadColorConverter
        Inherits ColorConverter

        Public Overrides Function ConvertFrom(ByVal context As ComponentModel.ITypeDescriptorContext, ByVal culture As Globalization.CultureInfo, ByVal value As Object) As Object
            Dim strValue As String = TryCast(value, String)
            If strValue IsNot Nothing AndAlso (strValue.Trim.Length = 0 OrElse strValue.Trim.Equals("Empty", StringComparison.OrdinalIgnoreCase)) Then Return Color.Empty
            Return MyBase.ConvertFrom(context, culture, value)
        End Function
    End Class

    ''' <summary>The sheets of a control. Markup fills it from &lt;Sheets&gt;&lt;FSP:SheetView .../&gt;&lt;/Sheets&gt;.</summary>
    <Serializable()>
    Public Class SheetViewCollection
        Implements ICollection

        Private ReadOnly mItems As New List(Of SheetView)

        Default Public ReadOnly Property Item(ByVal intIndex As Integer) As SheetView
            Get
                Return mItems(intIndex)
            End Get
        End Property

        Public ReadOnly Property Count As Integer Implements ICollection.Count
            Get
                Return mItems.Count
            End Get
        End Property

        Public Sub Add(ByVal objSheet As SheetView)
            mItems.Add(objSheet)
        End Sub

        Public Sub RemoveAt(ByVal intIndex As Integer)
            mItems.RemoveAt(intIndex)
        End Sub

        Friend Sub ReplaceWith(ByVal objOther As SheetViewCollection)
            mItems.Clear()
            mItems.AddRange(objOther.mItems)
        End Sub

        Public Sub CopyTo(ByVal objArray As Array, ByVal intIndex As Integer) Implements ICollection.CopyTo
            DirectCast(mItems, ICollection).CopyTo(objArray, intIndex)
        End Sub

        Public ReadOnly Property IsSynchronized As Boolean Implements ICollection.IsSynchronized
            Get
                Return False
            End Get
        End Property

        Public ReadOnly Property SyncRoot As Object Implements ICollection.SyncRoot
            Get
                Return Me
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return mItems.GetEnumerator()
        End Function
    End Class

End Namespace
