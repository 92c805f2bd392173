' Stand-in for the commercial grid control FarPoint Spread for ASP.NET (FarPoint.Web.SpreadJ).
' Written from its callers in this project only: the parts of a sheet (rows, columns, cells, headers,
' styles) and the settings objects of the control. Every class is serializable, because the whole
' sheet model travels in the page's view state.

Namespace FarPoint.Web.Spread

    Public Enum HeaderAutoText
        Blank
        Numbers
    End Enum

    ''' <summary>Normal selects a cell on a click; SingleSelect and MultiSelect select the row.</summary>
    Public Enum OperationMode
        Normal
        SingleSelect
        MultiSelect
    End Enum

    Public Enum TabControlPolicy
        Smart
        Never
    End Enum

    Public Enum ScrollBarPolicy
        AsNeeded
    End Enum

    ''' <summary>
    ''' Font settings. A setting never made is inherited (cell, then row, then column). Assigning a
    ''' font to a cell, row or column stores a copy.
    ''' </summary>
    <Serializable()>
    Public Class CellFont
        Private mBold As Boolean?
        Private mItalic As Boolean?
        Private mOverline As Boolean?
        Private mStrikeout As Boolean?
        Private mUnderline As Boolean?
        Private mNames As String()
        Private mSize As FontUnit = FontUnit.Empty

        Public Property Bold As Boolean
            Get
                Return mBold.GetValueOrDefault
            End Get
            Set(ByVal value As Boolean)
                mBold = value
            End Set
        End Property

        Public Property Italic As Boolean
            Get
                Return mItalic.GetValueOrDefault
            End Get
            Set(ByVal value As Boolean)
                mItalic = value
            End Set
        End Property

        Public Property Overline As Boolean
            Get
                Return mOverline.GetValueOrDefault
            End Get
            Set(ByVal value As Boolean)
                mOverline = value
            End Set
        End Property

        Public Property Strikeout As Boolean
            Get
                Return mStrikeout.GetValueOrDefault
            End Get
            Set(ByVal value As Boolean)
                mStrikeout = value
            End Set
        End Property

        Public Property Underline As Boolean
            Get
                Return mUnderline.GetValueOrDefault
            End Get
            Set(ByVal value As Boolean)
                mUnderline = value
            End Set
        End Property

        Public Property Names As String()
            Get
                If mNames Is Nothing Then Return New String() {}
                Return mNames
            End Get
            Set(ByVal value As String())
                mNames = value
            End Set
        End Property

        Public Property Size As FontUnit
            Get
                Return mSize
            End Get
            Set(ByVal value As FontUnit)
                mSize = value
            End Set
        End Property

        ''' <summary>Forgets the settings that hold their default value, so that they are inherited.</summary>
        Public Sub ClearDefaults()
            If mBold.HasValue AndAlso Not mBold.Value Then mBold = Nothing
            If mItalic.HasValue AndAlso Not mItalic.Value Then mItalic = Nothing
            If mOverline.HasValue AndAlso Not mOverline.Value Then mOverline = Nothing
            If mStrikeout.HasValue AndAlso Not mStrikeout.Value Then mStrikeout = Nothing
            If mUnderline.HasValue AndAlso Not mUnderline.Value Then mUnderline = Nothing
            If mNames IsNot Nothing AndAlso mNames.Length = 0 Then mNames = Nothing
        End Sub

        Friend ReadOnly Property BoldSetting As Boolean?
            Get
                Return mBold
            End Get
        End Property

        Friend ReadOnly Property NamesSetting As String()
            Get
                Return mNames
            End Get
        End Property

        Friend Function Clone() As CellFont
            Dim objCopy As CellFont = DirectCast(MemberwiseClone(), CellFont)
            If mNames IsNot Nothing Then objCopy.mNames = DirectCast(mNames.Clone(), String())
            Return objCopy
        End Function
    End Class

    ''' <summary>
    ''' Borders of a cell, row or alternating row, side by side. A side whose style is NotSet is
    ''' inherited. Assigning a border stores a copy.
    ''' </summary>
    <Serializable()>
    Public Class Border
        ' Sides in the order left, top, right, bottom.
        Private mStyles As BorderStyle() = {BorderStyle.NotSet, BorderStyle.NotSet, BorderStyle.NotSet, BorderStyle.NotSet}
        Private mSizes As Integer() = {1, 1, 1, 1}
        Private mColors As Color() = {Color.Empty, Color.Empty, Color.Empty, Color.Empty}

        Public Property BorderStyle As BorderStyle
            Get
                Return mStyles(0)
            End Get
            Set(ByVal value As BorderStyle)
                mStyles = {value, value, value, value}
            End Set
        End Property

        Public Property BorderSize As Integer
            Get
                Return mSizes(0)
            End Get
            Set(ByVal value As Integer)
                mSizes = {value, value, value, value}
            End Set
        End Property

        Public Property BorderColor As Color
            Get
                Return mColors(0)
            End Get
            Set(ByVal value As Color)
                mColors = {value, value, value, value}
            End Set
        End Property

        Public Property BorderStyleLeft As BorderStyle
            Get
                Return mStyles(0)
            End Get
            Set(ByVal value As BorderStyle)
                mStyles(0) = value
            End Set
        End Property

        Public Property BorderStyleTop As BorderStyle
            Get
                Return mStyles(1)
            End Get
            Set(ByVal value As BorderStyle)
                mStyles(1) = value
            End Set
        End Property

        Public Property BorderStyleRight As BorderStyle
            Get
                Return mStyles(2)
            End Get
            Set(ByVal value As BorderStyle)
                mStyles(2) = value
            End Set
        End Property

        Public Property BorderStyleBottom As BorderStyle
            Get
                Return mStyles(3)
            End Get
            Set(ByVal value As BorderStyle)
                mStyles(3) = value
            End Set
        End Property

        Public Property BorderSizeLeft As Integer
            Get
                Return mSizes(0)
            End Get
            Set(ByVal value As Integer)
                mSizes(0) = value
            End Set
        End Property

        Public Property BorderSizeTop As Integer
            Get
                Return mSizes(1)
            End Get
            Set(ByVal value As Integer)
                mSizes(1) = value
            End Set
        End Property

        Public Property BorderSizeRight As Integer
            Get
                Return mSizes(2)
            End Get
            Set(ByVal value As Integer)
                mSizes(2) = value
            End Set
        End Property

        Public Property BorderSizeBottom As Integer
            Get
                Return mSizes(3)
            End Get
            Set(ByVal value As Integer)
                mSizes(3) = value
            End Set
        End Property

        Public Property BorderColorLeft As Color
            Get
                Return mColors(0)
            End Get
            Set(ByVal value As Color)
                mColors(0) = value
            End Set
        End Property

        Public Property BorderColorTop As Color
            Get
                Return mColors(1)
            End Get
            Set(ByVal value As Color)
                mColors(1) = value
            End Set
        End Property

        Public Property BorderColorRight As Color
            Get
                Return mColors(2)
            End Get
            Set(ByVal value As Color)
                mColors(2) = value
            End Set
        End Property

        Public Property BorderColorBottom As Color
            Get
                Return mColors(3)
            End Get
            Set(ByVal value As Color)
                mColors(3) = value
            End Set
        End Property

        Friend Function SideStyle(ByVal intSide As Integer) As BorderStyle
            Return mStyles(intSide)
        End Function

        Friend Function SideSize(ByVal intSide As Integer) As Integer
            Return mSizes(intSide)
        End Function

        Friend Function SideColor(ByVal intSide As Integer) As Color
            Return mColors(intSide)
        End Function

        Friend Function Clone() As Border
            Dim objCopy As Border = DirectCast(MemberwiseClone(), Border)
            objCopy.mStyles = DirectCast(mStyles.Clone(), BorderStyle())
            objCopy.mSizes = DirectCast(mSizes.Clone(), Integer())
            objCopy.mColors = DirectCast(mColors.Clone(), Color())
            Return objCopy
        End Function
    End Class

    <Serializable()>
    Public MustInherit Class BaseCellType
        Friend Function Clone() As BaseCellType
            Return DirectCast(MemberwiseClone(), BaseCellType)
        End Function
    End Class

    ''' <summary>Read-only text. AllowWrap False keeps the text on one line.</summary>
    <Serializable()>
    Public Class LabelCellType
        Inherits BaseCellType

        Public Property AllowWrap As Boolean = True
    End Class

    ''' <summary>Settings shared by cells, rows, columns and alternating rows.</summary>
    <Serializable()>
    Public MustInherit Class StyledItem
        Private mFont As CellFont
        Private mBorder As Border
        Private mCellType As BaseCellType

        Public Property HorizontalAlign As HorizontalAlign = HorizontalAlign.NotSet
        Public Property VerticalAlign As VerticalAlign = VerticalAlign.NotSet
        Public Property Locked As Boolean
        Public Property Tag As Object

        Public Property Font As CellFont
            Get
                If mFont Is Nothing Then mFont = New CellFont
                Return mFont
            End Get
            Set(ByVal value As CellFont)
                mFont = If(value Is Nothing, Nothing, value.Clone())
            End Set
        End Property

        Public Property Border As Border
            Get
                If mBorder Is Nothing Then mBorder = New Border
                Return mBorder
            End Get
            Set(ByVal value As Border)
                mBorder = If(value Is Nothing, Nothing, value.Clone())
            End Set
        End Property

        Public Property CellType As BaseCellType
            Get
                Return mCellType
            End Get
            Set(ByVal value As BaseCellType)
                mCellType = If(value Is Nothing, Nothing, value.Clone())
            End Set
        End Property

        Friend ReadOnly Property FontSetting As CellFont
            Get
                Return mFont
            End Get
        End Property

        Friend ReadOnly Property BorderSetting As Border
            Get
                Return mBorder
            End Get
        End Property
    End Class

    <Serializable()>
    Public Class Cell
        Inherits StyledItem

        Public Property Value As Object
        Public Property Note As String

        ''' <summary>The shown text: the value as a string.</summary>
        Public Property Text As String
            Get
                If Value Is Nothing OrElse IsDBNull(Value) Then Return String.Empty
                Return Convert.ToString(Value)
            End Get
            Set(ByVal value As String)
                Me.Value = value
            End Set
        End Property
    End Class

    <Serializable()>
    Public Class Row
        Inherits StyledItem

        Private ReadOnly mOwner As RowCollection
        Private mHeight As Integer = -1

        Friend Sub New(ByVal objOwner As RowCollection)
            mOwner = objOwner
        End Sub

        Public Property Visible As Boolean = True
        Public Property Resizable As Boolean = True

        Public Property Height As Integer
            Get
                If mHeight < 0 Then Return mOwner.DefaultSize
                Return mHeight
            End Get
            Set(ByVal value As Integer)
                mHeight = value
            End Set
        End Property
    End Class

    <Serializable()>
    Public Class Column
        Inherits StyledItem

        Private ReadOnly mOwner As ColumnCollection
        Private mWidth As Integer = -1

        Friend Sub New(ByVal objOwner As ColumnCollection)
            mOwner = objOwner
        End Sub

        Public Property Resizable As Boolean = True

        Public Property Width As Integer
            Get
                If mWidth < 0 Then Return mOwner.DefaultSize
                Return mWidth
            End Get
            Set(ByVal value As Integer)
                mWidth = value
            End Set
        End Property
    End Class

    <Serializable()>
    Public Class AlternatingRow
        Inherits StyledItem
    End Class

    ''' <summary>Rows or columns of the data area or of a header. Growing keeps the items there are.</summary>
    <Serializable()>
    Public MustInherit Class AxisCollection(Of T)
        Private ReadOnly mItems As New List(Of T)
        Friend DefaultSize As Integer

        Protected MustOverride Function NewItem() As T

        Public ReadOnly Property Count As Integer
            Get
                Return mItems.Count
            End Get
        End Property

        ''' <summary>An item outside the sheet comes back as a new item that belongs to nothing.</summary>
        Default Public ReadOnly Property Item(ByVal intIndex As Integer) As T
            Get
                If intIndex < 0 OrElse intIndex >= mItems.Count Then Return NewItem()
                Return mItems(intIndex)
            End Get
        End Property

        Friend Sub SetCount(ByVal intCount As Integer)
            intCount = Math.Max(0, intCount)
            If intCount < mItems.Count Then mItems.RemoveRange(intCount, mItems.Count - intCount)
            While mItems.Count < intCount
                mItems.Add(NewItem())
            End While
        End Sub
    End Class

    <Serializable()>
    Public Class RowCollection
        Inherits AxisCollection(Of Row)

        Friend Sub New(ByVal intDefaultSize As Integer)
            DefaultSize = intDefaultSize
        End Sub

        Protected Overrides Function NewItem() As Row
            Return New Row(Me)
        End Function
    End Class

    <Serializable()>
    Public Class ColumnCollection
        Inherits AxisCollection(Of Column)

        Friend Sub New(ByVal intDefaultSize As Integer)
            DefaultSize = intDefaultSize
        End Sub

        Protected Overrides Function NewItem() As Column
            Return New Column(Me)
        End Function
    End Class

    ''' <summary>Cells by row and column, made when first asked for.</summary>
    <Serializable()>
    Public Class CellCollection
        Private ReadOnly mItems As New Dictionary(Of Long, Cell)

        Private Shared Function GetKey(ByVal intRow As Integer, ByVal intColumn As Integer) As Long
            Return CLng(intRow) * 65536L + intColumn
        End Function

        Default Public ReadOnly Property Item(ByVal intRow As Integer, ByVal intColumn As Integer) As Cell
            Get
                If intRow < 0 OrElse intColumn < 0 OrElse intColumn >= 65536 Then Return New Cell
                Dim objCell As Cell = Nothing
                If Not mItems.TryGetValue(GetKey(intRow, intColumn), objCell) Then
                    objCell = New Cell
                    mItems.Add(GetKey(intRow, intColumn), objCell)
                End If
                Return objCell
            End Get
        End Property

        ''' <summary>The cell if it was ever made, else Nothing.</summary>
        Friend Function Find(ByVal intRow As Integer, ByVal intColumn As Integer) As Cell
            Dim objCell As Cell = Nothing
            mItems.TryGetValue(GetKey(intRow, intColumn), objCell)
            Return objCell
        End Function

        Friend Sub RemoveBeyond(ByVal intRowCount As Integer, ByVal intColumnCount As Integer)
            Dim lstKeys As New List(Of Long)
            For Each lngKey As Long In mItems.Keys
                If lngKey \ 65536L >= intRowCount OrElse lngKey Mod 65536L >= intColumnCount Then lstKeys.Add(lngKey)
            Next
            For Each lngKey As Long In lstKeys
                mItems.Remove(lngKey)
            Next
        End Sub
    End Class

    ''' <summary>Row styles repeated down the data area: row r takes item r Mod Count.</summary>
    <Serializable()>
    Public Class AlternatingRowCollection
        Private ReadOnly mItems As New List(Of AlternatingRow) From {New AlternatingRow}

        Public Property Count As Integer
            Get
                Return mItems.Count
            End Get
            Set(ByVal value As Integer)
                value = Math.Max(1, value)
                If value < mItems.Count Then mItems.RemoveRange(value, mItems.Count - value)
                While mItems.Count < value
                    mItems.Add(New AlternatingRow)
                End While
            End Set
        End Property

        Default Public ReadOnly Property Item(ByVal intIndex As Integer) As AlternatingRow
            Get
                Return mItems(intIndex)
            End Get
        End Property
    End Class

    ''' <summary>The column header: its own rows and cells over the sheet's columns.</summary>
    <Serializable()>
    Public Class ColumnHeader
        Private ReadOnly mSheet As SheetView
        Private ReadOnly mRows As New RowCollection(22)
        Private ReadOnly mCells As New CellCollection

        Friend Sub New(ByVal objSheet As SheetView)
            mSheet = objSheet
            mRows.SetCount(1)
        End Sub

        Public Property Visible As Boolean = True
        Public Property AutoText As HeaderAutoText = HeaderAutoText.Blank

        Public Property RowCount As Integer
            Get
                Return mRows.Count
            End Get
            Set(ByVal value As Integer)
                mRows.SetCount(value)
                mCells.RemoveBeyond(mRows.Count, Integer.MaxValue)
                mSheet.ColumnHeaderSpans.RemoveFromRow(mRows.Count)
            End Set
        End Property

        Public ReadOnly Property Rows As RowCollection
            Get
                Return mRows
            End Get
        End Property

        Public ReadOnly Property Columns As ColumnCollection
            Get
                Return mSheet.Columns
            End Get
        End Property

        Public ReadOnly Property Cells As CellCollection
            Get
                Return mCells
            End Get
        End Property
    End Class

    ''' <summary>The row header: its own columns and cells beside the sheet's rows.</summary>
    <Serializable()>
    Public Class RowHeader
        Private ReadOnly mColumns As New ColumnCollection(40)
        Private ReadOnly mCells As New CellCollection

        Friend Sub New()
            mColumns.SetCount(1)
        End Sub

        Public Property Visible As Boolean = True
        Public Property AutoText As HeaderAutoText = HeaderAutoText.Numbers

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
    End Class

    ''' <summary>The command bar. The stand-in draws none; its settings are only kept.</summary>
    <ParseChildren(False)>
    Public Class CommandBarInfo
        Implements IParserAccessor

        Private ReadOnly mStyle As New Style

        Public Property Visible As Boolean = True

        Public ReadOnly Property Font As FontInfo
            Get
                Return mStyle.Font
            End Get
        End Property

        ''' <summary>
        ''' Markup writes &lt;font .../&gt; and &lt;visible&gt;False&lt;/visible&gt; inside
        ''' &lt;commandbar&gt;: they reach here as literal text, of which only the visible flag counts.
        ''' </summary>
        Public Sub AddParsedSubObject(ByVal obj As Object) Implements IParserAccessor.AddParsedSubObject
            Dim objLiteral As LiteralControl = TryCast(obj, LiteralControl)
            If objLiteral Is Nothing Then Exit Sub
            Dim objMatch As RegularExpressions.Match = RegularExpressions.Regex.Match(objLiteral.Text, "<visible>\s*(\w+)\s*</visible>", RegularExpressions.RegexOptions.IgnoreCase)
            Dim blnVisible As Boolean
            If objMatch.Success AndAlso Boolean.TryParse(objMatch.Groups(1).Value, blnVisible) Then Visible = blnVisible
        End Sub
    End Class

    ''' <summary>The pager. The stand-in pages through CurrentPage only; these settings are kept.</summary>
    Public Class PagerInfo
        Private ReadOnly mStyle As New Style

        Public ReadOnly Property Font As FontInfo
            Get
                Return mStyle.Font
            End Get
        End Property
    End Class

    ''' <summary>The sheet tabs. The stand-in draws none.</summary>
    Public Class TabInfo
        Public Property TabControlPolicy As TabControlPolicy
    End Class

End Namespace
