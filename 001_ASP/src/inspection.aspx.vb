' Code-behind for a search page that filters rows of E_SENDAI by town, ward, book and page codes
' and shows them in a paged Spread grid. Page_Init hands the grid, pager and code boxes to the
' clsListPage base. On first load, Page_Load seeds the session keys, reads settings that may lock
' town or book input, and fills the town and ward picker grids over one connection. Handlers
' switch between the MultiView views and edit the code boxes; any code change empties the list and
' marks btnSearch active until DoSearch runs. Prev/next buttons query the nearest existing ward,
' book or page, and search at once when the DIRECT setting is on.
Partial Public Class inspection
    Inherits clsListPage

    ''' <summary>
    ''' btnSearch carries this class after a search has run or the form was cleared.
    ''' </summary>
    Private Const cCssSearchNormal As String = "cssSearch"
    ''' <summary>
    ''' btnSearch carries this class whenever a code changed after the last search, so the class
    ''' shows that the list no longer matches the boxes.
    ''' </summary>
    Private Const cCssSearchActive As String = "cssSearchAC"

    ''' <summary>
    ''' These values must match the order of the views inside mtvInspection.
    ''' </summary>
    Private Enum enmViewIndex
        INSPECTION_MAIN = 0
        SELECT_TOWN = 1
        SELECT_WARD = 2
        INSPECTION_PAUSE = 3
        ''' <summary>
        ''' Handed to the base as mDBErrorIndex in Page_Init, so the base can switch to this view
        ''' through SetDBError.
        ''' </summary>
        DB_ERROR = 4
    End Enum

    ''' <summary>
    ''' Encodes a move as 10 + 2 × level + direction: level 0 is ward, 1 is book, 2 is page; 0 means
    ''' decrease and 1 means increase. The SECTION_ names share the value of their level's DECREASE
    ''' member, so "Case &gt;= X" tests in btnSearchMove_Click pick the deepest level that applies.
    ''' For example, BOOK_INCREASE is 13: it is below PAGE_DECREASE (14) but at least BOOK_DECREASE
    ''' (12), so it falls into the book case.
    ''' </summary>
    Private Enum enmSearchAction
        NORMAL = 0
        SECTION_NUMBER = 10
        ''' <summary>
        ''' SECTION_NUMBER, SECTION_WARD and WARD_DECREASE all equal 10, the lowest move value.
        ''' </summary>
        SECTION_WARD = 10
        WARD_DECREASE = 10
        WARD_INCREASE = 11
        SECTION_BOOK = 12
        BOOK_DECREASE = 12
        BOOK_INCREASE = 13
        SECTION_PAGE = 14
        PAGE_DECREASE = 14
        PAGE_INCREASE = 15
    End Enum

    '**************************
    '*****変数宣言 ここから*****
    Private mIsDirectSearchOfMovePage As Boolean = False
    ''' <summary>
    ''' Both flags start False on each request. SetFlagDirectSearch sets them from the same database
    ''' value, and only btnSearchMove_Click and btnSelectEnd_Click read them, after calling it.
    ''' </summary>
    Private mIsDirectSearchOfWardButton As Boolean = False
    '*****変数宣言 ここまで*****
    '**************************

    '**************************
    '*****プロパティ ここから*****
    '*****プロパティ ここまで*****
    '**************************

    '**************************
    '*****イベントプロシージャ ここから*****
    Protected Sub Page_Init(sender As Object, e As EventArgs) Handles Me.Init
        ' Hands this page's controls to the clsListPage base, which works on them through these
        ' fields. Init runs before Load and before the click handlers, so the fields are set
        ' before any of them are used.
        MyBase.mMultiView = mtvInspection
        MyBase.mDBErrorIndex = enmViewIndex.DB_ERROR
        MyBase.mDBErrorMsg = lblDBErrorMsg
        MyBase.mList = sprList
        MyBase.mListBase = pnlListBase
        MyBase.mPagerBase = pnlListMovePage
        MyBase.mPagerPrev = btnListPagePrev
        MyBase.mPagerNext = btnListPageNext
        MyBase.mResetScroll = hidResetScroll

        ' The four code boxes and the number-area label go to the base too.
        MyBase.mTxtTown = txtTownCode
        MyBase.mTxtWard = txtWardCode
        MyBase.mTxtBook = txtBookNum
        MyBase.mTxtPage = txtPageNum

        MyBase.mLblInputNumberArea = lblInputNumArea
    End Sub

    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' The title is reset on every request, so a postback that stays on a picker or the pause
        ' view ends with that view's own title only if its handler sets it again.
        Me.Header.Title = GetMainViewTitle()
        If Me.IsPostBack = True Then
            ' On postback, the hidden message is reloaded from the posted form value, and
            ' txtTownName is refreshed only when the request carries that field.
            hidMessage.Value = Me.Request.Form("hidMessage")
            If Me.Request("txtTownName") IsNot Nothing Then
                txtTownName.Text = Me.Request("txtTownName")
            End If
        Else
            Dim SqlConn As SqlClient.SqlConnection = Nothing
            Dim errMessage As String = String.Empty
            Dim wkResult As Boolean = True
            Dim wkDt As DataTable = Nothing
            Dim wkFlagShowInfo() As Integer = Nothing
            ' Both settings start at 1, so nothing is locked unless GetFlagShowAndUseKey reports
            ' another value.
            Dim wkUseTownCode As Integer = 1
            Dim wkUseBookNumber As Integer = 1

            btnSearch.CssClass = cCssSearchNormal
            sprList.UseClipboard = False
            sprSelectTown.UseClipboard = False
            sprSelectWard.UseClipboard = False
            sprList.RenderCSSClass = True
            sprSelectTown.RenderCSSClass = True
            sprSelectWard.RenderCSSClass = True

            lblInputNumArea.Text = String.Empty
            lblInputNumArea.CssClass = "cssInputNumberArea"

            ' Session.Add replaces any existing value, so a fresh GET resets the page counter, the
            ' picker filter caches and the number-area messages. The empty S_LAST_TOWN_FIND and
            ' S_LAST_WARD_FIND match the empty filter used below, which lets btnSelect_Click skip
            ' its first reload.
            Session.Add("S_PAGE", 0)
            Session.Add("S_LAST_TOWN_FIND", String.Empty)
            Session.Add("S_LAST_WARD_FIND", String.Empty)
            Session.Add("S_LAST_BOOK_FIND", String.Empty)
            Session.Add("S_LAST_PAGE_FIND", String.Empty)
            Session.Add("S_NUM_AREA_MESSAGE_BOOK", String.Empty)
            Session.Add("S_NUM_AREA_MESSAGE_PAGE", String.Empty)

            ' Each later step runs only while wkResult is True. The first failure leaves its text
            ' in errMessage, and the steps after it are skipped.
            SqlConn = CreateConnection()
            errMessage = OpenConnection(SqlConn)
            wkResult = errMessage.Length = 0

            If wkResult = True Then
                Dim wkListLayoutKind As Short = 0
                errMessage = SetListLayout(SqlConn, wkListLayoutKind)
                wkResult = errMessage.Length = 0
            End If

            If wkResult = True Then
                Dim wkUseAddCodeEda As Integer = Integer.MinValue
                ' A Nothing result marks failure. The flag array itself is not kept here;
                ' btnSearchMove_Click fetches it again.
                wkFlagShowInfo = GetFlagShowAndUseKey(SqlConn, errMessage, wkUseBookNumber, wkUseTownCode, wkUseAddCodeEda)
                wkResult = (wkFlagShowInfo IsNot Nothing)
            End If

            If wkResult = True Then
                ' If the town-code setting is not 1, town selection is locked. The "DE" suffix is both
                ' a style and the marker that btnEndInputNum_Click checks.
                If wkUseTownCode <> 1 Then
                    btnSelectTown.Enabled = False
                    btnSelectTown.CssClass += "DE"
                    txtTownCode.ReadOnly = True
                    txtTownCode.CssClass += "NU"
                    txtTownName.CssClass += "NU"
                End If
                ' A book setting other than 1 locks the book button, both book prev/next buttons
                ' and the book box in the same way as the town lock above.
                If wkUseBookNumber <> 1 Then
                    btnBook.Enabled = False
                    btnBook.CssClass += "DE"
                    btnSearchBookPrev.Enabled = False
                    btnSearchBookPrev.CssClass += "DE"
                    btnSearchBookNext.Enabled = False
                    btnSearchBookNext.CssClass += "DE"
                    txtBookNum.ReadOnly = True
                    txtBookNum.CssClass += "NU"
                End If
            End If

            If wkResult = True Then
                ' The settings above are read before this switch, and the area tables and the
                ' count below are read after it.
                errMessage = ChangeUseDB(mEntryCount, SqlConn)
                wkResult = errMessage.Length = 0
            End If

            If wkResult = True Then
                ' An empty filter loads the whole town list into the picker grid. The DataTable is
                ' disposed as soon as its rows are copied.
                wkDt = GetTableArea(SqlConn, TABLE_AREA_町丁目, errMessage, "")
                wkResult = (wkDt IsNot Nothing)
                If wkResult = True Then
                    SetSelectItems(sprSelectTown, wkDt, TABLE_AREA_町丁目)
                    wkDt.Dispose()
                    wkDt = Nothing
                End If
            End If

            If wkResult = True Then
                wkDt = GetTableArea(SqlConn, TABLE_AREA_投票区, errMessage, "")
                wkResult = (wkDt IsNot Nothing)
                If wkResult = True Then
                    SetSelectItems(sprSelectWard, wkDt, TABLE_AREA_投票区)
                    wkDt.Dispose()
                    wkDt = Nothing
                End If
            End If

            If wkResult = True Then
                ' The count shown on the page uses the same area WHERE clause as the searches,
                ' without any code filter.
                errMessage = ShowAreaDataCount(SqlConn)
                wkResult = errMessage.Length < 1
            End If

            ' The connection is closed whether or not a step failed.
            CloseConnection(SqlConn)
            SqlConn = Nothing

            ' A non-empty errMessage from any step switches the page to the error view.
            If errMessage.Length > 0 Then
                SetDBError(errMessage)
            End If
        End If
    End Sub

    ''' <summary>
    ''' All five code boxes are emptied and the list is cleared. The search button returns to the
    ''' normal style because there is nothing left to search for.
    ''' </summary>
    Protected Sub btnClear_Click(sender As Object, e As EventArgs) Handles btnClear.Click
        txtTownCode.Text = String.Empty
        txtTownName.Text = String.Empty
        txtWardCode.Text = String.Empty
        txtBookNum.Text = String.Empty
        txtPageNum.Text = String.Empty


        btnSearch.CssClass = cCssSearchNormal

        ClearList()
    End Sub

    Protected Sub btnPause_Click(sender As Object, e As EventArgs) Handles btnPause.Click
        ' The first selected cell's row becomes the active row, or Integer.MinValue when nothing
        ' is selected, before the page switches to the pause view.
        Dim wkSelection As FarPoint.Web.Spread.Model.ISheetSelectionModel
        With sprList.ActiveSheetView
            wkSelection = .SelectionModel
            If wkSelection.Count > 0 Then
                .ActiveRow = wkSelection(0).Row
            Else
                .ActiveRow = Integer.MinValue
            End If
        End With

        mtvInspection.ActiveViewIndex = enmViewIndex.INSPECTION_PAUSE
        ' The pause view's title is the caption of its end button.
        Me.Header.Title = btnEndPause.Text
    End Sub

    Protected Sub btnEndPause_Click(sender As Object, e As EventArgs) Handles btnEndPause.Click
        mtvInspection.ActiveViewIndex = enmViewIndex.INSPECTION_MAIN
        Me.Header.Title = GetMainViewTitle()
    End Sub

    Protected Sub btnEnd_Click(sender As Object, e As EventArgs) Handles btnEnd.Click
        ' The list is cleared and the login is released before the session and view state are
        ' wiped. Response.Redirect then ends this request.
        ClearList()
        LoginSetOut()

        Session.Clear()
        ViewState.Clear()
        Response.Redirect("login.aspx")
    End Sub

    Protected Sub btnNumber_Click(sender As Object, e As EventArgs) Handles btnBook.Click, btnPage.Click
        ' Handles both number buttons. The button decides which kind of number is edited and which
        ' session key caches the area for that kind.
        Dim wkBtn As System.Web.UI.WebControls.Button = sender
        Dim errMessage As String
        Dim isAreaChanged As Boolean
        Dim inputNumKind As Integer = Integer.MinValue
        If wkBtn.Equals(btnBook) = True Then
            inputNumKind = enmTargetNumberKind.簿冊
        ElseIf wkBtn.Equals(btnPage) = True Then
            inputNumKind = enmTargetNumberKind.頁
        End If

        Dim paramName As String = String.Empty
        Select Case inputNumKind
            Case enmTargetNumberKind.簿冊
                paramName = "S_LAST_BOOK_FIND"
            Case enmTargetNumberKind.頁
                paramName = "S_LAST_PAGE_FIND"
        End Select

        ' Builds the town code followed by the number codes of the levels above the edited kind,
        ' joined by dots; deeper levels are blanked. For example, if the book kind has value 1,
        ' town "012" with codes {"3","15","7"} gives "012.3", and the codes become {"3","",""}.
        Dim SeachTownCode As String = GetSearchTownCode()
        Dim SeachNumberCode() As String = GetSearchNumberCodes()
        Dim areaNumCompareParam As String = SeachTownCode
        For loop1 As Integer = 0 To SeachNumberCode.Length - 1
            If loop1 < inputNumKind Then
                areaNumCompareParam &= "." & SeachNumberCode(loop1)
            Else
                SeachNumberCode(loop1) = String.Empty
            End If
        Next
        ' The area counts as changed when it differs from the one cached for this kind. A first
        ' click always differs unless the built string is empty, because the cache starts empty.
        isAreaChanged = (Not GetSessionStr(paramName).Equals(areaNumCompareParam))

        ' The ward and book codes passed here are already blanked below the edited level.
        errMessage = SetInputNumberAreaMessage(isAreaChanged, inputNumKind, SeachTownCode, SeachNumberCode(enmTargetNumberKind.投票区), SeachNumberCode(enmTargetNumberKind.簿冊))

        If errMessage.Length > 0 Then
            SetDBError(errMessage)
            Exit Sub
        Else
            ' The cache is updated only after the message was built without error, so a failed
            ' attempt is retried on the next click.
            SaveSessionStr(paramName, areaNumCompareParam)
        End If

        Dim inputNum As Integer = Integer.MinValue
        Dim inputNumSource As System.Web.UI.WebControls.TextBox = Nothing
        Select Case inputNumKind
            Case enmTargetNumberKind.簿冊
                inputNumSource = txtBookNum
            Case enmTargetNumberKind.頁
                inputNumSource = txtPageNum
        End Select

        Dim inputNumText = inputNumSource.Text.Trim
        If inputNumText.Length > 0 AndAlso TryIntegerParse(inputNumText, inputNum) = True Then
            ' The value is clamped to 0 … 10^MaxLength − 1. For example, MaxLength 3 with
            ' 12345 becomes 999.
            Dim inputNumLimit As Integer = Math.Pow(10, inputNumSource.MaxLength)
            If inputNum < 0 Then
                inputNum = 0
            ElseIf inputNum >= inputNumLimit Then
                inputNum = inputNumLimit - 1
            End If
        End If

        ' Integer.MinValue remains when the box was empty or did not parse, so the input opens
        ' empty.
        If inputNum = Integer.MinValue Then
            txtInputNum.Value = String.Empty
        Else
            txtInputNum.Value = inputNum.ToString()
        End If
        ' The input copies the source box's limit. lblInputNumTitle gets the button caption, and
        ' btnEndInputNum_Click later compares that caption to btnBook.Text to find the target box.
        txtInputNum.MaxLength = inputNumSource.MaxLength
        lblInputNumTitle.Text = wkBtn.Text
        pnlInputNumber.Visible = True

        ' The main view's controls are disabled while the number panel is open;
        ' btnEndInputNum_Click enables them again.
        ChangeControlsEnabled(mtvInspection.Views(enmViewIndex.INSPECTION_MAIN), False)
    End Sub

    Protected Sub btnEndInputNum_Click(sender As Object, e As EventArgs) Handles btnEndInputNum.Click
        Dim NewNum As Integer = Integer.MinValue
        Dim SrcNum As Integer = Integer.MinValue
        Dim DateTimeFormatGg As System.Globalization.DateTimeFormatInfo = GetFormatGG()

        Dim wkTxt As System.Web.UI.WebControls.TextBox
        Dim wkStr As String

        ' The panel title tells which box is being edited: the book caption means txtBookNum, and
        ' any other caption means txtPageNum.
        If lblInputNumTitle.Text.Equals(btnBook.Text) = True Then
            wkTxt = txtBookNum
            wkStr = wkTxt.Text
            ' The parsed old value goes to SrcNum, and the box receives the string as it stands
            ' after the parse.
            TryIntegerParse(wkStr, DateTimeFormatGg, SrcNum)
            wkTxt.Text = wkStr
        Else
            wkTxt = txtPageNum
            wkStr = wkTxt.Text
            TryIntegerParse(wkStr, DateTimeFormatGg, SrcNum)
            wkTxt.Text = wkStr
        End If

        Dim wkInputNum As System.Web.UI.HtmlControls.HtmlInputText
        wkInputNum = txtInputNum
        wkStr = wkInputNum.Value
        ' Text that does not parse leaves NewNum at Integer.MinValue.
        TryIntegerParse(wkStr, DateTimeFormatGg, NewNum)
        wkInputNum.Value = wkStr

        ' The list is cleared only when the number really changed. Two unparsable values both stay
        ' at Integer.MinValue, so they count as equal.
        If NewNum <> SrcNum Then
            ClearList()
            btnSearch.CssClass = cCssSearchActive
        End If

        If lblInputNumTitle.Text.Equals(btnBook.Text) Then
            ' The raw input text is copied, not NewNum, so the box holds what was typed even when
            ' it did not parse.
            txtBookNum.Text = txtInputNum.Value
        Else
            txtPageNum.Text = txtInputNum.Value
        End If

        ChangeControlsEnabled(mtvInspection.Views(enmViewIndex.INSPECTION_MAIN), True)
        ' After the main view is enabled again, buttons marked "DE" in Page_Load are disabled once
        ' more, so the town and book locks survive the blanket re-enable.
        If btnSelectTown.CssClass.IndexOf("DE") >= 0 Then
            btnSelectTown.Enabled = False
        End If
        If btnBook.CssClass.IndexOf("DE") >= 0 Then
            btnBook.Enabled = False
            btnSearchBookPrev.Enabled = False
            btnSearchBookNext.Enabled = False
        End If
        pnlInputNumber.Visible = False
    End Sub

    Protected Sub btnSearch_Click(sender As Object, e As EventArgs) Handles btnSearch.Click
        ' Runs the list search with the current code boxes.
        DoSearch()
    End Sub

    Protected Sub btnSearchMove_Click(sender As Object, e As EventArgs) Handles btnSearchWardPrev.Click, btnSearchWardNext.Click, btnSearchBookPrev.Click, btnSearchBookNext.Click, btnSearchPagePrev.Click, btnSearchPageNext.Click
        ' The list is emptied and the search marked active first, so even a failed or empty move
        ' leaves the list matching no stale codes.
        ClearList()
        btnSearch.CssClass = cCssSearchActive

        Dim searchAction As enmSearchAction = enmSearchAction.NORMAL
        Dim btnSrc As System.Web.UI.WebControls.Button = sender

        ' The six prev/next buttons map to the six move values. Any other sender ends the handler
        ' after the clear.
        If btnSrc.Equals(btnSearchWardPrev) Then
            searchAction = enmSearchAction.WARD_DECREASE
        ElseIf btnSrc.Equals(btnSearchWardNext) Then
            searchAction = enmSearchAction.WARD_INCREASE
        ElseIf btnSrc.Equals(btnSearchBookPrev) Then
            searchAction = enmSearchAction.BOOK_DECREASE
        ElseIf btnSrc.Equals(btnSearchBookNext) Then
            searchAction = enmSearchAction.BOOK_INCREASE
        ElseIf btnSrc.Equals(btnSearchPagePrev) Then
            searchAction = enmSearchAction.PAGE_DECREASE
        ElseIf btnSrc.Equals(btnSearchPageNext) Then
            searchAction = enmSearchAction.PAGE_INCREASE
        Else
            Exit Sub
        End If

        ' Levels below the moving one are blanked to Integer.MinValue: a page move keeps all
        ' codes, a book move drops the page, and a ward move drops book and page.
        Dim SearchTownCode As String = GetSearchTownCode()
        Dim searchCodes() As Integer = GetSearchNumbers()
        Select Case searchAction
            Case >= enmSearchAction.PAGE_DECREASE
            Case >= enmSearchAction.BOOK_DECREASE
                searchCodes(2) = Integer.MinValue
            Case >= enmSearchAction.WARD_DECREASE
                searchCodes(1) = Integer.MinValue
                searchCodes(2) = Integer.MinValue
        End Select

        Dim wkResult As Boolean = True
        Dim errMessage As String = String.Empty
        Dim wkFlagShowInfo() As Integer = Nothing
        ' The handler opens its own connection, re-reads the show flags used by the state filter,
        ' and re-reads the DIRECT setting into the two fields.
        Dim SqlConn As SqlClient.SqlConnection = CreateConnection()

        errMessage = OpenConnection(SqlConn)
        wkResult = errMessage.Length = 0

        If wkResult = True Then
            wkFlagShowInfo = GetFlagShow(SqlConn, errMessage)
            wkResult = (wkFlagShowInfo IsNot Nothing)
            If wkResult = True Then
                errMessage = SetFlagDirectSearch(SqlConn)
                wkResult = errMessage.Length = 0
            End If
        End If

        If wkResult = True Then
            errMessage = ChangeUseDB(mEntryCount, SqlConn)
            wkResult = errMessage.Length = 0
        End If

        Dim searchDone As Boolean = False
        If wkResult = True Then

            ' The codes are compared as integers, so "010" and "10" are treated as the same ward
            ' in the move query.
            Dim numberCodeFields(2) As String
            numberCodeFields(0) = " CAST(d.[d_tou] AS Integer) "
            numberCodeFields(1) = " CAST(d.[d_bo] AS Integer) "
            numberCodeFields(2) = " CAST(d.[d_pj] AS Integer) "

            Dim seachOrder(2) As String
            Dim searchMaxNum As Integer
            ' The upper bound for the moving level is ten times the capacity of its box. For
            ' example, with MaxLength 3 on txtPageNum it is 10^4 = 10000.
            Select Case searchAction
                Case >= enmSearchAction.PAGE_DECREASE
                    searchMaxNum = Math.Pow(10, txtPageNum.MaxLength + 1)
                Case >= enmSearchAction.BOOK_DECREASE
                    searchMaxNum = Math.Pow(10, txtBookNum.MaxLength + 1)
                Case Else
                    searchMaxNum = Math.Pow(10, txtWardCode.MaxLength + 1)
            End Select

            ' These are the lowest valid codes per level: ward and page start at 0, book starts at
            ' 1. A level below its first code, such as Integer.MinValue, counts as unset.
            Dim firstCodes() As Integer = {0, 1, 0}

            Dim sqlText As String = "SELECT TOP 1"
            sqlText &= numberCodeFields(0) & "AS [投票区]"
            sqlText &= "," & numberCodeFields(1) & "AS [簿冊]"
            sqlText &= "," & numberCodeFields(2) & "AS [頁]"
            sqlText &= " FROM E_SENDAI d"
            ' The base query has the same area clause as ShowAreaDataCount, then the list-state
            ' filter and the town code. The town code is quoted with doubled apostrophes.
            sqlText &= GetAreaSqlWhere()

            Dim sqlWhere As String = GetListStateWhereSql(wkFlagShowInfo)
            If sqlWhere.Length > 0 Then
                sqlText &= " AND " & sqlWhere
            End If

            If SearchTownCode.Length > 0 Then
                sqlText &= " AND d.[d_maticd] = '" & SearchTownCode.Replace("'", "''") & "'"
            End If

            ' For each level, levels above the moving one are fixed with "=", the moving level
            ' gets a range, and deeper levels get no condition and no sort direction, which SQL
            ' orders ascending. For example, BOOK_INCREASE (13) with ward 5 and book 3 yields ward
            ' = 5 and 3 < book < max, so the first page of the next book is found.
            For loop1 As Integer = 0 To searchCodes.Length - 1
                Select Case searchAction
                    Case enmSearchAction.WARD_DECREASE + loop1 * 2
                        ' On a decrease, a set value searches below it in descending order to find
                        ' the closest smaller code. An unset value searches the whole range
                        ' ascending, so it lands on the lowest code. Both cases keep the code at
                        ' or above the first code.
                        If searchCodes(loop1) >= firstCodes(loop1) Then
                            sqlText &= " AND" & numberCodeFields(loop1) & "< " & searchCodes(loop1).ToString
                            seachOrder(loop1) = "DESC"
                        Else
                            sqlText &= " AND" & numberCodeFields(loop1) & "< " & searchMaxNum.ToString
                            seachOrder(loop1) = "ASC"
                        End If
                        sqlText &= " AND" & numberCodeFields(loop1) & "> " & (firstCodes(loop1) - 1).ToString
                    Case enmSearchAction.WARD_DECREASE + loop1 * 2 + 1
                        ' On an increase, the search starts above the current value, or from the
                        ' first code when the value is unset, and always sorts ascending.
                        If searchCodes(loop1) >= firstCodes(loop1) Then
                            sqlText &= " AND" & numberCodeFields(loop1) & "> " & searchCodes(loop1).ToString
                        Else
                            sqlText &= " AND" & numberCodeFields(loop1) & "> " & (firstCodes(loop1) - 1).ToString
                        End If
                        sqlText &= " AND" & numberCodeFields(loop1) & "< " & searchMaxNum.ToString
                        seachOrder(loop1) = "ASC"
                    ' Levels above the moving one: for ward (0), any value of 12 or more, that is
                    ' every book or page move.
                    Case Is >= enmSearchAction.WARD_DECREASE + (loop1 + 1) * 2
                        sqlText &= " AND" & numberCodeFields(loop1) & "= " & searchCodes(loop1).ToString
                        seachOrder(loop1) = "ASC"
                End Select
            Next

            ' GROUP BY collapses the rows that share the same ward, book and page into one result,
            ' and TOP 1 then takes the first of them in the order below.
            sqlText &= " GROUP BY" & numberCodeFields(0)
            sqlText &= "," & numberCodeFields(1)
            sqlText &= "," & numberCodeFields(2)

            ' An unset direction adds nothing, so the column sorts ascending.
            sqlText &= "ORDER BY" & numberCodeFields(0) & seachOrder(0)
            sqlText &= "," & numberCodeFields(1) & seachOrder(1)
            sqlText &= "," & numberCodeFields(2) & seachOrder(2)
            sqlText &= ";"

            Dim wkDt As DataTable = GetTable(sqlText, SqlConn, errMessage)
            wkResult = (wkDt IsNot Nothing)
            If wkResult = True Then
                ' The found codes replace the search values and, further down, the three code
                ' boxes.
                If wkDt.Rows.Count >= 1 Then
                    searchCodes(0) = wkDt.Rows(0)("投票区")
                    searchCodes(1) = wkDt.Rows(0)("簿冊")
                    searchCodes(2) = wkDt.Rows(0)("頁")
                Else
                    ' No matching row shows a "not found" message for the direction that was
                    ' asked, and the code boxes stay as they were.
                    Select Case searchAction
                        Case enmSearchAction.WARD_DECREASE
                            hidMessage.Value = "前の投票区の情報は存在しません。"
                        Case enmSearchAction.WARD_INCREASE
                            hidMessage.Value = "次の投票区の情報は存在しません。"
                        Case enmSearchAction.BOOK_DECREASE
                            hidMessage.Value = "前の簿冊の情報は存在しません。"
                        Case enmSearchAction.BOOK_INCREASE
                            hidMessage.Value = "次の簿冊の情報は存在しません。"
                        Case enmSearchAction.PAGE_DECREASE
                            hidMessage.Value = "前の頁の情報は存在しません。"
                        Case enmSearchAction.PAGE_INCREASE
                            hidMessage.Value = "次の頁の情報は存在しません。"
                    End Select
                    wkResult = False
                End If
                wkDt.Clear()
                wkDt.Dispose()
                wkDt = Nothing
                If wkResult = True Then
                    txtWardCode.Text = searchCodes(0).ToString
                    txtBookNum.Text = searchCodes(1).ToString
                    txtPageNum.Text = searchCodes(2).ToString
                End If
                ' searchDone is True whenever the query ran, even when it found nothing. The
                ' direct search below then runs with the unchanged boxes.
                searchDone = True
            End If
        End If

        CloseConnection(SqlConn)
        SqlConn = Nothing

        If errMessage.Length > 0 Then
            SetDBError(errMessage)
        End If

        ' When the DIRECT setting is 1, the move is followed at once by a list search.
        If searchDone = True And mIsDirectSearchOfMovePage = True Then
            DoSearch()
        End If
    End Sub

    ''' <summary>
    ''' Handles both list pager buttons. A database error switches to the error view; any other
    ''' message from the base is shown through hidMessage.
    ''' </summary>
    Protected Sub btnListPagePrev_Click(sender As Object, e As EventArgs) Handles btnListPagePrev.Click, btnListPageNext.Click
        Dim errMessage As String
        Dim wkMessage As String = String.Empty
        errMessage = ActionListPageButton(sender, wkMessage, "")

        If errMessage.Length > 0 Then
            SetDBError(errMessage)
        ElseIf wkMessage.Length > 0 Then
            hidMessage.Value = wkMessage
        End If
    End Sub

    Protected Sub btnSelect_Click(sender As Object, e As EventArgs) Handles btnSelectTown.Click, btnSelectWard.Click
        Dim wkSelection As FarPoint.Web.Spread.Model.ISheetSelectionModel
        With sprList.ActiveSheetView
            wkSelection = .SelectionModel
            ' The selected list row becomes the active row before the page leaves the main view,
            ' as in btnPause_Click.
            If wkSelection.Count > 0 Then
                .ActiveRow = wkSelection(0).Row
            Else
                .ActiveRow = Integer.MinValue
            End If
        End With

        Dim bExec As Boolean
        Dim bTown As Boolean

        ' The town picker is filtered by the ward code, and the ward picker by the town code.
        bTown = CType(sender, System.Web.UI.WebControls.Button).Equals(btnSelectTown)
        Dim SearchNum As String
        Dim LastSearchNum As String
        If bTown = True Then
            LastSearchNum = GetSessionStr("S_LAST_TOWN_FIND")
            SearchNum = GetSearchNumberCode(enmTargetNumberKind.投票区)
        Else
            LastSearchNum = GetSessionStr("S_LAST_WARD_FIND")
            SearchNum = GetSearchTownCode()

        End If

        ' The picker grid is reloaded only when its filter differs from the one used at its last
        ' load. For example, after Page_Load both caches are empty, so a first click with empty
        ' codes reuses the grid filled there.
        bExec = (Not SearchNum.Equals(LastSearchNum))
        If bExec = True Then
            Dim wkDt As DataTable = Nothing
            ' This handler opens the connection with the entry count directly instead of calling
            ' ChangeUseDB.
            Dim SqlConn As SqlClient.SqlConnection = CreateConnection(mEntryCount)
            Dim errMessage As String = OpenConnection(SqlConn)
            Dim wkResult As Boolean = errMessage.Length = 0

            If wkResult = True And bTown = True Then
                wkDt = GetTableArea(SqlConn, TABLE_AREA_町丁目, errMessage, SearchNum)
                wkResult = (wkDt IsNot Nothing)
                If wkResult = True Then
                    SetSelectItems(sprSelectTown, wkDt, TABLE_AREA_町丁目)
                    wkDt.Dispose()
                    wkDt = Nothing
                    ' The filter is cached only after the grid was refilled, so a failed load is
                    ' retried on the next click.
                    SaveSessionStr("S_LAST_TOWN_FIND", SearchNum)
                End If
            End If

            If wkResult = True And bTown = False Then
                wkDt = GetTableArea(SqlConn, TABLE_AREA_投票区, errMessage, SearchNum)
                wkResult = (wkDt IsNot Nothing)
                If wkResult = True Then
                    SetSelectItems(sprSelectWard, wkDt, TABLE_AREA_投票区)
                    wkDt.Dispose()
                    wkDt = Nothing
                    SaveSessionStr("S_LAST_WARD_FIND", SearchNum)
                End If
            End If


            CloseConnection(SqlConn)
            SqlConn = Nothing

            ' On failure the view does not change. An error message, if any, switches to the error
            ' view.
            If wkResult = False Then
                If errMessage.Length > 0 Then
                    SetDBError(errMessage)
                End If
                Exit Sub
            End If
        End If

        ' The matching picker view and its title are shown.
        If bTown = True Then
            mtvInspection.ActiveViewIndex = enmViewIndex.SELECT_TOWN
            Me.Header.Title = "町丁目選択"
        Else
            mtvInspection.ActiveViewIndex = enmViewIndex.SELECT_WARD
            Me.Header.Title = "投票区選択"
        End If
    End Sub

    Protected Sub btnSelectCancel_Click(sender As Object, e As EventArgs) Handles btnSelectCancelTown.Click, btnSelectCancelWard.Click
        mtvInspection.ActiveViewIndex = enmViewIndex.INSPECTION_MAIN
        Me.Header.Title = GetMainViewTitle()
    End Sub

    Protected Sub btnSelectClear_Click(sender As Object, e As EventArgs) Handles btnSelectClearTown.Click, btnSelectClearWard.Click
        Dim wkOldCode As String = Nothing

        ' The old code is captured before clearing so the list is emptied only when a code was
        ' really removed.
        If CType(sender, System.Web.UI.WebControls.Button).Equals(btnSelectClearTown) = True Then
            wkOldCode = txtTownCode.Text
        ElseIf CType(sender, System.Web.UI.WebControls.Button).Equals(btnSelectClearWard) = True Then
            wkOldCode = txtWardCode.Text
        Else
            Exit Sub
        End If

        If CType(sender, System.Web.UI.WebControls.Button).Equals(btnSelectClearTown) = True Then
            txtTownCode.Text = String.Empty
            txtTownName.Text = String.Empty
        ElseIf CType(sender, System.Web.UI.WebControls.Button).Equals(btnSelectClearWard) = True Then
            txtWardCode.Text = String.Empty
        End If

        ' Clearing an already empty code leaves the list and the search style as they were.
        If wkOldCode.Length > 0 Then
            ClearList()
            btnSearch.CssClass = cCssSearchActive
        End If

        mtvInspection.ActiveViewIndex = enmViewIndex.INSPECTION_MAIN
        Me.Header.Title = GetMainViewTitle()
    End Sub

    ''' <summary>
    ''' The first selected cell must parse as an integer to be taken. For the town picker the cell
    ''' to its right supplies the name, and the ward picker has no name box.
    ''' </summary>
    Protected Sub btnSelectEnd_Click(sender As Object, e As EventArgs) Handles btnSelectDecisionTown.Click, btnSelectDecisionWard.Click
        Dim wkView As FarPoint.Web.Spread.SheetView = Nothing
        Dim wkTxtCode As System.Web.UI.WebControls.TextBox = Nothing
        Dim wkTxtName As System.Web.UI.WebControls.TextBox = Nothing

        If CType(sender, System.Web.UI.WebControls.Button).Equals(btnSelectDecisionTown) = True Then
            wkView = sprSelectTown.ActiveSheetView
            wkTxtCode = txtTownCode
            wkTxtName = txtTownName
        ElseIf CType(sender, System.Web.UI.WebControls.Button).Equals(btnSelectDecisionWard) = True Then
            wkView = sprSelectWard.ActiveSheetView
            wkTxtCode = txtWardCode
        Else
            Exit Sub
        End If

        Dim SrcNum As Integer = Integer.MinValue
        Dim DateTimeFormatGg As System.Globalization.DateTimeFormatInfo = GetFormatGG()

        Dim wkTxt As System.Web.UI.WebControls.TextBox

        wkTxt = wkTxtCode
        Dim wkStr As String = wkTxt.Text
        ' The current code is parsed first so the new selection can be compared with it
        ' numerically.
        TryIntegerParse(wkStr, DateTimeFormatGg, SrcNum)
        wkTxt.Text = wkStr

        Dim bExec As Boolean = False
        Dim wkSelection As FarPoint.Web.Spread.Model.ISheetSelectionModel = wkView.SelectionModel
        If wkSelection.Count > 0 Then
            Dim wkNum As Integer = Integer.MinValue
            ' Only the first selection range is used, and its top-left cell is read.
            Dim wkCell As FarPoint.Web.Spread.Cell = wkView.Cells(wkSelection(0).Row, wkSelection(0).Column)
            If TryIntegerParse(wkCell.Text, DateTimeFormatGg, wkNum) = True Then
                wkTxtCode.Text = wkView.Cells(wkSelection(0).Row, wkSelection(0).Column).Text
                bExec = True
                If wkTxtName IsNot Nothing Then
                    wkTxtName.Text = wkView.Cells(wkSelection(0).Row, wkSelection(0).Column + 1).Text
                End If
                ' The list is cleared only when the numeric code changed. Reselecting the same
                ' code keeps the list.
                If SrcNum <> wkNum Then
                    ClearList()
                    btnSearch.CssClass = cCssSearchActive
                End If
            End If
            ' The picked row becomes the active row even when its text did not parse.
            wkView.ActiveRow = wkSelection(0).Row
        End If

        ' A ward decision re-reads the DIRECT setting into the two fields before the search
        ' decision below.
        If sender.Equals(btnSelectDecisionWard) Then
            Dim sqlConn As SqlClient.SqlConnection = CreateConnection()
            Dim errMessage As String = OpenConnection(sqlConn)
            Dim wkResult As Boolean = errMessage.Length = 0

            If wkResult = True Then
                errMessage = SetFlagDirectSearch(sqlConn)
                wkResult = Not String.IsNullOrEmpty(errMessage)
            End If

            CloseConnection(sqlConn)
            sqlConn = Nothing

            If errMessage.Length > 0 Then
                SetDBError(errMessage)
                Exit Sub
            End If
        End If

        ' The main view is shown again unless the DIRECT read reported an error.
        mtvInspection.ActiveViewIndex = enmViewIndex.INSPECTION_MAIN
        Me.Header.Title = GetMainViewTitle()

        ' With DIRECT on and a valid ward picked, book and page are cleared and the list is
        ' searched for the whole ward.
        If mIsDirectSearchOfWardButton = True And sender.Equals(btnSelectDecisionWard) Then
            If bExec = True Then
                txtBookNum.Text = String.Empty
                txtPageNum.Text = String.Empty
                DoSearch()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Any edit to a code box empties the list and marks the search as pending.
    ''' </summary>
    Protected Sub txtCodeNum_TextChanged(sender As Object, e As EventArgs) Handles txtTownCode.TextChanged, txtBookNum.TextChanged, txtPageNum.TextChanged, txtWardCode.TextChanged
        ClearList()
        btnSearch.CssClass = cCssSearchActive
    End Sub
    '*****イベントプロシージャ ここまで*****
    '**************************

    Private Sub DoSearch()
        ' The search style returns to normal as soon as a search starts, even if it fails below.
        btnSearch.CssClass = cCssSearchNormal

        'Parameters of the refine search condition
        Dim wkTownCode As String = GetSearchTownCode()
        ' Each non-empty code adds an equality test on its column, compared as text with doubled
        ' apostrophes, and the tests are joined with AND. For example, town "012" and ward "3"
        ' give "d.[d_maticd] = '012' AND d.[d_tou] = '3'".
        Dim searchCodes() As String = GetSearchNumberCodes()
        Dim whereStr As String = String.Empty
        If wkTownCode.Length > 0 Then
            whereStr = "d.[d_maticd] = '" & wkTownCode.Replace("'", "''") & "'"
        End If
        If searchCodes(0).Length > 0 Then
            If whereStr.Length > 0 Then
                whereStr &= " AND "
            End If
            whereStr &= "d.[d_tou] = '" & searchCodes(0).Replace("'", "''") & "'"
        End If
        If searchCodes(1).Length > 0 Then
            If whereStr.Length > 0 Then
                whereStr &= " AND "
            End If
            whereStr &= "d.[d_bo] = '" & searchCodes(1).Replace("'", "''") & "'"
        End If
        If searchCodes(2).Length > 0 Then
            If whereStr.Length > 0 Then
                whereStr &= " AND "
            End If
            whereStr &= "d.[d_pj] = '" & searchCodes(2).Replace("'", "''") & "'"
        End If

        ' S_PAGE counts the searches shown since the first load. A negative value shows a message
        ' and stops the search.
        Dim shownPageCount As Integer = GetSessionInt("S_PAGE")
        If shownPageCount < 0 Then
            hidMessage.Value = "表示済みページ数の情報が取得できません。"
            Exit Sub
        End If

        Dim errMessage As String = String.Empty
        Dim wkAlertMsg As String = String.Empty
        Dim wkSampling() As Integer = {0, 0, 0}
        Dim wkConditionLog() As String = Nothing
        ' ShowList returns a database error or an alert, and the counter advances only when it
        ' returns neither.
        errMessage = ShowList(whereStr, False, False, shownPageCount, wkSampling, wkConditionLog, wkAlertMsg, "", "")
        If errMessage.Length > 0 Then
            SetDBError(errMessage)
        ElseIf wkAlertMsg.Length > 0 Then
            hidMessage.Value = wkAlertMsg
        Else
            SaveSessionInt("S_PAGE", shownPageCount + 1)

            With sprList.ActiveSheetView()
                ' The first row after the column-header rows carries its ward, book and page in
                ' its Tag, and these are copied back into the code boxes.
                If .RowCount > .ColumnHeader.RowCount Then
                    Dim fieldValues() As String = .Rows(.ColumnHeader.RowCount).Tag
                    If fieldValues IsNot Nothing Then
                        txtWardCode.Text = fieldValues(TAG_INDEX_投票区)
                        txtBookNum.Text = fieldValues(TAG_INDEX_簿冊番号)
                        txtPageNum.Text = fieldValues(TAG_INDEX_頁番号)
                    End If
                End If
            End With
        End If

        If wkTownCode.Length > 0 Then
            ' The town grid holds code and name in column pairs, so only even columns are
            ' searched. A match fills both boxes and selects that pair of cells.
            For loopCol As Integer = 0 To sprSelectTown.ActiveSheetView.ColumnCount - 1 Step 2
                For loopRow As Integer = 0 To sprSelectTown.ActiveSheetView.RowCount - 1
                    If wkTownCode = sprSelectTown.ActiveSheetView.Cells(loopRow, loopCol).Text Then
                        txtTownCode.Text = sprSelectTown.ActiveSheetView.Cells(loopRow, loopCol).Text
                        txtTownName.Text = sprSelectTown.ActiveSheetView.Cells(loopRow, loopCol + 1).Text
                        With sprSelectTown.ActiveSheetView
                            .SelectionModel.ClearSelection()
                            .ActiveRow = loopRow
                            .ActiveColumn = loopCol
                            .SelectionModel.AddSelection(loopRow, loopCol, 1, 2)
                        End With
                        Exit For
                    End If
                Next
                ' The outer loop stops once a town name is present.
                If txtTownName.Text.Length > 0 Then
                    Exit For
                End If
            Next

        End If

    End Sub

    Private Function GetMainViewTitle() As String
        ' Main view title built from the entry date string kept by the base.
        Return "抄本検索 " & mEntryDayStringJP & "登録選挙人名簿"

    End Function

    ''' <summary>
    ''' Set current setting of DIRECT option
    ''' </summary>
    ''' <param name="sqlConnection">Current(Opend) Connection</param>
    ''' <returns>If error occured, return error message. OK=String.Empty</returns>
    ''' <remarks></remarks>
    Private Shadows Function SetFlagDirectSearch(ByRef sqlConnection As SqlClient.SqlConnection) As String
        ' Both flags are reset first, so any failure below leaves the DIRECT behavior off.
        Dim errMessage As String = String.Empty

        mIsDirectSearchOfMovePage = False
        mIsDirectSearchOfWardButton = False

        ' Reads one setting row from SENCOM. A missing row leaves both flags False with no error.
        Dim sqlText As String = "SELECT CAST([c_sb1] AS Integer)AS[Value] FROM SENCOM WHERE [c_hd]='50' AND [c_id]='14' AND [c_key]='12';"
        Dim dtHd As DataTable = GetTable(sqlText, sqlConnection, errMessage)
        If dtHd IsNot Nothing Then
            Try
                If dtHd.Rows.Count > 0 Then
                    ' Only the value 1 turns on DIRECT. Both flags always take the same value
                    ' here.
                    mIsDirectSearchOfMovePage = CInt(dtHd.Rows(0)("Value")) = 1
                    mIsDirectSearchOfWardButton = mIsDirectSearchOfMovePage
                End If
            Catch ex As Exception
                ' A value that cannot be read as an integer adds this message to any error from
                ' GetTable and turns both flags off.
                errMessage &= "動作条件の取得に失敗しました。"
                mIsDirectSearchOfMovePage = False
                mIsDirectSearchOfWardButton = False
            End Try
        End If

        ' The message is returned by assigning to the function name; it is empty on success.
        SetFlagDirectSearch = errMessage
    End Function

    ''' <summary>
    ''' Counts the E_SENDAI rows in the page's area and shows the count in ltrAreaDataCount. It
    ''' returns GetTable's error text, and the literal is updated only when the table came back.
    ''' </summary>
    Private Function ShowAreaDataCount(ByRef pConnection As SqlClient.SqlConnection) As String
        Dim wkSelectText As String = "SELECT COUNT(*)AS [件数] FROM E_SENDAI d"
        wkSelectText &= GetAreaSqlWhere()

        wkSelectText &= ";"

        Dim errMessage As String = Nothing
        Dim wkDt As DataTable = GetTable(wkSelectText, pConnection, errMessage)
        If wkDt IsNot Nothing Then
            Dim wkInt As Integer = 0
            If wkDt.Rows.Count > 0 Then
                ' An empty result leaves the count at 0.
                wkInt = wkDt.Rows(0)("件数")
            End If
            wkDt.Clear()
            wkDt.Dispose()
            wkDt = Nothing

            ' Grouped digits in invariant culture, so 12345 shows as "12,345" whatever the server
            ' culture.
            ltrAreaDataCount.Text = wkInt.ToString("#,0", System.Globalization.CultureInfo.InvariantCulture)
        End If
        Return errMessage

    End Function
End Class
