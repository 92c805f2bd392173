' Stand-in for the commercial grid control FarPoint Spread for ASP.NET (FarPoint.Web.SpreadJ).
' Written from its callers in this project only: the control itself. It renders the active sheet as
' an HTML table inside a scrollable div, takes a clicked cell or row back through a hidden field
' named after the control, and keeps the whole sheet model in view state.

Namespace FarPoint.Web.Spread

    ''' <summary>
    ''' The grid. Markup declares it as &lt;FSP:FpSpread&gt; with inner &lt;Sheets&gt;,
    ''' &lt;commandbar&gt; and &lt;Tab&gt; elements.
    ''' Browser side: the div (id = ClientID, data-mode "row" or "cell") scrolls; each data cell is a
    ''' td with data-row and data-col (sheet indexes), marked with the class fpsSelected while
    ''' selected; the hidden input named UniqueID (id ClientID_sel) holds the selection as
    ''' "row,column,rowCount,columnCount"; fpsSelect(id, row, column, rowCount, columnCount)
    ''' changes it from script. A click selects the cell, or in row mode (SingleSelect,
    ''' MultiSelect) the rows of one alternating-row cycle (data-block rows, the list's record):
    ''' "firstRow,-1,block,-1".
    ''' </summary>
    <ParseChildren(True)>
    <PersistChildren(False)>
    Public Class FpSpread
        Inherits WebControl
        Implements IPostBackDataHandler

        Private ReadOnly mSheets As New SheetViewCollection
        Private ReadOnly mCommandBar As New CommandBarInfo
        Private ReadOnly mPager As New PagerInfo
        Private ReadOnly mTab As New TabInfo
        Private mActiveSheetViewIndex As Integer
        Private mCurrentPage As Integer
        Private mRenderCSSClass As Boolean
        Private mUseClipboard As Boolean = True

        Public Sub New()
            MyBase.New(HtmlTextWriterTag.Div)
        End Sub

        Public Property DesignString As String = String.Empty
        ''' <summary>
        ''' HierarchicalView is stored but never used when rendering, so no child sheets appear
        ''' under their parent rows. The library shows related child sheets in a hierarchy when this
        ''' is set.
        ''' </summary>
        Public Property HierarchicalView As Boolean
        ''' <summary>
        ''' Neither scroll-bar policy is read anywhere in this stub: the div always gets
        ''' overflow:auto, so scroll bars appear only when the content overflows. In the library,
        ''' Always and Never force the scroll bars on or keep them off.
        ''' </summary>
        Public Property HorizontalScrollBarPolicy As ScrollBarPolicy
        Public Property VerticalScrollBarPolicy As ScrollBarPolicy

        Public Property ActiveSheetViewIndex As Integer
            Get
                Return mActiveSheetViewIndex
            End Get
            Set(ByVal value As Integer)
                mActiveSheetViewIndex = value
            End Set
        End Property

        ''' <summary>The page shown when the active sheet has AllowPage: PageSize visible rows from CurrentPage × PageSize.</summary>
        Public Property CurrentPage As Integer
            Get
                Return mCurrentPage
            End Get
            Set(ByVal value As Integer)
                mCurrentPage = value
            End Set
        End Property

        ''' <summary>True adds class names to the table parts (fpsTable, fpsHeader, fpsRowHeader, fpsCell).</summary>
        Public Property RenderCSSClass As Boolean
            Get
                Return mRenderCSSClass
            End Get
            Set(ByVal value As Boolean)
                mRenderCSSClass = value
            End Set
        End Property

        ''' <summary>
        ''' UseClipboard only travels through view state; nothing reads it, so this stub has no copy
        ''' or paste handling, unlike the library's grid.
        ''' </summary>
        Public Property UseClipboard As Boolean
            Get
                Return mUseClipboard
            End Get
            Set(ByVal value As Boolean)
                mUseClipboard = value
            End Set
        End Property

        <PersistenceMode(PersistenceMode.InnerProperty)>
        Public ReadOnly Property Sheets As SheetViewCollection
            Get
                Return mSheets
            End Get
        End Property

        ''' <summary>
        ''' CommandBar, Pager and Tab are kept only so the markup parses; nothing here renders them.
        ''' The library draws a command bar, page navigation and sheet tabs, while in this stub the
        ''' caller must set CurrentPage itself to change pages.
        ''' </summary>
        <PersistenceMode(PersistenceMode.InnerProperty)>
        Public ReadOnly Property CommandBar As CommandBarInfo
            Get
                Return mCommandBar
            End Get
        End Property

        <PersistenceMode(PersistenceMode.InnerProperty)>
        Public ReadOnly Property Pager As PagerInfo
            Get
                Return mPager
            End Get
        End Property

        <PersistenceMode(PersistenceMode.InnerProperty)>
        Public ReadOnly Property Tab As TabInfo
            Get
                Return mTab
            End Get
        End Property

        Public ReadOnly Property ActiveSheetView As SheetView
            Get
                If mSheets.Count = 0 Then Return Nothing
                Return mSheets(Math.Max(0, Math.Min(mActiveSheetViewIndex, mSheets.Count - 1)))
            End Get
        End Property

        ''' <summary>Writes the active sheet to an .xls file (column header rows first when asked).</summary>
        Public Function SaveExcel(ByVal strFileName As String, ByVal inlHeaders As IncludeHeaders) As Boolean
            If ActiveSheetView Is Nothing Then Return False
            ' Only the ColumnHeaders flag reaches the writer, and a RowHeaders flag is dropped.
            ' The library's SaveExcel also writes the row headers when they are asked for.
            Return SpreadExcel.Save(ActiveSheetView, strFileName, (inlHeaders And IncludeHeaders.ColumnHeaders) <> 0)
        End Function

#Region "state"

        ''' <summary>The sheets and the control's own settings travel as one compressed, serialized blob.</summary>
        Protected Overrides Function SaveViewState() As Object
            Dim objModel As Object() = {mSheets, mActiveSheetViewIndex, mCurrentPage, mRenderCSSClass, mUseClipboard}
            Using stmMemory As New IO.MemoryStream
                Using stmZip As New IO.Compression.DeflateStream(stmMemory, IO.Compression.CompressionMode.Compress, True)
                    Dim objFormatter As New Runtime.Serialization.Formatters.Binary.BinaryFormatter
                    objFormatter.Serialize(stmZip, objModel)
                End Using
                Return New Pair(MyBase.SaveViewState(), Convert.ToBase64String(stmMemory.ToArray()))
            End Using
        End Function

        Protected Overrides Sub LoadViewState(ByVal savedState As Object)
            Dim objPair As Pair = TryCast(savedState, Pair)
            If objPair Is Nothing Then
                MyBase.LoadViewState(savedState)
                Exit Sub
            End If
            MyBase.LoadViewState(objPair.First)
            Dim strModel As String = TryCast(objPair.Second, String)
            If String.IsNullOrEmpty(strModel) Then Exit Sub
            Using stmMemory As New IO.MemoryStream(Convert.FromBase64String(strModel))
                Using stmZip As New IO.Compression.DeflateStream(stmMemory, IO.Compression.CompressionMode.Decompress)
                    Dim objFormatter As New Runtime.Serialization.Formatters.Binary.BinaryFormatter
                    Dim objModel As Object() = DirectCast(objFormatter.Deserialize(stmZip), Object())
                    mSheets.ReplaceWith(DirectCast(objModel(0), SheetViewCollection))
                    mActiveSheetViewIndex = CInt(objModel(1))
                    mCurrentPage = CInt(objModel(2))
                    mRenderCSSClass = CBool(objModel(3))
                    mUseClipboard = CBool(objModel(4))
                End Using
            End Using
        End Sub

        ''' <summary>The hidden field named UniqueID carries the selection back; an absent field keeps it.</summary>
        Public Function LoadPostData(ByVal postDataKey As String, ByVal postCollection As Specialized.NameValueCollection) As Boolean Implements IPostBackDataHandler.LoadPostData
            Dim strValue As String = postCollection(postDataKey)
            Dim objSheet As SheetView = ActiveSheetView
            If strValue Is Nothing OrElse objSheet Is Nothing Then Return False
            objSheet.SelectionModel.ClearSelection()
            For Each strRange As String In strValue.Split(";"c)
                Dim strParts As String() = strRange.Split(","c)
                Dim intValues(3) As Integer
                If strParts.Length <> 4 Then Continue For
                Dim blnValid As Boolean = True
                For intIndex As Integer = 0 To 3
                    blnValid = blnValid AndAlso Integer.TryParse(strParts(intIndex), intValues(intIndex))
                Next
                If blnValid AndAlso intValues(0) >= 0 AndAlso intValues(0) < objSheet.RowCount Then
                    objSheet.SelectionModel.AddSelection(intValues(0), intValues(1), intValues(2), intValues(3))
                End If
            Next
            Return False
        End Function

        Public Sub RaisePostDataChangedEvent() Implements IPostBackDataHandler.RaisePostDataChangedEvent
        End Sub

#End Region

#Region "rendering"

        Private Const CLIENT_SCRIPT As String =
            "if(!window.fpsSelect){" &
            "window.fpsSelect=function(id,r,c,rc,cc){var d=document.getElementById(id);if(!d)return;" &
            "var h=document.getElementById(id+'_sel');if(h)h.value=(r<0?'':r+','+c+','+rc+','+cc);" &
            "var col=d.getAttribute('data-selcolor');var tds=d.getElementsByTagName('td');" &
            "for(var i=0;i<tds.length;i++){var t=tds[i];var a=t.getAttribute('data-row');if(a===null)continue;" &
            "var tr=parseInt(a,10),tc=parseInt(t.getAttribute('data-col'),10);" &
            "var on=r>=0&&(rc<0||(tr>=r&&tr<r+rc))&&(cc<0||(tc>=c&&tc<c+cc));" &
            "t.className=(t.className.replace(/\s*fpsSelected/g,'')+(on?' fpsSelected':'')).replace(/^\s+/,'');" &
            "t.style.backgroundColor=on?col:'';}};" &
            "window.fpsClick=function(d,e){e=e||window.event;var t=e.target||e.srcElement;" &
            "while(t&&t!==d&&t.nodeName!=='TD'){t=t.parentNode;}" &
            "if(!t||t===d||t.getAttribute('data-row')===null)return;var r=parseInt(t.getAttribute('data-row'),10);" &
            "if(d.getAttribute('data-mode')==='row'){var b=parseInt(d.getAttribute('data-block'),10)||1;window.fpsSelect(d.id,r-r%b,-1,b,-1);}" &
            "else{window.fpsSelect(d.id,r,parseInt(t.getAttribute('data-col'),10),1,1);}};}"

        Protected Overrides Sub AddAttributesToRender(ByVal writer As HtmlTextWriter)
            MyBase.AddAttributesToRender(writer)
            writer.AddStyleAttribute("overflow", "auto")
            writer.AddStyleAttribute("box-sizing", "border-box")
            writer.AddStyleAttribute("max-width", "100%")
            writer.AddStyleAttribute("max-height", "100%")
            Dim objSheet As SheetView = ActiveSheetView
            Dim blnRowMode As Boolean = objSheet IsNot Nothing AndAlso objSheet.OperationMode <> OperationMode.Normal
            writer.AddAttribute("data-mode", If(blnRowMode, "row", "cell"))
            If blnRowMode Then writer.AddAttribute("data-block", objSheet.AlternatingRows.Count.ToString)
            writer.AddAttribute("data-selcolor", GetSelectionColor(objSheet))
            writer.AddAttribute("onclick", "fpsClick(this,event)")
        End Sub

        Protected Overrides Sub RenderContents(ByVal writer As HtmlTextWriter)
            Dim objSheet As SheetView = ActiveSheetView
            Dim sbHtml As New StringBuilder
            If objSheet IsNot Nothing Then AppendTable(sbHtml, objSheet)
            sbHtml.Append("<input type=""hidden"" name=""").Append(HttpUtility.HtmlAttributeEncode(UniqueID))
            sbHtml.Append(""" id=""").Append(ClientID).Append("_sel"" value=""")
            If objSheet IsNot Nothing Then sbHtml.Append(objSheet.Selection.ToClientValue())
            sbHtml.Append(""" />")
            sbHtml.Append("<script type=""text/javascript"">").Append(CLIENT_SCRIPT).Append("</script>")
            writer.Write(sbHtml.ToString())
        End Sub

        Private Shared Function GetSelectionColor(ByVal objSheet As SheetView) As String
            If objSheet Is Nothing OrElse IsNoColor(objSheet.SelectionBackColor) Then Return "#add8e6"
            Return ColorTranslator.ToHtml(objSheet.SelectionBackColor)
        End Function

        ''' <summary>The sheet's rows to show: the visible ones, cut to the current page when paging.</summary>
        Private Function GetShownRows(ByVal objSheet As SheetView) As List(Of Integer)
            Dim lstRows As New List(Of Integer)
            For intRow As Integer = 0 To objSheet.RowCount - 1
                If objSheet.Rows(intRow).Visible Then lstRows.Add(intRow)
            Next
            If objSheet.AllowPage AndAlso objSheet.PageSize > 0 Then
                Dim intStart As Integer = Math.Max(0, mCurrentPage) * objSheet.PageSize
                If intStart >= lstRows.Count Then Return New List(Of Integer)
                lstRows = lstRows.GetRange(intStart, Math.Min(objSheet.PageSize, lstRows.Count - intStart))
            End If
            Return lstRows
        End Function

        Private Sub AppendTable(ByVal sbHtml As StringBuilder, ByVal objSheet As SheetView)
            Dim lstRows As List(Of Integer) = GetShownRows(objSheet)
            Dim intColumns As Integer = objSheet.ColumnCount
            Dim blnRowHeader As Boolean = objSheet.RowHeader.Visible AndAlso objSheet.RowHeader.Columns.Count > 0
            Dim intHeaderColumns As Integer = If(blnRowHeader, objSheet.RowHeader.Columns.Count, 0)
            Dim blnColumnHeader As Boolean = objSheet.ColumnHeader.Visible AndAlso objSheet.ColumnHeader.RowCount > 0
            Dim strCss As String

            Dim intWidth As Integer = 0
            For intColumn As Integer = 0 To intHeaderColumns - 1
                intWidth += objSheet.RowHeader.Columns(intColumn).Width
            Next
            For intColumn As Integer = 0 To intColumns - 1
                intWidth += objSheet.Columns(intColumn).Width
            Next

            strCss = "border-collapse:collapse;table-layout:fixed;width:" & intWidth & "px;"
            If Not IsNoColor(objSheet.BackColor) Then strCss &= "background-color:" & ColorTranslator.ToHtml(objSheet.BackColor) & ";"
            sbHtml.Append("<style type=""text/css"">#").Append(ClientID).Append("_table th,#").Append(ClientID).Append("_table td{padding:0 2px;overflow:hidden}</style>")
            sbHtml.Append("<table id=""").Append(ClientID).Append("_table"" cellspacing=""0"" cellpadding=""0""")
            AppendClass(sbHtml, "fpsTable")
            sbHtml.Append(" style=""").Append(strCss).Append(""">")

            sbHtml.Append("<colgroup>")
            For intColumn As Integer = 0 To intHeaderColumns - 1
                sbHtml.Append("<col style=""width:").Append(objSheet.RowHeader.Columns(intColumn).Width).Append("px"" />")
            Next
            For intColumn As Integer = 0 To intColumns - 1
                sbHtml.Append("<col style=""width:").Append(objSheet.Columns(intColumn).Width).Append("px"" />")
            Next
            sbHtml.Append("</colgroup>")

            If blnColumnHeader Then
                Dim lstHeaderRows As New List(Of Integer)
                For intRow As Integer = 0 To objSheet.ColumnHeader.RowCount - 1
                    lstHeaderRows.Add(intRow)
                Next
                Dim dicSpans As Dictionary(Of Long, Integer()) = Nothing
                Dim hstCovered As HashSet(Of Long) = Nothing
                GetSpanLayout(objSheet.ColumnHeaderSpans, lstHeaderRows, intColumns, dicSpans, hstCovered)
                ' The header rows stay in view while the list scrolls: each row sticks below the rows above it.
                Dim strBack As String = If(IsNoColor(objSheet.BackColor), "#ffffff", ColorTranslator.ToHtml(objSheet.BackColor))
                Dim intTop As Integer = 0
                sbHtml.Append("<thead>")
                For Each intRow As Integer In lstHeaderRows
                    Dim objRow As Row = objSheet.ColumnHeader.Rows(intRow)
                    Dim strSticky As String = "position:sticky;top:" & intTop & "px;z-index:1;background-color:" & strBack & ";"
                    intTop += objRow.Height
                    sbHtml.Append("<tr style=""height:").Append(objRow.Height).Append("px"">")
                    If blnRowHeader AndAlso intRow = 0 Then
                        sbHtml.Append("<th rowspan=""").Append(lstHeaderRows.Count).Append(""" colspan=""").Append(intHeaderColumns).Append("""")
                        AppendClass(sbHtml, "fpsCorner")
                        sbHtml.Append(" style=""").Append(strSticky).Append("""></th>")
                    End If
                    For intColumn As Integer = 0 To intColumns - 1
                        Dim lngKey As Long = GetKey(intRow, intColumn)
                        If hstCovered.Contains(lngKey) Then Continue For
                        Dim objCell As Cell = objSheet.ColumnHeader.Cells.Find(intRow, intColumn)
                        Dim strText As String = If(objCell Is Nothing, String.Empty, objCell.Text)
                        If strText.Length = 0 AndAlso objSheet.ColumnHeader.AutoText = HeaderAutoText.Numbers Then strText = (intColumn + 1).ToString
                        sbHtml.Append("<th")
                        AppendSpan(sbHtml, dicSpans, lngKey)
                        AppendClass(sbHtml, "fpsHeader")
                        strCss = strSticky & GetItemCss(New StyledItem() {objCell, objRow}, Nothing, HorizontalAlign.Center)
                        sbHtml.Append(" style=""").Append(strCss).Append(""">").Append(EncodeText(strText)).Append("</th>")
                    Next
                    sbHtml.Append("</tr>")
                Next
                sbHtml.Append("</thead>")
            End If

            Dim dicDataSpans As Dictionary(Of Long, Integer()) = Nothing
            Dim hstDataCovered As HashSet(Of Long) = Nothing
            GetSpanLayout(objSheet.DataSpans, lstRows, intColumns, dicDataSpans, hstDataCovered)
            Dim strGridCss As String() = GetGridCss(objSheet)
            sbHtml.Append("<tbody>")
            For Each intRow As Integer In lstRows
                Dim objRow As Row = objSheet.Rows(intRow)
                Dim objAlternate As AlternatingRow = objSheet.AlternatingRows(intRow Mod objSheet.AlternatingRows.Count)
                sbHtml.Append("<tr data-row=""").Append(intRow).Append(""" style=""height:").Append(objRow.Height).Append("px"">")
                For intColumn As Integer = 0 To intHeaderColumns - 1
                    Dim objCell As Cell = objSheet.RowHeader.Cells.Find(intRow, intColumn)
                    Dim strText As String = If(objCell Is Nothing, String.Empty, objCell.Text)
                    If strText.Length = 0 AndAlso objSheet.RowHeader.AutoText = HeaderAutoText.Numbers Then strText = (intRow + 1).ToString
                    sbHtml.Append("<th")
                    AppendClass(sbHtml, "fpsRowHeader")
                    sbHtml.Append(" style=""").Append(GetItemCss(New StyledItem() {objCell}, Nothing, HorizontalAlign.Center)).Append(""">")
                    sbHtml.Append(EncodeText(strText)).Append("</th>")
                Next
                For intColumn As Integer = 0 To intColumns - 1
                    Dim lngKey As Long = GetKey(intRow, intColumn)
                    If hstDataCovered.Contains(lngKey) Then Continue For
                    Dim objCell As Cell = objSheet.Cells.Find(intRow, intColumn)
                    Dim blnSelected As Boolean = objSheet.Selection.IsSelected(intRow, intColumn)
                    sbHtml.Append("<td data-row=""").Append(intRow).Append(""" data-col=""").Append(intColumn).Append("""")
                    AppendSpan(sbHtml, dicDataSpans, lngKey)
                    If mRenderCSSClass OrElse blnSelected Then
                        sbHtml.Append(" class=""").Append(If(mRenderCSSClass, "fpsCell", String.Empty))
                        sbHtml.Append(If(blnSelected, If(mRenderCSSClass, " fpsSelected", "fpsSelected"), String.Empty)).Append("""")
                    End If
                    strCss = GetItemCss(New StyledItem() {objCell, objRow, objSheet.Columns(intColumn), objAlternate}, strGridCss, HorizontalAlign.NotSet)
                    If blnSelected Then strCss &= "background-color:" & GetSelectionColor(objSheet) & ";"
                    sbHtml.Append(" style=""").Append(strCss).Append(""">")
                    sbHtml.Append(EncodeText(If(objCell Is Nothing, String.Empty, objCell.Text))).Append("</td>")
                Next
                sbHtml.Append("</tr>")
            Next
            sbHtml.Append("</tbody></table>")
        End Sub

        ''' <summary>An unset color; markup's "Empty" may arrive as a transparent one.</summary>
        Private Shared Function IsNoColor(ByVal objColor As Color) As Boolean
            Return objColor.IsEmpty OrElse objColor.A = 0
        End Function

        Private Shared Function GetKey(ByVal intRow As Integer, ByVal intColumn As Integer) As Long
            Return CLng(intRow) * 65536L + intColumn
        End Function

        ''' <summary>
        ''' Row and column spans of the spans whose first cell is shown, counted over the shown rows
        ''' only, and the cells they cover.
        ''' </summary>
        Private Shared Sub GetSpanLayout(ByVal objSpans As DefaultSheetSpanModel, ByVal lstRows As List(Of Integer), ByVal intColumns As Integer,
                                         ByRef dicSpans As Dictionary(Of Long, Integer()), ByRef hstCovered As HashSet(Of Long))
            dicSpans = New Dictionary(Of Long, Integer())
            hstCovered = New HashSet(Of Long)
            Dim hstShown As New HashSet(Of Integer)(lstRows)
            For Each objRange As CellRange In objSpans.Ranges
                If Not hstShown.Contains(objRange.Row) OrElse objRange.Column < 0 OrElse objRange.Column >= intColumns Then Continue For
                If hstCovered.Contains(GetKey(objRange.Row, objRange.Column)) Then Continue For
                Dim lstSpanRows As List(Of Integer) = lstRows.FindAll(Function(intRow) intRow >= objRange.Row AndAlso intRow < objRange.Row + objRange.RowCount)
                Dim intColumnSpan As Integer = Math.Min(objRange.ColumnCount, intColumns - objRange.Column)
                If lstSpanRows.Count <= 1 AndAlso intColumnSpan <= 1 Then Continue For
                dicSpans(GetKey(objRange.Row, objRange.Column)) = {lstSpanRows.Count, intColumnSpan}
                For Each intRow As Integer In lstSpanRows
                    For intColumn As Integer = objRange.Column To objRange.Column + intColumnSpan - 1
                        If intRow <> objRange.Row OrElse intColumn <> objRange.Column Then hstCovered.Add(GetKey(intRow, intColumn))
                    Next
                Next
            Next
        End Sub

        Private Shared Sub AppendSpan(ByVal sbHtml As StringBuilder, ByVal dicSpans As Dictionary(Of Long, Integer()), ByVal lngKey As Long)
            Dim intSpan As Integer() = Nothing
            If Not dicSpans.TryGetValue(lngKey, intSpan) Then Exit Sub
            If intSpan(0) > 1 Then sbHtml.Append(" rowspan=""").Append(intSpan(0)).Append("""")
            If intSpan(1) > 1 Then sbHtml.Append(" colspan=""").Append(intSpan(1)).Append("""")
        End Sub

        Private Sub AppendClass(ByVal sbHtml As StringBuilder, ByVal strClass As String)
            If mRenderCSSClass Then sbHtml.Append(" class=""").Append(strClass).Append("""")
        End Sub

        Private Shared Function EncodeText(ByVal strText As String) As String
            If strText.Trim.Length = 0 Then Return "&nbsp;"
            Return HttpUtility.HtmlEncode(strText)
        End Function

        ''' <summary>The sides drawn by the sheet's grid lines where no border is set, or Nothing.</summary>
        Private Shared Function GetGridCss(ByVal objSheet As SheetView) As String()
            If objSheet.GridLines = GridLines.None Then Return Nothing
            Dim strLine As String = "1px solid " & If(IsNoColor(objSheet.GridLineColor), "#d3d3d3", ColorTranslator.ToHtml(objSheet.GridLineColor))
            Dim blnVertical As Boolean = objSheet.GridLines <> GridLines.Horizontal
            Dim blnHorizontal As Boolean = objSheet.GridLines <> GridLines.Vertical
            Return {If(blnVertical, strLine, Nothing), If(blnHorizontal, strLine, Nothing), If(blnVertical, strLine, Nothing), If(blnHorizontal, strLine, Nothing)}
        End Function

        ''' <summary>
        ''' The inline style of a cell from its items, the first of them that sets a thing winning:
        ''' font (bold, names, size), alignment, wrapping and each border side.
        ''' </summary>
        Friend Shared Function GetItemCss(ByVal objItems As StyledItem(), ByVal strGridSides As String(), ByVal halDefault As HorizontalAlign) As String
            Dim sbCss As New StringBuilder
            Dim objStyle As ItemStyle = ItemStyle.Resolve(objItems, halDefault)
            If objStyle.Bold.HasValue Then sbCss.Append("font-weight:").Append(If(objStyle.Bold.Value, "bold", "normal")).Append(";")
            If objStyle.Names IsNot Nothing Then
                Dim lstNames As New List(Of String)
                For Each strName As String In objStyle.Names
                    If RegularExpressions.Regex.IsMatch(strName, "^[A-Za-z][A-Za-z0-9-]*$") Then lstNames.Add(strName) Else lstNames.Add("'" & strName.Replace("'", "") & "'")
                Next
                sbCss.Append("font-family:").Append(HttpUtility.HtmlAttributeEncode(String.Join(",", lstNames))).Append(";")
            End If
            If Not objStyle.Size.IsEmpty Then sbCss.Append("font-size:").Append(objStyle.Size.ToString(Globalization.CultureInfo.InvariantCulture)).Append(";")
            Select Case objStyle.HorizontalAlign
                Case HorizontalAlign.Left : sbCss.Append("text-align:left;")
                Case HorizontalAlign.Center : sbCss.Append("text-align:center;")
                Case HorizontalAlign.Right : sbCss.Append("text-align:right;")
                Case HorizontalAlign.Justify : sbCss.Append("text-align:justify;")
            End Select
            Select Case objStyle.VerticalAlign
                Case VerticalAlign.Top : sbCss.Append("vertical-align:top;")
                Case VerticalAlign.Bottom : sbCss.Append("vertical-align:bottom;")
                Case Else : sbCss.Append("vertical-align:middle;")
            End Select
            If Not objStyle.AllowWrap Then sbCss.Append("white-space:nowrap;")
            Dim strSides As String() = {"left", "top", "right", "bottom"}
            For intSide As Integer = 0 To 3
                Dim strLine As String = objStyle.BorderCss(intSide)
                If strLine Is Nothing AndAlso strGridSides IsNot Nothing Then strLine = strGridSides(intSide)
                If strLine IsNot Nothing Then sbCss.Append("border-").Append(strSides(intSide)).Append(":").Append(strLine).Append(";")
            Next
            Return sbCss.ToString()
        End Function

#End Region

    End Class

    ''' <summary>The settings that take effect for one cell, resolved over its items (cell, row, column...).</summary>
    Friend Class ItemStyle
        Friend Bold As Boolean?
        Friend Names As String()
        Friend Size As FontUnit = FontUnit.Empty
        Friend HorizontalAlign As HorizontalAlign = HorizontalAlign.NotSet
        Friend VerticalAlign As VerticalAlign = VerticalAlign.NotSet
        Friend AllowWrap As Boolean = True
        Friend BorderStyles As BorderStyle() = {BorderStyle.NotSet, BorderStyle.NotSet, BorderStyle.NotSet, BorderStyle.NotSet}
        Friend BorderSizes As Integer() = {1, 1, 1, 1}
        Friend BorderColors As Color() = {Color.Empty, Color.Empty, Color.Empty, Color.Empty}

        Friend Shared Function Resolve(ByVal objItems As StyledItem(), ByVal halDefault As HorizontalAlign) As ItemStyle
            Dim objStyle As New ItemStyle
            Dim blnCellType As Boolean = False
            For Each objItem As StyledItem In objItems
                If objItem Is Nothing Then Continue For
                Dim objFont As CellFont = objItem.FontSetting
                If objFont IsNot Nothing Then
                    If Not objStyle.Bold.HasValue Then objStyle.Bold = objFont.BoldSetting
                    If objStyle.Names Is Nothing AndAlso objFont.NamesSetting IsNot Nothing AndAlso objFont.NamesSetting.Length > 0 Then objStyle.Names = objFont.NamesSetting
                    If objStyle.Size.IsEmpty Then objStyle.Size = objFont.Size
                End If
                If objStyle.HorizontalAlign = HorizontalAlign.NotSet Then objStyle.HorizontalAlign = objItem.HorizontalAlign
                If objStyle.VerticalAlign = VerticalAlign.NotSet Then objStyle.VerticalAlign = objItem.VerticalAlign
                If Not blnCellType AndAlso objItem.CellType IsNot Nothing Then
                    blnCellType = True
                    Dim objLabel As LabelCellType = TryCast(objItem.CellType, LabelCellType)
                    If objLabel IsNot Nothing Then objStyle.AllowWrap = objLabel.AllowWrap
                End If
                Dim objBorder As Border = objItem.BorderSetting
                If objBorder IsNot Nothing Then
                    For intSide As Integer = 0 To 3
                        If objStyle.BorderStyles(intSide) = BorderStyle.NotSet AndAlso objBorder.SideStyle(intSide) <> BorderStyle.NotSet Then
                            objStyle.BorderStyles(intSide) = objBorder.SideStyle(intSide)
                            objStyle.BorderSizes(intSide) = objBorder.SideSize(intSide)
                            objStyle.BorderColors(intSide) = objBorder.SideColor(intSide)
                        End If
                    Next
                End If
            Next
            If objStyle.HorizontalAlign = HorizontalAlign.NotSet Then objStyle.HorizontalAlign = halDefault
            Return objStyle
        End Function

        ''' <summary>The CSS of one border side ("1px solid #000000"), "none", or Nothing when not set.</summary>
        Friend Function BorderCss(ByVal intSide As Integer) As String
            Select Case BorderStyles(intSide)
                Case BorderStyle.NotSet
                    Return Nothing
                Case BorderStyle.None
                    Return "none"
            End Select
            Dim strColor As String = If(BorderColors(intSide).IsEmpty, "#000000", ColorTranslator.ToHtml(BorderColors(intSide)))
            Return Math.Max(0, BorderSizes(intSide)) & "px " & BorderStyles(intSide).ToString().ToLowerInvariant() & " " & strColor
        End Function
    End Class

End Namespace
