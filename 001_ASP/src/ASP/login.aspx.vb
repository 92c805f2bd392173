Namespace ASP

    ''' <summary>
    ''' ログイン画面（閲覧番号入力・閲覧者選択・閲覧者確認）
    ''' </summary>
    Partial Public Class login
        Inherits clsBasePage
        Implements System.Web.SessionState.IRequiresSessionState

#Region "定数"

        ''' <summary>
        ''' ビュー型メニュー項目（mtvLogin のビューの順）
        ''' </summary>
        Private Enum enmViewIndex As Integer
            ''' <summary>
            ''' Each value is an ActiveViewIndex of mtvLogin, so the order here must match the order
            ''' of its views. DB_ERROR is also handed to the base page as the view that SetDBError
            ''' shows.
            ''' </summary>
            START = 0
            SEARCH_NUMBER
            IDENTIFY
            DB_ERROR
        End Enum

        ''' <summary>
        ''' 閲覧者選択一覧の１ページの件数
        ''' </summary>
        Private Const cListPageSize As Integer = 20

        ''' <summary>
        ''' ビューステートの名前
        ''' </summary>
        Private Const cStateLogin As String = "V_LOGIN"
        ''' <summary>
        ''' The list range holds the {from, to} yyyyMMdd pair of the last date search. The list page
        ''' holds the page index now shown. The list number holds the inspection numbers of the rows
        ''' now shown, indexed by sheet row.
        ''' </summary>
        Private Const cStateListRange As String = "V_LIST_RANGE"
        Private Const cStateListPage As String = "V_LIST_PAGE"
        Private Const cStateListNumber As String = "V_LIST_NUMBER"

        ''' <summary>
        ''' 閲覧方法ごとのページ、必要なレベル、名称（添字 = 閲覧方法 - 1 = ページ状態）
        ''' </summary>
        Private Shared ReadOnly cWayPage() As String = {"inspection.aspx", "personal.aspx", "sampling.aspx"}
        ''' <summary>
        ''' A user's u_level must be at least this value for the way. Way 2 (personal.aspx) needs
        ''' level 2, so a level-1 user is refused in SetIdentifyView. The three arrays are indexed
        ''' by way − 1 and must keep the same length, since cWayPage.Length bounds the accepted
        ''' ways.
        ''' </summary>
        Private Shared ReadOnly cWayLevel() As Integer = {1, 2, 4}
        Private Shared ReadOnly cWayName() As String = {"抄本検索", "特定個人", "抽出一覧"}

#End Region

#Region "イベント（ページ）"

        ''' <summary>
        ''' These are set in Init so that SetDBError in the base page can switch to the error view
        ''' from any later event handler.
        ''' </summary>
        Protected Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
            mMultiView = Me.mtvLogin
            mDBErrorIndex = enmViewIndex.DB_ERROR
            mDBErrorMsg = Me.lblDBErrorMsg
        End Sub

        Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
            If Me.IsPostBack Then
                Me.hidMessage.Value = Me.Request.Form("hidMessage")
                ' 確認書類のチェックボックスを作り直す（チェックはポストされた値から戻る）
                Me.SetIdentifyItems()
            Else
                ' 申請日の元号は現在の元号
                Me.ltrGengo1.Text = DateTime.Today.ToString("gg", Me.GetFormatJP)
                ' Both literals show the current era. GetInputDay later prefixes ltrGengo1.Text to
                ' the typed dates, so the date search reads them in this era only.
                Me.ltrGengo2.Text = Me.ltrGengo1.Text

                ' スプレッド設定
                Me.sprList.UseClipboard = False
                Me.sprList.RenderCSSClass = True

                ' A first request always opens on the number input view.
                Me.mtvLogin.ActiveViewIndex = enmViewIndex.START
            End If
        End Sub

#End Region

#Region "イベント（閲覧番号入力）"

        Protected Sub btnIdentify_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnIdentify.Click
            ' The inspection number is narrowed, so full-width digits such as "２０２４…" are
            ' accepted.
            Dim strUserID As String = Me.txtUserID.Text.Trim
            Dim strNumber As String = StrConv(Me.txtInspectNumber.Text.Trim, VbStrConv.Narrow)
            Dim dttApplyDay As DateTime
            Dim intApplyCount As Integer

            ' Each failed check puts a message in hidMessage and leaves the current view
            ' unchanged.
            If strUserID.Length = 0 Then
                Me.hidMessage.Value = "ユーザーIDを入力してください。"
                Exit Sub
            End If
            ' 閲覧番号 = 申請日（yyyyMMdd）＋その日の番号（3桁）
            If strNumber.Length = 0 Then
                Me.hidMessage.Value = "閲覧番号を入力してください。"
                Exit Sub
            End If
            ' The length test comes first, so with OrElse the Substring calls never see a short
            ' text. "20240902005" gives the apply day 2024-09-02 and count 5. "20240231005" fails,
            ' because the date is not a real day.
            If strNumber.Length <> 11 OrElse Not Me.TryDateParse(strNumber.Substring(0, 8), Me.GetFormatGG, dttApplyDay) _
                OrElse Not Me.TryIntegerParse(strNumber.Substring(8), intApplyCount) Then
                Me.hidMessage.Value = "閲覧番号は申請日（8桁）と番号（3桁）の11桁で入力してください。"
                Exit Sub
            End If

            ' DB接続
            Dim cnnConnect As SqlConnection = Me.CreateConnection()
            Dim strMessage As String = String.Empty
            Dim strErrorNoDB As String = Me.OpenConnection(cnnConnect)
            If strErrorNoDB.Length = 0 Then
                ' strErrorNoDB is passed ByRef, so a query that fails inside SetIdentifyView is
                ' reported here even though that function then returns an empty message.
                strMessage = Me.SetIdentifyView(cnnConnect, strUserID, strNumber.Substring(0, 8), intApplyCount, strErrorNoDB)
            End If
            ' The connection is closed on every path before any view is changed.
            Me.CloseConnection(cnnConnect)

            ' A database error takes precedence over a refusal message. Only when both are empty
            ' does the confirmation view open.
            If strErrorNoDB.Length > 0 Then
                Me.SetDBError(strErrorNoDB)
            ElseIf strMessage.Length > 0 Then
                Me.hidMessage.Value = strMessage
            Else
                Me.mtvLogin.ActiveViewIndex = enmViewIndex.IDENTIFY
            End If
        End Sub

        ''' <summary>
        ''' This only switches the view. The list is filled when btnSearchDate or a page button is
        ''' pressed.
        ''' </summary>
        Protected Sub btnSearchNumber_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSearchNumber.Click
            Me.mtvLogin.ActiveViewIndex = enmViewIndex.SEARCH_NUMBER
        End Sub

#End Region

#Region "イベント（閲覧者選択）"

        Protected Sub btnSearchDate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSearchDate.Click
            Dim strFrom As String = Nothing
            Dim strTo As String = Nothing

            ' 空欄の側は範囲を限らない
            If Not Me.GetInputDay(Me.txtYear1, Me.txtMonth1, Me.txtDay1, "00000000", strFrom) _
                OrElse Not Me.GetInputDay(Me.txtYear2, Me.txtMonth2, Me.txtDay2, "99999999", strTo) Then
                Me.hidMessage.Value = "申請日を正しく入力してください。"
                Exit Sub
            End If

            ' The range is kept in ViewState so that the page buttons repeat the same query, even
            ' if the text boxes were edited after the search.
            Me.ViewState(cStateListRange) = New String() {strFrom, strTo}
            Me.ShowNumberList(0)
        End Sub

        ''' <summary>
        ''' Only the inputs are cleared. The stored range and the list now shown remain.
        ''' </summary>
        Protected Sub btnClearDate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClearDate.Click
            Me.txtYear1.Text = String.Empty
            Me.txtMonth1.Text = String.Empty
            Me.txtDay1.Text = String.Empty
            Me.txtYear2.Text = String.Empty
            Me.txtMonth2.Text = String.Empty
            Me.txtDay2.Text = String.Empty
        End Sub

        Protected Sub btnListPage_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnListPagePrev.Click, btnListPageNext.Click
            ' CInt of a missing value gives 0, so paging before any search starts from page 0.
            Dim intPage As Integer = CInt(Me.ViewState(cStateListPage))
            If sender Is Me.btnListPagePrev Then
                intPage = Math.Max(intPage - 1, 0)
            Else
                ' Next may step past the last page. ShowNumberList clamps the page back to the
                ' last one.
                intPage += 1
            End If
            Me.ShowNumberList(intPage)
        End Sub

        Protected Sub btnInputSelect_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnInputSelect.Click
            Dim strNumber() As String = TryCast(Me.ViewState(cStateListNumber), String())
            With Me.sprList.ActiveSheetView.SelectionModel
                ' The selected row must fall inside the numbers stored for the page now shown.
                ' Otherwise the selection is refused.
                If strNumber Is Nothing OrElse .Count = 0 OrElse .Item(0).Row < 0 OrElse .Item(0).Row >= strNumber.Length Then
                    Me.hidMessage.Value = "一覧から閲覧申出を選択してください。"
                    Exit Sub
                End If
                ' This only fills the number box. The user must still press btnIdentify, which
                ' checks the number again.
                Me.txtInspectNumber.Text = strNumber(.Item(0).Row)
            End With
            Me.mtvLogin.ActiveViewIndex = enmViewIndex.START
        End Sub

        Protected Sub btnInputCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnInputCancel.Click
            Me.mtvLogin.ActiveViewIndex = enmViewIndex.START
        End Sub

#End Region

#Region "イベント（閲覧者確認）"

        Protected Sub ddlInspecterName_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddlInspecterName.SelectedIndexChanged
            ' 住所は同じ順の ddlInspecterAdd に持つ
            Me.ltrInspecterAdd.Text = Me.Server.HtmlEncode(Me.ddlInspecterAdd.Items(Me.ddlInspecterName.SelectedIndex).Text)
        End Sub

        Protected Sub btnLogin_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnLogin.Click
            ' {ユーザーID, レベル, 閲覧方法, 申請日, 番号, 投票区, 町丁目}
            Dim strLogin() As String = TryCast(Me.ViewState(cStateLogin), String())
            Dim dttEntryDay As DateTime
            ' The login array is absent unless SetIdentifyView succeeded, and btnBack removes it.
            ' The entry day item text is the era text made by GetDayTextJP and is parsed back
            ' here. If either check fails, the user returns to number input.
            If strLogin Is Nothing OrElse Not Me.TryDateParseJP(Me.ddlEntryDay.SelectedItem.Text, dttEntryDay) Then
                Me.mtvLogin.ActiveViewIndex = enmViewIndex.START
                Exit Sub
            End If
            ' SetIdentifyView accepted only ways 1 to cWayPage.Length, so intWay − 1 is a valid
            ' index into cWayPage.
            Dim intWay As Integer = CInt(strLogin(2))

            'ログイン情報
            Me.LoginClear()
            mUserID = strLogin(0)
            mLevel = CInt(strLogin(1))
            mInspectWay = intWay
            ' An empty code list becomes Nothing, meaning no restriction. "01,03" becomes {"01",
            ' "03"}.
            mInspectAreaWard = If(strLogin(5).Length = 0, Nothing, strLogin(5).Split(","c))
            mInspectAreaTown = If(strLogin(6).Length = 0, Nothing, strLogin(6).Split(","c))
            ' The value of ddlEntryDay is the register number t_no, and its text is the register
            ' date in era form.
            mEntryCount = CInt(Me.ddlEntryDay.SelectedValue)
            mEntryDay = dttEntryDay
            mEntryDayStringJP = Me.ddlEntryDay.SelectedItem.Text
            mApplyDayString = strLogin(3)
            mApplyCount = CInt(strLogin(4))
            ' This is the inspector's i_count. With one inspector the drop-down is hidden but
            ' still holds that inspector at index 0.
            mInspectCount = CInt(Me.ddlInspecterName.SelectedValue)
            mStartDayString = DateTime.Now.ToString("yyyyMMddHHmmss", Me.GetFormatGG)

            '前回の閲覧のセッションを消して保存（ページ状態 NAME_PAGE_STATE も書かれる）
            Me.Session.Clear()
            Me.LoginSaveSession()

            ' Way 1, 2 and 3 redirect to inspection.aspx, personal.aspx and sampling.aspx.
            Me.Response.Redirect(cWayPage(intWay - 1))
        End Sub

        Protected Sub btnBack_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBack.Click
            ' Removing the login array makes btnLogin fall back to number input until another
            ' lookup succeeds.
            Me.ViewState.Remove(cStateLogin)
            Me.mtvLogin.ActiveViewIndex = enmViewIndex.START
        End Sub

#End Region

#Region "メソッド"

        ''' <summary>
        ''' ユーザーと閲覧申出を調べて閲覧者確認のビューを埋める。断るときはそのメッセージを返す。
        ''' </summary>
        Private Function SetIdentifyView(ByVal cnnConnect As SqlConnection, ByVal strUserID As String, ByVal strApplyDay As String, ByVal intApplyCount As Integer, ByRef strErrorNoDB As String) As String
            ' The checks run in order: user, approved application, inspectors, registers, then
            ' document kinds. On a database failure, GetTable returns Nothing and sets
            ' strErrorNoDB, and this function returns "". A refusal returns its message partway,
            ' with the view partly filled. The login array is written only after every step
            ' passes.
            Dim tblData As DataTable
            Dim intLevel As Integer
            Dim intWay As Integer
            Dim strWard As String
            Dim strTown As String

            'ユーザー
            tblData = Me.GetTable("SELECT [u_level] FROM [E_SENUSR] WHERE [u_id] = @ID;", cnnConnect, strErrorNoDB, _
                New SqlParameter("@ID", SqlDbType.NVarChar, 20) With {.Value = strUserID})
            If tblData Is Nothing Then Return String.Empty
            If tblData.Rows.Count = 0 Then Return "ユーザーIDが登録されていません。"
            intLevel = CInt(tblData.Rows(0).Item("u_level"))

            '閲覧申出（承認済みのもの）
            tblData = Me.GetTable("SELECT [a_name],[a_address],[a_activities],[a_purpose],[a_tou],[a_maticd],[a_way] FROM [E_SENAPL]" _
                & " WHERE [a_day] = @DAY AND [a_count] = @COUNT AND [a_approved] = 1;", cnnConnect, strErrorNoDB, _
                New SqlParameter("@DAY", SqlDbType.NVarChar, 8) With {.Value = strApplyDay}, New SqlParameter("@COUNT", SqlDbType.Int) With {.Value = intApplyCount})
            If tblData Is Nothing Then Return String.Empty
            If tblData.Rows.Count = 0 Then Return "閲覧番号が登録されていないか、承認されていません。"
            With tblData.Rows(0)
                intWay = CInt(.Item("a_way"))
                ' A stored way outside 1 to 3, such as 4, is refused before the arrays are
                ' indexed.
                If intWay < 1 OrElse intWay > cWayPage.Length Then Return "閲覧方法が正しくありません。"
                ' For example, a level-3 user may use way 2 (needs 2) but not way 3 (needs 4).
                If intLevel < cWayLevel(intWay - 1) Then Return "このユーザーIDでは「" & cWayName(intWay - 1) & "」の閲覧はできません。"
                ' Spaces are removed so that "01, 02" becomes "01,02", which btnLogin splits on
                ' commas and GetAreaText displays.
                strWard = .Item("a_tou").ToString.Replace(" ", "")
                strTown = .Item("a_maticd").ToString.Replace(" ", "")

                ' The number is rebuilt in the typed form: "20240902" and 5 give "20240902005".
                Me.ltrNumber.Text = strApplyDay & intApplyCount.ToString("000")
                ' Database texts are encoded because the Literals render them unescaped. Only the
                ' line break between name and address is raw HTML.
                Me.ltrApplicant.Text = Me.Server.HtmlEncode(.Item("a_name").ToString) & "<br />" & Me.Server.HtmlEncode(.Item("a_address").ToString)
                Me.ltrActivities.Text = Me.Server.HtmlEncode(.Item("a_activities").ToString)
                Me.ltrObjective.Text = Me.Server.HtmlEncode(.Item("a_purpose").ToString)
                Me.ltrDataArea.Text = Me.Server.HtmlEncode(Me.GetAreaText(strWard, strTown))
                Me.ltrWayKind.Text = cWayName(intWay - 1)
            End With

            '閲覧者（複数のときは選択、住所は同じ順の ddlInspecterAdd に持つ）
            tblData = Me.GetTable("SELECT [i_count],[i_name],[i_address] FROM [E_SENINS] WHERE [a_day] = @DAY AND [a_count] = @COUNT ORDER BY [i_count];", _
                cnnConnect, strErrorNoDB, New SqlParameter("@DAY", SqlDbType.NVarChar, 8) With {.Value = strApplyDay}, New SqlParameter("@COUNT", SqlDbType.Int) With {.Value = intApplyCount})
            If tblData Is Nothing Then Return String.Empty
            If tblData.Rows.Count = 0 Then Return "閲覧者が登録されていません。"
            ' Both lists are emptied first, so a second lookup does not append to the first.
            Me.ddlInspecterName.Items.Clear()
            Me.ddlInspecterAdd.Items.Clear()
            For Each dtrRow As DataRow In tblData.Rows
                Me.ddlInspecterName.Items.Add(New ListItem(dtrRow.Item("i_name").ToString, dtrRow.Item("i_count").ToString))
                Me.ddlInspecterAdd.Items.Add(New ListItem(dtrRow.Item("i_address").ToString, dtrRow.Item("i_count").ToString))
            Next
            Me.ddlInspecterName.SelectedIndex = 0
            ' The drop-down is shown only for two or more inspectors. A single inspector appears
            ' as plain text in the literal.
            Me.ddlInspecterName.Visible = (tblData.Rows.Count > 1)
            Me.ltrInspecterName.Text = If(tblData.Rows.Count > 1, String.Empty, Me.Server.HtmlEncode(Me.ddlInspecterName.Items(0).Text))
            Me.ltrInspecterAdd.Text = Me.Server.HtmlEncode(Me.ddlInspecterAdd.Items(0).Text)

            '抄本登録日（新しい順、複数のときは選択）
            tblData = Me.GetTableEntries(cnnConnect, strErrorNoDB)
            If tblData Is Nothing Then Return String.Empty
            If tblData.Rows.Count = 0 Then Return "選挙人名簿抄本が登録されていません。"
            Me.ddlEntryDay.Items.Clear()
            ' GetTableEntries returns registers oldest first. Walking backwards puts the newest
            ' first, so index 0 selects the newest register.
            For intRow As Integer = tblData.Rows.Count - 1 To 0 Step -1
                Me.ddlEntryDay.Items.Add(New ListItem(Me.GetDayTextJP(tblData.Rows(intRow).Item("Text").ToString), tblData.Rows(intRow).Item("Value").ToString))
            Next
            Me.ddlEntryDay.SelectedIndex = 0
            Me.ddlEntryDay.Visible = (tblData.Rows.Count > 1)
            Me.ltrEntryDay.Text = If(tblData.Rows.Count > 1, String.Empty, Me.ddlEntryDay.Items(0).Text)

            '確認書類（種類は ddlIdentify に持つ）
            tblData = Me.GetTable("SELECT [k_key],[k_name] FROM [E_SENIDF] ORDER BY [k_order];", cnnConnect, strErrorNoDB)
            If tblData Is Nothing Then Return String.Empty
            Me.ddlIdentify.Items.Clear()
            For Each dtrRow As DataRow In tblData.Rows
                Me.ddlIdentify.Items.Add(New ListItem(dtrRow.Item("k_name").ToString, dtrRow.Item("k_key").ToString))
            Next
            ' ddlIdentify keeps the kinds across postbacks, which lets Page_Load rebuild the same
            ' check boxes on every postback.
            Me.SetIdentifyItems()
            Me.txtIdentifyOther.Text = String.Empty

            ' The order must match the indexes read in btnLogin: 0 user, 1 level, 2 way, 3 apply
            ' day, 4 count, 5 wards, 6 towns.
            Me.ViewState(cStateLogin) = New String() {strUserID, intLevel.ToString, intWay.ToString, strApplyDay, intApplyCount.ToString, strWard, strTown}
            Return String.Empty
        End Function

        ''' <summary>
        ''' 確認書類の種類ごとにチェックボックスを置く
        ''' </summary>
        Private Sub SetIdentifyItems()
            ' Dynamically added controls do not survive a postback, so Page_Load rebuilds them
            ' each time. The IDs must stay "chkIdentify" plus k_key, or the posted check states
            ' are not restored. The panel is cleared first so repeated calls do not create
            ' duplicate IDs.
            Me.pnlIdentify.Controls.Clear()
            For Each itmIdentify As ListItem In Me.ddlIdentify.Items
                Dim chkIdentify As New CheckBox
                chkIdentify.ID = "chkIdentify" & itmIdentify.Value
                ' The name is encoded because a CheckBox renders its Text unescaped.
                chkIdentify.Text = Me.Server.HtmlEncode(itmIdentify.Text)
                Me.pnlIdentify.Controls.Add(chkIdentify)
            Next
        End Sub

        ''' <summary>
        ''' 閲覧者選択一覧の指定ページを表示する（申請日の範囲はビューステートから）
        ''' </summary>
        Private Sub ShowNumberList(ByVal intPage As Integer)
            Dim strRange() As String = TryCast(Me.ViewState(cStateListRange), String())
            Dim tblList As DataTable = Nothing
            ' Without a stored range, for example before any search, nothing is queried or
            ' changed.
            If strRange Is Nothing Then Exit Sub

            ' DB接続
            Dim cnnConnect As SqlConnection = Me.CreateConnection()
            Dim strErrorNoDB As String = Me.OpenConnection(cnnConnect)
            If strErrorNoDB.Length = 0 Then
                ' The inner join yields one row per inspector. An application with three
                ' inspectors fills three sheet rows, and paging counts these rows.
                tblList = Me.GetTable("SELECT a.[a_day],a.[a_count],a.[a_activities],a.[a_name],a.[a_address],i.[i_name],i.[i_address],i.[i_matters],a.[a_purpose],a.[a_tou],a.[a_maticd]" _
                    & " FROM [E_SENAPL] a INNER JOIN [E_SENINS] i ON i.[a_day] = a.[a_day] AND i.[a_count] = a.[a_count]" _
                    & " WHERE a.[a_approved] = 1 AND a.[a_day] >= @FROM AND a.[a_day] <= @TO ORDER BY a.[a_day],a.[a_count],i.[i_count];", cnnConnect, strErrorNoDB, _
                    New SqlParameter("@FROM", SqlDbType.NVarChar, 8) With {.Value = strRange(0)}, New SqlParameter("@TO", SqlDbType.NVarChar, 8) With {.Value = strRange(1)})
            End If
            Me.CloseConnection(cnnConnect)
            ' tblList is Nothing only after a database error, and this exits before it is used.
            If strErrorNoDB.Length > 0 Then
                Me.SetDBError(strErrorNoDB)
                Exit Sub
            End If

            ' This is a ceiling division: 45 rows give (45 + 19) \ 20 = 3 pages, and 0 rows give 0
            ' pages.
            Dim intPageCount As Integer = (tblList.Rows.Count + cListPageSize - 1) \ cListPageSize
            ' A page past the end is moved to the last page. Page 5 of 3 pages becomes 2, and with
            ' 0 pages it becomes 0.
            If intPage > intPageCount - 1 Then intPage = Math.Max(intPageCount - 1, 0)
            Dim intStart As Integer = intPage * cListPageSize
            ' On page 2 of 45 rows the start is 40 and 5 rows are shown. With no rows, intRows is
            ' 0 and strNumber is an empty array.
            Dim intRows As Integer = Math.Min(cListPageSize, tblList.Rows.Count - intStart)
            Dim strNumber(intRows - 1) As String

            With Me.sprList.ActiveSheetView
                ' The selection and the old rows are cleared before the new row count is set, so
                ' no earlier cells or selection remain.
                .SelectionModel.ClearSelection()
                .RowCount = 0
                .RowCount = intRows
                For intRow As Integer = 0 To intRows - 1
                    With tblList.Rows(intStart + intRow)
                        ' The number is built in the same 11-character form that btnIdentify
                        ' parses.
                        strNumber(intRow) = .Item("a_day").ToString & CInt(.Item("a_count")).ToString("000")
                        Me.sprList.ActiveSheetView.Cells(intRow, 0).Text = Me.GetDayTextJP(.Item("a_day").ToString)
                        Me.sprList.ActiveSheetView.Cells(intRow, 1).Text = .Item("a_activities").ToString
                        Me.sprList.ActiveSheetView.Cells(intRow, 2).Text = .Item("a_name").ToString
                        Me.sprList.ActiveSheetView.Cells(intRow, 3).Text = .Item("a_address").ToString
                        Me.sprList.ActiveSheetView.Cells(intRow, 4).Text = .Item("i_name").ToString
                        Me.sprList.ActiveSheetView.Cells(intRow, 5).Text = .Item("i_address").ToString
                        Me.sprList.ActiveSheetView.Cells(intRow, 6).Text = .Item("i_matters").ToString
                        Me.sprList.ActiveSheetView.Cells(intRow, 7).Text = .Item("a_purpose").ToString
                        Me.sprList.ActiveSheetView.Cells(intRow, 8).Text = Me.GetAreaText(.Item("a_tou").ToString.Replace(" ", ""), .Item("a_maticd").ToString.Replace(" ", ""))
                    End With
                Next
            End With
            ' btnInputSelect maps the selected sheet row through this array, so it must match the
            ' rows just written.
            Me.ViewState(cStateListNumber) = strNumber
            Me.ViewState(cStateListPage) = intPage

            'ページ移動ボタン
            Me.pnlListMovePage.Visible = (intPageCount > 1)
            ' "@" is replaced with the page size, so the button reads "前の20件".
            Me.btnListPagePrev.Text = BUTTON_TEXT_PREV.Replace("@", cListPageSize.ToString)
            Me.btnListPageNext.Text = BUTTON_TEXT_NEXT.Replace("@", cListPageSize.ToString)
            Me.btnListPagePrev.Enabled = (intPage > 0)
            Me.btnListPageNext.Enabled = (intPage < intPageCount - 1)
            ' SetButtonCssClass reads Enabled, so it is called after Enabled is set.
            Me.SetButtonCssClass(Me.btnListPagePrev)
            Me.SetButtonCssClass(Me.btnListPageNext)

            Me.btnInputSelect.Enabled = (intRows > 0)
            Me.SetButtonCssClass(Me.btnInputSelect)
            If intRows = 0 Then
                Me.hidMessage.Value = "該当する閲覧申出がありません。"
            End If
        End Sub

        ''' <summary>
        ''' 申請日の入力（元号は現在の元号）を yyyyMMdd にする。３つとも空欄のときは strEmpty。
        ''' </summary>
        Private Function GetInputDay(ByVal txtYear As TextBox, ByVal txtMonth As TextBox, ByVal txtDay As TextBox, ByVal strEmpty As String, ByRef strDay As String) As Boolean
            Dim dttDay As DateTime
            ' Full-width input is narrowed, so "６" is read as "6". Three blank boxes leave exactly
            ' "年月日".
            Dim strYMD As String = StrConv(txtYear.Text.Trim & "年" & txtMonth.Text.Trim & "月" & txtDay.Text.Trim & "日", VbStrConv.Narrow)
            If strYMD = "年月日" Then
                strDay = strEmpty
                Return True
            End If
            ' The current era is prefixed, as in "令和" with "6年9月2日", which gives "20240902". A
            ' year typed as "元" parses too, because TryDateParseJP replaces 元年. A partly blank
            ' date fails.
            If Me.TryDateParseJP(Me.ltrGengo1.Text & strYMD, dttDay) Then
                strDay = dttDay.ToString("yyyyMMdd", Me.GetFormatGG)
                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' yyyyMMdd を和暦（令和8年12月1日）にする
        ''' </summary>
        Private Function GetDayTextJP(ByVal strDay As String) As String
            Dim dttDay As DateTime
            ' A text that is not yyyyMMdd is returned unchanged.
            If Me.TryDateParse(strDay, Me.GetFormatGG, dttDay) Then
                Return dttDay.ToString("ggy年M月d日", Me.GetFormatJP)
            End If
            Return strDay
        End Function

        ''' <summary>
        ''' 対象者の範囲（投票区・町丁目コードのカンマ区切り）の表示
        ''' </summary>
        Private Function GetAreaText(ByVal strWard As String, ByVal strTown As String) As String
            Dim strText As String = String.Empty
            ' Wards "01,02" with no towns give "投票区 01、02". Both parts are joined by a full-width
            ' space. When both are empty the result is "指定なし".
            If strWard.Length > 0 Then
                strText = "投票区 " & strWard.Replace(",", "、")
            End If
            If strTown.Length > 0 Then
                If strText.Length > 0 Then strText &= "　"
                strText &= "町丁目 " & strTown.Replace(",", "、")
            End If
            If strText.Length = 0 Then strText = "指定なし"
            Return strText
        End Function

#End Region

    End Class

End Namespace
