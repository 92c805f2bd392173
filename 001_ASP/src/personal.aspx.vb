' A search page for a single person in a register held as a series of ledger databases, built on
' one MultiView whose views are switched by enmViewIndex. The search view collects a kana name, a
' birth date, a town code and ward/book/page/line numbers, using overlay panels for typed input
' and separate views for picking a town or ward. Before a panel opens, the current inputs are
' copied into session keys, and they are restored when it closes. btnSearch_Click turns the inputs
' into a WHERE fragment for the inherited ShowList. The detail view then loads one record by the
' key array stored on the selected list row and records, in session, the unbroken run of ledgers
' holding the same personal number, which the history panel reads back.
Option Strict On
Option Explicit On
Option Infer Off

Imports FarPoint.Web.Spread

''' <summary>
''' Page class. The inherited clsListPage receives this page's list spread, pager and error controls
''' in Page_Init. IRequiresSessionState gives the page read/write session access, which every input
''' popup and the history feature rely on.
''' </summary>
Public Class personal
    Inherits clsListPage
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Each value is the position of a view inside mtvPersonal, so the order must match the views
    ''' in the markup. The values are assigned to ActiveViewIndex and are also written as text into
    ''' hidPauseKind.
    ''' </summary>
    Private Enum enmViewIndex
        INPUT_SEARCH = 0
        PERSONAL_MAIN = 1
        PERSONAL_INFO = 2
        SELECT_TOWN = 3
        SELECT_WARD = 4
        PERSONAL_PAUSE = 5
        DB_ERROR = 6
    End Enum

    ''' <summary>
    ''' Column positions in sprHistory. SetHistoryView writes one cell per column for each ledger it
    ''' visits.
    ''' </summary>
    Private Enum enmHistoryCol
        登録日 = 0
        投票区 = 1
        簿冊 = 2
        頁 = 3
        行 = 4
    End Enum

    Private Const cViewTitleSearch As String = "特定個人検索条件"
    Private Const cViewTitleInfo As String = "特定個人"

    ''' <summary>
    ''' Pairs with cSearchCharNew by position: the character at index i here is replaced by the
    ''' character at index i there. The replacement loop takes its bound from this string and
    ''' indexes the other, so both must keep the same length.
    ''' </summary>
    Private Const cSearchCharOld As String = "ｧｨｩｪｫｬｭｮｯ"
    Private Const cSearchCharNew As String = "ｱｲｳｴｵﾔﾕﾖﾂ"

    ''' <summary>
    ''' Carries a message to the client. Every postback reads it back from the raw form in
    ''' Page_Load, and handlers overwrite it to report input problems.
    ''' </summary>
    Protected WithEvents hidMessage As System.Web.UI.WebControls.HiddenField
    Protected WithEvents hidResetScroll As System.Web.UI.WebControls.HiddenField
    Protected WithEvents txtEntryDate As System.Web.UI.WebControls.TextBox
    Protected WithEvents btnInputName As System.Web.UI.WebControls.Button
    Protected WithEvents txtName As System.Web.UI.WebControls.TextBox
    Protected WithEvents chkSeion As System.Web.UI.WebControls.CheckBox
    Protected WithEvents btnInputBDay As System.Web.UI.WebControls.Button
    Protected WithEvents txtBDay As System.Web.UI.WebControls.TextBox
    Protected WithEvents btnSelectTown As System.Web.UI.WebControls.Button
    Protected WithEvents txtTownCode As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtTownName As System.Web.UI.WebControls.TextBox
    Protected WithEvents btnSelectWard As System.Web.UI.WebControls.Button
    Protected WithEvents txtWardCode As System.Web.UI.WebControls.TextBox
    Protected WithEvents btnBook As System.Web.UI.WebControls.Button
    Protected WithEvents txtBookNum As System.Web.UI.WebControls.TextBox
    Protected WithEvents btnPage As System.Web.UI.WebControls.Button
    Protected WithEvents txtPageNum As System.Web.UI.WebControls.TextBox
    Protected WithEvents btnLine As System.Web.UI.WebControls.Button
    Protected WithEvents txtLineNum As System.Web.UI.WebControls.TextBox
    Protected WithEvents tblSearchBase As System.Web.UI.HtmlControls.HtmlTable
    Protected WithEvents chkAllEntry As System.Web.UI.WebControls.CheckBox
    Protected WithEvents btnSearch As System.Web.UI.WebControls.Button
    Protected WithEvents btnEnd As System.Web.UI.WebControls.Button
    Protected WithEvents chkAllShow As System.Web.UI.WebControls.CheckBox
    Protected WithEvents txtInputText As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents btnEndInputText As System.Web.UI.WebControls.Button
    Protected WithEvents pnlInputText As System.Web.UI.WebControls.Panel
    Protected WithEvents txtInputDateG As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents txtInputDateY As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents txtInputDateM As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents txtInputDateD As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents btnEndInputDate As System.Web.UI.WebControls.Button
    Protected WithEvents pnlInputDate As System.Web.UI.WebControls.Panel
    Protected WithEvents lblInputNumTitle As System.Web.UI.WebControls.Label
    Protected WithEvents txtInputNum As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents btnEndInputNum As System.Web.UI.WebControls.Button
    Protected WithEvents lblInputNumArea As System.Web.UI.WebControls.Label
    Protected WithEvents pnlInputNumber As System.Web.UI.WebControls.Panel
    Protected WithEvents vewSearch As System.Web.UI.WebControls.View
    Protected WithEvents ltrName As System.Web.UI.WebControls.Literal
    Protected WithEvents ltrBDay As System.Web.UI.WebControls.Literal
    Protected WithEvents ltrAdd As System.Web.UI.WebControls.Literal
    Protected WithEvents ltrNumber As System.Web.UI.WebControls.Literal
    Protected WithEvents lblCount As System.Web.UI.WebControls.Label
    Protected WithEvents btnPause As System.Web.UI.WebControls.Button
    Protected WithEvents btnEnd2 As System.Web.UI.WebControls.Button
    Protected WithEvents btnInputSearch As System.Web.UI.WebControls.Button
    Protected WithEvents btnDetails As System.Web.UI.WebControls.Button
    Protected WithEvents btnListPagePrev As System.Web.UI.WebControls.Button
    Protected WithEvents btnListPageNext As System.Web.UI.WebControls.Button
    Protected WithEvents pnlListMovePage As System.Web.UI.WebControls.Panel
    Protected WithEvents sprList As FarPoint.Web.Spread.FpSpread
    Protected WithEvents pnlListBase As System.Web.UI.WebControls.Panel
    Protected WithEvents vewMain As System.Web.UI.WebControls.View
    Protected WithEvents btnPause2 As System.Web.UI.WebControls.Button
    Protected WithEvents btnEndDetails As System.Web.UI.WebControls.Button
    Protected WithEvents btnEnd3 As _
     System.Web.UI.WebControls.Button
    ''' <summary>
    ''' txtDetails00 through txtDetails20b are filled only by SetDetailsView and emptied only by
    ''' ClearDetailsView.
    ''' </summary>
    Protected WithEvents txtDetails00 As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtDetails01 As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtDetails02 As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtDetails03 As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtDetails04 As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtDetails05 As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtDetails06 As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtDetails07 As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtDetails08 As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtDetails09 As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtDetails10 As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtDetails11 As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtDetails12 As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtDetails13 As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtDetails14a As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtDetails14b As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtDetails15a As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtDetails15b As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtDetails16a As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtDetails16b As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtDetails17 As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtDetails18 As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtDetails19 As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtDetails20a As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtDetails20b As System.Web.UI.WebControls.TextBox
    Protected WithEvents btnHistory As System.Web.UI.WebControls.Button
    ''' <summary>
    ''' The history header boxes copy the personal number and the two name fields from
    ''' txtDetails08–10 when the panel opens.
    ''' </summary>
    Protected WithEvents txtHistory00 As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtHistory01 As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtHistory02 As System.Web.UI.WebControls.TextBox
    Protected WithEvents btnEndHistory As System.Web.UI.WebControls.Button
    Protected WithEvents sprHistory As FarPoint.Web.Spread.FpSpread
    Protected WithEvents pnlHistory As System.Web.UI.WebControls.Panel
    Protected WithEvents vewDetails As System.Web.UI.WebControls.View
    Protected WithEvents sprSelectTown As FarPoint.Web.Spread.FpSpread
    Protected WithEvents btnSelectDecisionTown As System.Web.UI.WebControls.Button
    Protected WithEvents btnSelectClearTown As System.Web.UI.WebControls.Button
    Protected WithEvents btnSelectCancelTown As System.Web.UI.WebControls.Button
    Protected WithEvents vewSelectTown As System.Web.UI.WebControls.View
    Protected WithEvents sprSelectWard As FarPoint.Web.Spread.FpSpread
    Protected WithEvents btnSelectDecisionWard As System.Web.UI.WebControls.Button
    Protected WithEvents btnSelectClearWard As System.Web.UI.WebControls.Button
    Protected WithEvents btnSelectCancelWard As System.Web.UI.WebControls.Button
    Protected WithEvents vewSelectWard As System.Web.UI.WebControls.View
    Protected WithEvents btnEndPause As System.Web.UI.WebControls.Button
    ''' <summary>
    ''' Holds the view index that was active when a pause button was pressed, so btnEndPause_Click
    ''' can return to it.
    ''' </summary>
    Protected WithEvents hidPauseKind As System.Web.UI.WebControls.HiddenField
    Protected WithEvents vewPause As System.Web.UI.WebControls.View
    Protected WithEvents lblDBErrorMsg As System.Web.UI.WebControls.Label
    Protected WithEvents vewDBError As System.Web.UI.WebControls.View
    Protected WithEvents mtvPersonal As System.Web.UI.WebControls.MultiView
    Protected WithEvents frmPersonal As System.Web.UI.HtmlControls.HtmlForm

#Region " Webフォーム デザイナーで生成されたコード "

    ''' <summary>
    ''' Typed wrapper over Context.Profile. The CType throws if the profile is not a DefaultProfile.
    ''' </summary>
    Protected ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return CType(Context.Profile, System.Web.Profile.DefaultProfile)
        End Get
    End Property

    Protected ReadOnly Property ApplicationInstance() As System.Web.HttpApplication
        Get
            Return Context.ApplicationInstance
        End Get
    End Property

    ''' <summary>
    ''' Runs before Load so that inherited helpers such as list paging, SetDBError and the
    ''' number-area messages already point at this page's controls when any load or click handler
    ''' calls them.
    ''' </summary>
    Protected Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '他のクラスへのパラメータ設定
        mMultiView = mtvPersonal           'マルチビュー
        mDBErrorIndex = enmViewIndex.DB_ERROR   'データベースエラー表示用のインデックス
        mDBErrorMsg = lblDBErrorMsg             'データベースエラー表示用のエラーメッセージテキストボックス
        mList = sprList                         'リスト用スプレッド
        mListBase = pnlListBase                 'リストベース用パネル
        mPagerBase = pnlListMovePage            'ページャー用パネル
        mPagerPrev = btnListPagePrev            '前頁の送るボタン
        mPagerNext = btnListPageNext            '次頁の送るボタン
        mResetScroll = hidResetScroll           '水平スクロールリセットフラグ
        mTxtTown = txtTownCode                  '町丁目テキスト
        mTxtWard = txtWardCode                  '投票区テキスト
        mTxtBook = txtBookNum                   '簿冊テキスト
        mTxtPage = txtPageNum                   '頁テキスト
        mTxtLine = txtLineNum                   '行テキスト
        mLblInputNumberArea = lblInputNumArea   '数字入力エリアタイトルラベル

    End Sub

#End Region

    ''' <summary>
    ''' On a postback only the message and town-name fields are refreshed from the raw form. The
    ''' first request resets the session find keys, styles the spreads, and runs a chain of database
    ''' steps on one connection. Each step is guarded by bolNoError, so the first failure skips the
    ''' rest, and its message is shown after the connection closes.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim conData As System.Data.SqlClient.SqlConnection
        Dim strError As String
        ' A value of 1 leaves the town and book controls usable. Any other value for either
        ' disables that control group below.
        Dim intUseTownCode As Integer = 1
        Dim intUseBookNumber As Integer = 1
        Dim bolNoError As Boolean = True
        Dim dtbSelect As System.Data.DataTable = Nothing
        Dim intFlagShow() As Integer = Nothing


        If IsPostBack() Then
            hidMessage.Value = Request.Form("hidMessage")

            '選択ポップアップでテキストファイルに値が戻る場合がある
            If Request("txtTownName") IsNot Nothing Then
                txtTownName.Text = Request("txtTownName")
            End If

        Else
            sprList.UseClipboard = False
            sprSelectTown.UseClipboard = False
            sprHistory.UseClipboard = False
            sprList.RenderCSSClass = True
            sprSelectTown.RenderCSSClass = True
            sprHistory.RenderCSSClass = True

            ' On a fresh request these keys start empty. btnInputNum_Click compares them against
            ' the current chain of codes, so the first number popup for each level always sees a
            ' change.
            Session.Add("S_LAST_BOOK_FIND", String.Empty)
            Session.Add("S_LAST_PAGE_FIND", String.Empty)
            Session.Add("S_LAST_LINE_FIND", String.Empty)
            Session.Add("S_NUM_AREA_MESSAGE_BOOK", String.Empty)
            Session.Add("S_NUM_AREA_MESSAGE_PAGE", String.Empty)
            Session.Add("S_NUM_AREA_MESSAGE_LINE", String.Empty)

            txtEntryDate.Text = mEntryDayStringJP

            ' Repeats the spread settings for the list and town spreads and applies them to the
            ' ward spread as well.
            sprList.UseClipboard = False
            sprSelectTown.UseClipboard = False
            sprSelectWard.UseClipboard = False
            sprList.RenderCSSClass = True
            sprSelectTown.RenderCSSClass = True
            sprSelectWard.RenderCSSClass = True
            lblInputNumArea.Text = String.Empty
            lblInputNumArea.CssClass = "cssInputNumberArea"

            'コネクションの作成
            conData = CreateConnection()
            'データベースのオープン
            strError = OpenConnection(conData)
            ' An empty error string means success. Every step in this method and in the detail
            ' methods follows the same convention.
            bolNoError = strError.Length = 0


            'スプレッドレイアウトの設定
            If bolNoError Then
                strError = SetListLayout(conData, 1)
                bolNoError = strError.Length = 0
            End If

            '町コード取得
            If bolNoError Then
                ' A Nothing result signals failure with strError filled. On success the connection
                ' is switched to the ledger numbered mEntryCount before the selection lists are
                ' read.
                intFlagShow = GetFlagShowAndUseKey(conData, strError, intUseBookNumber, intUseTownCode, Integer.MinValue)
                bolNoError = Not (intFlagShow Is Nothing)
                If bolNoError Then
                    strError = ChangeUseDB(mEntryCount, conData)
                    bolNoError = strError.Length = 0
                End If
            End If

            'テキストボックス、ボタンの書式設定
            If bolNoError AndAlso intUseTownCode <> 1 Then
                Me.btnSelectTown.Enabled = False
                ' Suffixes are appended to the existing CSS class names to select the disabled
                ' style variants.
                Me.btnSelectTown.CssClass &= "DE"
                Me.txtTownCode.ReadOnly = True
                Me.txtTownCode.CssClass &= "NU"
                Me.txtTownName.CssClass &= "NU"
            End If

            If bolNoError AndAlso intUseBookNumber <> 1 Then
                Me.btnBook.Enabled = False
                Me.btnBook.Visible = False
                Me.txtBookNum.ReadOnly = True
                Me.txtBookNum.Visible = False
            End If

            '選択リストの設定
            If bolNoError Then
                ' The town and ward lists are each read once on the first request and copied into
                ' their selection spreads. The tables are disposed immediately after filling.
                dtbSelect = GetTableArea(conData, enmSelectType.TOWN, strError, "")
                bolNoError = Not (dtbSelect Is Nothing)
                If bolNoError Then
                    SetSelectItems(sprSelectTown, dtbSelect, enmSelectType.TOWN)
                    dtbSelect.Dispose()
                    dtbSelect = Nothing
                End If
            End If
            If bolNoError Then
                dtbSelect = GetTableArea(conData, enmSelectType.WARD, strError, "")
                bolNoError = Not (dtbSelect Is Nothing)
                If bolNoError Then
                    SetSelectItems(sprSelectWard, dtbSelect, enmSelectType.WARD)
                    dtbSelect.Dispose()
                    dtbSelect = Nothing
                End If
            End If

            'データベースのクローズ
            CloseConnection(conData)
            conData = Nothing

            'DBエラー表示
            If strError.Length > 0 Then SetDBError(strError)

        End If

    End Sub

    '戻るボタンクリック
    Protected Sub btnEnd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEnd.Click, btnEnd3.Click, btnEnd2.Click
        ' Shared by the three back buttons on the search, list and detail views. Session and view
        ' state are both cleared before the redirect, so nothing from this search survives.
        LoginSetOut()
        Session.Clear()
        ViewState.Clear()
        Response.Redirect("login.aspx")
    End Sub

    '詳細表示ボタンクリック
    Protected Sub btnDetails_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDetails.Click
        ' Uses the first selection range only. The Tag of that range's row must hold a String
        ' array of keys, which SetDetailsView reads through the TAG_INDEX_ constants.
        Dim strError As String
        Dim strInfo As String


        '選択行のKEYを取得
        Dim strKeys() As String = Nothing
        Dim shtMain As SheetView
        shtMain = sprList.ActiveSheetView
        With shtMain.SelectionModel
            If .Count > 0 Then strKeys = CType(shtMain.Rows.Item(.Item(0).Row).Tag, String())
        End With
        shtMain = Nothing
        ' Covers both an empty selection and a row without a Tag. The page stays on the list view
        ' with a prompt.
        If strKeys Is Nothing Then
            hidMessage.Value = "表の選択を確認してください。"
            Me.Header.Title = GetMainViewTitle()
            Exit Sub
        End If


        'データの読み込み
        strInfo = String.Empty
        strError = SetDetailsView(strKeys, strInfo)
        If strError.Length > 0 Then
            'データベースエラー発生時
            SetDBError(strError)
            Exit Sub
        End If
        ' An information message such as "record not found" still leads to the detail view. Only a
        ' non-empty error string stops the switch.
        If strInfo.Length > 0 Then
            '情報のメッセージがある場合
            hidMessage.Value = strInfo
        End If
        mtvPersonal.ActiveViewIndex = enmViewIndex.PERSONAL_INFO
        Me.Header.Title = cViewTitleInfo

    End Sub

    '詳細表示  戻る ボタンクリック
    Protected Sub btnEndDetails_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEndDetails.Click
        ' Also removes the history session entries, so a later history request cannot show another
        ' person's ledgers.
        ClearDetailsView()
        mtvPersonal.ActiveViewIndex = enmViewIndex.PERSONAL_MAIN
        Me.Header.Title = GetMainViewTitle()
    End Sub

    '住所・番号履歴ボタンクリック
    Protected Sub btnHistory_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHistory.Click
        ' Info messages such as "no history" still open the panel. Only a database error diverts
        ' to SetDBError.
        Dim strError As String
        Dim strInfo As String = String.Empty
        strError = SetHistoryView(strInfo)
        If strError.Length > 0 Then
            SetDBError(strError)
            Exit Sub
        End If
        If strInfo.Length > 0 Then
            hidMessage.Value = strInfo
        End If
        ' The info view's controls stay disabled while the history panel is open.
        ' btnEndHistory_Click re-enables them.
        ChangeControlsEnabled(mtvPersonal.Views(enmViewIndex.PERSONAL_INFO), False)
        Me.Header.Title = cViewTitleInfo
        pnlHistory.Visible = True
    End Sub

    '履歴 戻る ボタンクリック
    Protected Sub btnEndHistory_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEndHistory.Click
        ClearHistoryView()
        ChangeControlsEnabled(mtvPersonal.Views(enmViewIndex.PERSONAL_INFO), True)
        Me.Header.Title = cViewTitleInfo
        pnlHistory.Visible = False
    End Sub

    '入力ボタンクリック
    Protected Sub btnInput_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInputName.Click, btnInputBDay.Click, btnSelectTown.Click, btnSelectWard.Click
        '文字入力値の仮保存
        With CType(sender, System.Web.UI.WebControls.Button)
            If .Equals(btnInputName) Then
                '文字入力の場合
                txtInputText.MaxLength = txtName.MaxLength
                ' Snapshots the search inputs into session before the panel opens.
                ' btnEndInput_Click restores them with SaveShowText(False).
                SaveShowText(True)
                pnlInputText.Visible = True
                ChangeControlsEnabled(mtvPersonal.Views(enmViewIndex.INPUT_SEARCH), False)
            ElseIf .Equals(btnInputBDay) Then
                '生年月日の場合
                SaveShowText(True)
                pnlInputDate.Visible = True
                ChangeControlsEnabled(mtvPersonal.Views(enmViewIndex.INPUT_SEARCH), False)

            ' Town and ward selection switch to a whole view instead of a panel and take no
            ' snapshot. btnSelectEnd_Click writes the chosen code directly.
            ElseIf .Equals(btnSelectTown) Then
                '町丁目番号の選択

                mtvPersonal.ActiveViewIndex = enmViewIndex.SELECT_TOWN
                Me.Header.Title = "町丁目" & "選択"

            ElseIf .Equals(btnSelectWard) Then
                '投票区の選択

                mtvPersonal.ActiveViewIndex = enmViewIndex.SELECT_WARD
                Me.Header.Title = "投票区" & "選択"
            End If
        End With

    End Sub

    '数字入力ボタンクリック
    Protected Sub btnInputNum_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBook.Click, btnPage.Click, btnLine.Click
        Dim strMessage As String
        Dim bolClearNumber As Boolean


        '文字入力値の仮保存
        SaveShowText(True)


        With CType(sender, System.Web.UI.WebControls.Button)

            '入力対象を特定
            Dim intMode As Integer = Integer.MinValue
            ' intMode is later matched against enmLinkType.BOOK, PAGE and LINE. Otherwise no session
            ' key or target box is chosen.
            If .Equals(btnBook) Then
                intMode = enmLinkType.BOOK
            ElseIf .Equals(btnPage) Then
                intMode = enmLinkType.PAGE
            ElseIf .Equals(btnLine) Then
                intMode = enmLinkType.LINE
            End If

            'セッション情報の取得
            Dim strHashName As String = String.Empty
            Select Case intMode
                Case enmLinkType.BOOK
                    strHashName = "S_LAST_BOOK_FIND"
                Case enmLinkType.PAGE
                    strHashName = "S_LAST_PAGE_FIND"
                Case enmLinkType.LINE
                    strHashName = "S_LAST_LINE_FIND"
            End Select

            '紐の確定と、入力必須(=0)の場合の紐の値クリア
            Dim strTownCode As String = GetSearchTownCode()
            Dim strNumberCodes() As String
            strNumberCodes = GetSearchNumberCodes()
            Dim strLastFind As String
            strLastFind = strTownCode
            ' Trace with intMode = 2 and four codes: indexes 0 and 1 are appended, giving
            ' "town.c0.c1", and indexes 2 and 3 are set to empty. With intMode left at
            ' Integer.MinValue, every code is emptied.
            For intCheck As Integer = 0 To strNumberCodes.Length - 1 Step 1
                If intCheck < intMode Then
                    strLastFind &= "." & strNumberCodes(intCheck)
                Else
                    strNumberCodes(intCheck) = String.Empty
                End If
            Next intCheck
            ' bolClearNumber is true when the chain built now differs from the one saved for this
            ' level at the last successful open. The value is passed to SetInputNumberAreaMessage.
            bolClearNumber = Not (GetSessionStr(strHashName).Equals(strLastFind))

            'メッセージ処理（エラー発生時、バインド終了）
            strMessage = SetInputNumberAreaMessage(bolClearNumber, intMode, strTownCode, strNumberCodes(0), strNumberCodes(1), strNumberCodes(2))
            ' A non-empty message stops the handler before the session chain is saved and before
            ' the panel opens.
            If strMessage.Length > 0 Then
                '入力不可位置で数字入力が押された場合
                SetDBError(strMessage)
                Exit Sub
            End If

            '次回処理位置のメッセージを確定表示
            SaveSessionStr(strHashName, strLastFind)

            'インプットエリアへの数字転送
            Dim intInputNumber As Integer = Integer.MinValue
            Dim sprInput As System.Web.UI.WebControls.TextBox = Nothing
            Dim strShowText As String
            Select Case intMode
                Case enmLinkType.BOOK
                    sprInput = txtBookNum
                Case enmLinkType.PAGE
                    sprInput = txtPageNum
                Case enmLinkType.LINE
                    sprInput = txtLineNum
            End Select
            ' Seeds the popup with the current box value, clamped to the box's digit count as
            ' described above.
            strShowText = sprInput.Text.Trim
            If strShowText.Length > 0 AndAlso TryIntegerParse(strShowText, intInputNumber) Then
                Dim intMaxValue As Integer
                ' The cap is 10 to the power MaxLength. With MaxLength 3 it is 1000, so the
                ' number is clamped to the range 0 to 999, and negative numbers become 0.
                intMaxValue = CType(10 ^ sprInput.MaxLength, Integer)
                Select Case intInputNumber
                    Case Is < 0
                        intInputNumber = 0
                    Case Is >= intMaxValue
                        intInputNumber = intMaxValue - 1
                End Select
            End If
            ' intInputNumber is still Integer.MinValue when the box was empty or did not parse, so
            ' the popup starts blank.
            If intInputNumber = Integer.MinValue Then
                txtInputNum.Value = String.Empty
            Else
                txtInputNum.Value = intInputNumber.ToString
            End If
            txtInputNum.MaxLength = sprInput.MaxLength

            ' btnEndInput_Click identifies the target box by comparing this label with the three
            ' button texts, so those texts must stay distinct.
            lblInputNumTitle.Text = .Text
            pnlInputNumber.Visible = True
            ChangeControlsEnabled(mtvPersonal.Views(enmViewIndex.INPUT_SEARCH), False)

        End With
    End Sub

    '選択 戻る ボタンクリック
    Protected Sub btnSelectCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectCancelTown.Click, btnSelectCancelWard.Click
        ' Leaves the town and ward codes as they were.
        mtvPersonal.ActiveViewIndex = enmViewIndex.INPUT_SEARCH
        Me.Header.Title = cViewTitleSearch
    End Sub
    ''' <summary>
    ''' Clears the code for the selection that was open, plus the town name for the town list. Any
    ''' other sender leaves everything unchanged.
    ''' </summary>
    Protected Sub btnSelectClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectClearTown.Click, btnSelectClearWard.Click
        Dim strBackup As String = Nothing

        '旧値の設定
        If (CType(sender, System.Web.UI.WebControls.Button)).Equals(btnSelectClearTown) Then
            strBackup = txtTownCode.Text
        ElseIf (CType(sender, System.Web.UI.WebControls.Button)).Equals(btnSelectClearWard) Then
            strBackup = txtWardCode.Text
        Else
            Exit Sub
        End If

        '選択部クリア
        If (CType(sender, System.Web.UI.WebControls.Button)).Equals(btnSelectClearTown) Then
            txtTownCode.Text = String.Empty
            txtTownName.Text = String.Empty
        ElseIf (CType(sender, System.Web.UI.WebControls.Button)).Equals(btnSelectClearWard) Then
            txtWardCode.Text = String.Empty
        End If

        '検索条件表示へ
        mtvPersonal.ActiveViewIndex = enmViewIndex.INPUT_SEARCH
        Me.Header.Title = cViewTitleSearch
    End Sub

    '選択 決定 ボタンクリック
    Protected Sub btnSelectEnd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectDecisionTown.Click, btnSelectDecisionWard.Click
        ' The town list sets both a code box and a name box. The ward list sets only the code box,
        ' so txtName stays Nothing for it.
        Dim shtSelect As SheetView = Nothing
        Dim txtCode As System.Web.UI.WebControls.TextBox = Nothing
        Dim txtName As System.Web.UI.WebControls.TextBox = Nothing

        '渡し先の設定
        If (CType(sender, System.Web.UI.WebControls.Button)).Equals(btnSelectDecisionTown) Then
            shtSelect = sprSelectTown.ActiveSheetView
            txtCode = txtTownCode
            txtName = txtTownName
        ElseIf (CType(sender, System.Web.UI.WebControls.Button)).Equals(btnSelectDecisionWard) Then
            shtSelect = sprSelectWard.ActiveSheetView
            txtCode = txtWardCode
        Else
            Exit Sub
        End If

        Dim ftiG As System.Globalization.DateTimeFormatInfo
        Dim intSetCode As Integer
        Dim intSelect As Integer

        intSetCode = Integer.MinValue
        ftiG = GetFormatGG()
        TryIntegerParse(txtCode.Text, ftiG, intSetCode)

        ' Only the first selection range counts. The code and name are copied only when the
        ' selected cell parses as an integer, but the active row moves to the selection either
        ' way.
        With shtSelect.SelectionModel
            If .Count > 0 Then
                '選択処理
                intSelect = Integer.MinValue
                If TryIntegerParse(shtSelect.Cells(.Item(0).Row, .Item(0).Column).Text, ftiG, intSelect) Then
                    txtCode.Text = shtSelect.Cells(.Item(0).Row, .Item(0).Column).Text
                    If txtName IsNot Nothing Then
                        ' Town rows hold the code in one column and its name in the column to its
                        ' right, as the column-pair scan in btnSearch_Click also assumes.
                        txtName.Text = shtSelect.Cells(.Item(0).Row, .Item(0).Column + 1).Text
                    End If
                End If
                shtSelect.ActiveRow = .Item(0).Row
            End If
        End With

        '検索条件表示へ
        mtvPersonal.ActiveViewIndex = enmViewIndex.INPUT_SEARCH
        Me.Header.Title = cViewTitleSearch

    End Sub

    '文字入力 戻る ボタンクリック
    Protected Sub btnEndInput_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEndInputText.Click, btnEndInputDate.Click, btnEndInputNum.Click
        '文字入力値の仮保存
        SaveShowText(False)

        With CType(sender, System.Web.UI.WebControls.Button)
            If .Equals(btnEndInputText) Then
                '文字入力終了
                txtName.Text = txtInputText.Value
            ElseIf .Equals(btnEndInputDate) Then
                '生年月日入力終了
                txtBDay.Text = txtInputDateG.Value & txtInputDateY.Value & txtInputDateM.Value & txtInputDateD.Value
            ElseIf .Equals(btnEndInputNum) Then
                'インプットエリアへの数字転送
                Dim sprInput As System.Web.UI.WebControls.TextBox = Nothing

                If lblInputNumTitle.Text.Equals(btnBook.Text) Then
                    sprInput = txtBookNum
                ElseIf lblInputNumTitle.Text.Equals(btnPage.Text) Then
                    sprInput = txtPageNum
                ElseIf lblInputNumTitle.Text.Equals(btnLine.Text) Then
                    sprInput = txtLineNum
                End If

                If sprInput IsNot Nothing Then
                    Dim intInputNumber As Integer
                    Dim intShowNumber As Integer
                    Dim ftiG As System.Globalization.DateTimeFormatInfo


                    intInputNumber = Integer.MinValue
                    intShowNumber = Integer.MinValue
                    ftiG = GetFormatGG()

                    '現在値の取得
                    TryIntegerParse(sprInput.Text, ftiG, intShowNumber)

                    '入力値の取得
                    TryIntegerParse(txtInputNum.Value, ftiG, intInputNumber)

                    '生じる下位階層への確定値のクリア
                    If Not (intInputNumber = intShowNumber) Then
                        If sprInput.Equals(txtBookNum) Then
                            txtPageNum.Text = String.Empty
                            txtLineNum.Text = String.Empty
                        ElseIf sprInput.Equals(txtPageNum) Then
                            txtLineNum.Text = String.Empty
                        End If
                    End If

                    ' The raw popup text is copied, not the parsed number.
                    sprInput.Text = txtInputNum.Value
                End If
                sprInput = Nothing
            End If
        End With
        ' Hides whichever panel is open, so one handler can close all three popups.
        ChangeControlsEnabled(mtvPersonal.Views(enmViewIndex.INPUT_SEARCH), True)
        '非表示の設定
        If pnlInputText.Visible Then pnlInputText.Visible = False
        If pnlInputDate.Visible Then pnlInputDate.Visible = False
        If pnlInputNumber.Visible Then pnlInputNumber.Visible = False
    End Sub

    '休止ボタン クリック
    Protected Sub btnPause_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPause.Click, btnPause2.Click
        ' The index is stored as text in a hidden field so it survives the round trip through the
        ' pause view.
        hidPauseKind.Value = mtvPersonal.ActiveViewIndex.ToString
        mtvPersonal.ActiveViewIndex = enmViewIndex.PERSONAL_PAUSE
        Me.Header.Title = btnEndPause.Text
    End Sub

    '使用休止 戻る ボタンクリック
    Protected Sub btnEndPause_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEndPause.Click
        ' A missing or unexpected value falls back to the search view.
        Dim intKind As Integer = Integer.MinValue
        TryIntegerParse(hidPauseKind.Value, intKind)
        Select Case intKind
            Case enmViewIndex.PERSONAL_MAIN
                mtvPersonal.ActiveViewIndex = enmViewIndex.PERSONAL_MAIN
                Me.Header.Title = GetMainViewTitle()
            Case enmViewIndex.PERSONAL_INFO
                mtvPersonal.ActiveViewIndex = enmViewIndex.PERSONAL_INFO
                Me.Header.Title = cViewTitleInfo
            Case Else
                mtvPersonal.ActiveViewIndex = enmViewIndex.INPUT_SEARCH
                Me.Header.Title = cViewTitleSearch
        End Select
    End Sub

    '検索ボタンクリック
    Protected Sub btnSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        Dim strError As String
        Dim strInfo As String = String.Empty
        Dim strBDay() As String = Nothing
        Dim ftiG As System.Globalization.DateTimeFormatInfo
        Dim strWhere As String
        Dim strDetails() As String
        Dim strNumberCodes() As String = Nothing
        Dim bolNoError As Boolean = True
        Dim strShowTown As String = String.Empty
        ftiG = GetFormatGG()

        ' Rejects a search with no usable condition. A town code does not count as a condition
        ' when all entries are selected. The And/Or operators here evaluate every operand.
        If (String.IsNullOrEmpty(txtName.Text) And String.IsNullOrEmpty(txtBDay.Text) And _
             (String.IsNullOrEmpty(txtTownCode.Text.Trim) Or chkAllEntry.Checked) And _
             ((String.IsNullOrEmpty(txtWardCode.Text.Trim)) And (String.IsNullOrEmpty(txtBookNum.Text.Trim)) And _
              (String.IsNullOrEmpty(txtPageNum.Text.Trim)) And (String.IsNullOrEmpty(txtLineNum.Text.Trim))) _
            ) Then
            hidMessage.Value = "検索条件を入力してください。"
            bolNoError = False
        End If
        ' The town filter is dropped when the all-entries box is checked.
        If bolNoError And Not chkAllEntry.Checked Then strShowTown = GetSearchTownCode()
        If bolNoError Then strNumberCodes = GetSearchNumberCodes()

        '生年月日チェック 
        If bolNoError And (txtBDay.Text.Length > 0) Then
            Dim dtmBDay As Date
            dtmBDay = Nothing
            ' The last character decides precision. A month-only date gets day 1 appended, and a
            ' year-only date gets January 1 appended, so TryDateParseJP always receives a full
            ' date.
            Select Case txtBDay.Text(txtBDay.Text.Length - 1)
                Case ChrW(&H65E5) '日まで
                    bolNoError = TryDateParseJP(txtBDay.Text, dtmBDay)
                Case ChrW(&H6708) '月まで
                    bolNoError = TryDateParseJP(txtBDay.Text & "1日", dtmBDay)
                Case ChrW(&H5E74) '年まで
                    bolNoError = TryDateParseJP(txtBDay.Text & "1月1日", dtmBDay)
                Case Else
                    bolNoError = False
            End Select
            If bolNoError Then
                Select Case txtBDay.Text(txtBDay.Text.Length - 1)
                    Case ChrW(&H65E5)
                        ' A full date gives one exact value. A month gives bounds ending in 00 and
                        ' 99 around its days, and a year gives bounds ending in 0000 and 9999.
                        ' Used with the strict comparisons below, these match any real day in that
                        ' period.
                        strBDay = New String() {dtmBDay.ToString("yyyyMMdd", ftiG)}
                    Case ChrW(&H6708)
                        strBDay = New String() {dtmBDay.ToString("yyyyMM00", ftiG), dtmBDay.ToString("yyyyMM99", ftiG)}
                    Case ChrW(&H5E74)
                        strBDay = New String() {dtmBDay.ToString("yyyy0000", ftiG), dtmBDay.ToString("yyyy9999", ftiG)}
                End Select
            End If
            If Not bolNoError Then
                hidMessage.Value = "生年月日の入力を確認してください。"
            End If
        End If

        If Not bolNoError Then Exit Sub

        '検索条件文字列生成
        strWhere = String.Empty


        If txtName.Text.Length > 0 Then
            Dim strSeion As String
            ' Narrowing full-width characters lets typed wide kana match the narrow forms that the
            ' replacements below work on.
            strSeion = StrConv(txtName.Text, VbStrConv.Narrow, 0)
            If chkSeion.Checked Then
                strWhere = "d.[d_kanasei]"
                Dim intChar As Integer
                Dim chrOld As Char() = cSearchCharOld.ToCharArray()
                Dim chrNew As Char() = cSearchCharNew.ToCharArray()
                ' The search then targets the d_kanasei column. String.Replace(Char, Char) keeps
                ' the length, so each mark becomes a ChrW(0) character rather than disappearing,
                ' and the small kana become their large forms.
                If strSeion.IndexOf("ﾞ"c) >= 0 Then strSeion = strSeion.Replace("ﾞ"c, ChrW(0))
                If strSeion.IndexOf("ﾟ"c) >= 0 Then strSeion = strSeion.Replace("ﾟ"c, ChrW(0))
                If strSeion.IndexOf("ｰ"c) >= 0 Then strSeion = strSeion.Replace("ｰ"c, ChrW(0))
                For intChar = 0 To chrOld.Length - 1 Step 1
                    If strSeion.IndexOf(chrOld(intChar)) >= 0 Then strSeion = strSeion.Replace(chrOld(intChar), chrNew(intChar))
                Next intChar
            Else
                strWhere = "d.[d_kana]"
            End If
            ' With a space in the input, the column is matched as stored. Without one, spaces are
            ' stripped from the column first, so input ABC gives REPLACE(d.[d_kana],'
            ' ','')LIKE'ABC%'. Either way it is a prefix match.
            If strSeion.IndexOf(" "c) >= 0 Then
                strWhere &= " LIKE'" & Replace(strSeion, "'", "''") & "%'"
            Else
                strWhere = "REPLACE(" & strWhere & ",' ','')LIKE'" & Replace(strSeion, "'", "''") & "%'"
            End If
        End If

        If strShowTown.Length > 0 Then
            If strWhere.Length > 0 Then strWhere &= " AND "
            strWhere &= "d.[d_maticd] = '" & Replace(strShowTown, "'", "''") & "'"
        End If

        ' The array position selects the column through enmTargetNumberKind. Each non-empty code
        ' adds one AND equality.
        If strNumberCodes IsNot Nothing Then
            Dim intAttr As Integer
            Dim strColumn As String
            For intAttr = 0 To strNumberCodes.Length - 1 Step 1
                If Not String.IsNullOrEmpty(strNumberCodes(intAttr)) Then
                    If strWhere.Length > 0 Then strWhere &= " AND "
                    strColumn = String.Empty
                    Select Case intAttr
                        Case enmTargetNumberKind.投票区
                            strColumn = "d_tou"
                        Case enmTargetNumberKind.簿冊
                            strColumn = "d_bo"
                        Case enmTargetNumberKind.頁
                            strColumn = "d_pj"
                        Case enmTargetNumberKind.行
                            strColumn = "d_gyo"
                    End Select
                    strWhere &= "d.[" & strColumn & "] = '" & Replace(strNumberCodes(intAttr), "'", "''") & "'"
                End If
            Next intAttr
        End If

        If strBDay IsNot Nothing Then
            If strWhere.Length > 0 Then strWhere &= " AND "
            ' One element means an exact date. Two elements mean the open range computed above.
            If strBDay.Length < 2 Then
                strWhere &= "d.[d_bday]='" & strBDay(0) & "'"
            Else
                strWhere &= "d.[d_bday]>'" & strBDay(0) & "' AND d.[d_bday]<'" & strBDay(1) & "'"
            End If
        End If

        ' Six label/value pairs in alternating slots, zero through eleven, passed to ShowList with
        ' the WHERE fragment.
        ReDim strDetails(11)
        strDetails(0) = "カナ"
        strDetails(1) = txtName.Text
        strDetails(2) = "清音検索"
        strDetails(3) = CType(IIf(chkSeion.Checked, "有", "無"), String)
        strDetails(4) = "生年月日"
        strDetails(5) = txtBDay.Text
        strDetails(6) = "町丁目"
        strDetails(7) = txtTownCode.Text
        strDetails(8) = "全名簿"
        strDetails(9) = CType(IIf(chkAllEntry.Checked, "有", "無"), String)
        strDetails(10) = "強制表示"
        strDetails(11) = CType(IIf(chkAllShow.Checked, "有", "無"), String)

        strInfo = String.Empty
        strError = ShowList(strWhere, chkAllShow.Checked, chkAllEntry.Checked, Integer.MinValue, New Integer(2) {}, strDetails, strInfo, "", "")
        If strError.Length > 0 Then
            'SQL実行でエラー発生時
            SetDBError(strError)
            Exit Sub
        End If
        If strInfo.Length > 0 Then
            '情報のメッセージがある場合
            hidMessage.Value = strInfo
        End If
        ' The invariant culture format gives thousands separators, for example 1234 becomes 1,234
        ' followed by the person counter.
        lblCount.Text = mListDataCount.ToString("#,0", System.Globalization.CultureInfo.InvariantCulture) & "人"
        btnDetails.Enabled = (mListDataCount > 0)
        SetButtonCssClass(btnDetails)

        '全名簿でなければ町丁目選択表も設定（表示用）
        If strShowTown.Length > 0 Then
            Dim intCol As Integer
            Dim intRow As Integer
            For intCol = 0 To sprSelectTown.ActiveSheetView.ColumnCount - 1 Step 2
                For intRow = 0 To sprSelectTown.ActiveSheetView.RowCount - 1 Step 1
                    If strShowTown = sprSelectTown.ActiveSheetView.Cells(intRow, intCol).Text Then
                        txtTownCode.Text = sprSelectTown.ActiveSheetView.Cells(intRow, intCol).Text
                        txtTownName.Text = sprSelectTown.ActiveSheetView.Cells(intRow, intCol + 1).Text
                        With sprSelectTown.ActiveSheetView
                            .SelectionModel.ClearSelection()
                            .ActiveRow = intRow : .ActiveColumn = intCol
                            .SelectionModel.AddSelection(intRow, intCol, 1, 2)
                        End With
                        Exit For
                    End If
                Next intRow
                If txtTownName.Text.Length > 0 Then Exit For
            Next intCol
        End If

        ltrName.Text = txtName.Text
        ltrBDay.Text = txtBDay.Text
        ' Shows the town name. When the name was not found, it shows the code wrapped in a
        ' fallback label with an HTML non-breaking space. The line is empty for an all-entries
        ' search.
        If Not chkAllEntry.Checked Then
            ltrAdd.Text = txtTownName.Text
            If strShowTown.Length > 0 And ltrAdd.Text.Length = 0 Then
                ltrAdd.Text = "（町丁目コード&nbsp;" & txtTownCode.Text & "）"
            End If
        Else
            ltrAdd.Text = String.Empty
        End If
        ' Joins the non-empty number conditions, labelled by their button texts and separated by
        ' HTML en spaces. For example, ward 3 and page 12 give "ward：3&ensp;page：12" with the real
        ' button captions.
        Dim strNumber As String
        strNumber = String.Empty
        If Not String.IsNullOrEmpty(txtWardCode.Text) Then
            strNumber = btnSelectWard.Text & "：" & txtWardCode.Text.Trim
        End If
        If Not String.IsNullOrEmpty(txtBookNum.Text) Then
            If Not String.IsNullOrEmpty(strNumber) Then strNumber &= "&ensp;"
            strNumber &= btnBook.Text & "：" & txtBookNum.Text.Trim
        End If
        If Not String.IsNullOrEmpty(txtPageNum.Text) Then
            If Not String.IsNullOrEmpty(strNumber) Then strNumber &= "&ensp;"
            strNumber &= btnPage.Text & "：" & txtPageNum.Text.Trim
        End If
        If Not String.IsNullOrEmpty(txtLineNum.Text) Then
            If Not String.IsNullOrEmpty(strNumber) Then strNumber &= "&ensp;"
            strNumber &= btnLine.Text & "：" & txtLineNum.Text.Trim
        End If
        ltrNumber.Text = strNumber


        mtvPersonal.ActiveViewIndex = enmViewIndex.PERSONAL_MAIN
        Me.Header.Title = GetMainViewTitle()

    End Sub

    '検索 戻る ボタンクリック
    Protected Sub btnInputSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInputSearch.Click
        ' Empties the inherited list before returning, so the next search starts from a blank
        ' list.
        ClearList()
        mtvPersonal.ActiveViewIndex = enmViewIndex.INPUT_SEARCH
        Me.Header.Title = cViewTitleSearch
    End Sub

    '頁送りボタンクリック
    Protected Sub btnListPagePrev_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnListPageNext.Click, btnListPagePrev.Click
        Dim strError As String
        Dim strInfo As String = String.Empty
        ' ActionListPageButton is given the sender to tell the previous and next buttons apart.
        ' The title is reset before any error is shown.
        strError = ActionListPageButton(sender, strInfo, "")
        Me.Header.Title = GetMainViewTitle()
        If strError.Length > 0 Then
            SetDBError(strError)
        ElseIf strInfo.Length > 0 Then
            hidMessage.Value = strInfo
        End If
    End Sub

#Region "Personal Details"

    '入手情報日付を西暦から和暦へ
    Private Function ChangeDate(ByRef strDate As String, ByRef FormatGG As System.Globalization.DateTimeFormatInfo, ByRef FormatJP As System.Globalization.DateTimeFormatInfo, ByRef bolWide As Boolean) As String
        Dim dtmDate As Date
        Dim strResult As String = String.Empty
        If TryDateParse(strDate, FormatGG, dtmDate) Then
            strResult = dtmDate.ToString("ggy年M月d日", FormatJP)
        End If
        Return strResult
    End Function

    '個人詳細データクリア
    Private Sub ClearDetailsView()
        Session.Remove("S_PERSONAL_HISTORY_AREA")
        Session.Remove("S_PERSONAL_HISTORY_NUMBER")
        txtDetails00.Text = String.Empty
        txtDetails01.Text = String.Empty
        txtDetails02.Text = String.Empty
        txtDetails03.Text = String.Empty
        txtDetails04.Text = String.Empty
        txtDetails05.Text = String.Empty
        txtDetails06.Text = String.Empty
        txtDetails07.Text = String.Empty
        txtDetails08.Text = String.Empty
        txtDetails09.Text = String.Empty
        txtDetails10.Text = String.Empty
        txtDetails11.Text = String.Empty
        txtDetails12.Text = String.Empty
        txtDetails13.Text = String.Empty
        txtDetails14a.Text = String.Empty
        txtDetails14b.Text = String.Empty
        txtDetails15a.Text = String.Empty
        txtDetails15b.Text = String.Empty
        txtDetails16a.Text = String.Empty
        txtDetails16b.Text = String.Empty
        txtDetails17.Text = String.Empty
        txtDetails18.Text = String.Empty
        txtDetails19.Text = String.Empty
        txtDetails20a.Text = String.Empty
        txtDetails20b.Text = String.Empty
        btnHistory.Enabled = False
        SetButtonCssClass(btnHistory)
    End Sub

    '履歴情報クリア
    Private Sub ClearHistoryView()
        Dim intCol As Integer
        Dim shtHistory As SheetView
        txtHistory00.Text = String.Empty
        txtHistory01.Text = String.Empty
        txtHistory02.Text = String.Empty
        shtHistory = sprHistory.ActiveSheetView
        For intCol = 0 To shtHistory.ColumnCount - 1 Step 1
            shtHistory.Columns(intCol).Resizable = False
        Next intCol
        shtHistory.RowCount = 0
        shtHistory = Nothing
    End Sub

    '一覧画面タイトル取得
    Private Function GetMainViewTitle() As String
        Return "特定個人一覧 " & mEntryDayStringJP & "登録選挙人名簿"
    End Function

    '文字入力値の一時保存
    Private Sub SaveShowText(ByVal bolSave As Boolean)
        ' 引数: bolSave = 保存を行うか確認するフラグ。偽の場合は復元される
        If bolSave Then
            '保存
            Session("S_PERSONAL_TOWN_CODE") = txtTownCode.Text
            Session("S_PERSONAL_WARD_CODE") = txtWardCode.Text
            Session("S_PERSONAL_BOOK_NUMBER") = txtBookNum.Text
            Session("S_PERSONAL_PAGE_NUMBER") = txtPageNum.Text
            Session("S_PERSONAL_LINE_NUMBER") = txtLineNum.Text
            Session("S_PERSONAL_SEION_CHECK") = chkSeion.Checked
            Session("S_PERSONAL_ALLENTRY_CHECK") = chkAllEntry.Checked
        Else
            '復元
            txtTownCode.Text = DirectCast(Session("S_PERSONAL_TOWN_CODE"), String)
            txtWardCode.Text = DirectCast(Session("S_PERSONAL_WARD_CODE"), String)
            txtBookNum.Text = DirectCast(Session("S_PERSONAL_BOOK_NUMBER"), String)
            txtPageNum.Text = DirectCast(Session("S_PERSONAL_PAGE_NUMBER"), String)
            txtLineNum.Text = DirectCast(Session("S_PERSONAL_LINE_NUMBER"), String)
            chkSeion.Checked = DirectCast(Session("S_PERSONAL_SEION_CHECK"), Boolean)
            chkAllEntry.Checked = DirectCast(Session("S_PERSONAL_ALLENTRY_CHECK"), Boolean)
        End If
    End Sub

    '個人詳細データ設定
    Private Function SetDetailsView(ByRef pKeys() As String, ByRef pInfoMsg As String) As String
        ClearDetailsView()
        pInfoMsg = String.Empty
        Dim strError As String = String.Empty 'エラーメッセージ
        Dim bolNoError As Boolean = True
        Dim conData As System.Data.SqlClient.SqlConnection 'コネクション
        Dim dtbEntry As System.Data.DataTable = Nothing   '登録日・台帳順を参照するテーブル
        Dim dtbChanges As System.Data.DataTable = Nothing '追加変更記録
        Dim dtbInfo As System.Data.DataTable = Nothing    '情報
        Dim intGetEntryLedger As Integer    '参照している時点の台帳
        Dim intEntryCount As Integer        '登録数LOOPカウンタ
        Dim strSelect As String             '情報検索用ＳＱＬ文字列
        Dim intLoop As Integer              'ＬＯＯＰカウンタ
        Dim intRow As Integer
        Dim intKeyLedger As Integer
        Dim strChangeArray() As String
        Dim ftiG, ftiJP As System.Globalization.DateTimeFormatInfo

        ftiJP = GetFormatJP()
        ftiG = GetFormatGG()

        'コネクションの作成
        conData = CreateConnection()
        'データベースのオープン

        strError = OpenConnection(conData)
        bolNoError = strError.Length = 0

        'Keyテーブルの読み込み
        If bolNoError Then
            ' A table with Value (ledger number) and Text (registration date) columns. intRow
            ' below is the position of the key ledger in it.
            dtbEntry = GetTableEntries(conData, strError)
            bolNoError = Not (dtbEntry Is Nothing)
        End If

        'インデックス初期化
        intRow = Integer.MinValue

        ' If the key is not numeric or is not found, intRow stays Integer.MinValue. The walks
        ' below then fail their While test at once, and both run bounds stay unset.
        If bolNoError AndAlso TryIntegerParse(pKeys(TAG_INDEX_台帳番号), ftiG, intKeyLedger) Then
            For intEntryCount = 0 To dtbEntry.Rows.Count - 1
                If CType(dtbEntry.Rows(intEntryCount).Item("Value"), Integer) = intKeyLedger Then
                    With txtDetails00
                        .Text = ChangeDate(dtbEntry.Rows(intEntryCount).Item("Text").ToString, ftiG, ftiJP, True)
                    End With
                    intRow = intEntryCount
                    Exit For
                End If
            Next intEntryCount
        End If

        '台帳の取得
        '台帳コードの仮確定、次へ移した時のエラーを後ろ送りする
        'その後に台帳チェック
        intGetEntryLedger = Integer.MinValue
        If bolNoError Then
            Try
                ' CType throws on a non-numeric key. The exception message becomes the error, with
                ' a fixed fallback if that message is empty.
                intGetEntryLedger = CType(pKeys(TAG_INDEX_台帳番号), Integer)
                strError = ChangeUseDB(intGetEntryLedger, conData)
            Catch ex As Exception
                strError = ex.Message
                If strError.Length = 0 Then strError = "使用する台帳番号の取得中にエラーが発生しました。"
            End Try
            bolNoError = strError.Length = 0
        End If

        'データベースの内容再設定
        If bolNoError Then
            dtbChanges = GetTableChanges(conData, strError)
            bolNoError = Not (dtbChanges Is Nothing)
        End If

        If bolNoError Then
            '個人データテーブルの取得
            strSelect = " WHERE d.[d_tou] = '" & Replace(pKeys(TAG_INDEX_投票区), "'", "''") & "'"
            strSelect &= " AND d.[d_bo] = '" & Replace(pKeys(TAG_INDEX_簿冊番号), "'", "''") & "'"
            strSelect &= " AND d.[d_pj] = '" & Replace(pKeys(TAG_INDEX_頁番号), "'", "''") & "'"
            strSelect &= " AND d.[d_gyo] = '" & Replace(pKeys(TAG_INDEX_行番号), "'", "''") & "'"
            dtbInfo = GetTable(GetPersonalSql(strSelect, intGetEntryLedger), conData, strError)
            bolNoError = Not (dtbInfo Is Nothing)
        End If

        Dim strKojin As String = String.Empty
        If bolNoError Then
            ' Only the first matching row is used.
            If dtbInfo.Rows.Count > 0 Then
                '詳細1データセット
                strKojin = dtbInfo.Rows(0).Item("個人番号").ToString
                txtDetails03.Text = dtbInfo.Rows(0).Item("自治体コード").ToString
                txtDetails04.Text = dtbInfo.Rows(0).Item("投票区").ToString
                txtDetails05.Text = dtbInfo.Rows(0).Item("簿冊番号").ToString
                txtDetails06.Text = dtbInfo.Rows(0).Item("頁番号").ToString
                txtDetails07.Text = dtbInfo.Rows(0).Item("行番号").ToString
                txtDetails08.Text = dtbInfo.Rows(0).Item("個人番号").ToString
                txtDetails09.Text = dtbInfo.Rows(0).Item("カナ氏名").ToString
                txtDetails10.Text = dtbInfo.Rows(0).Item("漢字氏名").ToString
                txtDetails11.Text = ChangeDate(dtbInfo.Rows(0).Item("生年月日").ToString, ftiG, ftiJP, True)
                txtDetails12.Text = dtbInfo.Rows(0).Item("性別").ToString
                txtDetails13.Text = dtbInfo.Rows(0).Item("世帯コード").ToString
                txtDetails14a.Text = dtbInfo.Rows(0).Item("続柄コード").ToString
                txtDetails14b.Text = dtbInfo.Rows(0).Item("続柄").ToString
                txtDetails15a.Text = dtbInfo.Rows(0).Item("町丁目コード").ToString
                txtDetails15b.Text = dtbInfo.Rows(0).Item("町丁目").ToString
                txtDetails16a.Text = dtbInfo.Rows(0).Item("現住所1").ToString
                txtDetails16b.Text = dtbInfo.Rows(0).Item("現住所2").ToString
                Dim arrChanges As System.Collections.ArrayList
                ' Each array from GetChangesText with a non-empty element 0 adds two lines, "3：1"
                ' and "2：0" by element index, and entries are separated by one more line break.
                arrChanges = GetChangesText(dtbInfo.Rows(0), dtbChanges, False, ftiJP, ftiG)
                For intLoop = 0 To arrChanges.Count - 1 Step 1
                    strChangeArray = CType(arrChanges(intLoop), String())
                    If strChangeArray(0).Length > 0 Then
                        If txtDetails17.Text.Length > 0 Then txtDetails17.Text &= ControlChars.NewLine
                        txtDetails17.Text &= strChangeArray(3) & "：" & strChangeArray(1) & ControlChars.NewLine & strChangeArray(2) & "：" & strChangeArray(0)
                    End If
                Next intLoop
                arrChanges.Clear()
                arrChanges = Nothing
                txtDetails18.Text = dtbInfo.Rows(0).Item("属性").ToString
                txtDetails19.Text = dtbInfo.Rows(0).Item("異動先自治体コード").ToString
                txtDetails20a.Text = dtbInfo.Rows(0).Item("異動先住所1").ToString
                txtDetails20b.Text = dtbInfo.Rows(0).Item("異動先住所2").ToString

            Else
                ' No row gives an information message and skips the history step. The returned
                ' error is empty, so the caller still opens the detail view.
                pInfoMsg = "指定された情報が存在しません。"
                bolNoError = False
            End If
        End If
        If dtbInfo IsNot Nothing Then
            dtbInfo.Clear()
            dtbInfo.Dispose()
            dtbInfo = Nothing
        End If

        If dtbChanges IsNot Nothing Then
            dtbChanges.Clear()
            dtbChanges.Dispose()
            dtbChanges = Nothing
        End If

        '履歴
        If bolNoError Then
            Dim intLastEntryRow As Integer
            Dim intFirstEntryRow As Integer
            Dim intCheck As Integer
            Dim intSearch As Integer
            Dim intChangeStep As Integer
            Dim bolSameKojin As Boolean
            Dim bolEnabled As Boolean
            Dim bolBroken As Boolean

            intLastEntryRow = Integer.MinValue
            intFirstEntryRow = Integer.MinValue

            '個人番号同一の台帳が何処までかを検知し、異なる住所コード・台帳番号を記録しておく
            For intCheck = 0 To 1 Step 1
                intSearch = intRow
                If intCheck = 0 Then
                    intChangeStep = -1
                Else
                    intChangeStep = 1
                End If
                bolSameKojin = False
                bolEnabled = False
                bolBroken = False
                While intSearch >= 0 And intSearch < dtbEntry.Rows.Count And Not bolBroken
                    bolSameKojin = False
                    If intRow <> intSearch Then
                        strError = ChangeUseDB(CType(dtbEntry.Rows(intSearch).Item("Value"), Integer), conData)
                        bolNoError = (strError.Length = 0)
                        If bolNoError Then
                            strSelect = "SELECT [d_kojin] FROM E_SENDAI WHERE [d_kojin] = '" & Replace(strKojin, "'", "''") & "';"
                            dtbInfo = GetTable(strSelect, conData, strError)
                            bolNoError = Not (dtbInfo Is Nothing)
                            If bolNoError Then
                                bolSameKojin = (dtbInfo.Rows.Count > 0)
                                dtbInfo.Clear()
                                dtbInfo.Dispose()
                                dtbInfo = Nothing
                            End If
                        End If
                        ' A failed switch or query moves intSearch out of range, which ends the
                        ' walk in this direction.
                        If Not bolNoError Then
                            intSearch = Integer.MinValue
                        End If
                    Else
                        bolSameKojin = True
                    End If
                    If bolNoError Then
                        ' bolEnabled means the previously visited ledger matched. Example with
                        ' rows 0–5, the key at 3, and the person in 2, 3 and 4 only: the backward
                        ' walk stops at row 1 and sets first = 2, the forward walk stops at row 5
                        ' and sets last = 4, giving a run of 2 to 4.
                        If intChangeStep < 0 Then
                            If Not (bolSameKojin) And bolEnabled Then
                                intFirstEntryRow = intSearch - intChangeStep
                            ElseIf bolSameKojin And intSearch = 0 Then
                                intFirstEntryRow = intSearch
                            End If
                            ' The walk stops as soon as its bound is set. Reaching either end of
                            ' the table while still matching sets the bound to that end row.
                            bolBroken = (intFirstEntryRow <> Integer.MinValue)
                        Else
                            If Not (bolSameKojin) And bolEnabled Then
                                intLastEntryRow = intSearch - intChangeStep
                            ElseIf bolSameKojin And intSearch = dtbEntry.Rows.Count - 1 Then
                                intLastEntryRow = intSearch
                            End If
                            bolBroken = (intLastEntryRow <> Integer.MinValue)
                        End If
                        bolEnabled = bolSameKojin
                        intSearch += intChangeStep
                    End If
                End While
            Next intCheck

            If bolNoError Then
                If intLastEntryRow <> Integer.MinValue Then
                    txtDetails01.Text = ChangeDate(dtbEntry.Rows(intLastEntryRow).Item("Text").ToString, ftiG, ftiJP, True)
                End If
                ' Row 0 is excluded here, so a run that starts at the first table row leaves this
                ' box empty.
                If intFirstEntryRow <> Integer.MinValue And intFirstEntryRow > 0 Then
                    txtDetails02.Text = ChangeDate(dtbEntry.Rows(intFirstEntryRow).Item("Text").ToString, ftiG, ftiJP, True)
                End If
                Dim arrHistory As System.Collections.ArrayList
                arrHistory = New System.Collections.ArrayList
                If intLastEntryRow <> Integer.MinValue Then
                    ' Walks from the high end down to the low end, so arrHistory(0) is the row at
                    ' intLastEntryRow. SetHistoryView depends on that order: it opens its
                    ' connection on the ledger of element 0 and switches for the rest.
                    For intCheck = intLastEntryRow To intFirstEntryRow Step -1
                        arrHistory.Add(New String() {dtbEntry.Rows(intCheck).Item("Text").ToString, dtbEntry.Rows(intCheck).Item("Value").ToString})
                    Next intCheck
                End If
                ' The list is stored even when empty. SetHistoryView reports an empty list as
                ' having no history.
                Session.Add("S_PERSONAL_HISTORY_AREA", arrHistory)
                Session.Add("S_PERSONAL_HISTORY_NUMBER", strKojin)
            End If
        End If
        'データテーブルを解放
        If dtbEntry IsNot Nothing Then
            dtbEntry.Clear()
            dtbEntry.Dispose()
            dtbEntry = Nothing
        End If
        'データベースのクローズ
        CloseConnection(conData)
        conData = Nothing

        If bolNoError Then
            btnHistory.Enabled = True
            SetButtonCssClass(btnHistory)
        End If
        Return strError
    End Function

    '履歴情報の設定
    Private Function SetHistoryView(ByRef pInfoMsg As String) As String
        Dim strError As String = String.Empty
        '個人データテーブルを操るコネクション
        Dim conTargetPersonal As System.Data.SqlClient.SqlConnection
        Dim bolNoError As Boolean = True
        Dim arrHistory As System.Collections.ArrayList
        Dim strKojin As String

        ClearHistoryView()
        arrHistory = Nothing

        Try
            arrHistory = CType(Session("S_PERSONAL_HISTORY_AREA"), System.Collections.ArrayList)
            ' If the session value is missing, arrHistory is Nothing, and reading Count throws
            ' into the Catch below, which sets the "cannot obtain" message.
            If arrHistory.Count < 1 Then
                pInfoMsg = "指定された履歴情報は登録されていません。"
                bolNoError = False
            End If
        Catch ex As Exception
            pInfoMsg = "指定された履歴情報を取得できません。"
            bolNoError = False
        End Try
        strKojin = Nothing
        Try
            strKojin = DirectCast(Session("S_PERSONAL_HISTORY_NUMBER"), String)
        Catch ex As Exception
            pInfoMsg = "指定された情報を取得できません。"
            bolNoError = False
        End Try
        If Not bolNoError Then Return strError

        '履歴ヘッダー設定
        txtHistory00.Text = txtDetails08.Text
        txtHistory01.Text = txtDetails09.Text
        txtHistory02.Text = txtDetails10.Text

        Dim intLedger As Integer
        ' Element 1 of each array is the ledger number that SetDetailsView copied from the Value
        ' column.
        intLedger = CType(CType(arrHistory(0), String())(1), Integer)  '一番最新の登録の台帳番号

        'データベースのオープン
        conTargetPersonal = CreateConnection(intLedger)                   '最初は今の履歴が読み込まれる
        strError = OpenConnection(conTargetPersonal)                     'データベース接続
        bolNoError = strError.Length = 0

        If bolNoError Then
            Dim strSelect As String
            Dim dtbInfo As System.Data.DataTable
            Dim ftiG As System.Globalization.DateTimeFormatInfo
            Dim ftiJP As System.Globalization.DateTimeFormatInfo
            Dim intCheck As Integer
            Dim strData() As String


            strSelect = "SELECT [d_tou]AS[投票区],[d_bo]AS[簿冊番号],[d_pj]AS[頁番号],[d_gyo]AS[行番号]"
            strSelect &= " FROM E_SENDAI WHERE [d_kojin]='" & Replace(strKojin, "'", "''") & "';"
            dtbInfo = Nothing

            ftiJP = GetFormatJP()
            ftiG = GetFormatGG()

            ' Element 0 is read on the ledger the connection was opened on. Later elements switch
            ' the same connection first.
            For intCheck = 0 To arrHistory.Count - 1 Step 1
                strData = CType(arrHistory(intCheck), String())
                If intCheck > 0 Then '変更に次の情報が得られる
                    intLedger = CType(strData(1), Integer)
                    strError = ChangeUseDB(intLedger, conTargetPersonal)
                    bolNoError = (strError.Length < 1)
                End If
                If bolNoError Then
                    dtbInfo = GetTable(strSelect, conTargetPersonal, strError)
                    bolNoError = Not (dtbInfo Is Nothing)
                End If
                If bolNoError Then
                    With sprHistory.ActiveSheetView
                        .RowCount += 1
                        .Rows(.RowCount - 1).Resizable = False
                        .RowHeader.Cells(.RowCount - 1, 0).Text = (intCheck + 1).ToString
                        .Cells(.RowCount - 1, enmHistoryCol.登録日).Text = ChangeDate(strData(0), ftiG, ftiJP, True)
                        ' A ledger without a matching row still gets a numbered row with its date,
                        ' leaving the number cells blank.
                        If dtbInfo.Rows.Count > 0 Then
                            .Cells(.RowCount - 1, enmHistoryCol.投票区).Text = dtbInfo.Rows(0).Item("投票区").ToString
                            .Cells(.RowCount - 1, enmHistoryCol.簿冊).Text = dtbInfo.Rows(0).Item("簿冊番号").ToString
                            .Cells(.RowCount - 1, enmHistoryCol.頁).Text = dtbInfo.Rows(0).Item("頁番号").ToString
                            .Cells(.RowCount - 1, enmHistoryCol.行).Text = dtbInfo.Rows(0).Item("行番号").ToString
                        End If
                    End With
                    dtbInfo.Clear()
                    dtbInfo.Dispose()
                    dtbInfo = Nothing
                End If
                If Not bolNoError Then Exit For
            Next intCheck

        End If
        'データベースのクローズ
        CloseConnection(conTargetPersonal)
        conTargetPersonal = Nothing
        With sprHistory.ActiveSheetView
            If .Rows.Count > 0 Then
                .SelectionModel.ClearSelection()
                .ActiveRow = 0
                .TopRow = 0
                ' Starting at column minus the row-header count and spanning headers plus columns
                ' selects the whole first row. For example, with one header column and five
                ' columns the call is AddSelection(0, -1, 1, 6).
                .SelectionModel.AddSelection(.ActiveRow, 0 - .RowHeader.Columns.Count, 1, .RowHeader.Columns.Count + .Columns.Count)
            End If
        End With

        Return strError
    End Function

#End Region

End Class
