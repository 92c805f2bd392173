' Runs a search-and-sample screen over one record table. The user sets a birth-date range, sex,
' address codes, a district, two flag filters and sampling values (count, interval, start), then
' lists the matches, pages through them, pauses, or exports them to an Excel file. Page_Init hands
' this page's controls to inherited fields, so the inherited list, paging and error routines act
' on them. Page_Load, on the first request, reads display flags and layouts and fills the town and
' ward pickers. Later postbacks switch views of one MultiView, and small popups edit one field at
' a time. GetSqlWhere builds the filter that both btnSearch_Click (through ShowList) and
' GetDataCount use.
Imports System.Data
Imports System.Data.SqlClient
Imports System.IO
Imports System.Web.UI.WebControls

''' <summary>
''' Implements IRequiresSessionState so the handlers can read and write session values such as
''' S_LAST_TOWN_FIND and S_LAST_WARD_FIND.
''' </summary>
Public Class sampling
    Inherits clsListPage
    Implements System.Web.SessionState.IRequiresSessionState

#Region "コントロール"

    ''' <summary>
    ''' Carries a message for the user. Page_Load copies it back from the posted form on each
    ''' postback, and handlers overwrite it. btnOutputFile_Click also treats a non-empty value as
    ''' the signal to stop.
    ''' </summary>
    Protected WithEvents hidMessage As Global.System.Web.UI.WebControls.HiddenField
    Protected WithEvents hidResetScroll As Global.System.Web.UI.WebControls.HiddenField
    Protected WithEvents btnInputAge1 As Global.System.Web.UI.WebControls.Button
    Protected WithEvents txtAge1 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents btnInputAge2 As Global.System.Web.UI.WebControls.Button
    Protected WithEvents txtAge2 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents rdoSexAll As Global.System.Web.UI.WebControls.RadioButton
    Protected WithEvents rdoSexOnlyM As Global.System.Web.UI.WebControls.RadioButton
    Protected WithEvents rdoSexOnlyF As Global.System.Web.UI.WebControls.RadioButton
    Protected WithEvents btnSelectTown As Global.System.Web.UI.WebControls.Button
    Protected WithEvents txtInputTown As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents btnInputBan As Global.System.Web.UI.WebControls.Button
    Protected WithEvents txtInputBan As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents btnInputGou As Global.System.Web.UI.WebControls.Button
    Protected WithEvents txtInputGou As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents btnInputEda As Global.System.Web.UI.WebControls.Button
    Protected WithEvents txtInputEda As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents btnSelectWard As Global.System.Web.UI.WebControls.Button
    Protected WithEvents txtInputWard As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents chkOtherSkipMoved As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents chkOtherOnlyFirst As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents chkAllShow As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents btnInputGetCount As Global.System.Web.UI.WebControls.Button
    Protected WithEvents txtGetCount As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents btnInputGetSkip As Global.System.Web.UI.WebControls.Button
    Protected WithEvents txtGetSkip As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents btnGetSkipAuto As Global.System.Web.UI.WebControls.Button
    Protected WithEvents btnInputGetStart As Global.System.Web.UI.WebControls.Button
    Protected WithEvents txtGetStart As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents btnGetNextStart As Global.System.Web.UI.WebControls.Button
    Protected WithEvents btnInputClear As Global.System.Web.UI.WebControls.Button
    Protected WithEvents btnSearch As Global.System.Web.UI.WebControls.Button
    Protected WithEvents btnEnd As Global.System.Web.UI.WebControls.Button
    Protected WithEvents lblInputNumTitle As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Shared by the count, interval and start popups; hidInputNumber records which button opened
    ''' it, and that decides which box receives the value.
    ''' </summary>
    Protected WithEvents txtInputNum As Global.System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents btnEndInputNum As Global.System.Web.UI.WebControls.Button
    Protected WithEvents hidInputNumber As Global.System.Web.UI.WebControls.HiddenField
    Protected WithEvents pnlInputNumber As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents txtInputDateG As Global.System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents txtInputDateY As Global.System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents txtInputDateM As Global.System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents txtInputDateD As Global.System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents btnEndInputDate As Global.System.Web.UI.WebControls.Button
    ''' <summary>
    ''' Holds the ID of the button that last opened the date popup. The four hidInputDate part
    ''' fields keep the other date's unsaved parts so the two targets can share one set of inputs.
    ''' </summary>
    Protected WithEvents hidInputDate As Global.System.Web.UI.WebControls.HiddenField
    Protected WithEvents hidInputDateG As Global.System.Web.UI.WebControls.HiddenField
    Protected WithEvents hidInputDateY As Global.System.Web.UI.WebControls.HiddenField
    Protected WithEvents hidInputDateM As Global.System.Web.UI.WebControls.HiddenField
    Protected WithEvents hidInputDateD As Global.System.Web.UI.WebControls.HiddenField
    Protected WithEvents pnlInputDate As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents lblInputCodeTitle As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtInputCode As Global.System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents btnEndInputCode As Global.System.Web.UI.WebControls.Button
    ''' <summary>
    ''' Holds the ID of the button that opened the code popup, so btnEndInputCode_Click knows which
    ''' address box to write back.
    ''' </summary>
    Protected WithEvents hidInputCode As Global.System.Web.UI.WebControls.HiddenField
    Protected WithEvents pnlInputCode As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents vewSearch As Global.System.Web.UI.WebControls.View
    Protected WithEvents sprSelectTown As Global.FarPoint.Web.Spread.FpSpread
    Protected WithEvents btnSelectDecisionTown As Global.System.Web.UI.WebControls.Button
    Protected WithEvents btnSelectClearTown As Global.System.Web.UI.WebControls.Button
    Protected WithEvents btnSelectCancelTown As Global.System.Web.UI.WebControls.Button
    Protected WithEvents vewSelectTown As Global.System.Web.UI.WebControls.View
    Protected WithEvents sprSelectWard As Global.FarPoint.Web.Spread.FpSpread
    Protected WithEvents btnSelectDecisionWard As Global.System.Web.UI.WebControls.Button
    Protected WithEvents btnSelectClearWard As Global.System.Web.UI.WebControls.Button
    Protected WithEvents btnSelectCancelWard As Global.System.Web.UI.WebControls.Button
    Protected WithEvents vewSelectWard As Global.System.Web.UI.WebControls.View
    Protected WithEvents ltrAge As Global.System.Web.UI.WebControls.Literal
    Protected WithEvents trAge As Global.System.Web.UI.HtmlControls.HtmlTableRow
    Protected WithEvents ltrSex As Global.System.Web.UI.WebControls.Literal
    Protected WithEvents trSex As Global.System.Web.UI.HtmlControls.HtmlTableRow
    Protected WithEvents ltrAddress As Global.System.Web.UI.WebControls.Literal
    Protected WithEvents trAddress As Global.System.Web.UI.HtmlControls.HtmlTableRow
    Protected WithEvents ltrWard As Global.System.Web.UI.WebControls.Literal
    Protected WithEvents trWard As Global.System.Web.UI.HtmlControls.HtmlTableRow
    Protected WithEvents ltrOther As Global.System.Web.UI.WebControls.Literal
    Protected WithEvents trOther As Global.System.Web.UI.HtmlControls.HtmlTableRow
    Protected WithEvents ltrGetCount As Global.System.Web.UI.WebControls.Literal
    Protected WithEvents trGetCount As Global.System.Web.UI.HtmlControls.HtmlTableRow
    Protected WithEvents ltrGetStart As Global.System.Web.UI.WebControls.Literal
    Protected WithEvents trGetStart As Global.System.Web.UI.HtmlControls.HtmlTableRow
    Protected WithEvents ltrGetSkip As Global.System.Web.UI.WebControls.Literal
    Protected WithEvents trGetSkip As Global.System.Web.UI.HtmlControls.HtmlTableRow
    Protected WithEvents btnOutputFile As Global.System.Web.UI.WebControls.Button
    Protected WithEvents btnPause As Global.System.Web.UI.WebControls.Button
    Protected WithEvents btnEnd2 As Global.System.Web.UI.WebControls.Button
    Protected WithEvents btnInputSearch As Global.System.Web.UI.WebControls.Button
    Protected WithEvents ltrCount As Global.System.Web.UI.WebControls.Literal
    Protected WithEvents btnListPagePrev As Global.System.Web.UI.WebControls.Button
    Protected WithEvents btnListPageNext As Global.System.Web.UI.WebControls.Button
    Protected WithEvents pnlListMovePage As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents sprList As Global.FarPoint.Web.Spread.FpSpread
    Protected WithEvents pnlListBase As Global.System.Web.UI.WebControls.Panel
    ''' <summary>
    ''' Off-screen sheet used only while exporting. It is filled, saved to a file, then shrunk to
    ''' zero size and hidden again.
    ''' </summary>
    Protected WithEvents sprOutput As Global.FarPoint.Web.Spread.FpSpread
    Protected WithEvents vewMain As Global.System.Web.UI.WebControls.View
    Protected WithEvents btnEndPause As Global.System.Web.UI.WebControls.Button
    Protected WithEvents vewPause As Global.System.Web.UI.WebControls.View
    Protected WithEvents lblDBErrorMsg As Global.System.Web.UI.WebControls.Label
    Protected WithEvents vewDBError As Global.System.Web.UI.WebControls.View
    ''' <summary>
    ''' Its views are addressed by enmViewIndex, so the view order in the markup must match the enum
    ''' order.
    ''' </summary>
    Protected WithEvents mtvSampling As Global.System.Web.UI.WebControls.MultiView
    Protected WithEvents frmSampling As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''Profile プロパティ。
    '''</summary>
    Protected ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile, Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property

    '''<summary>
    '''ApplicationInstance プロパティ。
    '''</summary>
    Protected ReadOnly Property ApplicationInstance() As Global.System.Web.HttpApplication
        Get
            Return Me.Context.ApplicationInstance
        End Get
    End Property

    ''' <summary>
    ''' ビュー型メニュー項目
    ''' </summary>
    ''' <remarks></remarks>
    Private Enum enmViewIndex As Integer
        ''' <summary>
        ''' Values are positions in mtvSampling.Views. DB_ERROR is also handed to the base class in
        ''' Page_Init as the view to show on database errors.
        ''' </summary>
        INPUT_SEARCH = 0
        SELECT_TOWN
        SELECT_WARD
        SAMPING_MAIN
        SAMPING_PAUSE
        DB_ERROR
    End Enum

#End Region

#Region "定数"
    ''' <summary>
    ''' 検索条件一覧表のタイトル
    ''' </summary>
    ''' <remarks></remarks>
    Private Const cViewTitleSearch As String = "抽出一覧条件"

    ''' <summary>
    ''' 標準の出力ファイル名
    ''' </summary>
    ''' <remarks></remarks>
    Private Const cDownloadFileName As String = "output#.xls"

    ''' <summary>
    ''' ContentType定数（Excel）
    ''' </summary>
    ''' <remarks></remarks>
    Private Const cContentTypeExcel As String = "application/octet-stream"

#End Region ' 定数

#Region "Webフォーム デザイナーで生成されたコード"

    'この呼び出しは、Web フォーム デザイナで必要です。
    Protected Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: この方法呼び出しは、Web フォーム エディタで必要です。
        'コードを編集しないでください。
        '追加
        mMultiView = Me.mtvSampling
        ' These assignments must happen at Init, before Load and before any event handler, because
        ' the inherited routines (ShowList, SetDBError, paging, ClearList) read these fields.
        mDBErrorIndex = enmViewIndex.DB_ERROR
        mDBErrorMsg = Me.lblDBErrorMsg
        mList = Me.sprList
        mListBase = Me.pnlListBase
        mPagerBase = Me.pnlListMovePage
        mPagerPrev = Me.btnListPagePrev
        mPagerNext = Me.btnListPageNext
        mResetScroll = Me.hidResetScroll
        mTxtTown = Me.txtInputTown
    End Sub

#End Region ' Webフォーム デザイナーで生成されたコード

#Region "イベント（ページ）"

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' On postback only the message is restored; all lookups and picker lists were done on the
        ' first request and persist through view state.
        If Me.IsPostBack Then
            Me.hidMessage.Value = Me.Request.Form("hidMessage")
        Else
            Dim cnnConnect As SqlConnection
            Dim strErrorNoDB As String
            Dim blnNext As Boolean = True
            strErrorNoDB = String.Empty
            Dim tblData As DataTable = Nothing

            ' スプレッド設定
            Me.sprList.UseClipboard = False
            Me.sprOutput.UseClipboard = False
            Me.sprSelectTown.UseClipboard = False
            Me.sprList.RenderCSSClass = True
            Me.sprOutput.RenderCSSClass = True
            Me.sprSelectTown.RenderCSSClass = True

            ' 検索入力文字列の上限
            If mPlaceCodeTown <> Integer.MinValue Then
                Me.txtInputTown.MaxLength = mPlaceCodeTown
            End If
            If mPlaceCodeBan <> Integer.MinValue Then
                Me.txtInputBan.MaxLength = mPlaceCodeBan
            End If
            If mPlaceCodeGou <> Integer.MinValue Then
                Me.txtInputGou.MaxLength = mPlaceCodeGou
            End If
            If mPlaceCodeEda <> Integer.MinValue Then
                Me.txtInputEda.MaxLength = mPlaceCodeEda
            End If
            If mPlaceCodeWard <> Integer.MinValue Then
                Me.txtInputWard.MaxLength = mPlaceCodeWard
            End If

            ' セッション変数を消す
            Me.Session.Add("S_LAST_TOWN_FIND", String.Empty)
            Me.Session.Add("S_LAST_WARD_FIND", String.Empty)
            ' Below level 8 the export button is disabled and hidden. btnOutputFile_Click repeats
            ' the same level check on the server.
            If mLevel < 8 Then
                Me.btnOutputFile.Enabled = False
                Me.btnOutputFile.Style.Add("visibility", "hidden")
            End If

            ' DB接続
            cnnConnect = Me.CreateConnection()
            strErrorNoDB = Me.OpenConnection(cnnConnect)
            blnNext = strErrorNoDB.Length = 0

            Dim intFlagShow() As Integer
            If blnNext Then
                Dim intUseTownCode As Integer = 1
                Dim intUseAddCodeEda As Integer = 1
                Dim intUseBookNumber As Integer = Integer.MinValue
                ' The two use-key values start at 1 and are tested after the call. Any other value
                ' disables and marks the matching input. A Nothing result means the flags could
                ' not be read and stops the remaining stages.
                intFlagShow = Me.GetFlagShowAndUseKey(cnnConnect, strErrorNoDB, intUseBookNumber, intUseTownCode, intUseAddCodeEda)
                blnNext = intFlagShow IsNot Nothing
                If blnNext Then
                    ' The moved-out filter can be switched only when its flag equals
                    ' FLAG_VIEW_DISPLAY. Otherwise it is forced on, so those records are always
                    ' excluded. The raw flag goes into ViewState for ChangeControlsEnabled and
                    ' btnInputSearch_Click.
                    Me.chkOtherSkipMoved.Enabled = (intFlagShow(FLAG_SHOW_INDEX_転出者該当) = FLAG_VIEW_DISPLAY)
                    Me.chkOtherSkipMoved.Checked = Not Me.chkOtherSkipMoved.Enabled
                    Me.ViewState.Add("S_SHOW_FLAG_MOVE", intFlagShow(FLAG_SHOW_INDEX_転出者該当))
                End If
                If intUseTownCode <> 1 Then
                    Me.btnSelectTown.Enabled = False
                    ' The "DE" and "NU" suffixes change the style. ChangeControlsEnabled also
                    ' looks for "DE" on btnInputEda, so the branch-number button stays disabled
                    ' after the base routine re-enables the view.
                    Me.btnSelectTown.CssClass &= "DE"
                    Me.txtInputTown.ReadOnly = True
                    Me.txtInputTown.CssClass &= "NU"
                End If
                If intUseAddCodeEda <> 1 Then
                    Me.btnInputEda.Enabled = False
                    Me.btnInputEda.CssClass &= "DE"
                    Me.txtInputEda.ReadOnly = True
                    Me.txtInputEda.CssClass &= "NU"
                End If
            End If

            If blnNext Then
                Dim intLayout As Short = 2
                strErrorNoDB = Me.SetListLayout(cnnConnect, intLayout)
                blnNext = strErrorNoDB.Length = 0
            End If

            ' 総登録数
            If blnNext Then
                ' Runs before the two area tables are read, so both picker lists come from the
                ' selection made with mEntryCount.
                strErrorNoDB = Me.ChangeUseDB(Me.mEntryCount, cnnConnect)
                blnNext = strErrorNoDB.Length = 0
            End If

            ' 町丁目
            If blnNext Then
                ' An empty filter loads the full town list. The matching session key was reset to
                ' empty above, so the first picker open does not reload.
                tblData = Me.GetTableArea(cnnConnect, TABLE_AREA_町丁目, strErrorNoDB, "")
                blnNext = tblData IsNot Nothing
                If blnNext Then
                    Me.SetSelectItems(Me.sprSelectTown, tblData, TABLE_AREA_町丁目)
                    tblData.Dispose()
                    tblData = Nothing
                End If
            End If

            ' 投票区
            If blnNext Then
                tblData = Me.GetTableArea(cnnConnect, TABLE_AREA_投票区, strErrorNoDB, "")
                blnNext = tblData IsNot Nothing
                If blnNext Then
                    Me.SetSelectItems(Me.sprSelectWard, tblData, TABLE_AREA_投票区)
                    tblData.Dispose()
                    tblData = Nothing
                End If
            End If


            ' 切断
            Me.CloseConnection(cnnConnect)
            cnnConnect = Nothing

            ' Any failed stage leaves its text in strErrorNoDB, and SetDBError switches the page
            ' to the error view.
            If strErrorNoDB.Length > 0 Then
                Me.SetDBError(strErrorNoDB)
            End If
        End If
    End Sub

#End Region

#Region "イベント（ビュー型メニュー）"

    ''' <summary>
    ''' Shared by both end buttons. It signs the user out, drops all session and view state, and
    ''' redirects to the login page, which ends this request.
    ''' </summary>
    Protected Sub btnEnd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnEnd.Click, btnEnd2.Click
        Me.LoginSetOut()
        Me.Session.Clear()
        Me.ViewState.Clear()
        Me.Response.Redirect("login.aspx")
    End Sub

    Protected Sub btnPause_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPause.Click
        Me.mtvSampling.ActiveViewIndex = enmViewIndex.SAMPING_PAUSE

        ' The pause view's title reuses the text of the resume button.
        Me.Header.Title = Me.btnEndPause.Text
    End Sub

    Protected Sub btnEndPause_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnEndPause.Click
        Me.mtvSampling.ActiveViewIndex = enmViewIndex.SAMPING_MAIN

        Me.Header.Title = Me.GetMainViewTitle
    End Sub

#End Region

#Region "イベント（検索条件）"

    ''' <summary>
    ''' Both date buttons share one popup. When it is opened for a different button than last time,
    ''' the four visible parts are swapped with the hidden copies. For example, after editing date
    ''' 1, opening date 2 stores date 1's parts and restores date 2's. Opening date 1 again swaps
    ''' them back. On the first open hidInputDate is empty and nothing is swapped.
    ''' </summary>
    Protected Sub btnInputDate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnInputAge1.Click, btnInputAge2.Click
        Dim strInputDate As String = DirectCast(sender, Button).ID
        If Me.hidInputDate.Value.Length > 0 And Not Me.hidInputDate.Value.Equals(strInputDate) Then
            Dim strTemp As String

            strTemp = Me.hidInputDateG.Value
            Me.hidInputDateG.Value = Me.txtInputDateG.Value
            Me.txtInputDateG.Value = strTemp
            strTemp = Me.hidInputDateY.Value
            Me.hidInputDateY.Value = Me.txtInputDateY.Value
            Me.txtInputDateY.Value = strTemp
            strTemp = Me.hidInputDateM.Value
            Me.hidInputDateM.Value = Me.txtInputDateM.Value
            Me.txtInputDateM.Value = strTemp
            strTemp = Me.hidInputDateD.Value
            Me.hidInputDateD.Value = Me.txtInputDateD.Value
            Me.txtInputDateD.Value = strTemp
        End If

        Me.hidInputDate.Value = strInputDate
        Me.pnlInputDate.Visible = True
        ' While the popup is open, every control in the search view is disabled, so only the popup
        ' can be used until it is closed.
        Me.ChangeControlsEnabled(Me.mtvSampling.Views(enmViewIndex.INPUT_SEARCH), False)
    End Sub

    Protected Sub btnEndInputDate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnEndInputDate.Click
        ' The parts are joined with no separator, and nothing is checked here. CheckInputAge
        ' validates the text only when a search or count runs.
        Dim strYMD As String = Me.txtInputDateG.Value & Me.txtInputDateY.Value & Me.txtInputDateM.Value & Me.txtInputDateD.Value
        If Me.hidInputDate.Value.Equals(Me.btnInputAge1.ID) Then
            Me.txtAge1.Text = strYMD
        ElseIf Me.hidInputDate.Value.Equals(Me.btnInputAge2.ID) Then
            Me.txtAge2.Text = strYMD
        End If
        Me.ChangeControlsEnabled(Me.mtvSampling.Views(enmViewIndex.INPUT_SEARCH), True)

        If Me.pnlInputDate.Visible Then
            Me.pnlInputDate.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Handles the three address-part buttons. Any sender that is neither btnInputBan nor
    ''' btnInputGou is treated as the branch-number button.
    ''' </summary>
    Protected Sub btnInputCode_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnInputBan.Click, btnInputGou.Click, btnInputEda.Click
        Dim btnInputCode As Button = DirectCast(sender, Button)
        Dim txtHidden As TextBox
        If btnInputCode.Equals(Me.btnInputBan) Then
            txtHidden = Me.txtInputBan
        ElseIf btnInputCode.Equals(Me.btnInputGou) Then
            txtHidden = Me.txtInputGou
        Else
            txtHidden = Me.txtInputEda
        End If

        Me.txtInputCode.Value = String.Empty
        ' The current text is narrowed from full-width to half-width and upper-cased. Then only
        ' digits, upper-case letters and hyphens are kept. For example, a full-width "１２ａ－ｂ"
        ' becomes "12A-B".
        Dim strText As String = StrConv(txtHidden.Text.Trim(), vbNarrow).ToUpper()
        For i As Integer = 0 To strText.Length - 1
            If Char.IsDigit(strText, i) Then
                Me.txtInputCode.Value &= strText(i)
            ElseIf Char.IsLetter(strText, i) And Char.IsUpper(strText, i) Then
                Me.txtInputCode.Value &= strText(i)
            ElseIf strText(i) = "-" Then
                Me.txtInputCode.Value &= strText(i)
            End If
        Next i
        ' The popup inherits the target box's MaxLength, so the configured code length also limits
        ' the popup.
        Me.txtInputCode.MaxLength = txtHidden.MaxLength
        Me.lblInputCodeTitle.Text = DirectCast(sender, Button).Text
        ' Titles longer than two characters get a break after the second character, so "ABCD" is
        ' shown as "AB<br />CD".
        If Me.lblInputCodeTitle.Text.Length > 2 Then
            Me.lblInputCodeTitle.Text = Me.lblInputCodeTitle.Text.Substring(0, 2) & "<br />" & Me.lblInputCodeTitle.Text.Substring(2)
        End If

        Me.hidInputCode.Value = btnInputCode.ID
        Me.pnlInputCode.Visible = True
        Me.ChangeControlsEnabled(Me.mtvSampling.Views(enmViewIndex.INPUT_SEARCH), False)
    End Sub

    Protected Sub btnEndInputCode_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnEndInputCode.Click
        Dim txtHidden As TextBox
        If Me.hidInputCode.Value.Equals(Me.btnInputBan.ID) Then
            txtHidden = Me.txtInputBan
        ElseIf Me.hidInputCode.Value.Equals(Me.btnInputGou.ID) Then
            txtHidden = Me.txtInputGou
        Else
            txtHidden = Me.txtInputEda
        End If
        ' The popup text is copied back as typed, with no further filtering. CheckInputTown
        ' normalizes it at search time.
        txtHidden.Text = Me.txtInputCode.Value
        Me.ChangeControlsEnabled(Me.mtvSampling.Views(enmViewIndex.INPUT_SEARCH), True)

        Me.pnlInputCode.Visible = False
    End Sub

    Protected Sub btnInputNumber_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnInputGetCount.Click, btnInputGetSkip.Click, btnInputGetStart.Click

        Dim btnInputNumber As Button = DirectCast(sender, Button)
        Dim txtHidden As TextBox
        If btnInputNumber.Equals(Me.btnInputGetCount) Then
            txtHidden = Me.txtGetCount
        ElseIf btnInputNumber.Equals(Me.btnInputGetStart) Then
            txtHidden = Me.txtGetStart
        Else
            txtHidden = Me.txtGetSkip
        End If

        ' Which box is read is decided by comparing the sender with the count and start buttons.
        ' Anything else is the interval box.
        Dim strInputNumber As String = txtHidden.Text.Trim
        Dim intInputNumber As Integer = Integer.MinValue
        If strInputNumber.Length > 0 AndAlso Me.TryIntegerParse(strInputNumber, intInputNumber) Then
            ' 10 ^ yields a Double, which is converted back to Integer to form the exclusive upper
            ' bound.
            Dim intLimit As Integer = CType(10 ^ txtHidden.MaxLength, Integer)
            ' Negative numbers become 0, and large ones are capped at 10^MaxLength - 1.
            ' Example: MaxLength 3 gives a cap of 999. Empty or unparsable input opens a blank
            ' popup.
            Select Case intInputNumber
                Case Is < 0
                    intInputNumber = 0
                Case Is >= intLimit
                    intInputNumber = intLimit - 1
            End Select
        End If

        ' Integer.MinValue is the "no value" marker, so an empty or unparsable entry opens the
        ' popup blank.
        If intInputNumber = Integer.MinValue Then
            Me.txtInputNum.Value = String.Empty
        Else
            Me.txtInputNum.Value = intInputNumber.ToString
        End If
        ' The popup takes the target box's MaxLength, the same limit used for the cap above.
        Me.txtInputNum.MaxLength = txtHidden.MaxLength
        Me.lblInputNumTitle.Text = DirectCast(sender, Button).Text
        If Me.lblInputNumTitle.Text.Length > 2 Then
            Me.lblInputNumTitle.Text = Me.lblInputNumTitle.Text.Substring(0, 2) & "<br />" & Me.lblInputNumTitle.Text.Substring(2)
        End If

        Me.hidInputNumber.Value = btnInputNumber.ID
        Me.pnlInputNumber.Visible = True
        Me.ChangeControlsEnabled(Me.mtvSampling.Views(enmViewIndex.INPUT_SEARCH), False)
    End Sub

    Protected Sub btnEndInputNum_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnEndInputNum.Click
        Dim txtHidden As TextBox
        ' The target comes from the button ID stored when the popup opened. An ID that matches
        ' none of the first five checks is written to txtInputEda.
        If Me.hidInputNumber.Value.Equals(Me.btnInputGetCount.ID) Then
            txtHidden = Me.txtGetCount
        ElseIf Me.hidInputNumber.Value.Equals(Me.btnInputGetStart.ID) Then
            txtHidden = Me.txtGetStart
        ElseIf Me.hidInputNumber.Value.Equals(Me.btnInputGetSkip.ID) Then
            txtHidden = Me.txtGetSkip
        ElseIf Me.hidInputNumber.Value.Equals(Me.btnInputBan.ID) Then
            txtHidden = Me.txtInputBan
        ElseIf Me.hidInputNumber.Value.Equals(Me.btnInputGou.ID) Then
            txtHidden = Me.txtInputGou
        Else
            txtHidden = Me.txtInputEda
        End If
        txtHidden.Text = Me.txtInputNum.Value
        Me.ChangeControlsEnabled(Me.mtvSampling.Views(enmViewIndex.INPUT_SEARCH), True)

        Me.pnlInputNumber.Visible = False
    End Sub

    ''' <summary>
    ''' Handles two buttons. The auto-interval button derives the interval from the number of
    ''' matching records. The next-start button computes the start position that follows the current
    ''' sample.
    ''' </summary>
    Protected Sub btnGetSkipAuto_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGetSkipAuto.Click, btnGetNextStart.Click
        Dim blnSkipAuto As Boolean = DirectCast(sender, Button).Equals(Me.btnGetSkipAuto)
        Dim intCount As Integer

        ' 入力チェック
        Dim culInputNumber As System.Globalization.DateTimeFormatInfo = Me.GetFormatGG
        intCount = Integer.MinValue
        ' The parse result is ignored and only the number is tested, so anything below 1 is
        ' rejected with the count message.
        Me.TryIntegerParse(Me.txtGetCount.Text, culInputNumber, intCount)

        If intCount < 1 Then
            Me.hidMessage.Value = "抽出人数の入力を確認してください。"
        Else
            Dim intSkip As Integer = Integer.MinValue
            Dim intStart As Integer = Integer.MinValue
            ' Only the next-start calculation needs valid interval and start values. The
            ' auto-interval path skips both checks.
            If Not blnSkipAuto Then
                Me.TryIntegerParse(Me.txtGetSkip.Text, culInputNumber, intSkip)
                If intSkip < 1 Then
                    Me.hidMessage.Value = "抽出間隔の入力を確認してください。"
                    Return
                End If

                Me.TryIntegerParse(Me.txtGetStart.Text, culInputNumber, intStart)
                If intStart < 1 Then
                    Me.hidMessage.Value = "抽出開始の入力を確認してください。"
                    Return
                End If
            End If

            ' データ件数
            Dim intDataCount As Integer = Me.GetDataCount
            Select Case intDataCount
                Case Is < 0
                    ' エラー時は終了
                    Return
                Case Is < 1
                    Me.hidMessage.Value = "条件に該当する情報がありません。"
                Case Is < intCount
                    Me.hidMessage.Value = "抽出人数が多すぎます。"
                Case Else
                    If blnSkipAuto Then
                        ' The interval is records divided by count, using integer division. Above
                        ' 5, a last digit of 1 to 4 is rounded down to 0 and a last digit of 6 to
                        ' 9 is rounded down to 5. For example, 1000 records and 30 people give 33,
                        ' which becomes 30. 2000 and 26 give 76, which becomes 75. Values of 5 or
                        ' less are kept as they are.
                        intCount = intDataCount \ intCount
                        If intCount > 5 Then
                            ' 下一桁を調整
                            Dim intLastDigit As Integer = intCount Mod 10
                            If intLastDigit > 0 And intLastDigit < 5 Then
                                intCount -= intLastDigit
                            ElseIf intLastDigit > 5 Then
                                intCount -= intLastDigit - 5
                            End If
                        End If

                        ' The result must fit in the interval box's MaxLength. With MaxLength 3,
                        ' any interval of 1000 or more is refused with a message.
                        If intCount >= 10 ^ Me.txtGetSkip.MaxLength Then
                            Me.hidMessage.Value = Me.btnInputGetSkip.Text & "を設定できません。"
                        Else
                            Me.txtGetSkip.Text = intCount.ToString
                        End If
                    Else
                        ' The next start is count × interval + start. For example, 10 people every
                        ' 30 starting at 5 gives 305. It must also fit in the start box's
                        ' MaxLength.
                        intCount = intCount * intSkip + intStart

                        If intCount >= 10 ^ Me.txtGetStart.MaxLength Then
                            Me.hidMessage.Value = Me.btnInputGetStart.Text & "を設定できません。"
                        Else
                            Me.txtGetStart.Text = intCount.ToString
                        End If
                    End If
            End Select
        End If
    End Sub

    Protected Sub btnSelectTown_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSelectTown.Click, btnSelectWard.Click
        ' スクロールを合わせる
        Dim sheetList As FarPoint.Web.Spread.SheetView = Me.sprList.ActiveSheetView
        Dim selectModel As FarPoint.Web.Spread.Model.ISheetSelectionModel = sheetList.SelectionModel
        If selectModel.Count > 0 Then
            sheetList.ActiveRow = selectModel(0).Row
        Else
            sheetList.ActiveRow = Integer.MinValue
        End If
        sheetList = Nothing

        Dim blnTown As Boolean = DirectCast(sender, Button).Equals(Me.btnSelectTown)
        Dim strLastWhere As String
        Dim strNowWhere As String
        ' The town picker is narrowed by the current ward code, and the ward picker by the current
        ' town code. Each picker's last filter is kept in its own session key.
        If blnTown Then
            strLastWhere = Me.GetSessionStr("S_LAST_TOWN_FIND")
            strNowWhere = Me.GetSearchWardCode
        Else
            strLastWhere = Me.GetSessionStr("S_LAST_WARD_FIND")
            strNowWhere = Me.GetSearchTownCode
        End If

        ' 条件判定
        Dim blnFindNew As Boolean = Not strNowWhere.Equals(strLastWhere)
        If blnFindNew Then
            Dim tblAreaCode As DataTable = Nothing

            ' DB接続
            Dim cnnConnect As SqlConnection
            Dim strErrorNoDB As String
            Dim blnNext As Boolean
            cnnConnect = Me.CreateConnection(Me.mEntryCount)
            strErrorNoDB = Me.OpenConnection(cnnConnect)
            blnNext = strErrorNoDB.Length = 0

            ' 取得
            If blnNext And blnTown Then
                tblAreaCode = Me.GetTableArea(cnnConnect, TABLE_AREA_町丁目, strErrorNoDB, strNowWhere)
                blnNext = tblAreaCode IsNot Nothing
                If blnNext Then
                    Me.SetSelectItems(Me.sprSelectTown, tblAreaCode, TABLE_AREA_町丁目)
                    tblAreaCode.Dispose()
                    tblAreaCode = Nothing

                    ' The filter is saved only after a successful load, so a failed load is
                    ' retried on the next open.
                    Me.SaveSessionStr("S_LAST_TOWN_FIND", strNowWhere)
                End If
            End If

            If blnNext And Not blnTown Then
                tblAreaCode = Me.GetTableArea(cnnConnect, TABLE_AREA_投票区, strErrorNoDB, strNowWhere)
                blnNext = tblAreaCode IsNot Nothing
                If blnNext Then
                    Me.SetSelectItems(Me.sprSelectWard, tblAreaCode, TABLE_AREA_投票区)
                    tblAreaCode.Dispose()
                    tblAreaCode = Nothing

                    Me.SaveSessionStr("S_LAST_WARD_FIND", strNowWhere)
                End If
            End If

            ' 切断
            Me.CloseConnection(cnnConnect)
            cnnConnect = Nothing

            ' On failure the view is not switched. If an error text exists, the error view is
            ' shown instead.
            If Not blnNext Then
                If strErrorNoDB.Length > 0 Then
                    Me.SetDBError(strErrorNoDB)
                End If

                Return
            End If
        End If

        ' ビューを切り替える
        If blnTown Then
            Me.mtvSampling.ActiveViewIndex = enmViewIndex.SELECT_TOWN
            Me.Header.Title = "町丁目選択"
        Else
            Me.mtvSampling.ActiveViewIndex = enmViewIndex.SELECT_WARD
            Me.Header.Title = "投票区選択"
        End If
    End Sub

    ''' <summary>
    ''' Shared by both pickers. It returns to the search view without changing either code box.
    ''' </summary>
    Protected Sub btnSelectCancelTown_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSelectCancelTown.Click, btnSelectCancelWard.Click
        Me.mtvSampling.ActiveViewIndex = enmViewIndex.INPUT_SEARCH
        Me.Header.Title = Me.GetMainViewTitle
    End Sub

    ''' <summary>
    ''' The clear button empties only the code box that belongs to its own picker before returning.
    ''' </summary>
    Protected Sub btnSelectClearTown_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSelectClearTown.Click, btnSelectClearWard.Click
        If DirectCast(sender, Button).Equals(Me.btnSelectClearTown) Then
            Me.txtInputTown.Text = String.Empty
        Else
            Me.txtInputWard.Text = String.Empty
        End If
        Me.mtvSampling.ActiveViewIndex = enmViewIndex.INPUT_SEARCH
        Me.Header.Title = Me.GetMainViewTitle
    End Sub

    Protected Sub btnSelectDecisionTown_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSelectDecisionTown.Click, btnSelectDecisionWard.Click
        ' シートの設定
        Dim sheetSelect As FarPoint.Web.Spread.SheetView = Nothing
        Dim txtHidden As TextBox = Nothing
        If DirectCast(sender, Button).Equals(Me.btnSelectDecisionTown) Then
            sheetSelect = Me.sprSelectTown.ActiveSheetView
            txtHidden = Me.txtInputTown
        ElseIf DirectCast(sender, Button).Equals(Me.btnSelectDecisionWard) Then
            sheetSelect = Me.sprSelectWard.ActiveSheetView
            txtHidden = Me.txtInputWard
        Else
            Return
        End If

        ' 選択項目
        Dim selectModel As FarPoint.Web.Spread.Model.ISheetSelectionModel = sheetSelect.SelectionModel
        If selectModel.Count > 0 Then
            Dim intTest As Integer = Integer.MinValue
            ' The selected cell's text is copied only if it parses as an integer. Selecting a cell
            ' whose text is not a number leaves the box unchanged. The active row is set so the
            ' picker opens at this row next time.
            If Me.TryIntegerParse(sheetSelect.Cells(selectModel(0).Row, selectModel(0).Column).Text, Me.GetFormatGG, intTest) Then
                txtHidden.Text = sheetSelect.Cells(selectModel(0).Row, selectModel(0).Column).Text
            End If
            sheetSelect.ActiveRow = selectModel(0).Row
        End If
        Me.mtvSampling.ActiveViewIndex = enmViewIndex.INPUT_SEARCH
        Me.Header.Title = Me.GetMainViewTitle
    End Sub

    Protected Sub btnSearch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        ' 入力文字列のチェック
        Dim intDate() As Integer = Me.CheckInputAge()
        If intDate Is Nothing Then
            Return
        End If
        Dim strAddress() As String = Me.CheckInputTown()
        If strAddress Is Nothing Then
            Return
        End If
        Dim strWardCode As String = Me.GetSearchWardCode
        Dim culInputNumber As System.Globalization.DateTimeFormatInfo = Me.GetFormatGG
        ' Holds count, start and interval in that order. With "show all" checked these become
        ' Integer.MaxValue, 1 and 1, so every matching record is taken.
        Dim intSampling(2) As Integer
        If Not Me.chkAllShow.Checked Then
            If Not Me.TryIntegerParse(Me.txtGetCount.Text, culInputNumber, intSampling(0)) Then
                Me.hidMessage.Value = "抽出人数の入力を確認してください。"
                Return
            End If
            If Not Me.TryIntegerParse(Me.txtGetStart.Text, culInputNumber, intSampling(1)) Then
                Me.hidMessage.Value = "抽出開始の入力を確認してください。"
                Return
            End If
            If Not Me.TryIntegerParse(Me.txtGetSkip.Text, culInputNumber, intSampling(2)) Then
                Me.hidMessage.Value = "抽出間隔の入力を確認してください。"
                Return
            End If
        Else
            intSampling(0) = Integer.MaxValue
            intSampling(1) = 1
            intSampling(2) = 1
        End If

        ' カウントの確認
        If Not Me.chkAllShow.Checked Then
            ' The limit is the row limit divided by the number of header rows per record, then
            ' capped by the record-fetch limit. For example, 3000 rows with 2 header rows allow
            ' 1500 records, and a fetch limit of 1000 lowers that to 1000.
            Dim intDataMax As Integer = Me.GetLimitRowDataCount() \ Me.mList.ActiveSheetView.ColumnHeader.Rows.Count
            intDataMax = Math.Min(intDataMax, Me.GetLimitDataGetCount())
            If intSampling(0) > intDataMax Then
                Me.hidMessage.Value = "抽出人数が大きすぎます。"
                Return
            End If
        End If

        ' 必要な変数を設定
        Dim strClassEven As String
        Dim strClassOdd As String
        Dim strErrorNoDB As String = String.Empty
        Dim strMessage As String = String.Empty
        Dim strWhere As String = Me.GetSqlWhere(intDate, strAddress, strWardCode)
        ' Fourteen label/value pairs: even indexes hold labels and the following odd index holds
        ' the entered value. The array is passed to ShowList with the results.
        Dim strArrTitle(27) As String
        ' 検索条件
        strArrTitle(0) = "生年月日"
        strArrTitle(2) = "生年月日"
        strArrTitle(4) = "性別"
        strArrTitle(6) = "町丁目"
        strArrTitle(8) = "番地"
        strArrTitle(10) = "号"
        strArrTitle(12) = "枝番"
        strArrTitle(14) = "投票区"
        strArrTitle(16) = "転出者を除く"
        strArrTitle(18) = "初めて名簿に載った人のみ"
        strArrTitle(20) = "抽出人数"
        strArrTitle(22) = "抽出間隔"
        strArrTitle(24) = "抽出開始"
        strArrTitle(26) = "全員表示"
        strArrTitle(1) = Me.txtAge1.Text
        strArrTitle(3) = Me.txtAge2.Text
        If Me.rdoSexAll.Checked Then
            strArrTitle(5) = Me.rdoSexAll.Text
        ElseIf Me.rdoSexOnlyM.Checked Then
            strArrTitle(5) = Me.rdoSexOnlyM.Text
        ElseIf Me.rdoSexOnlyF.Checked Then
            strArrTitle(5) = Me.rdoSexOnlyF.Text
        Else
            strArrTitle(5) = ""
        End If
        strArrTitle(7) = Me.txtInputTown.Text
        strArrTitle(9) = Me.txtInputBan.Text
        strArrTitle(11) = Me.txtInputGou.Text
        strArrTitle(13) = Me.txtInputEda.Text
        strArrTitle(15) = Me.txtInputWard.Text
        strArrTitle(17) = IIf(Me.chkOtherSkipMoved.Checked, "有", "無")
        strArrTitle(19) = IIf(Me.chkOtherOnlyFirst.Checked, "有", "無")
        strArrTitle(21) = IIf(Me.chkAllShow.Checked, "", Me.txtGetCount.Text)
        strArrTitle(23) = IIf(Me.chkAllShow.Checked, "", Me.txtGetSkip.Text)
        strArrTitle(25) = IIf(Me.chkAllShow.Checked, "", Me.txtGetStart.Text)
        strArrTitle(27) = IIf(Me.chkAllShow.Checked, "有", "無")

        ' 検索条件の表示
        If Me.txtAge1.Text.Length > 0 Or Me.txtAge2.Text.Length > 0 Then
            ltrAge.Text = Me.txtAge1.Text & "～" & Me.txtAge2.Text
        Else
            ltrAge.Text = String.Empty
        End If
        trAge.Visible = ltrAge.Text.Length > 0
        If Me.rdoSexAll.Checked Then
            ltrSex.Text = Me.rdoSexAll.Text
        ElseIf Me.rdoSexOnlyF.Checked Then
            ltrSex.Text = Me.rdoSexOnlyF.Text
        ElseIf Me.rdoSexOnlyM.Checked Then
            ltrSex.Text = Me.rdoSexOnlyM.Text
        Else
            ltrSex.Text = String.Empty
        End If
        trSex.Visible = ltrSex.Text.Length > 0
        ltrAddress.Text = String.Empty
        If strAddress(0).Length > 0 Then
            ' The picker grid is scanned in column pairs: a code in column i and its name in
            ' column i+1. A code matching the normalized town code is written back to the box, its
            ' name becomes the address text, and the pair is selected so the picker scrolls to it.
            For i As Integer = 0 To Me.sprSelectTown.ActiveSheetView.ColumnCount - 1 Step 2
                For j As Integer = 0 To Me.sprSelectTown.ActiveSheetView.RowCount - 1
                    If strAddress(0) = Me.sprSelectTown.ActiveSheetView.Cells(j, i).Text Then
                        Me.txtInputTown.Text = Me.sprSelectTown.ActiveSheetView.Cells(j, i).Text
                        ltrAddress.Text = Me.sprSelectTown.ActiveSheetView.Cells(j, i + 1).Text
                        ' スクロールを合わせる
                        With Me.sprSelectTown.ActiveSheetView
                            .SelectionModel.ClearSelection()
                            .ActiveRow = j
                            .ActiveColumn = i
                            .SelectionModel.AddSelection(j, i, 1, 2)
                        End With
                        Exit For
                    End If
                Next j
                If ltrAddress.Text.Length > 0 Then
                    Exit For
                End If
            Next i
            ' If the code is not found in the picker, the entered code is shown HTML-encoded
            ' inside "町丁目(...)".
            If ltrAddress.Text.Length < 1 Then
                ltrAddress.Text = "町丁目(" & Me.Server.HtmlEncode(Me.txtInputTown.Text) & ")"
            End If
        End If
        If strAddress(1).Length > 0 Then
            If ltrAddress.Text.Length > 0 Then
                ltrAddress.Text &= "&nbsp;"
            End If
            ltrAddress.Text &= Me.Server.HtmlEncode(Me.txtInputBan.Text) & "番"
        End If
        If strAddress(2).Length > 0 Then
            If ltrAddress.Text.Length > 0 Then
                ltrAddress.Text &= "&nbsp;"
            End If
            ltrAddress.Text &= Me.Server.HtmlEncode(Me.txtInputGou.Text) & "号"
        End If
        ' How the branch number is joined depends on what precedes it. After a 号 value it gets
        ' "－", after only a 番 value it gets "の", after only a town it gets " 枝番(...)". On its own
        ' it replaces the text. For example, 3, 5 and 2 give "3番 5号－2".
        If strAddress(3).Length > 0 Then
            If strAddress(2).Length > 0 Then
                ltrAddress.Text &= "－" & Me.Server.HtmlEncode(Me.txtInputEda.Text)
            ElseIf strAddress(1).Length > 0 Then
                ltrAddress.Text &= "の" & Me.Server.HtmlEncode(Me.txtInputEda.Text)
            ElseIf strAddress(0).Length > 0 Then
                ltrAddress.Text &= "&nbsp;枝番(" & Me.Server.HtmlEncode(Me.txtInputEda.Text) & ")"
            Else
                ltrAddress.Text = "枝番(" & Me.Server.HtmlEncode(Me.txtInputEda.Text) & ")"
            End If
        End If
        trAddress.Visible = ltrAddress.Text.Length > 0
        ' The district is shown as the normalized code from GetSearchWardCode, not as the raw text
        ' in the box.
        ltrWard.Text = strWardCode
        trWard.Visible = ltrWard.Text.Length > 0
        If Me.chkOtherSkipMoved.Checked And Me.chkOtherOnlyFirst.Checked Then
            ltrOther.Text = Me.chkOtherSkipMoved.Text & "&nbsp;/&nbsp;" & Me.chkOtherOnlyFirst.Text
        ElseIf Me.chkOtherSkipMoved.Checked Then
            ltrOther.Text = Me.chkOtherSkipMoved.Text
        ElseIf Me.chkOtherOnlyFirst.Checked Then
            ltrOther.Text = Me.chkOtherOnlyFirst.Text
        Else
            ltrOther.Text = String.Empty
        End If
        trOther.Visible = ltrOther.Text.Length > 0
        If Not Me.chkAllShow.Checked Then
            ltrGetCount.Text = Me.txtGetCount.Text & "人"
            ltrGetStart.Text = Me.txtGetStart.Text & "人目から"
            ltrGetSkip.Text = Me.txtGetSkip.Text & "人おき"
        Else
            ltrGetCount.Text = Me.chkAllShow.Text
            ltrGetStart.Text = String.Empty
            ltrGetSkip.Text = String.Empty
        End If
        trGetCount.Visible = ltrGetCount.Text.Length > 0
        trGetStart.Visible = ltrGetStart.Text.Length > 0
        trGetSkip.Visible = ltrGetSkip.Text.Length > 0

        ' The row class names depend on how many summary rows are visible. For example, 3 visible
        ' rows give "rowPlas3" and "rowPlas3P". btnListPagePrev_Click builds the same name, so
        ' both must count the same way.
        strClassEven = "rowPlas" & Me.GetShowSearchCount.ToString
        strClassOdd = strClassEven & "P"

        ' 検索結果の表示
        strErrorNoDB = Me.ShowList(strWhere, False, False, Integer.MinValue, intSampling, strArrTitle, strMessage, strClassEven, strClassOdd)

        If strErrorNoDB.Length > 0 Then
            Me.SetDBError(strErrorNoDB)
        ElseIf strMessage.Length > 0 Then
            Me.hidMessage.Value = strMessage
        Else
            Me.ltrCount.Text = Me.mListDataCount.ToString("#,0", System.Globalization.CultureInfo.InvariantCulture)
            Me.mtvSampling.ActiveViewIndex = enmViewIndex.SAMPING_MAIN
            Me.Header.Title = Me.GetMainViewTitle
        End If
    End Sub

    ''' <summary>
    ''' Handles both paging buttons. The sender is passed on unchanged, and the class name is
    ''' rebuilt from the summary literals set by the last search.
    ''' </summary>
    Protected Sub btnListPagePrev_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnListPagePrev.Click, btnListPageNext.Click
        Dim strMessage As String = String.Empty
        Dim strErrorNoDB As String
        Dim strListClass As String

        strListClass = "rowPlas" & Me.GetShowSearchCount.ToString
        strErrorNoDB = Me.ActionListPageButton(sender, strMessage, strListClass)
        Me.Header.Title = Me.GetMainViewTitle
        If strErrorNoDB.Length > 0 Then
            Me.SetDBError(strErrorNoDB)
        ElseIf strMessage.Length > 0 Then
            Me.hidMessage.Value = strMessage
        End If
    End Sub

    Protected Sub btnInputClear_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnInputClear.Click
        Me.txtAge1.Text = String.Empty
        Me.txtAge2.Text = String.Empty
        Me.rdoSexAll.Checked = True
        Me.rdoSexOnlyM.Checked = False
        Me.rdoSexOnlyF.Checked = False
        Me.txtInputTown.Text = String.Empty
        Me.txtInputBan.Text = String.Empty
        Me.txtInputGou.Text = String.Empty
        Me.txtInputEda.Text = String.Empty
        Me.txtInputWard.Text = String.Empty
        ' Matches the Page_Load rule: when the moved-out filter cannot be changed it is reset to
        ' checked, otherwise to unchecked.
        Me.chkOtherSkipMoved.Checked = Not Me.chkOtherSkipMoved.Enabled
        Me.chkOtherOnlyFirst.Checked = False
        Me.chkAllShow.Checked = False
        Me.txtGetCount.Text = String.Empty
        Me.txtGetSkip.Text = String.Empty
        Me.txtGetStart.Text = String.Empty
    End Sub

    Protected Sub btnInputSearch_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnInputSearch.Click
        Dim intShowFlagMove As Integer

        ' If the stored flag is missing or not an Integer, it is rebuilt from the checkbox state:
        ' 1 when enabled, 0 when not.
        Try
            intShowFlagMove = DirectCast(Me.ViewState("S_SHOW_FLAG_MOVE"), Integer)
        Catch ex As Exception
            If Me.chkOtherSkipMoved.Enabled Then
                intShowFlagMove = 1
            Else
                intShowFlagMove = 0
            End If
        End Try

        Me.ClearList()

        ' The flag is written back after ClearList, so it is present when ChangeControlsEnabled
        ' next reads it.
        Me.ViewState.Add("S_SHOW_FLAG_MOVE", intShowFlagMove)

        Me.mtvSampling.ActiveViewIndex = enmViewIndex.INPUT_SEARCH
        Me.Header.Title = cViewTitleSearch
    End Sub

#End Region

    Protected Sub btnOutputFile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOutputFile.Click
        ' 処理結果の取得
        Dim blnSaved As Boolean
        Dim strErrorNoDB As String
        Dim intCount As Integer

        ' ファイル出力
        Me.Header.Title = Me.GetMainViewTitle

        ' Repeats the level check from Page_Load on the server side, since a hidden button only
        ' affects the browser.
        If mLevel < 8 Then
            Me.hidMessage.Value = Me.btnOutputFile.Text & "を実行する権限がありません。"
        Else

            ' ファイル名の取得
            Dim strOutputFilePath As String = Nothing
            Dim strMessage As String = String.Empty

            ' The output folder is obtained first. A returned error text shows the error view, and
            ' a returned message is shown to the user. Either one stops the export.
            strErrorNoDB = Me.GetOutputFileDir(strOutputFilePath, strMessage)

            If strErrorNoDB.Length > 0 Then
                Me.SetDBError(strErrorNoDB)
            ElseIf strMessage.Length > 0 Then
                Me.hidMessage.Value = strMessage
            Else
                ' ファイル名の設定
                Dim strAppendName As String = mApplyDayString & "_" & mApplyCount.ToString("000") & "_" & mInspectCount.ToString("000") & "_"
                intCount = Integer.MinValue

                Try
                    intCount = Directory.GetFiles(strOutputFilePath, strAppendName & "*.xls", SearchOption.TopDirectoryOnly).Length + 1
                Catch ex As Exception
                    Me.hidMessage.Value = Me.btnOutputFile.Text & "を実行できません。" & ex.Message
                End Try

                ' A non-empty message, here set by the catch above, stops the export before any
                ' file is written.
                If Me.hidMessage.Value.Length > 0 Then
                    Return
                End If

                strAppendName &= intCount.ToString("0000")

                ' エクセルの出力
                Dim strOutputFileName As String = System.IO.Path.Combine(strOutputFilePath, strAppendName & ".xls")
                Me.sprOutput.Visible = True
                With Me.sprOutput.ActiveSheetView
                    .SheetName = Me.Header.Title
                    .ColumnCount = Me.sprList.ActiveSheetView.Columns.Count
                    .ColumnHeader.RowCount = Me.sprList.ActiveSheetView.ColumnHeader.Rows.Count
                    ' Each record takes as many sheet rows as the list has header rows, so the
                    ' sheet holds mListDataCount × that number of rows.
                    .RowCount = Me.mListDataCount * .ColumnHeader.Rows.Count
                    .Protect = False

                    For i As Integer = 0 To .Columns.Count - 1
                        .Columns(i).Width = Me.sprList.ActiveSheetView.Columns(i).Width
                        .Columns(i).Resizable = True
                    Next i
                    For i As Integer = 0 To .ColumnHeader.Rows.Count - 1
                        .ColumnHeader.Rows(i).Height = Me.sprList.ActiveSheetView.ColumnHeader.Rows(i).Height
                        .ColumnHeader.Rows(i).Resizable = True
                    Next i
                    For i As Integer = 0 To .ColumnHeader.RowCount - 1
                        With .ColumnHeader
                            For j As Integer = 0 To .Columns.Count - 1
                                .Cells(i, j).HorizontalAlign = Me.sprList.ActiveSheetView.ColumnHeader.Cells(i, j).HorizontalAlign
                                .Cells(i, j).VerticalAlign = Me.sprList.ActiveSheetView.ColumnHeader.Cells(i, j).VerticalAlign
                                .Cells(i, j).CellType = Me.sprList.ActiveSheetView.ColumnHeader.Cells(i, j).CellType
                                .Cells(i, j).Font = Me.sprList.ActiveSheetView.ColumnHeader.Cells(i, j).Font
                                .Cells(i, j).Text = Me.sprList.ActiveSheetView.ColumnHeader.Cells(i, j).Text
                            Next j
                        End With
                    Next i
                    For i As Integer = 0 To .Rows.Count - 1
                        ' Body styles repeat per record. With 2 header rows, sheet rows 0, 1, 2, 3
                        ' copy template rows 0, 1, 0, 1, including the matching alternating-row
                        ' border.
                        Dim intBangou As Integer = i Mod .ColumnHeader.Rows.Count
                        .Rows(i).Border = Me.sprList.ActiveSheetView.AlternatingRows(intBangou).Border
                        For j As Integer = 0 To .Columns.Count - 1
                            .Cells(i, j).HorizontalAlign = Me.sprList.ActiveSheetView.Cells(intBangou, j).HorizontalAlign
                            .Cells(i, j).VerticalAlign = Me.sprList.ActiveSheetView.Cells(intBangou, j).VerticalAlign
                            .Cells(i, j).CellType = Me.sprList.ActiveSheetView.Cells(intBangou, j).CellType
                            .Cells(i, j).Font = Me.sprList.ActiveSheetView.Cells(intBangou, j).Font
                        Next j
                    Next i

                    ' データの書き込み
                    Dim intCountSheet As Integer = 0
                    ' mListSave holds one ArrayList per page. In each page, entries at even
                    ' positions are String(,) blocks of one record, and the entries in between are
                    ' skipped here. Each block fills one sheet row per header row.
                    For i As Integer = 0 To Me.mListSave.Count - 1
                        Dim alPage As ArrayList = DirectCast(Me.mListSave(i), ArrayList)
                        For intSave As Integer = 0 To alPage.Count - 1 Step 2
                            Dim strDataPage(,) As String = DirectCast(alPage(intSave), String(,))
                            For k As Integer = 0 To .ColumnHeader.Rows.Count - 1
                                For j As Integer = 0 To .ColumnCount - 1
                                    .Cells(intCountSheet, j).Value = strDataPage(k, j)
                                Next
                                intCountSheet += 1
                            Next
                        Next
                    Next
                End With
                Me.sprOutput.Width = Me.sprList.Width
                Me.sprOutput.Height = Me.sprList.Height
                Dim inlIncludeHeader As FarPoint.Web.Spread.Model.IncludeHeaders = CType(1, FarPoint.Web.Spread.Model.IncludeHeaders)
                ' ファイルに保存
                blnSaved = Me.sprOutput.SaveExcel(strOutputFileName, inlIncludeHeader)
                ' The sheet is emptied and hidden after saving, so it does not render with the
                ' page or keep the data in view state.
                With Me.sprOutput.ActiveSheetView
                    .ColumnCount = 0
                    .RowCount = 0
                    .ColumnHeader.RowCount = 0
                End With
                Me.sprOutput.Visible = False

                ' ファイルダウンロード
                Dim dblFilelength As Long = 0
                ' The save counts as successful only if the file exists and is longer than zero
                ' bytes. A FileInfo failure is treated as a failed save.
                If blnSaved Then
                    Try
                        Dim fiDownload As FileInfo
                        fiDownload = New FileInfo(strOutputFileName)
                        dblFilelength = fiDownload.Length
                        blnSaved = dblFilelength > 0
                    Catch ex As Exception
                        blnSaved = False
                    End Try
                End If

                Dim strDownloadName As String = String.Empty
                If blnSaved Then
                    strDownloadName = cDownloadFileName.Replace("#", DateTime.Now.ToString("yyyyMMddHHmmss", Me.GetFormatGG()))
                End If

                ' The headers force an attachment with the timestamped name and disable caching.
                ' The file is then streamed, and Response.End stops the page so nothing else is
                ' written after it.
                If blnSaved Then
                    Me.Response.Buffer = True
                    Me.Response.ContentType = cContentTypeExcel
                    Me.Response.AppendHeader("Content-Disposition", "attachment; filename=""" & strDownloadName & """")
                    Me.Response.AppendHeader("Content-Length", dblFilelength.ToString)
                    Me.Response.AppendHeader("Expires", "0")
                    Me.Response.AppendHeader("Cache-Control", "must-revalidate, post-check=0,pre-check=0")
                    Me.Response.AppendHeader("Pragma", "private")
                    Me.Response.AppendHeader("Accept-Ranges", "none")
                    Me.Response.Flush()
                    Me.Response.WriteFile(strOutputFileName)
                    Me.Response.End()
                Else
                    Me.hidMessage.Value = "ファイルの出力に失敗しました。"
                End If
            End If
        End If
    End Sub

#Region "メソッド（制御用）"

    ''' <summary>
    ''' 画面左側のコントロールの使用可否を変更する
    ''' </summary>
    ''' <param name="viwContainer">変更対象コントロールの収まっているコントロール</param>
    ''' <param name="bolEnabled">使用可否状態</param>
    ''' <remarks></remarks>
    Private Overloads Sub ChangeControlsEnabled(ByRef viwContainer As View, ByVal bolEnabled As Boolean)
        ' The base routine toggles the controls in the view. When re-enabling, the moved-out
        ' checkbox is re-derived from the ViewState flag (enabled only when it equals 1). If the
        ' flag is missing, the exception is ignored and the base state stays.
        MyBase.ChangeControlsEnabled(viwContainer, bolEnabled)

        If bolEnabled Then
            Try
                Me.chkOtherSkipMoved.Enabled = (DirectCast(Me.ViewState("S_SHOW_FLAG_MOVE"), Integer) = 1)
            Catch ex As Exception
            End Try
        End If
        ' The "DE" marker set in Page_Load keeps the branch-number button disabled whatever the
        ' base routine did.
        If Me.btnInputEda.CssClass.IndexOf("DE") >= 0 Then
            Me.btnInputEda.Enabled = False
        End If
    End Sub
#End Region

#Region "メソッド（入力チェック）"
    ''' <summary>
    ''' 年齢入力チェック
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CheckInputAge() As Integer()
        ' When both boxes are empty, two Integer.MinValue markers are returned, and GetSqlWhere
        ' adds no date condition.
        If Me.txtAge1.Text.Length < 1 And Me.txtAge2.Text.Length < 1 Then
            Dim intTemp(1) As Integer
            intTemp(0) = Integer.MinValue
            intTemp(1) = Integer.MinValue
            Return intTemp
        End If

        Dim blnResult As Boolean = True

        ' 日付を stringで入れる
        Dim strInputs(1) As String
        strInputs(0) = Me.txtAge1.Text
        strInputs(1) = Me.txtAge2.Text
        Dim inlInputAge(1) As Date
        Dim culDatePicker As System.Globalization.DateTimeFormatInfo = Me.GetFormatJP
        For i As Integer = 0 To 1
            If strInputs(i).Length > 0 Then
                ' Each non-empty entry must end in 日, 月 or 年. A month entry is padded with "1日"
                ' and a year entry with "1月1日" so it parses as a full date. Any other ending is an
                ' error.
                Select Case strInputs(i).Chars(strInputs(i).Length - 1)
                    Case "日"c
                        blnResult = Me.TryDateParseJP(strInputs(i), culDatePicker, inlInputAge(i))
                    Case "月"c
                        blnResult = Me.TryDateParseJP(strInputs(i) & "1日", culDatePicker, inlInputAge(i))
                    Case "年"c
                        blnResult = Me.TryDateParseJP(strInputs(i) & "1月1日", culDatePicker, inlInputAge(i))
                    Case Else
                        blnResult = False
                End Select
                If Not blnResult Then
                    Me.hidMessage.Value = "生年月日の入力を確認してください。"
                    Exit For
                End If
            End If
        Next i
        If Not blnResult Then
            Return Nothing
        End If

        ' 数値変換
        Dim intCmpAge(1) As Integer
        ' The dates become yyyymmdd integers. A lower bound uses the first day of the given month
        ' or year, and an upper bound the last day. For example, a year entry that parses to 1990
        ' gives 19900101 as lower and 19901231 as upper. An upper month entry for March 1990 gives
        ' 19900331.
        For i As Integer = 0 To 1
            If strInputs(i).Length > 0 Then
                Select Case strInputs(i).Chars(strInputs(i).Length - 1)
                    Case "日"c
                        intCmpAge(i) = inlInputAge(i).Day
                        intCmpAge(i) += inlInputAge(i).Month * 100
                    Case "月"c
                        If i = 0 Then
                            intCmpAge(i) = inlInputAge(i).Day
                        Else
                            intCmpAge(i) = Date.DaysInMonth(inlInputAge(i).Year, inlInputAge(i).Month)
                        End If
                        intCmpAge(i) += inlInputAge(i).Month * 100
                    Case "年"c
                        If i = 0 Then
                            intCmpAge(i) = inlInputAge(i).Day
                            intCmpAge(i) += inlInputAge(i).Month * 100
                        Else
                            intCmpAge(i) = Date.DaysInMonth(inlInputAge(i).Year, 12)
                            intCmpAge(i) += 12 * 100
                        End If
                End Select
                intCmpAge(i) += inlInputAge(i).Year * 10000
            Else
                intCmpAge(i) = Integer.MinValue
            End If
        Next i

        Return intCmpAge
    End Function

    ''' <summary>
    ''' 町丁目入力のチェック
    ''' </summary>
    ''' <returns>入力値リスト（エラーならNothing）</returns>
    ''' <remarks></remarks>
    Private Function CheckInputTown() As String()
        ' 戻り値の設定
        Dim strReturns(3) As String

        ' 町丁目
        strReturns(0) = Me.txtInputTown.Text.Trim
        If strReturns(0).Length > 0 Then
            ' Each part is trimmed, narrowed to half-width, and normalized by GetCodeValueSetting
            ' using the configured length for that part. Empty parts stay empty and add no
            ' condition.
            strReturns(0) = Me.GetCodeValueSetting(StrConv(strReturns(0), vbNarrow), mPlaceCodeTown)
        End If

        ' 番地
        strReturns(1) = Me.txtInputBan.Text.Trim
        If strReturns(1).Length > 0 Then
            strReturns(1) = Me.GetCodeValueSetting(StrConv(strReturns(1), vbNarrow), mPlaceCodeBan)
        End If

        ' 号
        strReturns(2) = Me.txtInputGou.Text.Trim
        If strReturns(2).Length > 0 Then
            strReturns(2) = Me.GetCodeValueSetting(StrConv(strReturns(2), vbNarrow), mPlaceCodeGou)
        End If

        ' 枝番
        strReturns(3) = Me.txtInputEda.Text.Trim
        If strReturns(3).Length > 0 Then
            strReturns(3) = Me.GetCodeValueSetting(StrConv(strReturns(3), vbNarrow), mPlaceCodeEda)
        End If

        Return strReturns
    End Function

#End Region

#Region "メソッド（その他）"

    ''' <summary>
    ''' データの件数を取得する（検索実行時には呼ばないこと）
    ''' </summary>
    ''' <returns>データの件数。エラー時には0未満の値</returns>
    ''' <remarks></remarks>
    Private Overloads Function GetDataCount() As Integer
        ' Returns Integer.MinValue on every failure path, after the error or message has already
        ' been shown. Callers treat any negative value as "stop".
        Dim intReturns As Integer = Integer.MinValue

        ' 入力チェック
        Dim intDate() As Integer = Me.CheckInputAge()
        If intDate Is Nothing Then
            Return intReturns
        End If
        Dim strAddress() As String = Me.CheckInputTown()
        If strAddress Is Nothing Then
            Return intReturns
        End If
        Dim strWardCode As String = Me.GetSearchWardCode

        Dim strErrorNoDB As String = String.Empty
        Dim blnNext As Boolean = True

        ' DB接続
        Dim cnnConnect As SqlConnection
        cnnConnect = Me.CreateConnection(Me.mEntryCount)
        strErrorNoDB = Me.OpenConnection(cnnConnect)
        blnNext = strErrorNoDB.Length = 0

        Dim strWhere As String = Nothing

        If blnNext Then
            ' The count uses the inherited area condition plus the same search conditions as
            ' btnSearch_Click. The search conditions are added with " AND " only when GetSqlWhere
            ' produced any.
            strWhere = Me.GetAreaSqlWhere
            ' 検索条件
            Dim strCodeWhere As String = Me.GetSqlWhere(intDate, strAddress, strWardCode)

            If strCodeWhere.Length > 0 Then
                strWhere &= " AND " & strCodeWhere
            End If

            ' 行数の調整
            Dim strMessage As String = String.Empty
            ' A message means the fetch limit blocks the query. A negative limit marks it as a
            ' database error, and otherwise it is shown to the user as a normal message.
            Dim intLimit As Integer = Me.CheckLimitDataGet(cnnConnect, strWhere, strMessage)
            blnNext = strMessage.Length = 0
            If Not blnNext Then
                If intLimit < 0 Then
                    strErrorNoDB = strMessage
                Else
                    Me.hidMessage.Value = strMessage
                End If
            End If
        End If

        ' データ実行
        Dim tblData As DataTable = Nothing
        Dim strSQL As String = Nothing
        If blnNext Then
            ' Every matching row is fetched, together with the state columns from
            ' GetListStateDataSql, and counted in memory so that the flag filter below can be
            ' applied.
            strSQL = "SELECT d.[d_kojin]AS[個人番号]," & Me.GetListStateDataSql
            strSQL &= " FROM E_ELNOLIO d"
            strSQL &= strWhere
            strSQL &= ";"
            tblData = Me.GetTable(strSQL, cnnConnect, strErrorNoDB)
            blnNext = tblData IsNot Nothing
        End If

        ' データ件数
        If blnNext Then
            intReturns = tblData.Rows.Count
        End If

        ' 該当するデータがあるなら、フラグのチェックを行う
        If blnNext And intReturns > 0 Then
            Dim intFlag() As Integer = Nothing
            Dim i As Integer
            Dim tblView As DataView
            ' 処理を移す
            ' The flags are read after this switch. The data query has already run against the
            ' earlier selection, so the switch only affects GetFlagShow.
            strErrorNoDB = Me.ChangeUseDB(-1, cnnConnect)
            blnNext = strErrorNoDB.Length = 0

            If blnNext Then
                ' フラグ
                intFlag = Me.GetFlagShow(cnnConnect, strErrorNoDB)
                blnNext = intFlag IsNot Nothing
            End If

            If blnNext Then
                strWhere = String.Empty
                ' Every flag that is not FLAG_VIEW_DISPLAY adds "[条件該当i]=0", so rows meeting a
                ' non-displayed condition are dropped from the count. For example, flags (display,
                ' other, other) give "[条件該当1]=0 AND [条件該当2]=0".
                For i = 0 To intFlag.Length - 1
                    Select Case intFlag(i)
                        Case FLAG_VIEW_DISPLAY
                        Case Else
                            If strWhere.Length > 0 Then
                                strWhere &= " AND "
                            End If
                            strWhere &= "[条件該当" & i.ToString & "]=0"
                    End Select
                Next i

                If strWhere.Length > 0 Then
                    ' フィルター処理
                    tblView = tblData.DefaultView
                    tblView.RowFilter = strWhere
                    intReturns = tblView.Count
                    tblView.Dispose()
                    tblView = Nothing
                End If
            End If
        End If

        ' The table is cleared and disposed on both the success and the failure paths before the
        ' connection is closed.
        If tblData IsNot Nothing Then
            tblData.Clear()
            tblData.Dispose()
            tblData = Nothing
        End If

        ' 切断
        Me.CloseConnection(cnnConnect)
        cnnConnect = Nothing

        ' メッセージ
        If Not blnNext Then
            If strErrorNoDB.Length > 0 Then
                Me.SetDBError(strErrorNoDB)
            End If

            intReturns = Integer.MinValue
        End If

        Return intReturns
    End Function

    ''' <summary>
    ''' 現在の検索用の投票区コードを取得する
    ''' </summary>
    ''' <returns>投票区のコード</returns>
    ''' <remarks></remarks>
    Private Function GetSearchWardCode() As String
        Dim intWardNumber As Integer = Integer.MinValue
        Dim culInputNumber As System.Globalization.DateTimeFormatInfo = Me.GetFormatGG
        ' The ward text is parsed to an integer first, so leading zeros are dropped: "07" becomes
        ' 7, and "7" is then normalized to the configured ward length. A failed or negative parse
        ' gives an empty code, meaning no district filter.
        Me.TryIntegerParse(Me.txtInputWard.Text, culInputNumber, intWardNumber)
        Dim strReturns As String = String.Empty

        If intWardNumber >= 0 Then
            strReturns = Me.GetCodeValueSetting(intWardNumber.ToString, mPlaceCodeWard)
        End If

        Return strReturns
    End Function

    ''' <summary>
    ''' 検索表示の項目数を取得する
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetShowSearchCount() As Integer
        ' Counts the non-empty summary literals, from 0 to 8. The count becomes part of the list
        ' row CSS class name.
        Dim intCount As Integer = 0

        If Me.ltrAge.Text.Length > 0 Then
            intCount += 1
        End If
        If Me.ltrSex.Text.Length > 0 Then
            intCount += 1
        End If
        If Me.ltrAddress.Text.Length > 0 Then
            intCount += 1
        End If
        If Me.ltrWard.Text.Length > 0 Then
            intCount += 1
        End If
        If Me.ltrOther.Text.Length > 0 Then
            intCount += 1
        End If
        If Me.ltrGetCount.Text.Length > 0 Then
            intCount += 1
        End If
        If Me.ltrGetStart.Text.Length > 0 Then
            intCount += 1
        End If
        If Me.ltrGetSkip.Text.Length > 0 Then
            intCount += 1
        End If

        Return intCount
    End Function

    ''' <summary>
    ''' 検索用のSQL用のWhere文字列の取得をする
    ''' </summary>
    ''' <returns>Where文字列</returns>
    ''' <remarks></remarks>
    Private Function GetSqlWhere(ByRef intAge() As Integer, ByRef strTown() As String, ByVal strWard As String) As String
        Dim strReturns As String = String.Empty

        ' 誕生日
        If intAge(0) >= 0 Then
            strReturns = "d.[d_bday]>'" & (intAge(0) - 1).ToString("00000000") & "'"
        End If
        If intAge(1) >= 0 Then
            If strReturns.Length > 0 Then
                strReturns &= " AND "
            End If
            strReturns &= "d.[d_bday]<'" & (intAge(1) + 1).ToString("00000000") & "'"
        End If

        ' 性別
        If Me.rdoSexOnlyM.Checked Then
            If strReturns.Length > 0 Then
                strReturns &= " AND "
            End If
            strReturns &= "d.[d_sex]='1'"
        ElseIf Me.rdoSexOnlyF.Checked Then
            If strReturns.Length > 0 Then
                strReturns &= " AND "
            End If
            strReturns &= "d.[d_sex]='2'"
        ElseIf Not Me.rdoSexAll.Checked Then
            If strReturns.Length > 0 Then
                strReturns &= " AND "
            End If
            ' When no sex option is checked, the sex filter is not dropped. Instead the column
            ' must equal the text of Integer.MinValue, which is neither of the two codes used
            ' above.
            strReturns &= "d.[d_sex]='" & Integer.MinValue.ToString & "'"
        End If

        ' 町丁目
        If strTown(0).Length > 0 Then
            If strReturns.Length > 0 Then
                strReturns &= " AND "
            End If
            ' Single quotes in the address codes are doubled before they are placed inside the SQL
            ' string literal.
            strReturns &= "d.[d_maticd] = '" & strTown(0).Replace("'", "''") & "'"
        End If

        ' 番地
        If strTown(1).Length > 0 Then
            If strReturns.Length > 0 Then
                strReturns &= " AND "
            End If
            strReturns &= "d.[d_gad_banti] = '" & strTown(1).Replace("'", "''") & "'"
        End If

        ' 号
        If strTown(2).Length > 0 Then
            If strReturns.Length > 0 Then
                strReturns &= " AND "
            End If
            strReturns &= "d.[d_gad_gou] = '" & strTown(2).Replace("'", "''") & "'"
        End If

        ' 枝番
        If strTown(3).Length > 0 Then
            If strReturns.Length > 0 Then
                strReturns &= " AND "
            End If
            strReturns &= "d.[d_gad_edaban] = '" & strTown(3).Replace("'", "''") & "'"
        End If

        ' 投票区
        If strWard.Length > 0 Then
            If strReturns.Length > 0 Then
                strReturns &= " AND "
            End If
            strReturns &= "d.[d_tou] = '" & strWard & "'"
        End If

        ' 移動者
        If Me.chkOtherSkipMoved.Checked Then
            If strReturns.Length > 0 Then
                strReturns &= " AND "
            End If
            strReturns &= "(d.[d_outjiu] IS NULL"
            strReturns &= " OR d.[d_outjiu] NOT IN('11','12','13')"
            strReturns &= ")"
        End If

        ' 初めて
        If Me.chkOtherOnlyFirst.Checked Then
            If strReturns.Length > 0 Then
                strReturns &= " AND "
            End If
            strReturns &= "d.[d_syokai]='1'"
        End If

        ' The conditions are joined with " AND " and have no leading keyword. The result is empty
        ' when nothing is selected, and callers must handle the empty case themselves.
        Return strReturns
    End Function

    ''' <summary>
    ''' メインメニューのタイトルの取得を行う
    ''' </summary>
    ''' <returns>タイトル</returns>
    ''' <remarks></remarks>
    Private Function GetMainViewTitle() As String
        ' The title combines a fixed label with the inherited registration-date text, and it is
        ' restored whenever the main or search view is shown again.
        Return "抽出一覧 " & Me.mEntryDayStringJP & "登録選挙人名簿"
    End Function

#End Region

End Class
