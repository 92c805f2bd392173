' Backs the list pages of an FpSpread viewer for E_SENDAI records. It checks page access against
' session state, turns rows of vSENCOM_詳細設定 into display flags, builds the SQL, and lays the sheet
' out from E_SENLAY rows. ShowList queries each ledger and filters or samples the rows in
' ShowList_SetList. Each record is stored as a text grid plus a six-item key array in mListSave,
' in pages of PageSize \ header-row-count records. WriteSaveData draws one page by cloning the
' hidden template rows, and WriteListLog appends the shown keys to a log file. Between requests
' SaveListSave flattens mListSave into session keys, GetListSave rebuilds it in the next
' Page_Load, and Page_Unload drops the in-memory copy.
Imports System.Globalization
Imports System.IO
Imports System.Text
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports FarPoint.Web.Spread
Imports FarPoint.Web.Spread.Model


''' <summary>
''' Inherits the connection, query, parsing and login helpers used throughout, together with the
''' inspection state fields such as mInspectWay, mEntryCount, mEntryDay and the mPlace* width
''' settings that format codes.
''' </summary>
Public Class clsListPage
    Inherits clsBasePage

    ''' <summary>
    ''' Positions in the six-item key array kept for each record. WriteSaveData puts the array on
    ''' the record's first sheet row as its Tag, and WriteListLog joins it with commas in this
    ''' order, so reordering these changes the log layout.
    ''' </summary>
    Public Const TAG_INDEX_閲覧時刻 As Int16 = 0
    Public Const TAG_INDEX_台帳番号 As Int16 = 1
    Public Const TAG_INDEX_投票区 As Int16 = 2
    Public Const TAG_INDEX_簿冊番号 As Int16 = 3
    Public Const TAG_INDEX_頁番号 As Int16 = 4
    Public Const TAG_INDEX_行番号 As Int16 = 5

    ''' <summary>
    ''' Change-reason codes. GetListStateSql embeds them as quoted strings, so they are compared
    ''' with the text columns d_outjiu, d_sjiu1, d_sjiu2 and d_jjiu; ShowSampleList compares them
    ''' with change-table keys after parsing.
    ''' </summary>
    Public Const CODE_CHANGES_国外転出 As Int16 = 11
    Public Const CODE_CHANGES_県外転出 As Int16 = 12
    Public Const CODE_CHANGES_県内転出 As Int16 = 13
    Public Const CODE_CHANGES_十一条 As Int16 = 21
    Public Const CODE_CHANGES_誤載 As Int16 = 31
    Public Const CODE_CHANGES_四ヶ月抹消 As Int16 = 33
    Public Const CODE_CHANGES_死亡 As Int16 = 41
    Public Const CODE_CHANGES_国籍喪失 As Int16 = 42
    Public Const CODE_CHANGES_失踪宣告 As Int16 = 43

    ''' <summary>
    ''' Per-condition display settings read from the settings table. NONE hides a matching row, and
    ''' for mInspectWay 1 also excludes it in SQL. DISPLAY shows the row normally. EMPTY puts a
    ''' blank placeholder record in its place, which ShowList only keeps when mInspectWay is 1.
    ''' </summary>
    Public Const FLAG_VIEW_NONE As Int16 = 0
    Public Const FLAG_VIEW_DISPLAY As Int16 = 1
    Public Const FLAG_VIEW_EMPTY As Int16 = 2

    ''' <summary>
    ''' Index into the four-item flag array and the numeric suffix of the 条件該当 columns built by
    ''' GetListStateDataSql; settings codes 1 to 4 fill the array in this same order.
    ''' </summary>
    Public Const FLAG_SHOW_INDEX_DV該当 As Int16 = 0
    Public Const FLAG_SHOW_INDEX_十一条該当 As Int16 = 1
    Public Const FLAG_SHOW_INDEX_抹消者該当 As Int16 = 2
    Public Const FLAG_SHOW_INDEX_転出者該当 As Int16 = 3

    ''' <summary>
    ''' Chooses which code column and lookup view GetTableArea uses, and which width setting
    ''' SetSelectItems formats codes to.
    ''' </summary>
    Public Const TABLE_AREA_町丁目 As Int16 = 0
    Public Const TABLE_AREA_投票区 As Int16 = 1

    ''' <summary>
    ''' Indices into the three lookup tables; ShowList and ShowSampleList loop from 0 to 2 over
    ''' them, so the values must stay contiguous from 0.
    ''' </summary>
    Public Const TABLE_TRANS_性別 As Int16 = 0
    Public Const TABLE_TRANS_続柄 As Int16 = 1
    Public Const TABLE_TRANS_属性 As Int16 = 2

    ''' <summary>
    ''' CSS classes swapped on mLblInputNumberArea by SetInputNumberAreaMessage: attention for a
    ''' validation message, normal otherwise.
    ''' </summary>
    Protected Const cCssNumAreaNormal As String = "cssInputNumberArea"
    Protected Const cCssNumAreaAttention As String = "cssInputNumberAreaAttention"

    ''' <summary>
    ''' Values of mDateStyle, taken from settings code 71, that choose the era date format in
    ''' ShowList_SetList_SaveDataRow_GetDateText; when the setting is absent ONECHAR_DOT is used.
    ''' </summary>
    Private Const FLAG_DATE_INITIAL_DOT As Int16 = 0
    Private Const FLAG_DATE_ONECHAR_DOT As Int16 = 1
    Private Const FLAG_DATE_TOWCHAR_DOT As Int16 = 2
    Private Const FLAG_DATE_TOWCHAR_TEXT As Int16 = 3

    ''' <summary>
    ''' The first four members take the implicit values 0 to 3. GetSearchNumbers and
    ''' GetSearchNumberCodes use them as array indexes, and SetInputNumberAreaMessage compares them
    ''' with &gt;= to decide which earlier fields are required.
    ''' </summary>
    Protected Enum enmTargetNumberKind As Int32
        投票区
        簿冊
        頁
        行

        NONE = Int32.MinValue
    End Enum
    ''' <summary>
    ''' Item codes stored in E_SENLAY.l_itemcd and placed as cell Tags by SetListLayout;
    ''' ShowList_SetList_SaveDataRow picks each cell's text by this Tag. The 1000-range members
    ''' never come from the layout table: SetListLayout assigns them when it spreads the 行番号 item
    ''' over several template rows.
    ''' </summary>
    Private Enum enmListItem As Int32
        未定義 = Int32.MinValue
        行番号 = 1
        行番号区簿頁行 = 1000
        行番号区簿 = 1001
        行番号頁行 = 1002
        行番号区頁行 = 1003
        行番号区 = 1010
        行番号簿 = 1011
        行番号頁 = 1012
        行番号行 = 1013
        カナ氏名 = 101
        漢字氏名 = 102
        性別 = 103
        生年月日 = 104
        年齢 = 105
        個人番号 = 201
        世帯コード = 202
        続柄 = 203
        町丁目 = 301
        現住所1 = 302
        現住所2 = 303
        属性 = 401
        異動日 = 501
        異動事由 = 502
        異動先自治体コード = 503
        異動先住所1 = 504
        異動先住所2 = 505
    End Enum

    ''' <summary>
    ''' Controls supplied by the page. Page_Load tests mList and mResetScroll for Nothing, but the
    ''' list, pager and text-box methods dereference them directly, so they must be set before those
    ''' methods run.
    ''' </summary>
    Public mList As FpSpread = Nothing
    Public mListBase As Panel = Nothing
    Public mPagerBase As Panel = Nothing
    Public mPagerPrev As Button = Nothing
    Public mPagerNext As Button = Nothing
    Public mResetScroll As HiddenField = Nothing

    ''' <summary>
    ''' Search inputs read by GetSearchNumber and GetSearchTownCode; mTxtLine may be Nothing, and
    ''' the line number then counts as not entered.
    ''' </summary>
    Public mTxtTown As TextBox = Nothing
    Public mTxtWard As TextBox = Nothing
    Public mTxtBook As TextBox = Nothing
    Public mTxtPage As TextBox = Nothing
    Public mTxtLine As TextBox = Nothing

    ''' <summary>
    ''' Filled by SetInputNumberAreaMessage with either a validation message or the compressed list
    ''' of numbers that exist.
    ''' </summary>
    Public mLblInputNumberArea As Label = Nothing

    ''' <summary>
    ''' Pages of saved records. Each item is an ArrayList of pairs: a String(,) text grid sized
    ''' header rows by columns at an even position, followed by its String(5) key array. Nothing
    ''' when no list is held.
    ''' </summary>
    Public mListSave As ArrayList = Nothing
    ''' <summary>
    ''' Index of the page currently written to the sheet, or Int32.MinValue when nothing was
    ''' restored. mListDataCount counts records across all pages, that is pairs divided by two.
    ''' </summary>
    Public mListPage As Int32 = Int32.MinValue
    Public mListDataCount As Int32 = Int32.MinValue
    ''' <summary>
    ''' Log folder from settings code 41; Nothing lets SetLogDir fall back to a log folder under the
    ''' application path.
    ''' </summary>
    Public mDirListLog As String = Nothing

    Private mDateStyle As Int32 = Int32.MinValue

    ''' <summary>
    ''' Runs for every page built on this class. It checks the session and login first, then
    ''' restores the saved list, and on postbacks turns the pixel scroll offset posted by the client
    ''' script into a row and column index for the script to scroll back to.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim PageState As Int32 = Int32.MinValue
        Dim RequiredLevel As Int32 = Int32.MinValue

        '----------------------------------------------
        '　ページの表示可否を確認　（不正アクセス防止）
        '----------------------------------------------
        Select Case CType(sender, System.Web.UI.Page).GetType.Name
            ' Each case pairs the page state that must be stored in the session with the minimum
            ' user level the page requires.
            Case "inspection_aspx"
                PageState = 0
                RequiredLevel = 1
            Case "personal_aspx"
                PageState = 1
                RequiredLevel = 2
            Case "sampling_aspx"
                PageState = 2
                RequiredLevel = 4
            ' The layout page returns before any session check and before the saved list is
            ' restored.
            Case "layout_aspx"
                Exit Sub
        End Select

        ' A page not named above leaves PageState at Int32.MinValue and is treated as
        ' unauthorised.
        Dim bolClear As Boolean = (PageState = Int32.MinValue)

        'ログイン画面の設定クリア制御
        If Not bolClear Then
            Try
                ' The session must hold this page's state, the login must restore, the user ID
                ' must be non-empty and the level must reach the requirement. Any exception along
                ' the way also counts as a failed check, which clears the whole session and
                ' redirects to login.
                Dim ssnState As Int16 = DirectCast(Session(NAME_PAGE_STATE), Int16)
                bolClear = (ssnState <> PageState)

                If Not bolClear Then bolClear = (Not LoginTakeOutSession())
                If Not bolClear Then bolClear = (mUserID.Length = 0)
                If Not bolClear Then bolClear = (mLevel < RequiredLevel)
            Catch ex As Exception
                bolClear = True
            End Try
        End If

        If bolClear Then
            'セッションクリア
            Session.Clear()

            'ログインページへリダイレクト
            Response.Redirect("login.aspx")
            Exit Sub
        End If

        '-----------------------------------
        '　共通設定（閲覧結果データの復元）
        '-----------------------------------
        Me.GetListSave()

        '-----------------------------------
        '　共通設定
        '-----------------------------------
        If IsPostBack Then
            Dim IsPostSet As Boolean
            Dim PostDatas() As String = Nothing
            Dim PostRow As Int32 = Int32.MinValue
            Dim PostCol As Int32 = Int32.MinValue

            'ポストバック時、スクロール位置情報をscriptコードにでリセットしようとしたコントロール名が設定されているときに、
            'リストのスクロール位置初期化処理を実行する。
            IsPostSet = (Not mList Is Nothing) And (Not mResetScroll Is Nothing)
            If IsPostSet Then
                mResetScroll.Value = Request.Form(mResetScroll.ID)
                IsPostSet = (mResetScroll.Value.Length > 0)
            End If

            '発行されたjavascriptでポストされたスクロール情報を解読する
            'ポストされたスクロール情報：列動作(p)、リストID、スクロール位置(行情報、列情報)
            If IsPostSet Then
                PostDatas = mResetScroll.Value.Split(";"c)
                IsPostSet = (PostDatas.Length = 5)
            End If
            If IsPostSet Then IsPostSet = (PostDatas(0).Length = 1)
            If IsPostSet Then IsPostSet = (PostDatas(0).Chars(0) = "p"c)
            If IsPostSet Then IsPostSet = (PostDatas(1).Equals(mList.ID))
            If IsPostSet Then IsPostSet = TryIntegerParse(PostDatas(2), PostRow) And TryIntegerParse(PostDatas(3), PostCol)
            If IsPostSet Then
                Dim RowNumber As Int32 = 0
                Dim ColNumber As Int32 = 0
                Dim RowSumHei As Int32
                Dim ColSumWid As Int32
                Dim IsSetting As Boolean

                'スクロールされていた場合、列数・行数を算出する
                IsPostSet = (PostRow > 0) Or (PostCol > 0)
                ' Only attempted when the sheet holds data rows beyond the hidden template rows at
                ' the top.
                If IsPostSet Then IsPostSet = (mList.ActiveSheetView.Rows.Count > mList.ActiveSheetView.ColumnHeader.Rows.Count)
                If IsPostSet Then
                    With mList.ActiveSheetView
                        ' Rows 0 to header count minus one are the hidden template rows, so the
                        ' walk starts at the first data row, and RowSumHei starts at the
                        ' header-row count rather than 0. Example: 2 template rows, data rows 20
                        ' high, PostRow 50. The sums run 2, 22, 42, and 50 lands 8 into the third
                        ' data row (0.4 of its height), so RowNumber ends at 4 - 2 = 2.
                        RowNumber = .ColumnHeader.Rows.Count
                        RowSumHei = .ColumnHeader.Rows.Count
                        IsSetting = False
                        ' The walk is bounded by the smaller of PageSize and the number of data
                        ' rows. When the offset lies past the last row it is never found, and
                        ' RowNumber is then left as an absolute sheet index without the
                        ' subtraction.
                        While (Not IsSetting) And ((RowNumber - .ColumnHeader.Rows.Count) < Math.Min(.PageSize, .Rows.Count - .ColumnHeader.Rows.Count))
                            IsSetting = (PostRow >= RowSumHei) And (PostRow < RowSumHei + .Rows.Item(RowNumber).Height)
                            If IsSetting Then
                                'Row位置が現在の高さの50％を超えていたら、次の行の先頭にScrollする
                                If ((PostRow - RowSumHei) / .Rows.Item(RowNumber).Height > 0.5) AndAlso ((RowNumber + 1 - .ColumnHeader.Rows.Count) < .PageSize) Then
                                    RowNumber += 1
                                End If
                                RowNumber -= .ColumnHeader.Rows.Count

                            Else
                                RowSumHei += .Rows.Item(RowNumber).Height
                                RowNumber += 1
                            End If
                        End While
                        ' Columns are walked from column 0, adding widths until PostCol is below
                        ' the running right edge. More than half-way into that column moves to the
                        ' next one, when there is one.
                        ColNumber = 0
                        ColSumWid = 0
                        IsSetting = False
                        While (Not IsSetting) And (ColNumber < .Columns.Count)
                            IsSetting = (PostCol >= ColNumber) And (PostCol < (ColSumWid + .Columns.Item(ColNumber).Width))
                            If IsSetting Then
                                'Col位置が現在の幅の50％を超えていたら、隣の列の先頭にScrollする
                                If ((PostCol - ColSumWid) / .Columns.Item(ColNumber).Width > 0.5) AndAlso ((ColNumber + 1) < .Columns.Count) Then
                                    ColNumber += 1
                                End If

                            Else
                                ColSumWid += .Columns.Item(ColNumber).Width
                                ColNumber += 1
                            End If
                        End While
                    End With
                End If
                ' Rewritten with a "c" action and row and column indexes for the client script;
                ' when no scroll offset was posted both indexes stay 0.
                mResetScroll.Value = "c;" & mList.ID & ";" & RowNumber.ToString() & ";" & ColNumber.ToString() & ";"
            End If
        End If
    End Sub

    ''' <summary>
    ''' Drops the in-memory list at the end of every request; the session copy written by
    ''' SaveListSave is what carries over to the next one.
    ''' </summary>
    Private Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Unload
        Me.ClearListSave()

    End Sub

    ''' <summary>
    ''' Handles both pager buttons: a sender other than mPagerPrev moves forward. The target page is
    ''' drawn before logging. If logging then fails, the sheet already shows the new page while
    ''' mListPage, the session index and the button states keep the old values and the pager is
    ''' hidden. Returns the log error text, empty on success.
    ''' </summary>
    Public Function ActionListPageButton(ByRef pSender As Object, ByRef pInfoMsg As String, Optional ByVal strCssNameAdd As String = "") As String
        Dim PageNumber As Int32 = mListPage
        If CType(pSender, Button) Is mPagerPrev Then
            PageNumber -= 1
        Else
            PageNumber += 1
        End If

        ' Valid pages run from 0 to mListSave.Count - 1; mListSave itself must not be Nothing
        ' here.
        If (PageNumber < 0) Or (PageNumber >= mListSave.Count) Then
            '念のため(ページャが制御されているので、この分岐には来ない)
            pInfoMsg = "表示できる情報がありません。"
            ActionListPageButton = String.Empty
            Exit Function
        End If

        'リストをクリアして、以降の処理に向けた形に
        Me.WriteSaveData(CType(mListSave.Item(PageNumber), ArrayList))
        Dim Msg As String = Me.WriteListLog()

        If Msg.Length = 0 Then
            'リスト出力成功
            mListPage = PageNumber
            Session.Add(NAME_LIST_DATA_INDEX, mListPage)

            ' Prev is enabled from the second page on and Next up to the second-to-last page; with
            ' 3 pages and index 1 both are enabled.
            mPagerPrev.Enabled = (mListPage > 0)
            mPagerNext.Enabled = (mListPage < (mListSave.Count - 1))
            SetButtonCssClass(mPagerPrev)
            SetButtonCssClass(mPagerNext)


        Else
            'リスト出力エラー
            mPagerBase.Visible = False
            mListBase.CssClass = "cssDivListBase"
            If strCssNameAdd.Length > 0 Then
                mListBase.CssClass &= " " & strCssNameAdd
            End If
        End If

        ActionListPageButton = Msg
    End Function

    ''' <summary>
    ''' Runs COUNT(*) with the same WHERE as the data query and compares it with
    ''' GetLimitDataGetCount. The connection is opened only when it was not already open, and
    ''' Finally closes it only in that case, so a caller's open connection stays open. Returns the
    ''' count, or Int32.MinValue after an error. Over the limit the count is still returned, but
    ''' pInfoMsg is set, which ShowList uses as its stop signal.
    ''' </summary>
    Public Function CheckLimitDataGet(ByRef pConnection As SqlClient.SqlConnection, ByRef strSqlWhere As String, ByRef pInfoMsg As String) As Int32
        'Listデータ取得の結果、レコード数を数え、
        '規定件数を超えるようであれば、処理中断する
        Dim LimitCount As Int32 = 0
        LimitCount = Me.GetLimitDataGetCount

        Dim sqlCommand As New SqlClient.SqlCommand(CheckLimitDataGet_GetCountSql(strSqlWhere), pConnection)
        Dim bolOpen As Boolean = True
        Dim intResultCount As Int32 = 0

        Try
            bolOpen = (pConnection.State = ConnectionState.Open)
            If Not bolOpen Then pConnection.Open()

            intResultCount = CInt(sqlCommand.ExecuteScalar)

            ' A count equal to the limit is still accepted; only a larger one sets the message.
            If intResultCount > LimitCount Then
                pInfoMsg = "検索結果の処理件数が " & LimitCount.ToString("#,0", CultureInfo.InvariantCulture) & " 件を超えています。検索条件を確認してください。"
            End If

        Catch ex As Exception
            pInfoMsg = "検索結果を確認中にエラーが発生しました。"
            If ex.Message.Length > 0 Then
                pInfoMsg &= "(" & ex.Message & ")"
            End If
            intResultCount = Int32.MinValue

        Finally
            If Not bolOpen Then
                Try
                    If pConnection.State <> ConnectionState.Closed Then
                        pConnection.Close()
                    End If
                Catch ex As Exception

                End Try
            End If
            sqlCommand.Dispose()
            sqlCommand = Nothing

        End Try

        CheckLimitDataGet = intResultCount

    End Function
    ''' <summary>
    ''' Count form of GetDataSql: with bolGetText False only FROM E_SENDAI and the given WHERE are
    ''' used, so the state and translate arguments have no effect.
    ''' </summary>
    Private Function CheckLimitDataGet_GetCountSql(ByRef strSqlWhere As String) As String
        '件数取得SQL(全件取得)
        CheckLimitDataGet_GetCountSql = Me.GetDataSql(strSqlWhere, False, True, False, 0)
    End Function
    ''' <summary>
    ''' Full clear: sheet rows, in-memory list, and the session list keys.
    ''' </summary>
    Public Sub ClearList()
        Me.ClearList(True)
    End Sub
    ''' <summary>
    ''' Always trims the sheet back to its template rows and resets selection, current page and the
    ''' scroll value. With bolAllData it also drops mListSave, rebuilds the session through
    ''' RemoveListSave and hides the pager. WriteSaveData passes False so the saved pages survive
    ''' while one page is redrawn.
    ''' </summary>
    Private Sub ClearList(ByRef bolAllData As Boolean)
        With mList.ActiveSheetView
            .RowCount = .ColumnHeader.RowCount
            .SelectionModel.ClearSelection()
            .ActiveRow = Int32.MinValue
        End With

        If bolAllData Then
            Me.ClearListSave()
            Me.RemoveListSave()

        End If

        mList.CurrentPage = 0

        If bolAllData Then
            If Not mPagerBase Is Nothing Then
                mPagerBase.Visible = False
                mListBase.CssClass = "cssDivListBase"
            End If
        End If

        If Not mResetScroll Is Nothing Then
            mResetScroll.Value = String.Empty
        End If
    End Sub
    ''' <summary>
    ''' Resets only the in-memory list; the session keys written by SaveListSave stay until
    ''' RemoveListSave clears the session.
    ''' </summary>
    Private Sub ClearListSave()
        If Not mListSave Is Nothing Then
            mListSave.Clear()
        End If
        mListSave = Nothing

        mListPage = Int32.MinValue
        mListDataCount = 0
        mDirListLog = Nothing
    End Sub
    ''' <summary>
    ''' Builds the area filter for the user's assignment. It always returns a clause starting with "
    ''' WHERE", so callers append further conditions with " AND ". mInspectWay 2 admits every row
    ''' with a voting district. With no district and no town list only rows without a district
    ''' match. Otherwise the lists become IN clauses, joined with OR when both exist; districts 01
    ''' and 02 alone give " WHERE d.[d_tou] IN ('01','02')".
    ''' </summary>
    Public Function GetAreaSqlWhere() As String
        If mInspectWay = 2 Then
            GetAreaSqlWhere = " WHERE d.[d_tou] IS NOT NULL"
        ElseIf (mInspectAreaWard Is Nothing) And (mInspectAreaTown Is Nothing) Then
            GetAreaSqlWhere = " WHERE d.[d_tou] IS NULL"
        ElseIf (Not mInspectAreaWard Is Nothing) AndAlso (mInspectAreaTown Is Nothing) Then
            GetAreaSqlWhere = " WHERE d.[d_tou] IN ('" & String.Join("','", mInspectAreaWard) & "')"
        ElseIf (Not mInspectAreaTown Is Nothing) AndAlso (mInspectAreaWard Is Nothing) Then
            GetAreaSqlWhere = " WHERE d.[d_maticd] IN ('" & String.Join("','", mInspectAreaTown) & "')"
        Else
            Dim strSqlWhere As String = " WHERE ( d.[d_tou] IN ('" & String.Join("','", mInspectAreaWard) & "')"
            strSqlWhere &= " OR d.[d_maticd] IN ('" & String.Join("','", mInspectAreaTown) & "'))"
            GetAreaSqlWhere = strSqlWhere
        End If

    End Function
    ''' <summary>
    ''' Matches each change reason of dtlChanges, in that table's order, against the four reason
    ''' columns of the row. Each hit yields four strings: the change text, the formatted date (empty
    ''' when the date does not parse), the reason column name and the date column name. With
    ''' bolOnlyTop only the first hit is kept. When nothing matches, one all-empty entry is added so
    ''' callers can always read item 0.
    ''' </summary>
    Public Function GetChangesText(ByRef dtrRow As DataRow, ByRef dtlChanges As DataTable, ByRef bolOnlyTop As Boolean, ByRef FormatJP As Globalization.DateTimeFormatInfo, ByRef FormatGG As Globalization.DateTimeFormatInfo) As ArrayList
        Dim alResult As New ArrayList
        Dim ValueName As String = Nothing
        Dim ChgCode As String
        Dim ChgDate As DateTime

        For ChangeNum As Int32 = 0 To dtlChanges.Rows.Count - 1
            ValueName = Nothing
            ChgCode = dtlChanges.Rows.Item(ChangeNum)("Value").ToString
            ' Because of the ElseIf order, a code present in several columns is reported only for
            ' the first of 転出異動事由, 選管異動事由1, 選管異動事由2 and 住基異動事由 that holds it.
            If ChgCode.Equals(dtrRow("転出異動事由").ToString) Then
                ValueName = "転出異動日"
            ElseIf ChgCode.Equals(dtrRow("選管異動事由1").ToString) Then
                ValueName = "選管異動日1"
            ElseIf ChgCode.Equals(dtrRow("選管異動事由2").ToString) Then
                ValueName = "選管異動日2"
            ElseIf ChgCode.Equals(dtrRow("住基異動事由").ToString) Then
                ValueName = "住基異動日"

            End If

            If Not ValueName Is Nothing Then
                Dim ChangeData() As String = New String(3) {}

                '異動について、文字整理を実行
                ChangeData(0) = dtlChanges.Rows.Item(ChangeNum)("Text").ToString
                If TryDateParse(dtrRow(ValueName).ToString, FormatGG, ChgDate) Then
                    ChangeData(1) = Me.ShowList_SetList_SaveDataRow_GetDateText(ChgDate, FormatJP)
                End If
                If ChangeData(1) Is Nothing Then ChangeData(1) = String.Empty
                ' Derives the reason column from the date column name; 選管異動日1 becomes 選管異動事由1.
                ChangeData(2) = ValueName.Replace("異動日", "異動事由")
                ChangeData(3) = ValueName

                alResult.Add(ChangeData)

                If bolOnlyTop Then Exit For

            End If

        Next

        If alResult.Count < 1 Then alResult.Add({String.Empty, String.Empty, String.Empty, String.Empty})

        GetChangesText = alResult
    End Function
    ''' <summary>
    ''' Builds the E_SENDAI SELECT. bolGetText False gives SELECT COUNT(*) with no ORDER BY. True
    ''' lists the display columns, adds the four 条件該当 columns when bolGetState is set, and orders
    ''' numerically by district, book, page and line. With bolTranslate the name columns come from
    ''' LEFT JOINs to the lookup views. Without it the raw codes are selected and the name columns
    ''' are empty strings, which ShowList_SetList_SetTranslate fills later. The WHERE text is
    ''' inserted as given.
    ''' </summary>
    Private Function GetDataSql(ByRef strSqlWhere As String, ByRef bolGetText As Boolean, ByRef bolGetState As Boolean, ByRef bolTranslate As Boolean, ByRef intEntryCount As Int32) As String
        '件数取得の場合はCOUNTを取得、内容テキストを取得する場合は項目を取得し、ORDER設定する
        If bolGetText Then
            GetDataSql = "SELECT d.[d_gjcd]AS[自治体コード]"
            GetDataSql &= ",d.[d_tou]AS[投票区]"
            GetDataSql &= ",d.[d_bo]AS[簿冊番号]"
            GetDataSql &= ",d.[d_pj]AS[頁番号]"
            GetDataSql &= ",d.[d_gyo]AS[行番号]"
            GetDataSql &= ",d.[d_kana]AS[カナ氏名]"
            GetDataSql &= ",d.[d_kanji]AS[漢字氏名]"
            ' Only the untranslated branch selects 性別コード and 属性コード, which
            ' ShowList_SetList_SetTranslate reads; 続柄コード and 町丁目コード are selected in both branches.
            If bolTranslate Then
                GetDataSql &= ",v1.[c_data]AS[性別]"
            Else
                GetDataSql &= ",d.[d_sex]AS[性別コード]"
                GetDataSql &= ",''AS[性別]"
            End If
            GetDataSql &= ",d.[d_bday]AS[生年月日]"
            GetDataSql &= ",d.[d_kojin]AS[個人番号]"
            GetDataSql &= ",d.[d_setai]AS[世帯コード]"
            GetDataSql &= ",d.[d_zokugaracd]AS[続柄コード]"
            If bolTranslate Then
                GetDataSql &= ",v2.[c_data]AS[続柄]"
            Else
                GetDataSql &= ",''AS[続柄]"
            End If
            GetDataSql &= ",d.[d_maticd]AS[町丁目コード]"
            If bolTranslate Then
                GetDataSql &= ",v3.[c_data]AS[町丁目]"
            Else
                GetDataSql &= ",''AS[町丁目]"
            End If
            GetDataSql &= ",d.[d_gad1]AS[現住所1]"
            GetDataSql &= ",d.[d_gad2]AS[現住所2]"
            If bolTranslate Then
                GetDataSql &= ",v4.[c_data]AS[属性]"
            Else
                GetDataSql &= ",d.[d_zok]AS[属性コード]"
                GetDataSql &= ",''AS[属性]"
            End If
            GetDataSql &= ",d.[d_outmday]AS[転出異動日]"
            GetDataSql &= ",d.[d_smday1]AS[選管異動日1]"
            GetDataSql &= ",d.[d_smday2]AS[選管異動日2]"
            GetDataSql &= ",d.[d_jmday]AS[住基異動日]"
            GetDataSql &= ",d.[d_outjiu]AS[転出異動事由]"
            GetDataSql &= ",d.[d_sjiu1]AS[選管異動事由1]"
            GetDataSql &= ",d.[d_sjiu2]AS[選管異動事由2]"
            GetDataSql &= ",d.[d_jjiu]AS[住基異動事由]"
            GetDataSql &= ",d.[d_mjcd]AS[異動先自治体コード]"
            GetDataSql &= ",d.[d_mad1]AS[異動先住所1]"
            GetDataSql &= ",d.[d_mad2]AS[異動先住所2]"
            ' Server time and ledger number are returned as constant columns on every row;
            ' ShowList_SetList_SaveDataRow copies them into the key array.
            GetDataSql &= ",GetDate()AS[閲覧日時]"
            GetDataSql &= "," & intEntryCount.ToString & " AS[台帳番号]"
        Else
            GetDataSql = "SELECT COUNT(*)"
        End If

        If bolGetText Then
            If bolGetState Then
                GetDataSql &= "," & GetListStateDataSql()
            End If
        End If

        If bolTranslate And bolGetText Then
            ' LEFT JOINs keep rows whose code has no entry in a lookup view; their name column is
            ' then NULL.
            GetDataSql &= " FROM (((E_SENDAI d LEFT JOIN vSENCOM_性別 v1 ON d.[d_sex] = v1.[c_key])"
            GetDataSql &= " LEFT JOIN vSENCOM_続柄 v2 ON d.[d_zokugaracd] = v2.[c_key])"
            GetDataSql &= " LEFT JOIN vSENCOM_町丁目 v3 ON d.[d_maticd] = v3.[c_key])"
            GetDataSql &= " LEFT JOIN vSENCOM_選挙人属性 v4 ON d.[d_zok] = v4.[c_key]"
        Else
            GetDataSql &= " FROM E_SENDAI d"
        End If

        GetDataSql &= strSqlWhere

        If bolGetText Then
            ' The CAST to Integer makes 10 sort after 9 instead of between 1 and 2 as text would.
            GetDataSql &= " ORDER BY CAST(d.[d_tou] AS Integer) ASC"
            GetDataSql &= ",CAST(d.[d_bo] AS Integer) ASC"
            GetDataSql &= ",CAST(d.[d_pj] AS Integer) ASC"
            GetDataSql &= ",CAST(d.[d_gyo] AS Integer) ASC"
        End If
        GetDataSql &= ";"

    End Function

    ''' <summary>
    ''' Reads only the four display flags; bolOnlyFlagShow True skips every other output.
    ''' </summary>
    Public Function GetFlagShow(ByRef sqlConnection As SqlClient.SqlConnection, ByRef pErrMsg As String) As Int32()
        GetFlagShow = Me.GetSettingDetailed(sqlConnection, True, pErrMsg, Int32.MinValue, Nothing, Int32.MinValue)
    End Function
    ''' <summary>
    ''' Also reads the key-use settings, codes 81 to 83. The max-page, log-path and date-style
    ''' arguments are literals, which VB passes ByRef as temporary copies, so those values are read
    ''' and then discarded.
    ''' </summary>
    Public Function GetFlagShowAndUseKey(ByRef sqlConnection As SqlClient.SqlConnection, ByRef pErrMsg As String, ByRef pUseBookNumber As Int32, ByRef pUseTownCode As Int32, ByRef pUseAddCodeEda As Int32) As Int32()
        GetFlagShowAndUseKey = Me.GetSettingDetailed(sqlConnection, False, pErrMsg, Int32.MinValue, Nothing, Int32.MinValue, pUseBookNumber, pUseTownCode, pUseAddCodeEda)
    End Function

    ''' <summary>
    ''' Rebuilds mListSave from the flat session keys written by SaveListSave, filling the page,
    ''' record, key, row and column placeholders the same way. The grid size comes from the current
    ''' sheet's header rows and columns, so the layout must match the one used when saving. Any
    ''' failure, such as a missing or mistyped entry, leaves the no-list state: mListSave Nothing
    ''' and the counters at Int32.MinValue.
    ''' </summary>
    Private Sub GetListSave()
        Me.ClearListSave()

        Try
            ' The page index is read first; if this read fails nothing else is restored.
            mListPage = DirectCast(Session.Contents(NAME_LIST_DATA_INDEX), Int32)
            mListSave = New ArrayList
            Dim ListCount As Int32 = DirectCast(Session.Contents(NAME_LIST_DATA_PAGECOUNT), Int32)
            Dim NameCount As String
            Dim NameKey As String
            Dim NameText As String
            Dim DataCount As Int32
            Dim DataCurr As ArrayList
            Dim DataIndex As Int32
            Dim DataKey As String
            Dim DataText As String
            Dim DataKeys() As String
            Dim DataTexts(,) As String
            Dim DataIndexCol As Int32

            For DataNum As Int32 = 0 To ListCount - 1
                DataCurr = New ArrayList

                '現在のDataListに対して要素数を取得するsession名を定義
                NameCount = NAME_LIST_DATA_COUNT.Replace("{@Page}", DataNum.ToString)
                '現在のDataListを格納しているDataCurrの要素番号をkeyとしたsession名を設定
                NameKey = NAME_LIST_DATA_KEY.Replace("{@Page}", DataNum.ToString)
                'Textデータを格納しているsession名を設定
                NameText = NAME_LIST_DATA_TEXT.Replace("{@Page}", DataNum.ToString)

                '各DataCurrの要素数を取得
                DataCount = DirectCast(Session.Contents(NameCount), Int32)

                For RecordNum As Int32 = 0 To DataCount - 1
                    DataKey = NameKey.Replace("{@Data}", RecordNum.ToString)
                    DataText = NameText.Replace("{@Data}", RecordNum.ToString)

                    '[0]Text配列[1]Key配列でのデータを作成
                    DataKeys = New String(5) {}
                    ' Six keys per record, matching the TAG_INDEX positions.
                    For DataIndex = 0 To DataKeys.Length - 1
                        DataKeys(DataIndex) = DirectCast(Session.Contents(DataKey.Replace("{@Key}", DataIndex.ToString)), String)
                    Next

                    DataTexts = New String(mList.ActiveSheetView.ColumnHeader.Rows.Count - 1, mList.ActiveSheetView.Columns.Count - 1) {}
                    For DataIndex = 0 To UBound(DataTexts, 1)
                        For DataIndexCol = 0 To UBound(DataTexts, 2)
                            DataTexts(DataIndex, DataIndexCol) = DirectCast(Session.Contents(DataText.Replace("{@Row}", DataIndex.ToString).Replace("{@Col}", DataIndexCol.ToString)), String)
                        Next
                    Next

                    ' Text grid first, then key array: the pair order that
                    ' ShowList_SetList_SaveDataRow writes and WriteSaveData reads.
                    DataCurr.Add(DataTexts)
                    DataCurr.Add(DataKeys)

                Next

                mListSave.Add(DataCurr)
            Next


            '件数情報を設定
            mListDataCount = 0
            If Not mListSave Is Nothing Then
                For ListIndex As Int32 = 0 To mListSave.Count - 1
                    ' Each record takes two items in a page.
                    mListDataCount += CType(mListSave.Item(ListIndex), ArrayList).Count \ 2
                Next
            End If

            mDirListLog = DirectCast(Session.Contents(NAME_LIST_LOG_PATH), String)

            mDateStyle = DirectCast(Session.Contents(NAME_LIST_DATE_STYLE), Int32)

        Catch ex As Exception
            'リスト情報を復元できないので、一括クリアする必要がある。
            mListSave = Nothing

            mListPage = Int32.MinValue
            mListDataCount = Int32.MinValue
            mDirListLog = Nothing

        End Try

    End Sub

    ''' <summary>
    ''' Finds the output directory in settings code 43, reading the settings through its own
    ''' connection. Rows with a NULL value are skipped, and when several rows carry code 43 the last
    ''' one wins. The return value is only the settings-read error; directory problems go to
    ''' pInfoMsg instead: not configured, not existing, or rejected by Path.GetFullPath. On success
    ''' pFileDir holds the full path.
    ''' </summary>
    Public Function GetOutputFileDir(ByRef pFileDir As String, ByRef pInfoMsg As String) As String
        Dim Connection As SqlClient.SqlConnection = Me.CreateConnection
        Dim ErrorMessage As String = Nothing

        Dim TableKey As DataTable = GetTableSetting(Connection, ErrorMessage)
        Connection.Dispose()
        Connection = Nothing

        If TableKey Is Nothing Then
            GetOutputFileDir = ErrorMessage
            Exit Function
        End If

        pFileDir = Nothing
        Dim Code As Int32

        Dim dtfFormatGG As Globalization.DateTimeFormatInfo = GetFormatGG()
        For CodeNum As Int32 = 0 To TableKey.Rows.Count - 1
            If Not IsDBNull(TableKey.Rows(CodeNum).Item("Value")) Then
                If TryIntegerParse(TableKey.Rows(CodeNum)("Code").ToString, dtfFormatGG, Code) Then
                    Select Case Code
                        Case 43
                            pFileDir = TableKey.Rows(CodeNum).Item("Value").ToString
                    End Select
                End If
            End If
        Next

        TableKey.Clear()
        TableKey.Dispose()
        TableKey = Nothing

        If pFileDir Is Nothing Then
            pInfoMsg = "出力先が指定されていません。"
        ElseIf Not Directory.Exists(pFileDir) Then
            pInfoMsg = "使用できない出力先が指定されています。"
        Else
            Try
                pFileDir = Path.GetFullPath(pFileDir)
            Catch ex As Exception
                pInfoMsg = "使用できない出力先が指定されています。"
            End Try
        End If

        GetOutputFileDir = ErrorMessage
    End Function

    ''' <summary>
    ''' Returns the translated-name form of the data query without the 条件該当 columns; intEntryCount
    ''' becomes the constant 台帳番号 column.
    ''' </summary>
    Public Function GetPersonalSql(ByRef strSqlWhere As String, ByRef intEntryCount As Int32) As String
        GetPersonalSql = Me.GetDataSql(strSqlWhere, True, False, True, intEntryCount)
    End Function

    ''' <summary>
    ''' Produces the four 条件該当 columns, each 1 when the row meets its condition and 0 otherwise. The
    ''' alias suffix is the flag index, which ShowList_SetList reads back as "条件該当" &amp; index.
    ''' </summary>
    Public Function GetListStateDataSql() As String
        Dim strStateData As String

        strStateData = Me.GetListStateSql(FLAG_SHOW_INDEX_DV該当) & "AS[条件該当" & FLAG_SHOW_INDEX_DV該当.ToString & "]"

        strStateData &= "," & Me.GetListStateSql(FLAG_SHOW_INDEX_十一条該当) & "AS[条件該当" & FLAG_SHOW_INDEX_十一条該当.ToString & "]"

        strStateData &= "," & Me.GetListStateSql(FLAG_SHOW_INDEX_抹消者該当) & "AS[条件該当" & FLAG_SHOW_INDEX_抹消者該当.ToString & "]"

        strStateData &= "," & Me.GetListStateSql(FLAG_SHOW_INDEX_転出者該当) & "AS[条件該当" & FLAG_SHOW_INDEX_転出者該当.ToString & "]"

        GetListStateDataSql = strStateData

    End Function
    ''' <summary>
    ''' Returns a CASE expression yielding 1 or 0 for one condition; the 十一条 index gives (CASE WHEN
    ''' (d.[d_sjiu1] = '21') THEN 1 ELSE 0 END). The 抹消者 condition is met through either d_sjiu2
    ''' (codes 31, 33) or d_jjiu (41, 42, 43). An unknown index returns an empty string.
    ''' </summary>
    Private Function GetListStateSql(ByRef intFlagShowIndex As Int32) As String
        Dim strConditionState As String = Nothing

        Select Case intFlagShowIndex
            Case FLAG_SHOW_INDEX_DV該当
                strConditionState = "(CASE"
                strConditionState &= " WHEN (d.[d_dv] = '1') THEN 1"
                strConditionState &= " ELSE 0 END)"

            Case FLAG_SHOW_INDEX_十一条該当
                strConditionState = "(CASE"
                strConditionState &= " WHEN (d.[d_sjiu1] = '" & CODE_CHANGES_十一条.ToString & "') THEN 1"
                strConditionState &= " ELSE 0 END)"

            Case FLAG_SHOW_INDEX_抹消者該当
                strConditionState = "(CASE"
                strConditionState &= " WHEN (d.[d_sjiu2] IN("
                strConditionState &= "'" & CODE_CHANGES_誤載.ToString & "',"
                strConditionState &= "'" & CODE_CHANGES_四ヶ月抹消.ToString & "')) THEN 1"
                strConditionState &= " WHEN (d.[d_jjiu] IN("
                strConditionState &= "'" & CODE_CHANGES_死亡.ToString & "',"
                strConditionState &= "'" & CODE_CHANGES_国籍喪失.ToString & "',"
                strConditionState &= "'" & CODE_CHANGES_失踪宣告.ToString & "')) THEN 1"
                strConditionState &= " ELSE 0 END)"

            Case FLAG_SHOW_INDEX_転出者該当
                strConditionState = "(CASE"
                strConditionState &= " WHEN (d.[d_outjiu] IN("
                strConditionState &= "'" & CODE_CHANGES_国外転出.ToString & "',"
                strConditionState &= "'" & CODE_CHANGES_県外転出.ToString & "',"
                strConditionState &= "'" & CODE_CHANGES_県内転出.ToString & "')) THEN 1"
                strConditionState &= " ELSE 0 END)"

            Case Else
                strConditionState = String.Empty

        End Select
        Return strConditionState

    End Function
    ''' <summary>
    ''' Builds the SQL filter that removes rows meeting any condition whose flag is neither DISPLAY
    ''' nor EMPTY, joining "&lt;case&gt;=0" terms with AND. Flags {1,0,2,0} keep indexes 1 and 3, so
    ''' the 十一条 and 転出者 expressions are each compared with 0. When every flag is DISPLAY or EMPTY
    ''' the result is empty, which callers test before appending. The loop index doubles as the flag
    ''' index, so the array must follow the FLAG_SHOW_INDEX order.
    ''' </summary>
    Public Function GetListStateWhereSql(ByRef intFlagShow As Int32()) As String
        Dim strWhere As String = String.Empty

        For ShowFlagIndex As Int32 = 0 To intFlagShow.Length - 1
            Select Case intFlagShow(ShowFlagIndex)
                Case FLAG_VIEW_DISPLAY, FLAG_VIEW_EMPTY
                    Continue For
            End Select
            If strWhere.Length > 0 Then strWhere &= " AND "
            strWhere &= GetListStateSql(ShowFlagIndex) & "=0"
        Next

        GetListStateWhereSql = strWhere
    End Function

    ''' <summary>
    ''' Overload that fetches the format itself; GetSearchNumbers passes one shared format instead.
    ''' </summary>
    Protected Function GetSearchNumber(ByVal intIndex As Int32) As Int32
        GetSearchNumber = GetSearchNumber(intIndex, GetFormatGG)
    End Function
    ''' <summary>
    ''' Parses the text box for the given kind. The result stays Int32.MinValue when parsing fails,
    ''' when intIndex is not one of the four kinds, or for the line kind when mTxtLine is Nothing,
    ''' so callers treat a negative value as not entered. After the parse the string is put back
    ''' into the box.
    ''' </summary>
    Protected Function GetSearchNumber(ByVal intIndex As Int32, ByRef dtfFormatGG As DateTimeFormatInfo) As Int32
        Dim numNumber As Int32 = Int32.MinValue

        Dim txtNumberText As TextBox
        Dim strValueText As String

        Select Case intIndex
            Case enmTargetNumberKind.投票区
                txtNumberText = mTxtWard
                strValueText = txtNumberText.Text
                TryIntegerParse(strValueText, dtfFormatGG, numNumber)
                txtNumberText.Text = strValueText
            Case enmTargetNumberKind.簿冊
                txtNumberText = mTxtBook
                strValueText = txtNumberText.Text
                TryIntegerParse(strValueText, dtfFormatGG, numNumber)
                txtNumberText.Text = strValueText
            Case enmTargetNumberKind.頁
                txtNumberText = mTxtPage
                strValueText = txtNumberText.Text
                TryIntegerParse(strValueText, dtfFormatGG, numNumber)
                txtNumberText.Text = strValueText
            Case enmTargetNumberKind.行
                If Not mTxtLine Is Nothing Then
                    txtNumberText = mTxtLine
                    strValueText = txtNumberText.Text
                    TryIntegerParse(strValueText, dtfFormatGG, numNumber)
                    txtNumberText.Text = strValueText
                End If

        End Select

        GetSearchNumber = numNumber
    End Function

    Protected Function GetSearchNumberCode(ByVal intIndex As Int32) As String
        GetSearchNumberCode = GetSearchNumberCode(intIndex, GetSearchNumber(intIndex))
    End Function
    ''' <summary>
    ''' Turns a parsed number into stored code text through GetCodeValueSetting and the matching
    ''' width setting. District and book accept 0 and up, while page and line need at least 1.
    ''' Anything lower, including the Int32.MinValue of a failed parse, gives an empty string.
    ''' </summary>
    Protected Function GetSearchNumberCode(ByVal intIndex As Int32, ByVal numNumber As Int32) As String
        GetSearchNumberCode = String.Empty

        Select Case intIndex
            Case enmTargetNumberKind.投票区
                If numNumber >= 0 Then GetSearchNumberCode = GetCodeValueSetting(numNumber.ToString, mPlaceCodeWard)
            Case enmTargetNumberKind.簿冊
                If numNumber >= 0 Then GetSearchNumberCode = GetCodeValueSetting(numNumber.ToString, mPlaceNumBook)
            Case enmTargetNumberKind.頁
                If numNumber >= 1 Then GetSearchNumberCode = GetCodeValueSetting(numNumber.ToString, mPlaceNumPage)
            Case enmTargetNumberKind.行
                If numNumber >= 1 Then GetSearchNumberCode = GetCodeValueSetting(numNumber.ToString, mPlaceNumLine)
        End Select
    End Function
    Protected Function GetSearchNumberCodes() As String()
        GetSearchNumberCodes = GetSearchNumberCodes(GetSearchNumbers)
    End Function
    ''' <summary>
    ''' Index i of the input and of the result is kind i, which relies on the kinds being 0 to 3;
    ''' the input array needs at least four items.
    ''' </summary>
    Protected Function GetSearchNumberCodes(ByVal numNumbers() As Int32) As String()
        Dim strNumCodes() As String = New String(3) {}

        For NumberNum As Int32 = 0 To strNumCodes.Length - 1
            strNumCodes(NumberNum) = GetSearchNumberCode(NumberNum, numNumbers(NumberNum))
        Next

        GetSearchNumberCodes = strNumCodes
    End Function
    ''' <summary>
    ''' Reads all four boxes with one shared format object.
    ''' </summary>
    Protected Function GetSearchNumbers() As Int32()
        Dim dtfFormatGG As DateTimeFormatInfo = GetFormatGG()

        Dim numNumber() As Int32 = New Int32(3) {}

        For NumberNum As Int32 = 0 To numNumber.Length - 1
            numNumber(NumberNum) = GetSearchNumber(NumberNum, dtfFormatGG)
        Next

        GetSearchNumbers = numNumber
    End Function

    ''' <summary>
    ''' Trims the town code and converts full-width characters to narrow ones before formatting it
    ''' to the town width; an empty box stays empty.
    ''' </summary>
    Protected Function GetSearchTownCode() As String
        GetSearchTownCode = mTxtTown.Text.Trim()
        If GetSearchTownCode.Length > 0 Then
            GetSearchTownCode = GetCodeValueSetting(StrConv(GetSearchTownCode, VbStrConv.Narrow), mPlaceCodeTown)
        End If
    End Function

    ''' <summary>
    ''' Any exception from the lookup or the cast gives Int32.MinValue.
    ''' </summary>
    Public Function GetSessionInt(ByVal strName As String) As Int32
        Try
            GetSessionInt = DirectCast(Session.Item(strName), Int32)
        Catch ex As Exception
            GetSessionInt = Int32.MinValue
        End Try
    End Function
    ''' <summary>
    ''' DirectCast of Nothing to String succeeds, so a missing key gives Nothing; only a value of
    ''' another type falls back to String.Empty.
    ''' </summary>
    Public Function GetSessionStr(ByVal strName As String) As String
        Try
            GetSessionStr = DirectCast(Session.Item(strName), String)
        Catch ex As Exception
            GetSessionStr = String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Short form that passes discarded literals for the three key-use outputs.
    ''' </summary>
    Private Function GetSettingDetailed(ByRef sqlConnection As SqlClient.SqlConnection, ByRef bolOnlyFlagShow As Boolean, ByRef pErrMsg As String, ByRef pMaxPage As Int32, ByRef pDirListLog As String, ByRef pDateStyle As Int32) As Int32()
        GetSettingDetailed = Me.GetSettingDetailed(sqlConnection, bolOnlyFlagShow, pErrMsg, pMaxPage, pDirListLog, pDateStyle, Int32.MinValue, Int32.MinValue, Int32.MinValue)

    End Function
    ''' <summary>
    ''' Reads vSENCOM_詳細設定 and looks up each code through a DataView sorted on Code. Codes 1 to 4
    ''' fill the four display flags, default FLAG_VIEW_NONE. Unless bolOnlyFlagShow is set it also
    ''' writes code 11 to pMaxPage (default Int32.MinValue), 41 to pDirListLog (default Nothing), 71
    ''' to pDateStyle (default ONECHAR_DOT) and 81 to 83 to the key-use outputs (default
    ''' FLAG_VIEW_DISPLAY). Returns Nothing when the table cannot be read, and then no output is
    ''' touched.
    ''' </summary>
    Private Function GetSettingDetailed(ByRef sqlConnection As SqlClient.SqlConnection, ByRef bolOnlyFlagShow As Boolean, ByRef pErrMsg As String, ByRef pMaxPage As Int32, ByRef pDirListLog As String, ByRef pDateStyle As Int32, ByRef pUseBookNumber As Int32, ByRef pUseTownCode As Int32, ByRef pUseAddCodeEda As Int32) As Int32()
        Dim intFlagShow() As Int32 = Nothing

        Dim TableKey As DataTable = Me.GetTableSetting(sqlConnection, pErrMsg)

        If Not TableKey Is Nothing Then
            Dim dtfFormatGG As Globalization.DateTimeFormatInfo = GetFormatGG()

            Dim KeyView As New DataView(TableKey)
            Dim KeyFind As Int32
            Dim KeyValue As String

            KeyView.Sort = "Code"

            '閲覧事項表示フラグ設定
            intFlagShow = New Int32(3) {}
            For ShowIndex As Int32 = 0 To intFlagShow.Length - 1
                intFlagShow(ShowIndex) = FLAG_VIEW_NONE
            Next

            ' Find returns -1 for a code that is not present, and the default stays in place.
            KeyFind = KeyView.Find(1S)
            If KeyFind >= 0 Then
                KeyValue = TableKey.Rows(KeyFind).Item("Value").ToString
                TryIntegerParse(KeyValue, dtfFormatGG, intFlagShow(FLAG_SHOW_INDEX_DV該当))
            End If
            KeyFind = KeyView.Find(2S)
            If KeyFind >= 0 Then
                KeyValue = TableKey.Rows(KeyFind).Item("Value").ToString
                TryIntegerParse(KeyValue, dtfFormatGG, intFlagShow(FLAG_SHOW_INDEX_十一条該当))
            End If
            KeyFind = KeyView.Find(3S)
            If KeyFind >= 0 Then
                KeyValue = TableKey.Rows(KeyFind).Item("Value").ToString
                TryIntegerParse(KeyValue, dtfFormatGG, intFlagShow(FLAG_SHOW_INDEX_抹消者該当))
            End If
            KeyFind = KeyView.Find(4S)
            If KeyFind >= 0 Then
                KeyValue = TableKey.Rows(KeyFind).Item("Value").ToString
                TryIntegerParse(KeyValue, dtfFormatGG, intFlagShow(FLAG_SHOW_INDEX_転出者該当))
            End If

            If Not bolOnlyFlagShow Then
                '取得済表示可能頁数設定
                pMaxPage = Int32.MinValue
                KeyFind = KeyView.Find(11S)
                If KeyFind >= 0 Then
                    KeyValue = TableKey.Rows(KeyFind).Item("Value").ToString
                    TryIntegerParse(KeyValue, dtfFormatGG, pMaxPage)
                End If

                '閲覧ログ出力先設定
                pDirListLog = Nothing
                KeyFind = KeyView.Find(41S)
                If KeyFind >= 0 Then
                    If Not IsDBNull(TableKey.Rows(KeyFind).Item("Value")) Then
                        pDirListLog = TableKey.Rows(KeyFind).Item("Value").ToString
                    End If
                End If

                '閲覧日時表示スタイル
                pDateStyle = FLAG_DATE_ONECHAR_DOT
                KeyFind = KeyView.Find(71S)
                If KeyFind >= 0 Then
                    If Not IsDBNull(TableKey.Rows(KeyFind).Item("Value")) Then
                        KeyValue = TableKey.Rows(KeyFind).Item("Value").ToString
                        TryIntegerParse(KeyValue, dtfFormatGG, pDateStyle)
                    End If
                End If

                '台帳番号キー使用
                pUseBookNumber = FLAG_VIEW_DISPLAY
                KeyFind = KeyView.Find(81S)
                If KeyFind >= 0 Then
                    If Not IsDBNull(TableKey.Rows(KeyFind).Item("Value")) Then
                        KeyValue = TableKey.Rows(KeyFind).Item("Value").ToString
                        TryIntegerParse(KeyValue, dtfFormatGG, pUseBookNumber)
                    End If
                End If

                '町丁目コードキー使用
                pUseTownCode = FLAG_VIEW_DISPLAY
                KeyFind = KeyView.Find(82S)
                If KeyFind >= 0 Then
                    If Not IsDBNull(TableKey.Rows(KeyFind).Item("Value")) Then
                        KeyValue = TableKey.Rows(KeyFind).Item("Value").ToString
                        TryIntegerParse(KeyValue, dtfFormatGG, pUseTownCode)
                    End If
                End If

                '表示用「枝番」使用
                pUseAddCodeEda = FLAG_VIEW_DISPLAY
                KeyFind = KeyView.Find(83S)
                If KeyFind >= 0 Then
                    If Not IsDBNull(TableKey.Rows(KeyFind).Item("Value")) Then
                        KeyValue = TableKey.Rows(KeyFind).Item("Value").ToString
                        TryIntegerParse(KeyValue, dtfFormatGG, pUseAddCodeEda)
                    End If
                End If
            End If

            KeyView.Dispose()
            KeyView = Nothing

            TableKey.Clear()
            TableKey.Dispose()
            TableKey = Nothing
        End If

        GetSettingDetailed = intFlagShow
    End Function

    ''' <summary>
    ''' Returns Value/Text pairs from the town or district lookup view, limited to codes that occur
    ''' in E_SENDAI within the user's area. The first query collects distinct codes, optionally
    ''' narrowed to rows whose other area column equals strFindCode. The second keeps lookup rows
    ''' whose key, left-padded with zeros to the configured width, is among those codes. Returns
    ''' Nothing when the first query fails.
    ''' </summary>
    Public Function GetTableArea(ByRef sqlConnection As SqlClient.SqlConnection, ByVal intIndex As Int32, ByRef pErrMsg As String, Optional ByVal strFindCode As String = "") As DataTable
        '投票区設定なし(null)、投票区選択なし（全てに該当）、指定投票区リストで抽出する
        Dim sqlMaster As String = String.Empty
        Dim sqlColumn As String = String.Empty
        Dim colArea As String = String.Empty
        Dim tblName As String = String.Empty
        Dim placeArea As Int32 = 0

        Select Case intIndex
            Case TABLE_AREA_町丁目
                placeArea = mPlaceCodeTown
                sqlColumn = "[d_maticd]"
                colArea = "[d_tou]"
                tblName = "vSENCOM_町丁目"
            Case TABLE_AREA_投票区
                placeArea = mPlaceCodeWard
                sqlColumn = "[d_tou]"
                colArea = "[d_maticd]"
                tblName = "vSENCOM_投票区"
        End Select

        ' A negative width setting is treated as 1.
        If placeArea < 0 Then placeArea = 1
        Dim strPadLeft As String = "0".PadLeft(placeArea, "0"c)
        Dim strPlaceReal As String = placeArea.ToString

        sqlMaster = "SELECT d." & sqlColumn & " FROM E_SENDAI d"
        sqlMaster &= GetAreaSqlWhere()

        If strFindCode.Length > 0 Then
            sqlMaster &= " AND " & colArea & "='" & strFindCode.Replace("'", "''") & "'"
        End If
        sqlMaster &= " GROUP BY d." & sqlColumn & ";"

        Dim tblCode As DataTable = GetTable(sqlMaster, sqlConnection, pErrMsg)
        If tblCode Is Nothing Then
            Exit Function
        End If

        sqlMaster = "SELECT [c_key]AS[Value],[c_data]AS[Text] FROM " & tblName
        If tblCode.Rows.Count > 0 Then
            ' With width 3, strPadLeft is "000" and RIGHT('000'+[c_key],3) turns key 5 into 005,
            ' so it compares equal to the code 005 taken from E_SENDAI.
            sqlMaster &= " WHERE RIGHT('" & strPadLeft & "'+[c_key]," & strPlaceReal & ") IN("
            For CodeNum As Int32 = 0 To tblCode.Rows.Count - 1
                If CodeNum > 0 Then sqlMaster &= ","
                sqlMaster &= "'" & tblCode.Rows.Item(CodeNum).Item(0).ToString & "'"
            Next
            sqlMaster &= ")"
        Else
            ' With no codes in the data, the query keeps only lookup rows whose c_hd is NULL
            ' instead of building an empty IN list.
            sqlMaster &= " WHERE [c_hd] IS NULL"
        End If
        sqlMaster &= " ORDER BY [c_key] ASC;"

        tblCode.Dispose()
        tblCode = Nothing

        GetTableArea = GetTable(sqlMaster, sqlConnection, pErrMsg)
    End Function

    ''' <summary>
    ''' Ordered by c_sb1, which decides which change reason GetChangesText reports first.
    ''' </summary>
    Public Function GetTableChanges(ByRef sqlConnection As SqlClient.SqlConnection, ByRef pErrMsg As String) As DataTable
        '異動事由のDataTable取得
        Dim sqlMaster As String = "SELECT [c_key]AS[Value],[c_data]AS[Text] FROM vSENCOM_異動事由 ORDER BY [c_sb1] ASC;"

        GetTableChanges = GetTable(sqlMaster, sqlConnection, pErrMsg)
    End Function
    ''' <summary>
    ''' Code is cast to Integer so GetSettingDetailed can look it up by number; Value may be NULL.
    ''' </summary>
    Public Function GetTableSetting(ByRef sqlConnection As SqlClient.SqlConnection, ByRef pErrMsg As String) As DataTable
        '詳細設定のDataTable取得
        Dim sqlMaster As String = "SELECT CAST([c_key] AS Integer)AS[Code],[c_sb1]AS[Value] FROM vSENCOM_詳細設定 ORDER BY [c_key] ASC;"

        GetTableSetting = GetTable(sqlMaster, sqlConnection, pErrMsg)
    End Function
    ''' <summary>
    ''' The index selects one of the three views in TABLE_TRANS order.
    ''' </summary>
    Public Function GetTableTranslate(ByRef sqlConnection As SqlClient.SqlConnection, ByVal intIndex As Int32, ByRef pErrMsg As String) As DataTable
        '変換テーブル情報取得
        Dim sqlMaster As String = "SELECT [c_key]AS[Value],[c_data]AS[Text]"
        Select Case intIndex
            Case TABLE_TRANS_性別
                sqlMaster &= " FROM vSENCOM_性別"
            Case TABLE_TRANS_続柄
                sqlMaster &= " FROM vSENCOM_続柄"
            Case TABLE_TRANS_属性
                sqlMaster &= " FROM vSENCOM_選挙人属性"
        End Select

        sqlMaster &= " ORDER BY [c_key] ASC;"

        GetTableTranslate = GetTable(sqlMaster, sqlConnection, pErrMsg)
    End Function

    ''' <summary>
    ''' Keeps only what the search screens need when they are shown again. It reads the login user,
    ''' the page state and the state-specific search values, clears the whole session, and writes
    ''' them back. States 0 and 2 keep the last town and district. State 0 also keeps the page count
    ''' and the book and page values and ranges; state 1 keeps the history plus the book, page and
    ''' line values and ranges. Every list key from SaveListSave is gone afterwards.
    ''' </summary>
    Private Sub RemoveListSave()
        '閲覧画面終了時、再度画面に来たときのセッション情報を保存
        Dim ssnLoginUser As String = DirectCast(Session.Contents(NAME_LOGIN_USER), String)
        Dim ssnState As Int16 = DirectCast(Session.Contents(NAME_PAGE_STATE), Int16)

        Dim ssnCount As Int32 = Int32.MinValue

        Dim ssnLastTownFind As String = String.Empty
        Dim ssnLastWardFind As String = String.Empty
        Dim ssnLastBookFind As String = String.Empty
        Dim ssnLastPageFind As String = String.Empty
        Dim ssnLastLineFind As String = String.Empty

        Dim ssnNumberAreaBook As String = String.Empty
        Dim ssnNumberAreaPage As String = String.Empty
        Dim ssnNumberAreaLine As String = String.Empty

        Dim ssnHistoryArea As String = Nothing
        Dim ssnHistoryNumber As String = Nothing


        Try
            Select Case ssnState
                Case 0, 2
                    ssnLastTownFind = DirectCast(Session.Contents(NAME_LAST_TOWN_FIND), String)
                    ssnLastWardFind = DirectCast(Session.Contents(NAME_LAST_WARD_FIND), String)
            End Select

            Select Case ssnState
                Case 0
                    ssnCount = DirectCast(Session.Contents(NAME_DATAPAGE_COUNT), Int32)

                    ssnLastBookFind = DirectCast(Session.Contents(NAME_LAST_BOOK_FIND), String)
                    ssnLastPageFind = DirectCast(Session.Contents(NAME_LAST_PAGE_FIND), String)

                    ssnNumberAreaBook = DirectCast(Session.Contents(NAME_NUM_AREA_BOOK), String)
                    ssnNumberAreaPage = DirectCast(Session.Contents(NAME_NUM_AREA_PAGE), String)

                Case 1
                    ssnHistoryArea = DirectCast(Session.Contents(NAME_HISTORY_AREA), String)
                    ssnHistoryNumber = DirectCast(Session.Contents(NAME_HISTORY_NUMBER), String)

                    ssnLastBookFind = DirectCast(Session.Contents(NAME_LAST_BOOK_FIND), String)
                    ssnLastPageFind = DirectCast(Session.Contents(NAME_LAST_PAGE_FIND), String)
                    ssnLastLineFind = DirectCast(Session.Contents(NAME_LAST_LINE_FIND), String)

                    ssnNumberAreaBook = DirectCast(Session.Contents(NAME_NUM_AREA_BOOK), String)
                    ssnNumberAreaPage = DirectCast(Session.Contents(NAME_NUM_AREA_PAGE), String)
                    ssnNumberAreaLine = DirectCast(Session.Contents(NAME_NUM_AREA_LINE), String)

            End Select
        Catch ex As Exception
            'カウント情報がなくても進めるようにする
            ssnCount = Int32.MinValue
            ssnHistoryArea = Nothing
            ssnHistoryNumber = Nothing
        End Try

        'セッションをセットアップ
        Session.Clear()

        Session.Add(NAME_LOGIN_USER, ssnLoginUser)
        Session.Add(NAME_PAGE_STATE, ssnState)

        '-----------------------------------
        '　ログインセッション情報は、復元する
        '-----------------------------------
        Me.LoginSaveSession()

        Select Case ssnState
            Case 0, 2
                Session.Add(NAME_LAST_TOWN_FIND, ssnLastTownFind)
                Session.Add(NAME_LAST_WARD_FIND, ssnLastWardFind)
        End Select

        Select Case ssnState
            Case 0
                Session.Add(NAME_DATAPAGE_COUNT, ssnCount)

                Session.Add(NAME_LAST_BOOK_FIND, ssnLastBookFind)
                Session.Add(NAME_LAST_PAGE_FIND, ssnLastPageFind)

                Session.Add(NAME_NUM_AREA_BOOK, ssnNumberAreaBook)
                Session.Add(NAME_NUM_AREA_PAGE, ssnNumberAreaPage)

            Case 1
                Session.Add(NAME_HISTORY_AREA, ssnHistoryArea)
                Session.Add(NAME_HISTORY_NUMBER, ssnHistoryNumber)

                Session.Add(NAME_LAST_BOOK_FIND, ssnLastBookFind)
                Session.Add(NAME_LAST_PAGE_FIND, ssnLastPageFind)
                Session.Add(NAME_LAST_LINE_FIND, ssnLastLineFind)

                Session.Add(NAME_NUM_AREA_BOOK, ssnNumberAreaBook)
                Session.Add(NAME_NUM_AREA_PAGE, ssnNumberAreaPage)
                Session.Add(NAME_NUM_AREA_LINE, ssnNumberAreaLine)

        End Select

    End Sub
    Private Sub SaveListSave()
        Session.Add(NAME_LIST_DATA_INDEX, mListPage)
        Session.Add(NAME_LIST_LOG_PATH, mDirListLog)
        Session.Add(NAME_LIST_DATE_STYLE, mDateStyle)

        If Not mListSave Is Nothing Then
            Session.Add(NAME_LIST_DATA_PAGECOUNT, mListSave.Count)
            Dim strNameCount As String
            Dim strNameKey As String
            Dim strNameText As String
            Dim dtlDataList As ArrayList
            Dim strDataKeys() As String
            Dim strDataText(,) As String
            Dim strDataKey As String
            Dim strDataTextName As String

            For ListCount As Int32 = 0 To mListSave.Count - 1
                '現在のDataListに対して要素数を設定するsession名を定義
                strNameCount = NAME_LIST_DATA_COUNT.Replace("{@Page}", ListCount.ToString)
                strNameKey = NAME_LIST_DATA_KEY.Replace("{@Page}", ListCount.ToString)
                strNameText = NAME_LIST_DATA_TEXT.Replace("{@Page}", ListCount.ToString)
                'ListCount番目のDataListを取得
                dtlDataList = CType(mListSave.Item(ListCount), ArrayList)
                ' The stored count is records, that is pairs, not ArrayList items.
                Session.Add(strNameCount, dtlDataList.Count \ 2)

                For DataCount As Int32 = 0 To (dtlDataList.Count \ 2) - 1
                    strDataKey = strNameKey.Replace("{@Data}", DataCount.ToString)
                    strDataTextName = strNameText.Replace("{@Data}", DataCount.ToString)
                    '[0]Text配列[1]Key配列でのデータを保存
                    strDataKeys = CType(dtlDataList.Item(DataCount * 2 + 1), String())
                    For KeyCount As Int32 = 0 To strDataKeys.Length - 1
                        Session.Add(strDataKey.Replace("{@Key}", KeyCount.ToString), strDataKeys(KeyCount))
                    Next

                    strDataText = CType(dtlDataList.Item(DataCount * 2), String(,))
                    For RowCount As Int32 = 0 To UBound(strDataText, 1)
                        For ColCount As Int32 = 0 To UBound(strDataText, 2)
                            Session.Add(strDataTextName.Replace("{@Row}", RowCount.ToString).Replace("{@Col}", ColCount.ToString), strDataText(RowCount, ColCount))
                        Next
                    Next
                Next

            Next
        End If
    End Sub
    '　セッション項目の検索条件情報を更新させる
    Protected Function SetInputNumberAreaMessage(ByVal bolIsChange As Boolean, ByVal intKind As Int32, ByVal strTown As String, ByVal strWard As String, ByVal strBook As String) As String
        ' Passes an empty page, which only the line kind rejects.
        SetInputNumberAreaMessage = SetInputNumberAreaMessage(bolIsChange, intKind, strTown, strWard, strBook, String.Empty)
    End Function
    ''' <summary>
    ''' Shows in mLblInputNumberArea the numbers that exist at the next level under the entered
    ''' district, book and page. Missing required inputs put a message in attention style and return
    ''' an empty string, since that is not an error. With bolIsChange False the text saved in the
    ''' session for this kind is shown again. Otherwise the distinct numbers are queried, compressed
    ''' into ranges, shown with a suffix for the kind and saved. Returns the database error text, or
    ''' empty.
    ''' </summary>
    Protected Function SetInputNumberAreaMessage(ByVal bolIsChange As Boolean, ByVal intKind As Int32, ByVal strTown As String, ByVal strWard As String, ByVal strBook As String, ByVal strPage As String) As String
        SetInputNumberAreaMessage = String.Empty
        Dim sessionName As String = String.Empty
        Select Case intKind
            Case enmTargetNumberKind.簿冊
                sessionName = NAME_NUM_AREA_BOOK
            Case enmTargetNumberKind.頁
                sessionName = NAME_NUM_AREA_PAGE
            Case enmTargetNumberKind.行
                sessionName = NAME_NUM_AREA_LINE
        End Select

        'パラメータチェック
        Dim strMessage As String = String.Empty
        ' The district is always required. The book is required from the page kind on, and only
        ' while the book box is visible; the page is required for the line kind. Kind values 0 to
        ' 3 are what make the >= tests work.
        If (String.IsNullOrEmpty(strWard)) Then
            strMessage = "投票区に0以上の値を<br />入力してください。"
        End If
        If (String.IsNullOrEmpty(strMessage) And (mTxtBook.Visible) And (String.IsNullOrEmpty(strBook))) AndAlso (intKind >= enmTargetNumberKind.頁) Then
            strMessage = "簿冊に0以上の値を<br />入力してください。"
        End If
        If (String.IsNullOrEmpty(strMessage) And (String.IsNullOrEmpty(strPage))) AndAlso (intKind >= enmTargetNumberKind.行) Then
            strMessage = "頁に0以上の値を<br />入力してください。"
        End If

        If (strMessage.Length > 0) Then
            mLblInputNumberArea.Text = strMessage
            mLblInputNumberArea.CssClass = cCssNumAreaAttention
            Exit Function
        End If
        mLblInputNumberArea.CssClass = cCssNumAreaNormal

        '非抽出時は、セッションよりセットして終了
        If Not bolIsChange Then
            mLblInputNumberArea.Text = Me.GetSessionStr(sessionName)
            Exit Function
        End If

        ' Opens the connection for the current ledger number mEntryCount.
        Dim sqlConnection As SqlClient.SqlConnection = CreateConnection(mEntryCount)
        Dim strErrorMsg As String = OpenConnection(sqlConnection)
        Dim bolState As Boolean = (strErrorMsg.Length = 0)
        Dim dltResult As DataTable = Nothing
        If bolState Then
            Dim sqlTarget As String = String.Empty
            Select Case intKind
                Case enmTargetNumberKind.簿冊
                    sqlTarget = "CAST(d.[d_bo] AS Integer)"
                Case enmTargetNumberKind.頁
                    sqlTarget = "CAST(d.[d_pj] AS Integer)"
                Case enmTargetNumberKind.行
                    sqlTarget = "CAST(d.[d_gyo] AS Integer)"
            End Select
            Dim sqlSelect As String = "SELECT " & sqlTarget & "AS[Value] FROM E_SENDAI d "

            '閲覧者の担当区情報をSQLWhereに設定
            sqlSelect &= GetAreaSqlWhere()

            If strTown.Length > 0 Then sqlSelect &= " AND d.[d_maticd]='" & strTown.Replace("'", "''") & "'"
            If strWard.Length > 0 Then sqlSelect &= " AND d.[d_tou]='" & strWard.Replace("'", "''") & "'"
            If strBook.Length > 0 Then sqlSelect &= " AND d.[d_bo]='" & strBook.Replace("'", "''") & "'"
            If strPage.Length > 0 Then sqlSelect &= " AND d.[d_pj]='" & strPage.Replace("'", "''") & "'"
            ' Only values of 0 and up are listed; grouping gives one row per number, in ascending
            ' order.
            sqlSelect &= " AND " & sqlTarget & ">-1"
            sqlSelect &= " GROUP BY " & sqlTarget
            sqlSelect &= " ORDER BY " & sqlTarget & "ASC;"

            dltResult = GetTable(sqlSelect, sqlConnection, strErrorMsg)
            bolState = (Not dltResult Is Nothing)

        End If

        If bolState Then
            '抽出時のみの設定
            Dim numBeforeNumber As Int32 = Int32.MinValue '直前の番号
            Dim numNowNumber As Int32 = Int32.MinValue     '現在参照中の番号
            Dim numNowIndex As Int32 = Int32.MinValue    '連続範囲の開始index
            For RowNum As Int32 = 0 To dltResult.Rows.Count - 1
                numNowNumber = DirectCast(dltResult.Rows(RowNum).Item("Value"), Int32)
                If numNowNumber > numBeforeNumber + 1 Then
                    If (numNowIndex >= 0) AndAlso ((RowNum - numNowIndex) > 1) Then
                        strMessage &= "～" & numBeforeNumber.ToString
                    End If
                    If strMessage.Length > 0 Then
                        strMessage &= "，"
                    End If
                    strMessage &= numNowNumber.ToString
                    numNowIndex = RowNum
                ElseIf RowNum = dltResult.Rows.Count - 1 Then
                    strMessage &= "～" & numNowNumber.ToString
                End If
                numBeforeNumber = numNowNumber
            Next

            If strMessage.Length > 0 Then
                '抽出後更新
                Select Case intKind
                    Case enmTargetNumberKind.簿冊
                        mLblInputNumberArea.Text = strMessage & "簿冊まで"
                    Case enmTargetNumberKind.頁
                        mLblInputNumberArea.Text = strMessage & "頁まで"
                    Case enmTargetNumberKind.行
                        mLblInputNumberArea.Text = strMessage & "行まで"
                End Select
            Else
                ' An empty result also replaces the label, and that text is saved like any other.
                mLblInputNumberArea.Text = "空欄のみ有効"

            End If
            ' Saved under the kind's session name so that a later call with bolIsChange False can
            ' show it again.
            SaveSessionStr(sessionName, mLblInputNumberArea.Text)

            dltResult.Dispose()
            dltResult = Nothing
        End If

        CloseConnection(sqlConnection)
        sqlConnection = Nothing

        If bolState Then
            SetInputNumberAreaMessage = String.Empty
        Else
            SetInputNumberAreaMessage = strErrorMsg
        End If

    End Function
    ''' <summary>
    ''' Rebuilds the sheet from E_SENLAY. It resets the spread to one sheet with one template row
    ''' and column, then places each layout item at its 1-based l_row and l_col, growing rows,
    ''' columns and header rows as needed. The header cell gets the item name; the template data
    ''' cell gets font, size, bold, alignment, a label cell type and the item code as Tag.
    ''' Afterwards it boxes each record, spreads the 行番号 item over up to four rows, hides the
    ''' template rows and derives PageSize and the pager captions. Returns the query error text.
    ''' </summary>
    Public Function SetListLayout(ByRef pConnection As SqlClient.SqlConnection, ByRef State As Int16) As String
        '共通事項としての設定

        Dim strErrorMessage As String = String.Empty
        Dim spdInfoSize As Decimal = 12
        Dim spdInfoLittleSize As Decimal = 10

        Dim itmIndex As Int32
        Dim fontCodes() As String = {"ＭＳ Ｐゴシック", "serif"}

        mList.RenderCSSClass = True

        If mList.Sheets.Count > 1 Then
            For ListNum As Int32 = mList.Sheets.Count - 1 To 1 Step -1
                mList.Sheets.RemoveAt(ListNum)
            Next
            mList.ActiveSheetViewIndex = 0
        End If
        mList.CurrentPage = 0

        If Not mPagerBase Is Nothing Then
            mPagerBase.Visible = False
        End If

        With mList.ActiveSheetView
            .SpanModel.Clear()
            .AllowPage = True
            .PageSize = 1
            .RowCount = 1
            .ColumnCount = 1

            'Rowは一旦、1行とする
            .ColumnHeader.RowCount = 1
            .ColumnHeader.Rows(0).Height = .DefaultRowHeight - 5 '少し低めにしておかないと、見栄え的に、行の高さを合わせると外枠が高くなる

            'フォントを設定する
            With .ColumnHeader.Rows(0)
                ' レイアウトセル
                .Font.ClearDefaults()
                .Font.Size = New FontUnit(CType(spdInfoLittleSize, Double)) '（←ここで小さめの文字サイズを指定する）
                .Font.Names = fontCodes
                Dim lblText As New LabelCellType
                lblText.AllowWrap = False
                .CellType = lblText
            End With

            With .ColumnHeader.Cells(0, 0)
                .Font.ClearDefaults()
                .Text = String.Empty
                .Tag = enmListItem.未定義
            End With


            .AlternatingRows.Count = 1
            .AlternatingRows.Item(0).Border.BorderStyle = BorderStyle.NotSet

            .Rows(0).Height = .DefaultRowHeight

            .Columns(0).Width = .DefaultColumnWidth

            'フォントを設定する
            With .Columns(0)
                .Font.ClearDefaults()
                .Font.Size = New FontUnit(CType(spdInfoSize, Double))
                .Font.Names = fontCodes
                .Font.Bold = False
                .HorizontalAlign = HorizontalAlign.Left
                .VerticalAlign = VerticalAlign.Middle

            End With

            With .Cells(0, 0)
                .Font.ClearDefaults()
                .HorizontalAlign = HorizontalAlign.NotSet
                .Text = String.Empty
                .Note = String.Empty
            End With

        End With

        Dim strLayoutSql As String
        Dim tblLayout As DataTable

        strLayoutSql = "SELECT [l_itemcd], [l_itemdna]"
        strLayoutSql &= ", [l_col], [l_row], [l_haba], [l_takasa]"
        strLayoutSql &= ", [l_fsize], [l_bold], [l_font], [l_align]"
        strLayoutSql &= " FROM E_SENLAY"
        ' Items without a code or with a column below 1 are not read. When two items share a cell,
        ' the one read last wins.
        strLayoutSql &= " WHERE NOT ([l_itemcd] IS NULL) AND NOT ([l_itemcd] = '')"
        strLayoutSql &= " AND NOT ([l_col] IS NULL) AND [l_col] > 0"
        strLayoutSql &= " ORDER BY [l_row] ASC, [l_col] ASC;"

        tblLayout = GetTable(strLayoutSql, pConnection, strErrorMessage)

        If Not tblLayout Is Nothing Then

            With mList.ActiveSheetView
                Dim intPlaceRowStart As Int32 = Int32.MinValue
                Dim intPlaceColStart As Int32 = Int32.MinValue

                For ItemNum As Int32 = 0 To tblLayout.Rows.Count - 1
                    Dim fmtNumber As Globalization.DateTimeFormatInfo = GetFormatGG()
                    Dim layItem As enmListItem = enmListItem.未定義
                    Dim layItemcd As String = tblLayout.Rows(ItemNum)("l_itemcd").ToString

                    ' Any integer becomes an enmListItem, because VB does not check enum
                    ' conversions. A code outside the enum is therefore laid out with its header
                    ' text but never gets data text.
                    If TryIntegerParse(layItemcd, fmtNumber, itmIndex) Then
                        Try
                            layItem = CType(itmIndex, enmListItem)
                        Catch ex As Exception

                        End Try

                    End If

                    If layItem <> enmListItem.未定義 Then
                        '項目分の設定を実行
                        Dim GetColNumber As Int32
                        Dim GetRowNumber As Int32
                        Dim GetNumber As Int32
                        Dim GetString As String

                        ' The query guarantees l_col is positive. l_row is parsed, and a value
                        ' below 1 or one that does not parse lands on row 0.
                        GetColNumber = CInt(tblLayout.Rows(ItemNum).Item("l_col")) - 1
                        GetRowNumber = Int32.MinValue
                        layItemcd = tblLayout.Rows(ItemNum)("l_row").ToString
                        If TryIntegerParse(layItemcd, fmtNumber, GetRowNumber) Then
                            GetRowNumber -= 1
                        End If
                        If GetRowNumber < 0 Then
                            GetRowNumber = 0
                        End If

                        ' Remembers where the 行番号 item sits so it can later be spread over the
                        ' rows below it.
                        If layItem = enmListItem.行番号 Then
                            intPlaceRowStart = GetRowNumber
                            intPlaceColStart = GetColNumber
                        End If

                        'SheetViewの列幅確保
                        If GetColNumber >= .ColumnCount Then
                            .ColumnCount = GetColNumber + 1
                            .Columns.Item(GetColNumber).Font = .Columns(0).Font
                            .Columns.Item(GetColNumber).HorizontalAlign = .Columns(0).HorizontalAlign
                        End If
                        If GetRowNumber >= .RowCount Then
                            .RowCount = GetRowNumber + 1
                            .ColumnHeader.RowCount = GetRowNumber + 1
                            .ColumnHeader.Rows.Item(GetRowNumber).Height = .ColumnHeader.Rows(0).Height
                            .ColumnHeader.Rows.Item(GetRowNumber).Font = .ColumnHeader.Rows(0).Font
                            .ColumnHeader.Rows.Item(GetRowNumber).VerticalAlign = .ColumnHeader.Rows(0).VerticalAlign
                            .ColumnHeader.Rows.Item(GetRowNumber).CellType = .ColumnHeader.Rows(0).CellType
                        End If
                        .ColumnHeader.Cells(GetRowNumber, GetColNumber).Text = String.Empty
                        .ColumnHeader.Cells(GetRowNumber, GetColNumber).Tag = enmListItem.未定義

                        layItemcd = tblLayout.Rows(ItemNum)("l_haba").ToString
                        ' l_haba and l_takasa set the pixel width and height only when they parse;
                        ' the header font is then fitted to that width.
                        If TryIntegerParse(layItemcd, fmtNumber, GetNumber) Then .Columns.Item(GetColNumber).Width = GetNumber

                        layItemcd = tblLayout.Rows(ItemNum)("l_takasa").ToString
                        If TryIntegerParse(layItemcd, fmtNumber, GetNumber) Then .Rows.Item(GetRowNumber).Height = GetNumber

                        GetString = tblLayout.Rows(ItemNum)("l_itemdna").ToString
                        .ColumnHeader.Cells(GetRowNumber, GetColNumber).Text = GetString
                        .ColumnHeader.Cells(GetRowNumber, GetColNumber).Font.Size = SetListLayout_SetFitFont(spdInfoLittleSize, .Columns.Item(GetColNumber).Width, GetString.Length)

                        With .Cells(GetRowNumber, GetColNumber)
                            GetString = tblLayout.Rows(ItemNum)("l_font").ToString.Trim
                            If GetString.Length > 0 Then .Font.Names = New String() {GetString}

                            Dim decSize As Decimal
                            layItemcd = tblLayout.Rows(ItemNum)("l_fsize").ToString
                            ' A size of 0 or below keeps the column's font size.
                            If Decimal.TryParse(layItemcd, Globalization.NumberStyles.Float, fmtNumber, decSize) Then
                                If decSize > Decimal.Zero Then
                                    .Font.Size = New FontUnit(CType(decSize, Double))
                                End If
                            End If

                            layItemcd = tblLayout.Rows(ItemNum)("l_bold").ToString
                            If TryIntegerParse(layItemcd, fmtNumber, GetNumber) Then
                                .Font.Bold = (GetNumber <> 0)
                            End If

                            layItemcd = tblLayout.Rows(ItemNum)("l_align").ToString
                            If TryIntegerParse(layItemcd, fmtNumber, GetNumber) Then
                                ' 0 centres, 1 aligns left, 2 aligns right; any other value keeps
                                ' the column alignment.
                                Select Case GetNumber
                                    Case 0
                                        .HorizontalAlign = HorizontalAlign.Center
                                    Case 1
                                        .HorizontalAlign = HorizontalAlign.Left
                                    Case 2
                                        .HorizontalAlign = HorizontalAlign.Right
                                End Select
                            End If

                            .Tag = layItem

                            Dim lblText As New LabelCellType
                            lblText.AllowWrap = False
                            .CellType = lblText
                        End With

                        '外Headerのセルタイプ反映
                        .ColumnHeader.Cells(GetRowNumber, GetColNumber).CellType = .Cells(GetRowNumber, GetColNumber).CellType
                    End If

                Next

                ' One alternating-row style per template row, so the pattern repeats for every
                ' record. The first row gets a top border, the last a bottom border and every row
                ' left and right borders, which boxes each multi-row record; a single template row
                ' gets all four.
                .AlternatingRows.Count = .ColumnHeader.RowCount
                For AltRowNum As Int32 = 0 To .AlternatingRows.Count - 1
                    If AltRowNum = 0 Or .ColumnHeader.RowCount = 1 Then
                        With .AlternatingRows.Item(AltRowNum).Border
                            .BorderStyleTop = BorderStyle.Solid
                            .BorderSizeTop = 1
                            .BorderColorTop = Drawing.Color.Black
                        End With
                    End If
                    If (AltRowNum = (.AlternatingRows.Count - 1)) Or (.ColumnHeader.RowCount = 1) Then
                        With .AlternatingRows.Item(AltRowNum).Border
                            .BorderStyleBottom = BorderStyle.Solid
                            .BorderSizeBottom = 1
                            .BorderColorBottom = Drawing.Color.Black
                        End With
                    End If
                    With .AlternatingRows.Item(AltRowNum).Border
                        .BorderStyleLeft = BorderStyle.Solid
                        .BorderSizeLeft = 1
                        .BorderColorLeft = Drawing.Color.Black
                        .BorderStyleRight = BorderStyle.Solid
                        .BorderSizeRight = 1
                        .BorderColorRight = Drawing.Color.Black
                    End With
                    With .AlternatingRows.Item(AltRowNum)
                        .Locked = True
                        .VerticalAlign = VerticalAlign.Middle
                    End With
                Next

                ' Runs only when a 行番号 item was placed.
                If (intPlaceColStart >= 0) And (intPlaceRowStart >= 0) Then
                    '行番号系項目の有無が設定されていれば、それを拡張させる
                    Dim intHaveDataItem As Int32 = Math.Min(.ColumnHeader.RowCount - intPlaceRowStart, 4)
                    Dim itmHaveRow() As enmListItem = Nothing
                    ' State 0 places 行番号行 in the first row only and leaves the others 未定義, so only
                    ' the line number is shown.
                    If State = 0 Then
                        'Postbackした状態から登録可否状況で可視状態が切り替わることは無いので、
                        '処理制御の対象とはしない
                        ReDim itmHaveRow(intHaveDataItem - 1)
                        itmHaveRow(0) = enmListItem.行番号行
                        For DataNum As Int32 = 1 To itmHaveRow.Length - 1
                            itmHaveRow(DataNum) = enmListItem.未定義
                        Next

                    Else
                        Dim bolIsPlaceBook As Boolean
                        Dim useBookNumber As Int32 = 1
                        Dim dmpUseTownCode As Int32 = Int32.MinValue
                        Dim dmpUseAddCodeEda As Int32 = Int32.MinValue
                        ' Only the book-number flag is used here. If the settings cannot be read,
                        ' useBookNumber stays 1, the value of FLAG_VIEW_DISPLAY.
                        GetFlagShowAndUseKey(pConnection, strErrorMessage, useBookNumber, dmpUseTownCode, dmpUseAddCodeEda)
                        bolIsPlaceBook = (useBookNumber = FLAG_VIEW_DISPLAY)

                        If bolIsPlaceBook Then
                            Select Case intHaveDataItem
                                Case 1
                                    ReDim itmHaveRow(0)
                                    itmHaveRow(0) = enmListItem.行番号区簿頁行
                                Case 2
                                    ReDim itmHaveRow(1)
                                    itmHaveRow(0) = enmListItem.行番号区簿
                                    itmHaveRow(1) = enmListItem.行番号頁行
                                Case 3
                                    ReDim itmHaveRow(2)
                                    itmHaveRow(0) = enmListItem.行番号区簿
                                    itmHaveRow(1) = enmListItem.行番号頁
                                    itmHaveRow(2) = enmListItem.行番号行
                                Case Else
                                    ReDim itmHaveRow(3)
                                    itmHaveRow(0) = enmListItem.行番号区
                                    itmHaveRow(1) = enmListItem.行番号簿
                                    itmHaveRow(2) = enmListItem.行番号頁
                                    itmHaveRow(3) = enmListItem.行番号行
                            End Select

                        Else
                            ' Without the book number the split uses at most three rows, so a
                            ' fourth row below the item gets no row-number tag.
                            Select Case intHaveDataItem
                                Case 1
                                    ReDim itmHaveRow(0)
                                    itmHaveRow(0) = enmListItem.行番号区頁行
                                Case 2
                                    ReDim itmHaveRow(1)
                                    itmHaveRow(0) = enmListItem.行番号区
                                    itmHaveRow(1) = enmListItem.行番号頁行
                                Case Else
                                    ReDim itmHaveRow(2)
                                    itmHaveRow(0) = enmListItem.行番号区
                                    itmHaveRow(1) = enmListItem.行番号頁
                                    itmHaveRow(2) = enmListItem.行番号行
                            End Select
                        End If

                    End If

                    ' The rows under the item repeat its header text and font before the header
                    ' span merges them into one cell.
                    Dim ColSheet As ColumnHeader = .ColumnHeader
                    For ItemNum As Int32 = 1 To itmHaveRow.Length - 1
                        ColSheet.Cells(intPlaceRowStart + ItemNum, intPlaceColStart).Text = ColSheet.Cells(intPlaceRowStart, intPlaceColStart).Text
                        ColSheet.Cells(intPlaceRowStart + ItemNum, intPlaceColStart).Font = ColSheet.Cells(intPlaceRowStart, intPlaceColStart).Font
                    Next
                    ColSheet = Nothing

                    .ColumnHeaderSpanModel.Add(intPlaceRowStart, intPlaceColStart, itmHaveRow.Length, 1)

                    For ItemNum As Int32 = 0 To itmHaveRow.Length - 1
                        If ItemNum > 0 Then
                            .Cells(intPlaceRowStart + ItemNum, intPlaceColStart).Font = .Cells(intPlaceRowStart, intPlaceColStart).Font
                            .Cells(intPlaceRowStart + ItemNum, intPlaceColStart).HorizontalAlign = .Cells(intPlaceRowStart, intPlaceColStart).HorizontalAlign
                        End If
                        .Cells(intPlaceRowStart + ItemNum, intPlaceColStart).Tag = itmHaveRow(ItemNum)
                        .Cells(intPlaceRowStart + ItemNum, intPlaceColStart).CellType = .Cells(intPlaceRowStart, intPlaceColStart).CellType
                    Next

                    ' Only state 0 merges the data cells as well; WriteSaveData copies spans found
                    ' on the template rows into each record. Earlier data spans are cleared first.
                    If (State = 0) AndAlso (itmHaveRow.Length > 1) Then
                        '行番号系項目が複数行の場合、データ側のセルも結合させる
                        Dim SpModel As ISheetSpanModel = .SpanModel
                        SpModel.Clear()
                        SpModel.Add(intPlaceRowStart, intPlaceColStart, itmHaveRow.Length, 1)
                    End If

                End If



                For ColStack As Int32 = 0 To .ColumnCount - 1
                    .Columns(ColStack).Resizable = False
                Next
                ' Template rows are hidden; WriteSaveData appends visible copies below them.
                For RowStack As Int32 = 0 To .RowCount - 1
                    .Rows(RowStack).Resizable = False
                    .Rows(RowStack).Visible = False
                Next

                ' PageSize is rounded down to whole records: a limit of 50 with 3 header rows
                ' gives 48 rows, that is 16 records. A limit not above the header-row count gives
                ' one record per page.
                Dim limitRowCount As Int32 = GetLimitRowCount()
                If limitRowCount > .ColumnHeader.RowCount Then
                    .PageSize = (limitRowCount \ .ColumnHeader.RowCount) * .ColumnHeader.RowCount
                Else
                    .PageSize = .ColumnHeader.RowCount
                End If

                If Not mPagerBase Is Nothing Then
                    Dim numRowCount As Int32 = .PageSize \ .ColumnHeader.RowCount '規定Row数を内容で
                    ' The "@" in the button captions becomes the number of records per page.
                    mPagerPrev.Text = BUTTON_TEXT_PREV.Replace("@", numRowCount.ToString)
                    mPagerNext.Text = BUTTON_TEXT_NEXT.Replace("@", numRowCount.ToString)
                End If

            End With

            tblLayout.Clear()
            tblLayout.Dispose()
            tblLayout = Nothing
        End If

        SetListLayout = strErrorMessage

    End Function

    Public Sub SaveSessionInt(ByVal strName As String, ByVal intValue As Int32)
        Try
            Session.Item(strName) = intValue
        Catch ex As Exception

        End Try
    End Sub
    Public Sub SaveSessionStr(ByVal strName As String, ByVal strValue As String)
        Try
            Session.Item(strName) = strValue
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Shrinks a header font so the text fits its column. The width less 10 pixels is compared with
    ''' characters × points × 4/3, the points-to-pixels factor; if the text is too wide the size
    ''' becomes width / characters × 0.75. Example: width 60 and 6 characters at 10pt need 80 pixels
    ''' against 50, so the size becomes 50 / 6 × 0.75 = 6.25pt. Text that fits keeps the given size.
    ''' </summary>
    Private Function SetListLayout_SetFitFont(ByVal decSize As Decimal, ByVal intWidth As Int32, ByVal dblNumChars As Double) As FontUnit
        Dim dblStandardFontSize As Double = Convert.ToDouble(decSize)
        Try
            Dim dblWidth As Double = CType(intWidth, Double) - 10
            If (dblNumChars * dblStandardFontSize * 1.3333333333333333) > dblWidth Then
                dblStandardFontSize = dblWidth / dblNumChars * 0.75
            End If

        Catch ex As Exception

        End Try
        SetListLayout_SetFitFont = New FontUnit(dblStandardFontSize)

    End Function
    '出力時のログ出力先設定
    Private Function SetLogDir() As String
        ' When no log folder is set, defaults to a "log" folder under the physical path of the
        ' page's folder. A missing folder is created and its full path stored. Returns the error
        ' text, or empty when the folder exists or was created.
        If mDirListLog Is Nothing Then
            mDirListLog = mList.Page.Server.MapPath(mList.Page.ResolveClientUrl(String.Empty))
            mDirListLog = Path.Combine(mDirListLog, "log")

        End If

        If Not Directory.Exists(mDirListLog) Then
            Dim strError As String = String.Empty
            Try
                Dim dirLogFolder As DirectoryInfo = Directory.CreateDirectory(mDirListLog)
                mDirListLog = dirLogFolder.FullName
            Catch ex As Exception
                strError = ex.Message
                If strError.Length = 0 Then strError = "閲覧ログの出力先ディレクトリ設定中にエラーが発生しました。"
            End Try
            If strError.Length > 0 Then
                SetLogDir = strError
                Exit Function
            End If
        End If


        SetLogDir = String.Empty
    End Function

    ''' <summary>
    ''' Fills a pick list with Value/Text pairs in blocks of 20 rows. Item n goes to row n mod 20
    ''' and column pair n \ 20, with the code on the left and the text on the right. Example: 45
    ''' items give 20 rows and 3 pairs (6 columns), and item 44 lands in row 4, columns 4 and 5.
    ''' Width and border of the first pair are copied to the others. An empty table gives 0 rows and
    ''' leaves the columns as they were.
    ''' </summary>
    Public Sub SetSelectItems(ByRef pList As FpSpread, ByRef pTable As DataTable, ByVal intIndex As Int32)
        If pTable.Rows.Count < 1 Then
            '内容0件なので、列を0件にし、終了
            pList.ActiveSheetView.RowCount = 0
            Exit Sub
        End If

        With pList.ActiveSheetView
            If pTable.Rows.Count >= 20 Then
                '行数は、最大まで
                .RowCount = 20
            Else
                '行数は、件数まで
                .RowCount = (pTable.Rows.Count - 1) Mod 20 + 1
            End If

            'Column数はselect件数を20で割り、小数点以下がある場合は繰り上げで加算する
            Dim Places As Int32 = (pTable.Rows.Count - 1) \ 20 + 1

            .ColumnCount = Places * 2

            Dim intColum As Int32
            Dim intRow As Int32

            '0.1列目、2,3=>4,5...の入力規制リスト列を設定する
            For ColStack As Int32 = 0 To Places - 1
                .Columns(ColStack * 2 + 0).Width = .Columns(0).Width
                .Columns(ColStack * 2 + 1).Width = .Columns(1).Width

                .Columns(ColStack * 2 + 0).HorizontalAlign = HorizontalAlign.Center
                .Columns(ColStack * 2 + 1).HorizontalAlign = HorizontalAlign.Left

                .Columns(ColStack * 2 + 0).VerticalAlign = VerticalAlign.Middle
                .Columns(ColStack * 2 + 1).VerticalAlign = VerticalAlign.Middle

                .Columns(ColStack * 2 + 0).Locked = True
                .Columns(ColStack * 2 + 1).Locked = True

                For RowStack As Int32 = 0 To .RowCount - 1
                    .Cells(RowStack, ColStack * 2 + 0).Border = .Cells(0, 0).Border
                    .Cells(RowStack, ColStack * 2 + 1).Border = .Cells(0, 1).Border

                Next

            Next

            Dim placeKey As Int32 = 0
            If intIndex = TABLE_AREA_町丁目 Then
                placeKey = mPlaceCodeTown
            Else
                placeKey = mPlaceCodeWard
            End If

            For DataNum As Int32 = 0 To pTable.Rows.Count - 1
                intRow = DataNum Mod 20
                intColum = DataNum \ 20

                '下記は、Select listを設定する部分
                .Cells(intRow, intColum * 2 + 0).Text = Me.GetCodeValueSetting(pTable.Rows(DataNum)("Value").ToString, placeKey)
                .Cells(intRow, intColum * 2 + 1).Text = pTable.Rows(DataNum)("Text").ToString
            Next

        End With
    End Sub

    ''' <summary>
    ''' Runs a search and builds the saved pages. For each ledger it switches the database, loads
    ''' the change, town and lookup tables, builds the WHERE, checks the counts against the limits,
    ''' fetches rows, drops persons already taken from an earlier ledger, and adds records through
    ''' ShowList_SetList; any failure stops the loop. Afterwards it writes the view and condition
    ''' logs, saves the list to the session or clears everything, and sets up the pager. Returns the
    ''' error text; notices such as nothing to show or over the limit go to pInfoMsg.
    ''' </summary>
    Public Function ShowList(ByVal strSQLWhere As String, ByVal bolAllShow As Boolean, ByVal bolAllEntry As Boolean, ByVal intPageCount As Int32, ByRef intSampling() As Int32, ByRef strLogData() As String, ByRef pInfoMsg As String, Optional ByVal strCssNameAdd As String = "", Optional ByVal strCssNameAddPage As String = "") As String
        'Save済テーブルクリア
        Me.mList.ActiveSheetView.RowCount = Me.mList.ActiveSheetView.ColumnHeader.RowCount
        ' Only memory is cleared here; the session keeps the previous list until SaveListSave
        ' writes over it or ClearList runs after a failure.
        Me.ClearListSave()

        '共通

        Dim bolState As Boolean = True
        Dim strErrorMsg As String = String.Empty
        Dim intMaxPage As Int32 = 0
        Dim intFlagShow() As Int32 = Nothing
        Dim strMarkText() As String = Nothing


        Dim dbConnection As SqlClient.SqlConnection = CreateConnection()
        strErrorMsg = OpenConnection(dbConnection)
        bolState = (strErrorMsg.Length = 0)

        ' Server time, or the web server clock when it cannot be read, becomes the time in the
        ' condition log.
        Dim datView As DateTime = DateTime.Now
        If bolState Then
            Dim sqlViewTime As String = "SELECT TOP 1 GetDate()AS[閲覧日時] FROM SENCOM;"
            Dim tblViewTime As DataTable = GetTable(sqlViewTime, dbConnection, Nothing)
            If Not tblViewTime Is Nothing Then
                If tblViewTime.Rows.Count > 0 Then datView = CDate(tblViewTime.Rows.Item(0)("閲覧日時"))
                tblViewTime.Clear()
                tblViewTime.Dispose()
                tblViewTime = Nothing

            End If
        End If

        If bolState Then
            '閲覧事項表示フラグ設定、取得済表示可能頁数設定、閲覧ログ出力先設定
            intFlagShow = GetSettingDetailed(dbConnection, False, strErrorMsg, intMaxPage, mDirListLog, mDateStyle)
            bolState = (Not intFlagShow Is Nothing)
        End If

        If bolState Then
            '表示フラグより、該当項目へのマーク文字と表示可否を設定する
            Dim intIndex As Int32
            ReDim strMarkText(intFlagShow.Length - 1)
            For intIndex = 0 To intFlagShow.Length - 1
                strMarkText(intIndex) = String.Empty
                ' In inspection way 2, the DV and 十一条 conditions get a "* " mark when set to
                ' DISPLAY; ShowList_SetList_SaveDataRow prefixes it to the birth date.
                If mInspectWay = 2 Then
                    Select Case intIndex
                        Case FLAG_SHOW_INDEX_DV該当, FLAG_SHOW_INDEX_十一条該当
                            '表示対象の場合、マークを表示
                            If intFlagShow(intIndex) = FLAG_VIEW_DISPLAY Then strMarkText(intIndex) = "*" & " "

                    End Select

                End If

                ' Way 2 with bolAllShow turns every flag into DISPLAY, and ways other than 1 turn
                ' EMPTY into NONE, so blank placeholders only occur in way 1.
                If bolAllShow And (mInspectWay = 2) Then
                    '全件表示の設定であれば、すべて表示対象とする
                    intFlagShow(intIndex) = FLAG_VIEW_DISPLAY
                End If

                '一般閲覧以外では、空行表示は非表示とする
                If (mInspectWay <> 1) Then
                    If intFlagShow(intIndex) = FLAG_VIEW_EMPTY Then
                        intFlagShow(intIndex) = FLAG_VIEW_NONE
                    End If
                End If

            Next
        End If

        If bolState Then
            ' In way 1 a positive max-page setting caps the pages already viewed; with a maximum
            ' of 5, intPageCount 5 is refused.
            If (mInspectWay = 1) AndAlso (intMaxPage > 0) Then
                If intPageCount >= intMaxPage Then
                    pInfoMsg = "閲覧可能頁数を超えています。"
                    bolState = False

                End If
            End If
        End If

        Dim intEntries() As Int32 = Nothing

        If bolState Then
            ' Way 2 with bolAllEntry searches every ledger returned by GetTableEntries; otherwise
            ' only the current ledger is searched.
            If (mInspectWay = 2) And (bolAllEntry) Then
                '全ての台帳を対象に確認する
                Dim tblEntries As DataTable = GetTableEntries(dbConnection, strErrorMsg)
                bolState = (Not tblEntries Is Nothing)
                If bolState Then
                    Try
                        ' An empty entry table gives an empty array, so no ledger is searched and
                        ' the result is nothing to show.
                        ReDim intEntries(tblEntries.Rows.Count - 1)
                        For intIndex As Int32 = 0 To intEntries.Length - 1
                            intEntries(intIndex) = CInt(tblEntries.Rows.Item(intIndex)("Value"))
                        Next
                    Catch ex As Exception
                        bolState = False
                        strErrorMsg = ex.Message
                        If strErrorMsg.Length = 0 Then strErrorMsg = "使用する台帳の確認中にエラーが発生しました。"
                    Finally
                        tblEntries.Clear()
                        tblEntries.Dispose()
                        tblEntries = Nothing
                    End Try
                End If
            Else
                '該当の台帳番号を設定
                intEntries = New Int32() {mEntryCount}
            End If
        End If


        If bolState Then
            Dim numOkIndex As Int32
            Dim intLimitRowDataCount As Int32          'Rowの表示件数
            '規定件数の設定
            intLimitRowDataCount = GetLimitRowDataCount() \ mList.ActiveSheetView.ColumnHeader.Rows.Count
            Dim tblChangesBooks As DataTable
            Dim strWhereAdd As String
            Dim tblAreaTown As DataTable
            Dim dtvAreaTown As DataView
            Dim tblTrans() As DataTable
            Dim dtvTrans() As DataView

            Dim dltReferCols As New ArrayList
            Dim sqlCountData As String

            Dim tblCount As DataTable

            Dim numDataCount As Int32           'DataCount取得用
            Dim strStateSql As String

            ' Counters are reset once here and accumulate over all ledgers.
            mListSave = New ArrayList
            mListPage = 0
            mListDataCount = 0

            For entryNum As Int32 = 0 To intEntries.Length - 1
                strWhereAdd = String.Empty
                tblChangesBooks = Nothing
                tblCount = Nothing
                tblAreaTown = Nothing
                ' The per-ledger tables are created fresh on each pass and disposed at its end.
                tblTrans = New DataTable(2) {}
                dtvAreaTown = Nothing
                dtvTrans = New DataView(2) {}

                If bolState Then
                    'イベント都度の台帳設定、セッション設定
                    strErrorMsg = Me.ChangeUseDB(intEntries(entryNum), dbConnection)
                    bolState = (strErrorMsg.Length = 0)
                End If
                If bolState Then
                    '異動事由テーブルを設定
                    tblChangesBooks = GetTableChanges(dbConnection, strErrorMsg)
                    bolState = (Not tblChangesBooks Is Nothing)
                End If

                If bolState Then
                    '変換テーブル編集用に抽出領域テーブルを全件取得し、登録しておく
                    tblAreaTown = GetTableArea(dbConnection, TABLE_AREA_町丁目, strErrorMsg)
                    bolState = (Not tblAreaTown Is Nothing)
                    If bolState Then
                        dtvAreaTown = New DataView(tblAreaTown)
                        dtvAreaTown.Sort = "Value"
                    End If
                End If
                If bolState Then
                    '変換テーブルを全取得
                    For TransNum As Int32 = 0 To tblTrans.Length - 1
                        tblTrans(TransNum) = GetTableTranslate(dbConnection, TransNum, strErrorMsg)
                        bolState = (Not tblTrans(TransNum) Is Nothing)
                        If bolState Then
                            dtvTrans(TransNum) = New DataView(tblTrans(TransNum))
                            dtvTrans(TransNum).Sort = "Value"
                        Else
                            Exit For
                        End If
                    Next
                End If

                If bolState Then
                    'WhereSQLを作成、抽出
                    '該当台帳共通where項目を追加する
                    strWhereAdd = Me.GetAreaSqlWhere
                    If strSQLWhere.Length > 0 Then
                        If strWhereAdd.Length = 0 Then
                            strWhereAdd = " WHERE "
                        Else
                            strWhereAdd &= " AND "
                        End If
                        strWhereAdd &= strSQLWhere
                    End If
                End If

                ' Way 1 excludes rows that meet a hidden condition directly in SQL.
                If bolState And (mInspectWay = 1) Then
                    '一般検索の場合、非表示の状態項目に該当するものを抽出対象外にする
                    strStateSql = Me.GetListStateWhereSql(intFlagShow)
                    If strStateSql.Length > 0 Then
                        strWhereAdd &= " AND " & strStateSql
                    End If
                End If

                '最初の頁を対象に絞り込む
                If bolState And (mInspectWay = 1) Then
                    ' Way 1 shows one page at a time. This query groups by district, book and page
                    ' in numeric order, and its first row gives the first page present, which is
                    ' then added to the WHERE; a NULL part becomes IS NULL through
                    ' ShowList_GetWhereValue. When no row qualifies the WHERE is left unchanged.
                    strStateSql = Me.GetListStateWhereSql(intFlagShow)

                    sqlCountData = "SELECT Min(CAST(d.[d_tou] AS Integer)) AS [投票区]"
                    sqlCountData &= ",Min(CAST(d.[d_bo] AS Integer)) AS [簿冊]"
                    sqlCountData &= ",Min(CAST(d.[d_pj] AS Integer)) AS [頁]"
                    sqlCountData &= " FROM E_SENDAI d"
                    sqlCountData &= strWhereAdd
                    If strStateSql.Length > 0 Then
                        If strWhereAdd.Length = 0 Then
                            sqlCountData &= " WHERE "
                        Else
                            sqlCountData &= " AND "
                        End If
                        sqlCountData &= strStateSql
                    End If
                    sqlCountData &= " GROUP BY d.[d_tou], d.[d_bo], d.[d_pj]"
                    sqlCountData &= " ORDER BY CAST(d.[d_tou] AS Integer) ASC"
                    sqlCountData &= ", CAST(d.[d_bo] AS Integer) ASC"
                    sqlCountData &= ", CAST(d.[d_pj] AS Integer) ASC"
                    sqlCountData &= ";"

                    tblCount = Me.GetTable(sqlCountData, dbConnection, strErrorMsg)
                    bolState = (Not tblCount Is Nothing)

                    '先頭の頁を対象に、WhereSQL更新
                    If bolState AndAlso (tblCount.Rows.Count > 0) Then
                        ' The numbers are formatted to the configured widths so they compare equal
                        ' to the stored text.
                        strWhereAdd &= " AND d.[d_tou]" & Me.ShowList_GetWhereValue(tblCount.Rows(0)("投票区"), mPlaceCodeWard)
                        strWhereAdd &= " AND d.[d_bo]" & Me.ShowList_GetWhereValue(tblCount.Rows(0)("簿冊"), mPlaceNumBook)
                        strWhereAdd &= " AND d.[d_pj]" & Me.ShowList_GetWhereValue(tblCount.Rows(0)("頁"), mPlaceNumPage)
                    End If

                    If Not tblCount Is Nothing Then
                        tblCount.Clear()
                        tblCount.Dispose()
                        tblCount = Nothing
                    End If

                End If

                numDataCount = 0
                If bolState Then
                    ' Over the global count limit, pInfoMsg is set and the loop stops. pInfoMsg
                    ' must not be Nothing here, since its length is read.
                    numDataCount = Me.CheckLimitDataGet(dbConnection, strWhereAdd, pInfoMsg)
                    bolState = (pInfoMsg.Length = 0)
                End If

                ' Checked only while no records exist yet. In way 3 a requested sample count
                ' replaces the row count, because only that many records will be shown.
                If bolState And (mListDataCount = 0) Then
                    '最初のDataの場合、抽出数を確認
                    If mInspectWay = 3 AndAlso intSampling(0) <> Int32.MaxValue Then
                        '抽出件数の指定がある場合、その件数で確認する
                        numDataCount = intSampling(0)
                    End If
                    bolState = Me.ShowList_CheckDataCount(mListDataCount, numDataCount, intLimitRowDataCount, pInfoMsg)
                End If

                If bolState Then
                    'データ取得
                    tblCount = Me.GetTable(Me.ShowList_GetListSql(strWhereAdd, intEntries(entryNum)), dbConnection, strErrorMsg)

                    bolState = (Not tblCount Is Nothing)
                End If

                ' For later ledgers, rows whose 個人番号 is already recorded are removed by a binary
                ' search over the sorted list, and the total is checked again. The list is sorted
                ' each time because new numbers are appended after every ledger.
                If bolState AndAlso (dltReferCols.Count > 0) Then
                    '重複該当行があれば、削除を行う
                    numOkIndex = 0
                    dltReferCols.Sort()
                    Do While (numOkIndex < tblCount.Rows.Count)
                        If dltReferCols.BinarySearch(tblCount.Rows(numOkIndex)("個人番号").ToString) >= 0 Then
                            '重複データがあるので、データを削除
                            tblCount.Rows.RemoveAt(numOkIndex)
                        Else
                            numOkIndex += 1
                        End If
                    Loop
                    bolState = Me.ShowList_CheckDataCount(mListDataCount, tblCount.Rows.Count, intLimitRowDataCount, pInfoMsg)
                End If

                If bolState Then
                    '取得Dataを元にし、表示Dataを作成
                    pInfoMsg = Me.ShowList_SetList(tblCount, tblChangesBooks, tblAreaTown, dtvAreaTown, tblTrans, dtvTrans, intFlagShow, strMarkText, intSampling, intLimitRowDataCount)

                    bolState = (pInfoMsg.Length = 0)
                End If

                ' Records the 個人番号 of every fetched row, shown or not, and only when several
                ' ledgers are searched.
                If bolState And (intEntries.Length > 1) Then
                    '複数台帳の場合、重複データ発生防止のため、抽出済みの個人番号を登録する
                    For DataNum As Int32 = 0 To tblCount.Rows.Count - 1

                        '個人番号を記録
                        dltReferCols.Add(tblCount.Rows(DataNum)("個人番号").ToString)

                    Next

                End If

                If Not tblCount Is Nothing Then
                    tblCount.Clear()
                    tblCount.Dispose()
                    tblCount = Nothing
                End If


                For TransNum As Int32 = 0 To tblTrans.Length - 1
                    If Not tblTrans(TransNum) Is Nothing Then
                        dtvTrans(TransNum).Dispose()
                        dtvTrans(TransNum) = Nothing
                        tblTrans(TransNum).Clear()
                        tblTrans(TransNum).Dispose()
                        tblTrans(TransNum) = Nothing
                    End If
                Next
                If Not tblAreaTown Is Nothing Then
                    dtvAreaTown.Dispose()
                    dtvAreaTown = Nothing
                    tblAreaTown.Clear()
                    tblAreaTown.Dispose()
                    tblAreaTown = Nothing
                End If

                If Not tblChangesBooks Is Nothing Then
                    tblChangesBooks.Clear()
                    tblChangesBooks.Dispose()
                    tblChangesBooks = Nothing
                End If

                If Not bolState Then
                    'エラーがあれば、複数台帳対応用のループから抜ける
                    Exit For
                End If

            Next

        End If

        If bolState Then
            ' A successful search with no records is reported through pInfoMsg but still counts as
            ' success, so the logs are written and the empty list is saved.
            If mListDataCount < 1 Then
                pInfoMsg = "表示する情報がありません。"
            End If
        End If


        CloseConnection(dbConnection)
        dbConnection = Nothing

        If bolState Then
            '閲覧ログ出力
            strErrorMsg = Me.WriteListLog()
            ' The condition log is only written when the view log succeeded.
            If strErrorMsg.Length < 1 Then strErrorMsg = Me.WriteConditionLog(strLogData, datView)
        End If

        If bolState Then
            Me.SaveListSave()
        Else
            '閲覧領域関連をクリア
            Me.ClearList()
        End If

        If bolState Then
            mList.CurrentPage = 0
            ' With more than one page the pager appears on the first page, with Prev disabled.
            If mListSave.Count > 1 Then
                mPagerBase.Visible = True
                mListBase.CssClass = "cssDivListBasePage"
                If strCssNameAddPage.Length > 0 Then
                    mListBase.CssClass &= " " & strCssNameAddPage
                End If

                mPagerPrev.Enabled = False
                mPagerNext.Enabled = True
                SetButtonCssClass(mPagerPrev)
                SetButtonCssClass(mPagerNext)


            Else
                If Not mPagerBase Is Nothing Then mPagerBase.Visible = False
                mListBase.CssClass = "cssDivListBase"
                If strCssNameAdd.Length > 0 Then
                    mListBase.CssClass &= " " & strCssNameAdd
                End If

            End If

        End If

        ShowList = strErrorMsg
    End Function
    ''' <summary>
    ''' Checks that existing plus new records stay within the limit; 90 + 11 against 100 fails. On
    ''' failure it sets the notice and resets the caller's count to 0 through the ByRef argument.
    ''' </summary>
    Private Function ShowList_CheckDataCount(ByRef intNowCount As Int32, ByRef intNewCount As Int32, ByRef intLimitCount As Int32, ByRef pInfoMsg As String) As Boolean
        ShowList_CheckDataCount = ((intNowCount + intNewCount) <= intLimitCount)
        If Not ShowList_CheckDataCount Then
            '制限を超えていた場合、Listに加工せず情報メッセージを出力 (かつ、数をリセット)
            pInfoMsg = "検索結果が " & intLimitCount.ToString("#,0", CultureInfo.InvariantCulture) & " 件を超えています。検索条件を確認してください。"
            intNowCount = 0
        End If
    End Function
    Private Function ShowList_GetListSql(ByRef strSqlWhere As String, ByRef intEntryCount As Int32) As String
        '内容テキストを取得する場合は項目を取得し、ORDER設定する
        ShowList_GetListSql = Me.GetDataSql(strSqlWhere, True, True, False, intEntryCount)
    End Function
    ''' <summary>
    ''' Gives " IS NULL" for DBNull, otherwise an equality with the value formatted to the given
    ''' width.
    ''' </summary>
    Private Function ShowList_GetWhereValue(ByRef pValue As Object, ByRef Place As Int32) As String
        If IsDBNull(pValue) Then
            ShowList_GetWhereValue = " IS NULL"
        Else
            ShowList_GetWhereValue = "='" & Me.GetCodeValueSetting(pValue.ToString, Place) & "'"
        End If
    End Function
    ''' <summary>
    ''' Chooses which fetched rows become records and in what order. Each row is DISPLAY unless a
    ''' condition it meets is set to NONE or EMPTY. Ordinary ways take every row from the start with
    ''' step 1. Way 3 samples intCount(0) records from 1-based position intCount(1), taking every
    ''' intCount(2)th row and wrapping around. Hidden rows are used up without a record, EMPTY rows
    ''' add a blank record, and a hidden pick moves on to the next unused displayable row.
    ''' </summary>
    Private Function ShowList_SetList(ByRef dltData As DataTable, ByRef dtlChanges As DataTable, ByRef dtlTown As DataTable, ByRef dvwTown As DataView, ByRef dtlTrans() As DataTable, ByRef dvwTrans() As DataView, ByRef intFlagShow() As Int32, ByRef strMarkText() As String, ByVal intCount() As Int32, ByRef intLimitDataCount As Int32) As String
        Dim dataNum As Int32

        ShowList_SetList = String.Empty
        'データがあるかチェック
        If dltData.Rows.Count < 1 Then
            'データがないので、処理は行わない
            Exit Function
        End If

        Dim numNowGetIndex As Int32
        Dim numNowDataIndex As Int32 '現在の表示済件数
        Dim numNowBreakLoop As Int32
        Dim bolGetCard As Boolean

        Dim numRemainCount As Int32
        Dim bolContinues() As Boolean
        Dim intFlags() As Int32

        ' Way 3 needs at least as many rows as the interval. A start beyond the row count is
        ' wrapped: with 10 rows, start 23 becomes 3.
        If (mInspectWay = 3) Then
            If (dltData.Rows.Count < intCount(2)) Then
                ShowList_SetList = "抽出間隔が大きすぎます。"
                Exit Function
            End If

            If (dltData.Rows.Count < intCount(1)) Then
                '開始位置が件数を超えている場合、件数内に収める
                While intCount(1) > dltData.Rows.Count()
                    intCount(1) -= dltData.Rows.Count
                End While
            End If

        End If

        Dim FormatJP As Globalization.DateTimeFormatInfo = GetFormatJP()
        Dim FormatGG As Globalization.DateTimeFormatInfo = GetFormatGG()

        ' intCount is an array, so these writes also change the caller's intSampling; after a
        ' non-sampling call it holds MaxValue, 0 and 1.
        If mInspectWay <> 3 Then
            '通常設定では必要数(この数が0になったらbreak)
            intCount(0) = Int32.MaxValue
            '通常設定では開始位置は0
            intCount(1) = 0
            '通常設定では1行ずつ読み込む
            intCount(2) = 1
        Else
            'intCount(1)の値は1引いてセット
            intCount(1) -= 1
            ' Makes the start 0-based; a start of 0 stays 0.
            If intCount(1) < 0 Then intCount(1) = 0
        End If

        numRemainCount = dltData.Rows.Count
        numNowDataIndex = 0
        ReDim bolContinues(numRemainCount - 1)
        For RowNum As Int32 = 0 To bolContinues.Length - 1
            bolContinues(RowNum) = False
        Next

        ReDim intFlags(dltData.Rows.Count - 1)
        For RowNum As Int32 = 0 To dltData.Rows.Count - 1
            intFlags(RowNum) = FLAG_VIEW_DISPLAY

            ' The first condition the row meets that is set to NONE or EMPTY decides its flag;
            ' conditions set to DISPLAY do not end the search.
            For ShowIndex As Int32 = 0 To intFlagShow.Length - 1
                If CBool(dltData.Rows.Item(RowNum).Item("条件該当" & ShowIndex.ToString)) Then
                    Select Case intFlagShow(ShowIndex)
                        Case FLAG_VIEW_NONE
                            intFlags(RowNum) = FLAG_VIEW_NONE
                            Exit For
                        Case FLAG_VIEW_EMPTY
                            intFlags(RowNum) = FLAG_VIEW_EMPTY
                            Exit For
                    End Select
                End If
            Next
        Next

        ' No more records can be requested than there are rows.
        If intCount(0) > numRemainCount Then intCount(0) = numRemainCount
        ' Starts one step before the start so that the first step lands on it. Way 3 with 10 rows,
        ' start 4 and step 3 visits index 3, 6, 9, then 2 and 5 after wrapping.
        numNowBreakLoop = intCount(1) - intCount(2)

        '1つも該当データに到達できなかった場合を考慮
        numNowGetIndex = numNowBreakLoop

        bolGetCard = True
        ' Stops when enough rows have been shown, when every candidate has been used
        ' (numRemainCount drops as hidden rows are consumed), or when the record limit is hit.
        Do While (numNowDataIndex < numRemainCount) And (numNowDataIndex < intCount(0)) And bolGetCard
            numNowBreakLoop += intCount(2)
            Do While numNowBreakLoop >= dltData.Rows.Count
                numNowBreakLoop -= dltData.Rows.Count
            Loop
            numNowGetIndex = numNowBreakLoop

            ' A hidden or empty row picked for the first time is marked used and lowers the
            ' remaining count; an empty row also yields its blank record and ends this step.
            If Not bolContinues(numNowGetIndex) And (intFlags(numNowGetIndex) <> FLAG_VIEW_DISPLAY) Then
                '表示対象外のデータの場合
                If intFlags(numNowGetIndex) = FLAG_VIEW_EMPTY Then
                    bolGetCard = (mListDataCount < intLimitDataCount)
                    If bolGetCard Then
                        '空行表示
                        Me.ShowList_SetList_SaveEmptyRow(dltData.Rows(numNowGetIndex))
                        mListDataCount += 1
                    End If
                End If

                If bolGetCard Then
                    bolContinues(numNowGetIndex) = True                  '処理済を設定
                    numRemainCount -= 1                                 '対象数減少
                    '空行はその位置で1件とする（次の表示データは次の歩進で）
                    If intFlags(numNowGetIndex) = FLAG_VIEW_EMPTY Then Continue Do
                End If

            End If

            ' For a pick that is used or not displayable, the search moves forward to the next
            ' unused displayable row, wrapping at the end; dataNum lets it wrap at most twice, so
            ' it ends even when none is left.
            dataNum = 0                             '念のため、無限ループに陥らないよう
            '次の表示対象データを探す
            Do While (bolContinues(numNowGetIndex) Or (intFlags(numNowGetIndex) <> FLAG_VIEW_DISPLAY)) And (dataNum < 2) And bolGetCard
                '見つかるまでIndexを加算する
                numNowGetIndex += 1
                If numNowGetIndex = dltData.Rows.Count Then
                    numNowGetIndex = 0
                    dataNum += 1
                End If
            Loop

            ' The row found is translated, saved as a record and marked used; only displayable
            ' rows raise numNowDataIndex.
            If Not bolContinues(numNowGetIndex) And bolGetCard Then
                bolGetCard = (mListDataCount < intLimitDataCount)
                If bolGetCard Then
                    '表示実施処理
                    Me.ShowList_SetList_SetTranslate(dltData.Rows(numNowGetIndex), dtlTown, dvwTown, dtlTrans, dvwTrans)
                    Me.ShowList_SetList_SaveDataRow(dltData.Rows(numNowGetIndex), strMarkText, dtlChanges, FormatJP, FormatGG)
                    mListDataCount += 1
                End If

                If intFlags(numNowGetIndex) = FLAG_VIEW_DISPLAY Then
                    'データ表示対象である場合は、表示数カウント
                    bolContinues(numNowGetIndex) = True
                    numNowDataIndex += 1
                End If


            End If

            ' Stopping at the record limit returns the notice and resets the total.
            If (Not bolGetCard) AndAlso (mListDataCount >= intLimitDataCount) Then
                ShowList_SetList = "検索結果が " & intLimitDataCount.ToString("#,0", CultureInfo.InvariantCulture) & " 件を超えています。検索条件を確認してください。"
                mListDataCount = 0
                Exit Function
            End If

        Loop

        ' Draws the current page, which ShowList keeps at 0, so after the last ledger the sheet
        ' shows the first page.
        If (mListSave.Count > 0) And bolGetCard Then
            'データがすべて保存された状態とするため
            Me.WriteSaveData(CType(mListSave.Item(mListPage), ArrayList))
        End If

    End Function
    ''' <summary>
    ''' Blank record: the key array keeps only district, book and page, and the text grid is left
    ''' unfilled.
    ''' </summary>
    Private Sub ShowList_SetList_SaveEmptyRow(ByRef dtrRow As DataRow)
        ShowList_SetList_SaveDataRow(True, dtrRow, Nothing, Nothing, Nothing, Nothing)
    End Sub
    ''' <summary>
    ''' Fills the empty name columns from the lookup tables through views sorted on Value. A code
    ''' that is not found leaves its name empty, and any exception is ignored.
    ''' </summary>
    Private Sub ShowList_SetList_SetTranslate(ByRef dtrRow As DataRow, ByRef dtlTown As DataTable, ByRef dvwTown As DataView, ByRef dtlTrans() As DataTable, ByRef dvwTrans() As DataView)
        Try
            Dim IndexDVI As Int32
            IndexDVI = dvwTown.Find(dtrRow("町丁目コード"))
            If IndexDVI >= 0 Then dtrRow("町丁目") = dtlTown.Rows(IndexDVI)("Text")

            IndexDVI = dvwTrans(TABLE_TRANS_性別).Find(dtrRow("性別コード"))
            If IndexDVI >= 0 Then dtrRow("性別") = dtlTrans(TABLE_TRANS_性別).Rows(IndexDVI)("Text")

            IndexDVI = dvwTrans(TABLE_TRANS_続柄).Find(dtrRow("続柄コード"))
            If IndexDVI >= 0 Then dtrRow("続柄") = dtlTrans(TABLE_TRANS_続柄).Rows(IndexDVI)("Text")

            IndexDVI = dvwTrans(TABLE_TRANS_属性).Find(dtrRow("属性コード"))
            If IndexDVI >= 0 Then dtrRow("属性") = dtlTrans(TABLE_TRANS_属性).Rows(IndexDVI)("Text")
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Appends one record to the last page block, adding a block first when it is full. The key
    ''' array holds view time HHmmss, ledger number, district, book, page and line; a blank record
    ''' gets only district, book and page. For a normal record each template cell's Tag chooses its
    ''' text, and unmatched Tags or failures leave an empty string.
    ''' </summary>
    Private Sub ShowList_SetList_SaveDataRow(ByRef bolEmpty As Boolean, ByRef dtrRow As DataRow, ByRef strMarkText() As String, ByRef dtlChanges As DataTable, ByRef FormatJP As Globalization.DateTimeFormatInfo, ByRef FormatGG As Globalization.DateTimeFormatInfo)
        Dim strValueCode As String

        Dim dtlChangeText As ArrayList
        Dim alsRow() As String
        Dim alsChange() As String

        Dim dmpDate As DateTime
        Dim intAge As Int32

        '-----------------------------------
        '　一覧表示用データを作成
        '-----------------------------------
        '最後のBlockに空きがあれば、そこに
        '空きがない場合は、新Blockを追加
        Me.ShowList_SetList_SaveDataRow_SetSaveTable()

        Dim strGetText As String(,)
        Dim strGetValue() As String

        Dim dtlSaveList As ArrayList = CType(mListSave(mListSave.Count - 1), ArrayList)
        strGetText = New String(mList.ActiveSheetView.ColumnHeader.Rows.Count - 1, mList.ActiveSheetView.Columns.Count - 1) {}
        strGetValue = New String(5) {}

        If Not bolEmpty Then
            '検索時刻
            Try
                ' A view time that cannot be read falls back to the web server clock.
                strGetValue(TAG_INDEX_閲覧時刻) = CDate(dtrRow("閲覧日時")).ToString("HHmmss", FormatGG)
            Catch ex As Exception
                strGetValue(TAG_INDEX_閲覧時刻) = DateTime.Now.ToString("HHmmss", FormatGG)
            End Try
            '台帳番号
            strGetValue(TAG_INDEX_台帳番号) = dtrRow("台帳番号").ToString
        End If
        '投票区
        strGetValue(TAG_INDEX_投票区) = dtrRow("投票区").ToString
        '簿冊番号
        strGetValue(TAG_INDEX_簿冊番号) = dtrRow("簿冊番号").ToString
        '頁番号
        strGetValue(TAG_INDEX_頁番号) = dtrRow("頁番号").ToString
        '行番号
        If Not bolEmpty Then strGetValue(TAG_INDEX_行番号) = dtrRow("行番号").ToString

        If Not bolEmpty Then

            Dim strBaseName As String
            Dim fmtString As Globalization.DateTimeFormatInfo = GetFormatGG()
            Dim tmpNumber As Int32
            ' District, book, page and line are parsed as integers to drop leading zeros, so 01,
            ' 02, 003 and 015 become 1-2-3-15 for 行番号区簿頁行; a part that does not parse becomes
            ' empty.
            For RowNum As Int32 = 0 To mList.ActiveSheetView.ColumnHeader.Rows.Count - 1
                alsRow = New String(3) {}
                For ItemNum As Int32 = 0 To alsRow.Length - 1
                    Select Case ItemNum
                        Case 0
                            strBaseName = "投票区"
                        Case 1
                            strBaseName = "簿冊番号"
                        Case 2
                            strBaseName = "頁番号"
                        Case Else
                            strBaseName = "行番号"
                    End Select
                    strValueCode = dtrRow(strBaseName).ToString
                    If TryIntegerParse(strValueCode, fmtString, tmpNumber) Then
                        alsRow(ItemNum) = tmpNumber.ToString
                    Else
                        alsRow(ItemNum) = String.Empty
                    End If
                Next

                ' Only the first matching change is used for the 異動日 and 異動事由 cells.
                dtlChangeText = Me.GetChangesText(dtrRow, dtlChanges, True, FormatJP, FormatGG)
                alsChange = CType(dtlChangeText(0), String())

                For ColNum As Int32 = 0 To mList.ActiveSheetView.Columns.Count - 1
                    Try
                        Select Case DirectCast(mList.ActiveSheetView.Cells(RowNum, ColNum).Tag, enmListItem)
                            Case enmListItem.行番号区簿頁行
                                strGetText(RowNum, ColNum) = alsRow(0) & "-" & alsRow(1) & "-" & alsRow(2) & "-" & alsRow(3)

                            Case enmListItem.行番号区頁行
                                strGetText(RowNum, ColNum) = alsRow(0) & "-" & alsRow(2) & "-" & alsRow(3)

                            Case enmListItem.行番号区簿
                                strGetText(RowNum, ColNum) = alsRow(0) & "-" & alsRow(1)

                            Case enmListItem.行番号頁行
                                strGetText(RowNum, ColNum) = alsRow(2) & "-" & alsRow(3)

                            Case enmListItem.行番号区
                                strGetText(RowNum, ColNum) = alsRow(0)

                            Case enmListItem.行番号簿
                                strGetText(RowNum, ColNum) = alsRow(1)

                            Case enmListItem.行番号頁
                                strGetText(RowNum, ColNum) = alsRow(2)

                            Case enmListItem.行番号行
                                strGetText(RowNum, ColNum) = alsRow(3)

                            Case enmListItem.カナ氏名
                                strGetText(RowNum, ColNum) = dtrRow("カナ氏名").ToString

                            Case enmListItem.漢字氏名
                                strGetText(RowNum, ColNum) = dtrRow("漢字氏名").ToString

                            Case enmListItem.性別
                                strGetText(RowNum, ColNum) = dtrRow("性別").ToString

                            Case enmListItem.生年月日
                                strValueCode = dtrRow("生年月日").ToString
                                If TryDateParse(strValueCode, fmtString, dmpDate) Then
                                    strGetText(RowNum, ColNum) = Me.ShowList_SetList_SaveDataRow_GetDateText(dmpDate, FormatJP)
                                End If

                                ' Only the first condition the row meets is applied, even when its
                                ' mark is empty.
                                If Not strMarkText Is Nothing Then
                                    For ConditionNum As Int32 = 0 To strMarkText.Length - 1
                                        If CBool(dtrRow("条件該当" & ConditionNum.ToString)) Then
                                            strGetText(RowNum, ColNum) = strMarkText(ConditionNum) & strGetText(RowNum, ColNum)
                                            Exit For
                                        End If
                                    Next
                                End If

                            Case enmListItem.年齢
                                strValueCode = dtrRow("生年月日").ToString
                                If TryDateParse(strValueCode, fmtString, dmpDate) Then
                                    ' Age on mEntryDay is the year difference, less one when the
                                    ' birthday falls in a later month or later in the same month.
                                    intAge = mEntryDay.Year - dmpDate.Year
                                    If (mEntryDay.Month = dmpDate.Month And mEntryDay.Day < dmpDate.Day) Or mEntryDay.Month < dmpDate.Month Then intAge -= 1

                                    strGetText(RowNum, ColNum) = intAge.ToString
                                End If

                            Case enmListItem.個人番号
                                strGetText(RowNum, ColNum) = dtrRow("個人番号").ToString

                            Case enmListItem.世帯コード
                                strGetText(RowNum, ColNum) = dtrRow("世帯コード").ToString

                            Case enmListItem.続柄
                                strGetText(RowNum, ColNum) = dtrRow("続柄").ToString

                            Case enmListItem.町丁目
                                strGetText(RowNum, ColNum) = dtrRow("町丁目").ToString

                            Case enmListItem.現住所1
                                strGetText(RowNum, ColNum) = dtrRow("現住所1").ToString

                            Case enmListItem.現住所2
                                strGetText(RowNum, ColNum) = dtrRow("現住所2").ToString

                            Case enmListItem.属性
                                strGetText(RowNum, ColNum) = dtrRow("属性").ToString

                            Case enmListItem.異動日
                                strGetText(RowNum, ColNum) = alsChange(1)

                            Case enmListItem.異動事由
                                strGetText(RowNum, ColNum) = alsChange(0)

                            Case enmListItem.異動先自治体コード
                                strGetText(RowNum, ColNum) = dtrRow("異動先自治体コード").ToString

                            Case enmListItem.異動先住所1
                                strGetText(RowNum, ColNum) = dtrRow("異動先住所1").ToString

                            Case enmListItem.異動先住所2
                                strGetText(RowNum, ColNum) = dtrRow("異動先住所2").ToString

                        End Select

                    Catch ex As Exception

                    End Try

                    If strGetText(RowNum, ColNum) Is Nothing Then
                        strGetText(RowNum, ColNum) = String.Empty
                    End If
                Next

                dtlChangeText.Clear()
                dtlChangeText = Nothing

            Next
        End If

        ' Text grid first, then keys: the pair order every reader of mListSave expects.
        dtlSaveList.Add(strGetText)
        dtlSaveList.Add(strGetValue)

    End Sub
    Private Sub ShowList_SetList_SaveDataRow(ByRef dtrRow As DataRow, ByRef strMarkText() As String, ByRef dtlChanges As DataTable, ByRef FormatJP As Globalization.DateTimeFormatInfo, ByRef FormatGG As Globalization.DateTimeFormatInfo)
        Me.ShowList_SetList_SaveDataRow(False, dtrRow, strMarkText, dtlChanges, FormatJP, FormatGG)
    End Sub
    ''' <summary>
    ''' Formats a date by mDateStyle with FormatJP's eras. INITIAL_DOT replaces 明治, 大正, 昭和 or 平成
    ''' with M, T, S or H and leaves other era names whole. TOWCHAR_DOT keeps the full era name with
    ''' dots, and TOWCHAR_TEXT uses 年月日 without leading zeros. Any other style, including the
    ''' default ONECHAR_DOT, keeps the era's first character and the text after the slash, so
    ''' 平成/yy.MM.dd becomes 平yy.MM.dd.
    ''' </summary>
    Private Function ShowList_SetList_SaveDataRow_GetDateText(ByRef DateValue As DateTime, ByRef FormatJP As Globalization.DateTimeFormatInfo) As String
        Select Case mDateStyle
            Case FLAG_DATE_INITIAL_DOT
                Dim Normal As String = DateValue.ToString("ggyy.MM.dd", FormatJP)
                If Normal.IndexOf("明治") >= 0 Then
                    ShowList_SetList_SaveDataRow_GetDateText = Normal.Replace("明治", "M")

                ElseIf Normal.IndexOf("大正") >= 0 Then
                    ShowList_SetList_SaveDataRow_GetDateText = Normal.Replace("大正", "T")

                ElseIf Normal.IndexOf("昭和") >= 0 Then
                    ShowList_SetList_SaveDataRow_GetDateText = Normal.Replace("昭和", "S")

                ElseIf Normal.IndexOf("平成") >= 0 Then
                    ShowList_SetList_SaveDataRow_GetDateText = Normal.Replace("平成", "H")

                Else
                    ShowList_SetList_SaveDataRow_GetDateText = Normal
                End If

            Case FLAG_DATE_TOWCHAR_DOT
                ShowList_SetList_SaveDataRow_GetDateText = DateValue.ToString("ggyy.MM.dd", FormatJP)

            Case FLAG_DATE_TOWCHAR_TEXT
                ShowList_SetList_SaveDataRow_GetDateText = DateValue.ToString("ggy年M月d日", FormatJP)

            Case Else
                Dim Normal As String = DateValue.ToString("gg/yy.MM.dd", FormatJP)
                ShowList_SetList_SaveDataRow_GetDateText = Normal.Substring(0, 1) & Normal.Substring(Normal.IndexOf("/"c) + 1)

        End Select

    End Function
    ''' <summary>
    ''' Opens a new block when none exists or the last one holds a full page of records; PageSize 48
    ''' with 3 header rows allows 16 records per block.
    ''' </summary>
    Private Sub ShowList_SetList_SaveDataRow_SetSaveTable()
        Dim bolSetNewTable As Boolean = True
        If mListSave.Count > 0 Then
            bolSetNewTable = (CType(mListSave(mListSave.Count - 1), ArrayList).Count \ 2) >= (mList.ActiveSheetView.PageSize \ mList.ActiveSheetView.ColumnHeader.Rows.Count)
        End If

        If bolSetNewTable Then
            mListSave.Add(New ArrayList)
        End If
    End Sub

    ''' <summary>
    ''' Appends the search conditions to SC&lt;apply day&gt;_&lt;count&gt;_&lt;inspect count&gt;.log
    ''' in Shift-JIS. Nothing is written when logging is off or there is no data. The line holds the
    ''' log keys, start day, view time, ledger number and the items. Returns the error text, or
    ''' empty.
    ''' </summary>
    Private Function WriteConditionLog(ByVal strData() As String, ByRef datTime As DateTime) As String
        If Not Me.IsLogger Then
            'ログ出力なし
            WriteConditionLog = String.Empty
            Exit Function
        End If

        If strData Is Nothing Then
            '出力するデータが１つもない場合
            WriteConditionLog = String.Empty
            Exit Function
        End If

        If strData.Length < 1 Then
            '出力するデータが１つもない場合
            WriteConditionLog = String.Empty
            Exit Function
        End If

        Dim strErrorMessage As String

        'ディレクトリがない場合は、ディレクトリを作成する
        strErrorMessage = Me.SetLogDir

        If strErrorMessage.Length > 0 Then
            WriteConditionLog = strErrorMessage
            Exit Function
        End If

        '指定転記事項転記
        For ItemNum As Int32 = 0 To strData.Length - 1 Step 2
            ' Items at even positions are bracketed in place, which also changes the caller's
            ' array; a name and value pair becomes [name],value in the line.
            strData(ItemNum) = "[" & strData(ItemNum) & "]"
        Next

        Dim strLogDate() As String = {mApplyDayString, mApplyCount.ToString("000"), mInspectCount.ToString("000")}
        Dim strLogPath As String = Path.Combine(mDirListLog, "SC" & String.Join("_", strLogDate) & ".log")

        Try
            Using swLog As New StreamWriter(strLogPath, True, System.Text.Encoding.GetEncoding("shift-jis"))
                swLog.WriteLine(String.Join(",", strLogDate) & "," & mStartDayString & "," & datTime.ToString("HHmmss", Me.GetFormatGG) & "," & mEntryCount.ToString & "," & String.Join(",", strData))
                swLog.Close()
            End Using

        Catch ex As Exception
            '一旦クローズしているので、ファイルのロックは発生しないはず
            strErrorMessage = ex.Message
            If strErrorMessage.Length = 0 Then strErrorMessage = "抽出条件ログの出力中にエラーが発生しました。"
        End Try

        WriteConditionLog = strErrorMessage
    End Function
    ''' <summary>
    ''' Appends one line per record on the sheet to &lt;apply day&gt;_&lt;count&gt;_&lt;inspect
    ''' count&gt;.log in Shift-JIS: the log keys, the start day and the record's key array. Rows are
    ''' stepped by the record height. Rows whose Tag holds no key array or whose time is missing,
    ''' which covers the template rows and blank records, fail inside the inner Try and are skipped.
    ''' </summary>
    Private Function WriteListLog() As String
        If Not Me.IsLogger Then
            'ログ出力なし
            WriteListLog = String.Empty
            Exit Function
        End If
        ' Fewer rows than the template means no layout, so there is nothing to log.
        If mList.ActiveSheetView.RowCount < mList.ActiveSheetView.ColumnHeader.RowCount Then
            'ログ出力情報なし
            WriteListLog = String.Empty
            Exit Function
        End If


        Dim strErrorMessage As String

        'ディレクトリがない場合は、ディレクトリを作成する
        strErrorMessage = Me.SetLogDir

        If strErrorMessage.Length > 0 Then
            WriteListLog = strErrorMessage
            Exit Function
        End If

        Dim strLogDate() As String = {mApplyDayString, mApplyCount.ToString("000"), mInspectCount.ToString("000")}
        Dim strLogPath As String = Path.Combine(mDirListLog, String.Join("_", strLogDate) & ".log")
        Dim RowNum As Int32
        Dim strSelValues() As String

        Try
            Using swLog As New StreamWriter(strLogPath, True, System.Text.Encoding.GetEncoding("shift-jis"))
                With mList.ActiveSheetView
                    For RowNum = 0 To .RowCount - 1 Step .ColumnHeader.RowCount
                        Try
                            strSelValues = CType(.Rows(RowNum).Tag, String())
                            If strSelValues(TAG_INDEX_閲覧時刻).Length > 0 Then
                                swLog.WriteLine(String.Join(",", strLogDate) & "," & mStartDayString & "," & String.Join(",", strSelValues))
                            End If
                        Catch ex As Exception

                        End Try
                    Next
                End With
                swLog.Close()
            End Using

        Catch ex As Exception
            '一旦クローズしているので、ファイルのロックは発生しないはず
            strErrorMessage = ex.Message
            If strErrorMessage.Length = 0 Then strErrorMessage = "閲覧ログの出力中にエラーが発生しました。"
        End Try

        WriteListLog = strErrorMessage
    End Function

    ''' <summary>
    ''' Shows a layout sample on the sheet. It lays the sheet out in state 0, reads the date style,
    ''' builds intDataCount dummy rows and draws the first page, then drops the in-memory list so
    ''' nothing is saved to the session. The returned text is the first error from opening, layout
    ''' or settings.
    ''' </summary>
    Public Function ShowSampleList(ByVal intDataCount As Int32) As String
        Dim bolState As Boolean = True
        ShowSampleList = String.Empty

        Dim dbConnection As SqlClient.SqlConnection = CreateConnection()
        ShowSampleList = OpenConnection(dbConnection)
        bolState = (ShowSampleList.Length = 0)

        If bolState Then
            ShowSampleList = Me.SetListLayout(dbConnection, 0)
            bolState = (ShowSampleList.Length = 0)
        End If

        Dim bolOnlyFlagShow As Boolean
        Dim dmpMaxPage As Int32
        Dim dmpDirListLog As String
        If bolState Then
            '閲覧日時表示スタイルを取得
            bolOnlyFlagShow = False
            dmpMaxPage = Int32.MinValue
            dmpDirListLog = Nothing
            GetSettingDetailed(dbConnection, bolOnlyFlagShow, ShowSampleList, dmpMaxPage, dmpDirListLog, mDateStyle)
            bolState = (ShowSampleList.Length = 0)
        End If


        If bolState Then
            '閲覧項目を追加で設定する
            Dim strLayPlace As String
            Dim tblArea As DataTable

            '作成日時情報初期化
            Dim datNow As DateTime = DateTime.Now
            Dim dtfFormatGG As Globalization.DateTimeFormatInfo = GetFormatGG()
            Dim dtfFormatJP As Globalization.DateTimeFormatInfo = GetFormatJP()
            Dim rndSample As New Random
            Dim datRow As DataRow
            Dim datSample As DataRow

            '一覧Save用データテーブル作成
            mListSave = New ArrayList
            mListPage = 0
            mListDataCount = 0

            Dim tblLayout As New DataTable()
            tblLayout.Columns.Add("自治体コード", Type.GetType("System.String"))
            tblLayout.Columns.Add("投票区", Type.GetType("System.String"))
            tblLayout.Columns.Add("簿冊番号", Type.GetType("System.String"))
            tblLayout.Columns.Add("頁番号", Type.GetType("System.String"))
            tblLayout.Columns.Add("行番号", Type.GetType("System.String"))
            tblLayout.Columns.Add("カナ氏名", Type.GetType("System.String"))
            tblLayout.Columns.Add("漢字氏名", Type.GetType("System.String"))
            tblLayout.Columns.Add("性別", Type.GetType("System.String"))
            tblLayout.Columns.Add("生年月日", Type.GetType("System.String"))
            tblLayout.Columns.Add("個人番号", Type.GetType("System.String"))
            tblLayout.Columns.Add("世帯コード", Type.GetType("System.String"))
            tblLayout.Columns.Add("続柄コード", Type.GetType("System.String"))
            tblLayout.Columns.Add("続柄", Type.GetType("System.String"))
            tblLayout.Columns.Add("町丁目コード", Type.GetType("System.String"))
            tblLayout.Columns.Add("町丁目", Type.GetType("System.String"))
            tblLayout.Columns.Add("現住所1", Type.GetType("System.String"))
            tblLayout.Columns.Add("現住所2", Type.GetType("System.String"))
            tblLayout.Columns.Add("属性", Type.GetType("System.String"))
            tblLayout.Columns.Add("転出異動日", Type.GetType("System.String"))
            tblLayout.Columns.Add("選管異動日1", Type.GetType("System.String"))
            tblLayout.Columns.Add("選管異動日2", Type.GetType("System.String"))
            tblLayout.Columns.Add("住基異動日", Type.GetType("System.String"))
            tblLayout.Columns.Add("転出異動事由", Type.GetType("System.String"))
            tblLayout.Columns.Add("選管異動事由1", Type.GetType("System.String"))
            tblLayout.Columns.Add("選管異動事由2", Type.GetType("System.String"))
            tblLayout.Columns.Add("住基異動事由", Type.GetType("System.String"))
            tblLayout.Columns.Add("異動先自治体コード", Type.GetType("System.String"))
            tblLayout.Columns.Add("異動先住所1", Type.GetType("System.String"))
            tblLayout.Columns.Add("異動先住所2", Type.GetType("System.String"))
            tblLayout.Columns.Add("閲覧日時", Type.GetType("System.DateTime"))
            tblLayout.Columns.Add("台帳番号", Type.GetType("System.Int32"))

            '共通の値を設定する行情報を生成
            datSample = tblLayout.NewRow
            datSample("自治体コード") = "00000"
            datSample("投票区") = "00"
            datSample("簿冊番号") = "00"
            datSample("頁番号") = "000"
            datSample("行番号") = "000"
            datSample("カナ氏名") = "###### ######"
            datSample("漢字氏名") = "○○○ ○○○"
            datSample("性別") = String.Empty
            datSample("生年月日") = "00000101"
            datSample("個人番号") = "00000000000"
            datSample("世帯コード") = "0000000000"
            datSample("続柄コード") = "0000"
            datSample("続柄") = String.Empty
            datSample("町丁目コード") = "000000"
            datSample("町丁目") = "○○○町"
            datSample("現住所1") = "○○○町○○番○○号"
            datSample("現住所2") = "○○○○○○"
            datSample("属性") = String.Empty
            datSample("転出異動日") = "00000000"
            datSample("選管異動日1") = "00000000"
            datSample("選管異動日2") = "00000000"
            datSample("住基異動日") = "00000000"
            datSample("転出異動事由") = String.Empty
            datSample("選管異動事由1") = String.Empty
            datSample("選管異動事由2") = String.Empty
            datSample("住基異動事由") = String.Empty
            datSample("異動先自治体コード") = String.Empty
            datSample("異動先住所1") = String.Empty
            datSample("異動先住所2") = String.Empty
            datSample("閲覧日時") = datNow
            datSample("台帳番号") = 0

            'ユーザ、状態情報読み込み
            Me.LoginClear()
            ' Ages of the dummy birth dates are measured against now.
            mEntryDay = datNow

            For AreaNum As Int32 = TABLE_AREA_町丁目 To TABLE_AREA_投票区
                tblArea = Me.GetTableArea(dbConnection, AreaNum, Nothing)
                If Not tblArea Is Nothing Then
                    If tblArea.Rows.Count > 0 Then
                        Dim strdebPad As StringBuilder = New StringBuilder
                        ' Code fields become zeros as long as the last lookup key; a last key of
                        ' 123 gives 000.
                        strLayPlace = strdebPad.Append("0"c, tblArea.Rows(tblArea.Rows.Count - 1).Item("Value").ToString.Trim.Length).ToString
                        If AreaNum = TABLE_AREA_町丁目 Then
                            datSample("町丁目コード") = strLayPlace
                        Else
                            datSample("投票区") = strLayPlace
                        End If
                    End If

                    tblArea.Clear()
                    tblArea.Dispose()
                    tblArea = Nothing
                End If
            Next

            Dim dtlTrans() As DataTable = New DataTable(2) {}
            Dim indexItem() As Int32 = New Int32(2) {} '変換テーブルごとの使用中の行index

            For TransNum As Int32 = 0 To dtlTrans.Length - 1
                '変換テーブルを取得
                dtlTrans(TransNum) = GetTableTranslate(dbConnection, TransNum, Nothing)
            Next
            '異動事由テーブルを取得
            Dim dltChanges As DataTable = GetTableChanges(dbConnection, ShowSampleList)

            Dim intChangeCode As Int32

            datRow = tblLayout.NewRow
            ' The same DataRow is reused, and every column is reset from datSample on each pass,
            ' so move-out values do not carry over to the odd rows.
            For DatNum As Int32 = 0 To intDataCount - 1
                '共通行情報から、不変値を設定
                For ColNum As Int32 = 0 To tblLayout.Columns.Count - 1
                    datRow.Item(ColNum) = datSample.Item(ColNum)
                Next

                '変化項目の設定
                Dim intAgeYears As Int32 = rndSample.Next(20, 100)
                datRow("生年月日") = (datNow.Year - intAgeYears).ToString("0000") & "0101"

                ' Lookup values cycle through each table in order, one row per dummy record.
                For TransNum As Int32 = 0 To dtlTrans.Length - 1
                    If (Not dtlTrans(TransNum) Is Nothing) AndAlso (dtlTrans(TransNum).Rows.Count > 0) Then
                        If indexItem(TransNum) >= dtlTrans(TransNum).Rows.Count Then
                            indexItem(TransNum) = 0
                        End If

                        Select Case TransNum
                            Case TABLE_TRANS_性別
                                datRow("性別") = dtlTrans(TransNum).Rows(indexItem(TransNum)).Item("Text").ToString

                            Case TABLE_TRANS_続柄
                                datRow("続柄コード") = dtlTrans(TransNum).Rows(indexItem(TransNum)).Item("Value").ToString
                                datRow("続柄") = dtlTrans(TransNum).Rows(indexItem(TransNum)).Item("Text").ToString

                            Case TABLE_TRANS_属性
                                datRow("属性") = dtlTrans(TransNum).Rows(indexItem(TransNum)).Item("Text").ToString

                        End Select

                        indexItem(TransNum) += 1
                    End If
                Next

                ' Every second record gets a move-out: every fourth uses CODE_CHANGES_県外転出 and the
                ' others CODE_CHANGES_県内転出. The reason is only set when the change table holds
                ' that code.
                If ((DatNum Mod 2) = 0) AndAlso (Not dltChanges Is Nothing) Then
                    Dim intMoveOutCode As Int32
                    If (DatNum Mod 4) = 0 Then
                        intMoveOutCode = CODE_CHANGES_県外転出
                    Else
                        intMoveOutCode = CODE_CHANGES_県内転出
                    End If

                    For ChangeNum As Int32 = 0 To dltChanges.Rows.Count - 1
                        intChangeCode = 0
                        strLayPlace = dltChanges.Rows.Item(ChangeNum).Item("Value").ToString

                        If TryIntegerParse(strLayPlace, dtfFormatGG, intChangeCode) Then
                            If intChangeCode = intMoveOutCode Then
                                datRow("転出異動事由") = dltChanges.Rows.Item(ChangeNum).Item("Value").ToString
                                ' The move date lies 15 to 89 days back.
                                datRow("転出異動日") = datNow.AddDays(0 - rndSample.Next(15, 90)).ToString("yyyyMMdd", dtfFormatGG)
                                datRow("異動先自治体コード") = "00000"

                                Select Case intMoveOutCode
                                    Case CODE_CHANGES_県外転出
                                        datRow("異動先住所1") = "□□県□□市□□□町□□番□□号"
                                        datRow("異動先住所2") = "□□□□□□"
                                    Case CODE_CHANGES_県内転出
                                        datRow("異動先住所1") = "△△市△△△町△△番△△号"
                                        datRow("異動先住所2") = "△△△△△△"
                                End Select

                                Exit For

                            End If

                        End If

                    Next

                End If

                ' No marks are passed, so birth dates get no prefix.
                Me.ShowList_SetList_SaveDataRow(datRow, Nothing, dltChanges, dtfFormatJP, dtfFormatGG)

            Next

            '閲覧画面サンプル用に組み立てたListに情報を登録
            Me.WriteSaveData(CType(mListSave(mListPage), ArrayList))
            ' Dropped after drawing so the sample is not kept as list data.
            Me.ClearListSave()

            tblLayout.Clear()
            tblLayout.Dispose()
            tblLayout = Nothing

            '変換テーブルをクリア
            For TransNum As Int32 = 0 To dtlTrans.Length - 1
                If Not dtlTrans(TransNum) Is Nothing Then
                    dtlTrans(TransNum).Clear()
                    dtlTrans(TransNum).Dispose()
                    dtlTrans(TransNum) = Nothing
                End If
            Next
            dtlTrans = Nothing
            indexItem = Nothing

            If Not dltChanges Is Nothing Then
                dltChanges.Clear()
                dltChanges.Dispose()
                dltChanges = Nothing

            End If
        End If

        CloseConnection(dbConnection)
        dbConnection = Nothing


    End Function

    ''' <summary>
    ''' Draws one saved page. It trims the sheet to its template rows, then appends one row per
    ''' template row for each record, copying height, cell type, Tag, font and alignment, and puts
    ''' the text into both Note and Value. The first row of a record carries the key array as Tag,
    ''' with its view time replaced by the current server time. Drawing stops when the data rows
    ''' fill PageSize, and the scroll value is reset to the top.
    ''' </summary>
    Private Sub WriteSaveData(ByRef pDataSave As ArrayList)

        Me.ClearList(False)

        Dim datView As DateTime = DateTime.Now
        Dim tblView As DataTable
        Dim dbConnection As SqlClient.SqlConnection = CreateConnection()

        Dim sqlViewTime As String = "SELECT TOP 1 GetDate()AS[閲覧日時] FROM SENCOM;"
        tblView = GetTable(sqlViewTime, dbConnection, Nothing)
        If Not tblView Is Nothing Then
            If tblView.Rows.Count > 0 Then datView = CDate(tblView.Rows.Item(0)("閲覧日時"))
            tblView.Clear()
            tblView.Dispose()
            tblView = Nothing

        End If

        dbConnection.Dispose()
        dbConnection = Nothing

        Dim strViewTime As String = datView.ToString("HHmmss", GetFormatGG())
        With mList.ActiveSheetView
            Dim hasRoom As Boolean
            Dim RowNum As Int32
            Dim ColNum As Int32
            Dim SameNum As Int32
            Dim strView(,) As String
            Dim strValue() As String
            Dim NewRowNum As Int32
            Dim spModel As ISheetSpanModel
            Dim SpanRange As CellRange
            Dim SumRows As Int32

            For ListNum As Int32 = 0 To pDataSave.Count - 1 Step 2
                '表示項目設定
                ' Data rows are the sheet rows after the template rows, and they must stay within
                ' PageSize.
                hasRoom = ((.Rows.Count - .ColumnHeader.Rows.Count) < .PageSize)

                If Not hasRoom Then Exit For

                strView = CType(pDataSave(ListNum), String(,))

                '新しいRow数情報の設定
                spModel = .SpanModel
                For HeadRow As Int32 = 0 To .ColumnHeader.RowCount - 1
                    NewRowNum = .RowCount
                    .RowCount += 1
                    .Rows.Item(NewRowNum).Height = .Rows.Item(HeadRow).Height
                    .Rows.Item(NewRowNum).Tag = Nothing
                    For ColNum = 0 To .ColumnCount - 1
                        .Cells(NewRowNum, ColNum).Text = String.Empty
                        .Cells(NewRowNum, ColNum).CellType = .Cells(HeadRow, ColNum).CellType
                        .Cells(NewRowNum, ColNum).Tag = .Cells(HeadRow, ColNum).Tag
                        .Cells(NewRowNum, ColNum).Font = .Cells(HeadRow, ColNum).Font
                        .Cells(NewRowNum, ColNum).HorizontalAlign = .Cells(HeadRow, ColNum).HorizontalAlign
                        .Cells(NewRowNum, ColNum).Border.BorderStyle = BorderStyle.NotSet
                    Next

                    For ColNum = 0 To .ColumnCount - 1
                        ' ファイル インポートされたデータは値ベースにはなりません。
                        ' そのため Excel エクスポートを行う場合は、データを値ベースで設定する必要があります。
                        .Cells(NewRowNum, ColNum).Note = strView(HeadRow, ColNum)
                        .Cells(NewRowNum, ColNum).Value = .Cells(NewRowNum, ColNum).Note
                    Next

                    If HeadRow = 0 Then
                        '最初の行
                        strValue = CType(pDataSave(ListNum + 1), String())
                        ' strValue is the saved array itself, so the saved copy also takes the new
                        ' time; blank records without a time keep none.
                        If (Not strValue(TAG_INDEX_閲覧時刻) Is Nothing) AndAlso (strValue(TAG_INDEX_閲覧時刻).Length > 0) Then strValue(TAG_INDEX_閲覧時刻) = strViewTime
                        .Rows.Item(NewRowNum).Tag = CType(pDataSave(ListNum + 1), String())

                    End If

                Next

                'ヘッダーと同じ結合処理
                For HeadRow As Int32 = 0 To .ColumnHeader.RowCount - 1
                    ' SumRows is the first sheet row of the record just added. Each span found on
                    ' a template cell is added there, and its cells get solid black borders.
                    SumRows = .RowCount - .ColumnHeader.RowCount
                    For ColNum = 0 To .ColumnCount - 1
                        SpanRange = spModel.Find(HeadRow, ColNum)
                        If Not SpanRange Is Nothing Then
                            spModel.Add(SumRows, ColNum, SpanRange.RowCount, SpanRange.ColumnCount)

                            For RowNum = SumRows To SumRows + SpanRange.RowCount - 1
                                For SameNum = ColNum To ColNum + SpanRange.ColumnCount - 1
                                    With .Cells(RowNum, SameNum).Border
                                        .BorderStyle = BorderStyle.Solid
                                        .BorderSize = 1
                                        .BorderColor = Drawing.Color.Black
                                    End With
                                Next
                            Next
                        End If
                    Next
                Next

            Next
        End With

        ' Tells the client script to scroll back to row 0, column 0.
        If Not mResetScroll Is Nothing Then mResetScroll.Value = "c;" & mList.ID & ";0;0;"

    End Sub


End Class
