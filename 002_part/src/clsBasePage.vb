''' <summary>
''' Base page of every page: session names, sign-in state, settings from web.config, database
''' access, parsing and formats, and the enabling of controls.
''' </summary>
Public Class clsBasePage
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Session names. The pages also write some of them as literals, so the texts must stay as
    ''' they are. The list keys are templates whose {@..} parts clsListPage replaces.
    ''' </summary>
    Public Const NAME_PAGE_STATE As String = "S_PAGE_STATE"
    Public Const NAME_LOGIN_USER As String = "S_LOGIN_USER"
    Public Const NAME_DATAPAGE_COUNT As String = "S_PAGE"
    Public Const NAME_LAST_TOWN_FIND As String = "S_LAST_TOWN_FIND"
    Public Const NAME_LAST_WARD_FIND As String = "S_LAST_WARD_FIND"
    Public Const NAME_LAST_BOOK_FIND As String = "S_LAST_BOOK_FIND"
    Public Const NAME_LAST_PAGE_FIND As String = "S_LAST_PAGE_FIND"
    Public Const NAME_LAST_LINE_FIND As String = "S_LAST_LINE_FIND"
    Public Const NAME_NUM_AREA_BOOK As String = "S_NUM_AREA_MESSAGE_BOOK"
    Public Const NAME_NUM_AREA_PAGE As String = "S_NUM_AREA_MESSAGE_PAGE"
    Public Const NAME_NUM_AREA_LINE As String = "S_NUM_AREA_MESSAGE_LINE"
    Public Const NAME_HISTORY_AREA As String = "S_PERSONAL_HISTORY_AREA"
    Public Const NAME_HISTORY_NUMBER As String = "S_PERSONAL_HISTORY_NUMBER"
    Public Const NAME_LIST_DATA_INDEX As String = "S_LIST_DATA_INDEX"
    Public Const NAME_LIST_DATA_PAGECOUNT As String = "S_LIST_DATA_PAGECOUNT"
    Public Const NAME_LIST_DATA_COUNT As String = "S_LIST_DATA_COUNT_{@Page}"
    Public Const NAME_LIST_DATA_KEY As String = "S_LIST_DATA_KEY_{@Page}_{@Data}_{@Key}"
    Public Const NAME_LIST_DATA_TEXT As String = "S_LIST_DATA_TEXT_{@Page}_{@Data}_{@Row}_{@Col}"
    Public Const NAME_LIST_LOG_PATH As String = "S_LIST_LOG_PATH"
    Public Const NAME_LIST_DATE_STYLE As String = "S_LIST_DATE_STYLE"
    ' サインイン情報一式（LoginSaveSession / LoginTakeOutSession）
    Private Const NAME_LOGIN_INFO As String = "S_LOGIN_INFO"

    Public Const BUTTON_TEXT_PREV As String = "前の@件"
    Public Const BUTTON_TEXT_NEXT As String = "次の@件"

    Private Const cCssInputBase As String = "cssInputBase"
    Private Const cCssDisabled As String = "DE"

    ''' <summary>
    ''' Kinds of area list. The values equal clsListPage's TABLE_AREA values.
    ''' </summary>
    Public Enum enmSelectType As Int32
        TOWN = 0
        WARD = 1
    End Enum
    Public Enum enmLinkType As Int32
        BOOK = 1
        PAGE = 2
        LINE = 3
    End Enum

    ''' <summary>
    ''' Set by each page in Page_Init. SetDBError shows view mDBErrorIndex of mMultiView.
    ''' </summary>
    Public mMultiView As System.Web.UI.WebControls.MultiView = Nothing
    Public mDBErrorIndex As Int32 = Int32.MinValue
    Public mDBErrorMsg As System.Web.UI.WebControls.Label = Nothing

    ''' <summary>
    ''' Sign-in state. The sign-in page sets it and calls LoginSaveSession. The list pages get it
    ''' back through LoginTakeOutSession. Area arrays hold codes, Nothing meaning none.
    ''' </summary>
    Public mUserID As String = String.Empty
    Public mLevel As Int32 = 0
    Public mInspectWay As Int32 = 0
    Public mInspectAreaWard() As String = Nothing
    Public mInspectAreaTown() As String = Nothing
    Public mEntryCount As Int32 = Int32.MinValue
    Public mEntryDay As DateTime = DateTime.MinValue
    Public mEntryDayStringJP As String = String.Empty
    Public mApplyDayString As String = String.Empty
    Public mApplyCount As Int32 = 0
    Public mInspectCount As Int32 = 0
    Public mStartDayString As String = String.Empty

    ''' <summary>
    ''' Code widths from web.config. Int32.MinValue when not set: codes are then used as typed.
    ''' </summary>
    Public mPlaceCodeTown As Int32 = Int32.MinValue
    Public mPlaceCodeWard As Int32 = Int32.MinValue
    Public mPlaceCodeBan As Int32 = Int32.MinValue
    Public mPlaceCodeGou As Int32 = Int32.MinValue
    Public mPlaceCodeEda As Int32 = Int32.MinValue
    Public mPlaceNumBook As Int32 = Int32.MinValue
    Public mPlaceNumPage As Int32 = Int32.MinValue
    Public mPlaceNumLine As Int32 = Int32.MinValue

    Public Sub New()
        '桁数設定の読込（ページのLoadより前に必要）
        mPlaceCodeTown = GetSettingInt("PlaceCodeTown", Int32.MinValue)
        mPlaceCodeWard = GetSettingInt("PlaceCodeWard", Int32.MinValue)
        mPlaceCodeBan = GetSettingInt("PlaceCodeBan", Int32.MinValue)
        mPlaceCodeGou = GetSettingInt("PlaceCodeGou", Int32.MinValue)
        mPlaceCodeEda = GetSettingInt("PlaceCodeEda", Int32.MinValue)
        mPlaceNumBook = GetSettingInt("PlaceNumBook", Int32.MinValue)
        mPlaceNumPage = GetSettingInt("PlaceNumPage", Int32.MinValue)
        mPlaceNumLine = GetSettingInt("PlaceNumLine", Int32.MinValue)
    End Sub

#Region "設定"
    Private Shared Function GetSettingInt(ByVal strKey As String, ByVal intDefault As Int32) As Int32
        Dim intValue As Int32
        If Int32.TryParse(System.Configuration.ConfigurationManager.AppSettings(strKey), intValue) Then Return intValue
        Return intDefault
    End Function
    ''' <summary>
    ''' Most rows a search may match before it is refused. No setting means no limit.
    ''' </summary>
    Public Function GetLimitDataGetCount() As Int32
        Return GetSettingInt("LimitDataGetCount", Int32.MaxValue)
    End Function
    ''' <summary>
    ''' Sheet rows shown on one list page.
    ''' </summary>
    Public Function GetLimitRowCount() As Int32
        Return GetSettingInt("LimitRowCount", Int32.MaxValue)
    End Function
    ''' <summary>
    ''' Sheet rows kept over all list pages of one search.
    ''' </summary>
    Public Function GetLimitRowDataCount() As Int32
        Return GetSettingInt("LimitRowDataCount", Int32.MaxValue)
    End Function
    ''' <summary>
    ''' Whether the view and condition logs are written. Only "false" switches them off.
    ''' </summary>
    Public Function IsLogger() As Boolean
        Return Not String.Equals(System.Configuration.ConfigurationManager.AppSettings("ListLogEnabled"), "false", StringComparison.OrdinalIgnoreCase)
    End Function
    ''' <summary>
    ''' Left-pads a code with "0" to intPlaces: "7" with 3 gives "007". Places of 0 or less leave it.
    ''' </summary>
    Public Function GetCodeValueSetting(ByVal strValue As String, ByVal intPlaces As Int32) As String
        If intPlaces > 0 Then Return strValue.PadLeft(intPlaces, "0"c)
        Return strValue
    End Function
#End Region

#Region "サインイン"
    Public Sub LoginClear()
        mUserID = String.Empty
        mLevel = 0
        mInspectWay = 0
        mInspectAreaWard = Nothing
        mInspectAreaTown = Nothing
        mEntryCount = Int32.MinValue
        mEntryDay = DateTime.MinValue
        mEntryDayStringJP = String.Empty
        mApplyDayString = String.Empty
        mApplyCount = 0
        mInspectCount = 0
        mStartDayString = String.Empty
    End Sub
    ''' <summary>
    ''' Writes the sign-in state, the user and the page state (way 1, 2, 3 gives state 0, 1, 2, the
    ''' state clsListPage checks) into the session.
    ''' </summary>
    Public Sub LoginSaveSession()
        Session.Item(NAME_LOGIN_USER) = mUserID
        Session.Item(NAME_PAGE_STATE) = CShort(mInspectWay - 1)
        Session.Item(NAME_LOGIN_INFO) = New Object() {mUserID, mLevel, mInspectWay, mInspectAreaWard, mInspectAreaTown, mEntryCount, mEntryDay, mEntryDayStringJP, mApplyDayString, mApplyCount, mInspectCount, mStartDayString}
    End Sub
    ''' <summary>
    ''' Restores the sign-in state. False, with the state cleared, when the session holds none.
    ''' </summary>
    Public Function LoginTakeOutSession() As Boolean
        Try
            Dim objInfo() As Object = DirectCast(Session.Item(NAME_LOGIN_INFO), Object())
            mUserID = DirectCast(objInfo(0), String)
            mLevel = DirectCast(objInfo(1), Int32)
            mInspectWay = DirectCast(objInfo(2), Int32)
            mInspectAreaWard = DirectCast(objInfo(3), String())
            mInspectAreaTown = DirectCast(objInfo(4), String())
            mEntryCount = DirectCast(objInfo(5), Int32)
            mEntryDay = DirectCast(objInfo(6), DateTime)
            mEntryDayStringJP = DirectCast(objInfo(7), String)
            mApplyDayString = DirectCast(objInfo(8), String)
            mApplyCount = DirectCast(objInfo(9), Int32)
            mInspectCount = DirectCast(objInfo(10), Int32)
            mStartDayString = DirectCast(objInfo(11), String)
            Return True
        Catch ex As Exception
            'セッションにサインイン情報がない
            LoginClear()
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Ends the sign-in: clears the state and removes it from the session.
    ''' </summary>
    Public Sub LoginSetOut()
        LoginClear()
        Session.Remove(NAME_LOGIN_INFO)
        Session.Remove(NAME_LOGIN_USER)
        Session.Remove(NAME_PAGE_STATE)
    End Sub
#End Region

#Region "データベース"
    ''' <summary>
    ''' A connection from web.config's "SENKYO". No register number or a negative one gives the
    ''' common database, register n the database named by DBNameEntry (SENDAI{0}).
    ''' </summary>
    Public Function CreateConnection(Optional ByVal intEntryCount As Int32 = -1) As SqlConnection
        Dim sbdConnect As New SqlConnectionStringBuilder(System.Configuration.ConfigurationManager.ConnectionStrings("SENKYO").ConnectionString)
        sbdConnect.InitialCatalog = GetDBName(intEntryCount)
        Return New SqlConnection(sbdConnect.ConnectionString)
    End Function
    Private Shared Function GetDBName(ByVal intEntryCount As Int32) As String
        If intEntryCount < 0 Then Return System.Configuration.ConfigurationManager.AppSettings("DBNameCommon")
        Return String.Format(System.Configuration.ConfigurationManager.AppSettings("DBNameEntry"), intEntryCount)
    End Function
    Private Shared Function GetErrorText(ByVal ex As Exception, ByVal strDefault As String) As String
        If ex.Message.Length > 0 Then Return ex.Message
        Return strDefault
    End Function
    ''' <summary>
    ''' Returns "" or the error text.
    ''' </summary>
    Public Function OpenConnection(ByRef sqlConnection As SqlConnection) As String
        Try
            sqlConnection.Open()
            Return String.Empty
        Catch ex As Exception
            Return GetErrorText(ex, "データベースの接続中にエラーが発生しました。")
        End Try
    End Function
    ''' <summary>
    ''' Switches an open connection to register intEntryCount (negative: the common database).
    ''' Returns "" or the error text.
    ''' </summary>
    Public Function ChangeUseDB(ByVal intEntryCount As Int32, ByRef sqlConnection As SqlConnection) As String
        Try
            sqlConnection.ChangeDatabase(GetDBName(intEntryCount))
            Return String.Empty
        Catch ex As Exception
            Return GetErrorText(ex, "使用する台帳の切替中にエラーが発生しました。")
        End Try
    End Function
    Public Sub CloseConnection(ByRef sqlConnection As SqlConnection)
        Try
            If Not sqlConnection Is Nothing Then
                sqlConnection.Close()
                sqlConnection.Dispose()
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Fills a table from strSql with the values prmValues. A closed connection is opened for the
    ''' query and closed again. Returns the table with pErrMsg = "", or Nothing with the error text.
    ''' </summary>
    Public Function GetTable(ByVal strSql As String, ByRef sqlConnection As SqlConnection, ByRef pErrMsg As String, ByVal ParamArray prmValues() As SqlParameter) As DataTable
        Dim tblResult As New DataTable
        Try
            Using sqlAdapter As New SqlDataAdapter(strSql, sqlConnection)
                sqlAdapter.SelectCommand.Parameters.AddRange(prmValues)
                sqlAdapter.Fill(tblResult)
            End Using
            pErrMsg = String.Empty
            Return tblResult
        Catch ex As Exception
            tblResult.Dispose()
            pErrMsg = GetErrorText(ex, "データの取得中にエラーが発生しました。")
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' The registers from the common database: Value = register number, Text = registration date
    ''' (yyyyMMdd), oldest first.
    ''' </summary>
    Public Function GetTableEntries(ByRef sqlConnection As SqlConnection, ByRef pErrMsg As String) As DataTable
        '台帳一覧のDataTable取得
        Dim sqlMaster As String = "SELECT [t_no]AS[Value],[t_day]AS[Text] FROM E_SENDAI_LIST ORDER BY [t_day] ASC,[t_no] ASC;"

        Return GetTable(sqlMaster, sqlConnection, pErrMsg)
    End Function
    ''' <summary>
    ''' Shows the error view with the message.
    ''' </summary>
    Public Sub SetDBError(ByVal strMessage As String)
        mDBErrorMsg.Text = strMessage
        mMultiView.ActiveViewIndex = mDBErrorIndex
    End Sub
#End Region

#Region "書式・変換"
    ''' <summary>
    ''' Gregorian format, for the yyyyMMdd texts of the register and for numbers.
    ''' </summary>
    Public Function GetFormatGG() As Globalization.DateTimeFormatInfo
        Return New Globalization.CultureInfo("ja-JP", False).DateTimeFormat
    End Function
    ''' <summary>
    ''' Japanese era format: "ggy年M月d日" gives 令和6年9月2日.
    ''' </summary>
    Public Function GetFormatJP() As Globalization.DateTimeFormatInfo
        Dim dtfFormat As Globalization.DateTimeFormatInfo = New Globalization.CultureInfo("ja-JP", False).DateTimeFormat
        dtfFormat.Calendar = New Globalization.JapaneseCalendar
        Return dtfFormat
    End Function
    ''' <summary>
    ''' Narrows full-width characters ("１２" to "12") and trims. The caller's text is changed.
    ''' </summary>
    Private Shared Sub SetNarrowText(ByRef strText As String)
        If strText Is Nothing Then strText = String.Empty
        strText = StrConv(strText, VbStrConv.Narrow).Trim()
    End Sub
    Public Function TryIntegerParse(ByRef strText As String, ByRef intValue As Int32) As Boolean
        Return TryIntegerParse(strText, GetFormatGG(), intValue)
    End Function
    ''' <summary>
    ''' Parses an integer. strText comes back narrowed and trimmed. intValue is left as it was when
    ''' the text is no integer.
    ''' </summary>
    Public Function TryIntegerParse(ByRef strText As String, ByVal dtfFormat As Globalization.DateTimeFormatInfo, ByRef intValue As Int32) As Boolean
        Dim intResult As Int32
        SetNarrowText(strText)
        If Not Int32.TryParse(strText, Globalization.NumberStyles.Integer, dtfFormat, intResult) Then Return False
        intValue = intResult
        Return True
    End Function
    ''' <summary>
    ''' Parses a yyyyMMdd text such as "19900304".
    ''' </summary>
    Public Function TryDateParse(ByVal strText As String, ByVal dtfFormat As Globalization.DateTimeFormatInfo, ByRef dtmValue As DateTime) As Boolean
        SetNarrowText(strText)
        Return DateTime.TryParseExact(strText, "yyyyMMdd", dtfFormat, Globalization.DateTimeStyles.None, dtmValue)
    End Function
    Public Function TryDateParseJP(ByVal strText As String, ByRef dtmValue As DateTime) As Boolean
        Return TryDateParseJP(strText, GetFormatJP(), dtmValue)
    End Function
    ''' <summary>
    ''' Parses an era date ending in 日, such as "平成2年3月4日" or "令和元年５月１日".
    ''' </summary>
    Public Function TryDateParseJP(ByVal strText As String, ByVal dtfFormat As Globalization.DateTimeFormatInfo, ByRef dtmValue As DateTime) As Boolean
        SetNarrowText(strText)
        Return DateTime.TryParseExact(strText.Replace("元年", "1年"), "ggy年M月d日", dtfFormat, Globalization.DateTimeStyles.None, dtmValue)
    End Function
#End Region

#Region "コントロール制御"
    ''' <summary>
    ''' A disabled button's class gets the suffix "DE" ("cssSubmit" to "cssSubmitDE"), an enabled one
    ''' loses it.
    ''' </summary>
    Public Sub SetButtonCssClass(ByVal btnTarget As System.Web.UI.WebControls.Button)
        Dim bolHasDE As Boolean = btnTarget.CssClass.EndsWith(cCssDisabled)
        If btnTarget.Enabled And bolHasDE Then
            btnTarget.CssClass = btnTarget.CssClass.Substring(0, btnTarget.CssClass.Length - cCssDisabled.Length)
        ElseIf Not btnTarget.Enabled And Not bolHasDE Then
            btnTarget.CssClass &= cCssDisabled
        End If
    End Sub
    ''' <summary>
    ''' Enables or disables the controls of a view while an input panel is open. The input panels
    ''' (class cssInputBase) and their contents are left alone, and so are the containers holding
    ''' them, since a disabled container disables everything inside. CssClass is not changed; a
    ''' control whose class ends in "DE" (locked) stays disabled when the view is enabled.
    ''' </summary>
    Public Sub ChangeControlsEnabled(ByRef viwContainer As System.Web.UI.WebControls.View, ByVal bolEnabled As Boolean)
        ChangeControlsEnabled_SetTree(viwContainer, bolEnabled)
    End Sub
    ''' <summary>
    ''' Returns True when ctlParent is or holds an input panel.
    ''' </summary>
    Private Function ChangeControlsEnabled_SetTree(ByVal ctlParent As System.Web.UI.Control, ByVal bolEnabled As Boolean) As Boolean
        Dim webParent As System.Web.UI.WebControls.WebControl = TryCast(ctlParent, System.Web.UI.WebControls.WebControl)
        If (Not webParent Is Nothing) AndAlso Array.IndexOf(webParent.CssClass.Split(" "c), cCssInputBase) >= 0 Then Return True

        Dim bolHasInput As Boolean = False
        For Each ctlChild As System.Web.UI.Control In ctlParent.Controls
            If ChangeControlsEnabled_SetTree(ctlChild, bolEnabled) Then bolHasInput = True
        Next

        If (Not bolHasInput) AndAlso (Not webParent Is Nothing) Then
            webParent.Enabled = bolEnabled And Not webParent.CssClass.EndsWith(cCssDisabled)
        End If
        Return bolHasInput
    End Function
#End Region

End Class
