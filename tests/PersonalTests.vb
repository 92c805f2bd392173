''' <summary>
''' 特定個人（personal.aspx、閲覧方法 2）とレイアウト表示（layout.aspx）のジョブ P1-P5・Y1 と、その元になる規則。
''' 見本データ（stubs/SqlServer/sample.sql）の利用者 user2 と閲覧番号 20261201002 でサインインし、画面を人と同じ順に操作する。
''' メッセージはページのスクリプトと同じく、表示したら空にして送り返す。
''' </summary>
Public Class PersonalTests

    ''' <summary>
    ''' Heading of the search-conditions view. Tests look for it in the raw HTML to tell this view
    ''' apart from the list view.
    ''' </summary>
    Private Const cTitleSearch As String = "<h1 class=""cssTitle"">特定個人検索条件</h1>"
    ''' <summary>
    ''' Heading of the result list view. It includes the register name, so it matches only while the
    ''' list comes from the sample data's register.
    ''' </summary>
    Private Const cTitleList As String = "<h1 class=""cssTitle"">特定個人一覧 令和6年9月2日登録選挙人名簿</h1>"

    <Fact>
    Public Sub P1_OpenSearchView()
        ' Signing in with user2 and this inspect number must land directly on the search view,
        ' with the entry date already filled in.
        Dim objWeb As WebSession = SignIn()
        Assert.Contains(cTitleSearch, objWeb.Html)
        Assert.Equal("令和6年9月2日", objWeb.InputValue("txtEntryDate"))
        Assert.True(objWeb.Has("btnSearch") AndAlso objWeb.Has("chkSeion") AndAlso objWeb.Has("chkAllEntry"))
    End Sub

    <Fact>
    Public Sub P2_EnterConditions()
        Dim objWeb As WebSession = SignIn()
        ' Each condition is entered through its panel, and the confirmed value must then appear in
        ' the search view's own input.
        EnterName(objWeb, "ﾔﾏﾀﾞ")
        Assert.Equal("ﾔﾏﾀﾞ", objWeb.InputValue("txtName"))
        EnterBDay(objWeb, "昭和", "55年", "4月", "1日")
        Assert.Equal("昭和55年4月1日", objWeb.InputValue("txtBDay"))

        ' The town is chosen in two presses. The first opens the picker, and the second posts the
        ' sprSelectTown value together with the decision button.
        objWeb.Press("btnSelectTown")
        objWeb.Press("btnSelectDecisionTown", "sprSelectTown", "0,0,1,1")
        Assert.Equal("001001", objWeb.InputValue("txtTownCode"))
        Assert.Equal("中央一丁目", objWeb.InputValue("txtTownName"))
        objWeb.Press("btnSelectWard")
        objWeb.Press("btnSelectDecisionWard", "sprSelectWard", "0,0,1,1")
        Assert.Equal("01", objWeb.InputValue("txtWardCode"))

        objWeb.Press("btnBook")
        ' The book panel label shows the upper limit allowed for the ward chosen above. Later, the
        ' page label shows the range for the book just confirmed.
        Assert.Equal("1簿冊まで", objWeb.Text("lblInputNumArea"))
        objWeb.Press("btnEndInputNum", "txtInputNum", "1")
        objWeb.Press("btnPage")
        Assert.Equal("1～2頁まで", objWeb.Text("lblInputNumArea"))
        objWeb.Press("btnEndInputNum", "txtInputNum", "1")
        ' The line number is posted together with the button that opens its panel. The panel
        ' therefore starts from the posted value, not from a typed one.
        objWeb.Press("btnLine", "txtLineNum", "123456")
        ' 入力欄の桁数（4）を超える数は 4 桁の最大値にしてパネルに渡す
        Assert.Equal("9999", objWeb.InputValue("txtInputNum"))
        objWeb.Press("btnEndInputNum", "txtInputNum", "1")
        ' Each level is confirmed with 1, so book, page and line all read 1. Comparing arrays
        ' checks all three in order with one assert.
        Assert.Equal({"1", "1", "1"}, {objWeb.InputValue("txtBookNum"), objWeb.InputValue("txtPageNum"), objWeb.InputValue("txtLineNum")})
        ' パネルを閉じても入力済みの条件は残る
        Assert.Equal("ﾔﾏﾀﾞ", objWeb.InputValue("txtName"))
        Assert.Equal("001001", objWeb.InputValue("txtTownCode"))
    End Sub

    <Fact>
    Public Sub P3_SearchShowsListCountAndMarks()
        Dim objWeb As WebSession = SignIn()
        ' Press overlays the given fields on the form the page last served, so the ward can be
        ' posted with the search button instead of through a panel.
        objWeb.Press("btnSearch", "txtWardCode", "02")
        Assert.Contains(cTitleList, objWeb.Html)
        Assert.Equal("10人", objWeb.Text("lblCount"))
        Assert.Contains("ｽｽﾞｷ ﾐｻｷ", ListNames(objWeb))
        ' DV 該当（鈴木 美咲）と 11条該当（高橋 健二）に印
        Assert.Equal(2, Regex.Matches(objWeb.Html, "data-row=""\d+""[^>]*>\* ").Count)
    End Sub

    <Fact>
    Public Sub P4_DetailsWithChangesAndHistory()
        Dim objWeb As WebSession = SignIn()
        EnterName(objWeb, "ﾏｴﾀﾞ")
        objWeb.Press("btnSearch")
        ' The row choice is posted as the sprList field. The name search above is expected to list
        ' the person whose details are opened here.
        objWeb.Press("btnDetails", "sprList", "2,-1,1,-1")
        Assert.Equal("ﾏｴﾀﾞ ｵｻﾑ", objWeb.InputValue("txtDetails09"))
        Assert.Equal("緑ヶ丘一丁目2番10号", objWeb.InputValue("txtDetails16a"))
        Assert.Contains("転居", objWeb.Text("txtDetails17"))

        objWeb.Press("btnHistory")
        ' The page is cut at the history table. Data-row cells of the list, which come earlier,
        ' are then not counted. If the id is absent, IndexOf gives -1 and Substring throws, which
        ' fails the test.
        Dim strHistory As String = objWeb.Html.Substring(objWeb.Html.IndexOf("id=""sprHistory"""))
        ' All history cells are joined in page order. The expected value is two rows of five cells
        ' each: an entry date followed by four codes.
        Dim strCells As String = String.Join(",", Regex.Matches(strHistory, "<td[^>]*data-row=""\d+""[^>]*>([^<]*)</td>").Cast(Of Match).Select(Function(m) m.Groups(1).Value))
        ' The later of the two entries comes first, so the history is listed newest first.
        Assert.Equal("令和6年9月2日,03,02,002,001,令和6年3月1日,01,02,001,005", strCells)
        ' Closing history and then details returns to the list view, not the search view.
        objWeb.Press("btnEndHistory")
        objWeb.Press("btnEndDetails")
        Assert.Contains(cTitleList, objWeb.Html)
    End Sub

    <Fact>
    Public Sub P5_PagingPauseConditionsAndEnd()
        Dim objWeb As WebSession = SignIn()
        objWeb.Press("btnSearch", "txtWardCode", "01")
        ' Ward 01 has 53 people, more than one page, so next and previous paging can be checked.
        Assert.Equal("53人", objWeb.Text("lblCount"))
        ' The first name on the page is kept. Paging and the pause can then be checked by
        ' comparing against it.
        Dim strFirst As String = ListNames(objWeb)(0)
        objWeb.Press("btnListPageNext")
        Assert.NotEqual(strFirst, ListNames(objWeb)(0))
        Assert.Contains(cTitleList, objWeb.Html)
        objWeb.Press("btnListPagePrev")
        Assert.Equal(strFirst, ListNames(objWeb)(0))

        objWeb.Press("btnPause")
        ' The pause view replaces the list entirely. When it ends, the same page must come back.
        Assert.True(objWeb.Has("btnEndPause") AndAlso Not objWeb.Has("sprList"))
        objWeb.Press("btnEndPause")
        Assert.Equal(strFirst, ListNames(objWeb)(0))

        objWeb.Press("btnInputSearch")
        Assert.Contains(cTitleSearch, objWeb.Html)
        ' Going back to the search view keeps the conditions of the last search.
        Assert.Equal("01", objWeb.InputValue("txtWardCode"))

        objWeb.Press("btnEnd")
        ' Ending signs out. Requesting personal.aspx again is sent back to login, so the session
        ' no longer opens the page.
        Assert.EndsWith("/login.aspx", objWeb.Url)
        objWeb.GetPage("personal.aspx")
        Assert.EndsWith("/login.aspx", objWeb.Url)
    End Sub

    <Fact>
    Public Sub Y1_LayoutPreviewWithTenRows()
        ' A new session with no sign-in is used here. layout.aspx must open directly, without
        ' being sent to login.
        Dim objWeb As New WebSession
        objWeb.GetPage("layout.aspx")
        Assert.EndsWith("/layout.aspx", objWeb.Url)
        Assert.Equal("閲覧対象：10件", objWeb.Text("prgAreaDataCount"))
        ' 見本レイアウトは 1 件 2 行
        Assert.Equal(20, Regex.Matches(objWeb.Html, "<tr data-row=").Count)
    End Sub

    <Fact>
    Public Sub SearchWithoutConditionGivesMessage()
        Dim objWeb As WebSession = SignIn()
        objWeb.Press("btnSearch")
        ' Fields always sends hidMessage empty, so any message read here comes from the latest
        ' response only.
        Assert.Equal("検索条件を入力してください。", objWeb.InputValue("hidMessage"))
        Assert.Contains(cTitleSearch, objWeb.Html)
        ' 全名簿では町丁目は条件にならない
        objWeb.Press("btnSearch", "txtTownCode", "001002", "chkAllEntry", "on")
        Assert.Equal("検索条件を入力してください。", objWeb.InputValue("hidMessage"))
        ' 詳細は行を選んでから
        objWeb.Press("btnSearch", "txtWardCode", "03")
        ' The list for ward 03 is shown, but details are pressed with no sprList value, so no row
        ' is chosen.
        objWeb.Press("btnDetails")
        Assert.Equal("表の選択を確認してください。", objWeb.InputValue("hidMessage"))
    End Sub

    <Fact>
    Public Sub NameSearchIsPrefixAndSeionIgnoresMarks()
        Dim objWeb As WebSession = SignIn()
        ' The name is entered in full-width katakana while the list holds half-width names. The
        ' search is expected to match across the two widths.
        EnterName(objWeb, "ヤマダ")
        objWeb.Press("btnSearch")
        ' Without seion, only the three names starting with exactly ﾔﾏﾀﾞ are hits, in list order.
        Assert.Equal({"ﾔﾏﾀﾞ ﾀﾛｳ", "ﾔﾏﾀﾞ ﾊﾅｺ", "ﾔﾏﾀﾞ ｲﾁﾛｳ"}, ListNames(objWeb))
        ' 清音：濁点・小書きを無視（ﾔﾏﾀ ｼﾞﾛｳ も当たる）
        objWeb.Press("btnInputSearch")
        ' Checking seion while searching again raises the count from 3 to 4.
        objWeb.Press("btnSearch", "chkSeion", "on")
        Assert.Equal("4人", objWeb.Text("lblCount"))
        Assert.Contains("ﾔﾏﾀ ｼﾞﾛｳ", ListNames(objWeb))
        ' 空白を含めば空白ごと前方一致
        objWeb.Press("btnInputSearch")
        EnterName(objWeb, "ﾔﾏﾀﾞ ﾊ")
        objWeb.Press("btnSearch")
        Assert.Equal({"ﾔﾏﾀﾞ ﾊﾅｺ"}, ListNames(objWeb))
    End Sub

    <Fact>
    Public Sub BirthDateMatchesDayMonthOrYear()
        Dim objWeb As WebSession = SignIn()
        ' Month and day are posted empty. The match is then by year alone, which gives 4 people.
        EnterBDay(objWeb, "昭和", "55年", "", "")
        objWeb.Press("btnSearch")
        Assert.Equal("4人", objWeb.Text("lblCount"))
        objWeb.Press("btnInputSearch")
        ' Adding the month narrows the same year to one person, and a full date also finds exactly
        ' one.
        EnterBDay(objWeb, "昭和", "55年", "1月", "")
        objWeb.Press("btnSearch")
        Assert.Equal({"ｴﾝﾄﾞｳ ﾘｮｳ"}, ListNames(objWeb))
        objWeb.Press("btnInputSearch")
        EnterBDay(objWeb, "平成", "2年", "3月", "12日")
        objWeb.Press("btnSearch")
        Assert.Equal({"ｽｽﾞｷ ﾐｻｷ"}, ListNames(objWeb))
    End Sub

    <Fact>
    Public Sub AllRegistersAndForcedDisplay()
        Dim objWeb As WebSession = SignIn()
        ' 転出者は設定で非表示、強制表示で出る
        objWeb.Press("btnSearch", "txtWardCode", "03")
        ' Ward 03 shows 6 people normally and 9 with forced display, so 3 people are hidden by the
        ' setting.
        Assert.Equal("6人", objWeb.Text("lblCount"))
        objWeb.Press("btnInputSearch")
        objWeb.Press("btnSearch", "chkAllShow", "on")
        Assert.Equal("9人", objWeb.Text("lblCount"))
        ' 台帳 1 にだけいる人（木村 正）は全名簿で
        objWeb.Press("btnInputSearch")
        EnterName(objWeb, "ｷﾑﾗ")
        ' The ward is posted empty because going back to the search view keeps the ward 03 from
        ' the earlier search.
        objWeb.Press("btnSearch", "txtWardCode", "")
        ' On the default register, the name alone finds no one, so the no-data message appears
        ' instead of a list.
        Assert.Equal("表示する情報がありません。", objWeb.InputValue("hidMessage"))
        objWeb.Press("btnInputSearch")
        objWeb.Press("btnSearch", "chkAllEntry", "on")
        Assert.Equal({"ｷﾑﾗ ﾀﾀﾞｼ"}, ListNames(objWeb))
        objWeb.Press("btnDetails", "sprList", "2,-1,1,-1")
        ' The entry date in the details differs from the one in the list heading. This shows the
        ' record was read from the other register.
        Assert.Equal("令和6年3月1日", objWeb.InputValue("txtDetails00"))
    End Sub

    <Fact>
    Public Sub NumberPanelAsksForTheLevelAbove()
        Dim objWeb As WebSession = SignIn()
        objWeb.Press("btnBook")
        ' The number panel needs the level above it. With no ward, the book panel shows a prompt
        ' instead of a range.
        Assert.Equal("投票区に0以上の値を入力してください。", objWeb.Text("lblInputNumArea"))
        ' The panel is closed before the next press, so the page press starts from the search
        ' view.
        objWeb.Press("btnEndInputNum")
        ' The ward is given now, but the book is still empty, so the prompt moves up to ask for
        ' the book.
        objWeb.Press("btnPage", "txtWardCode", "01")
        Assert.Equal("簿冊に0以上の値を入力してください。", objWeb.Text("lblInputNumArea"))
    End Sub

#Region "操作"

    ''' <summary>閲覧方法 2 の申出でサインインし、特定個人の画面を開く</summary>
    Private Shared Function SignIn() As WebSession
        Dim objWeb As WebSession = WebSession.SignIn("user2", "20261201002")
        ' Checking the landing page here makes a failed login fail at sign-in rather than at a
        ' later assert.
        Assert.EndsWith("/personal.aspx", objWeb.Url)
        Return objWeb
    End Function

    Private Shared Sub EnterName(objWeb As WebSession, strName As String)
        ' Entering a name takes two round trips, as in a browser. The first shows the text panel,
        ' and the second posts its value with the confirm button.
        objWeb.Press("btnInputName")
        objWeb.Press("btnEndInputText", "txtInputText", strName)
    End Sub

    Private Shared Sub EnterBDay(objWeb As WebSession, strEra As String, strYear As String, strMonth As String, strDay As String)
        objWeb.Press("btnInputBDay")
        ' Empty month or day strings are posted as empty fields. This is how a year-only or
        ' month-only date is entered.
        objWeb.Press("btnEndInputDate", "txtInputDateG", strEra, "txtInputDateY", strYear, "txtInputDateM", strMonth, "txtInputDateD", strDay)
    End Sub

    ''' <summary>一覧のカナ氏名（半角カナで始まるセル）</summary>
    Private Shared Function ListNames(objWeb As WebSession) As String()
        ' A cell counts as a name only if its first character is half-width katakana, ｦ to ﾟ.
        ' Numbers, dates and full-width names are skipped, and the order follows the HTML.
        Return Regex.Matches(objWeb.Html, "<td[^>]*data-row=""\d+""[^>]*>([ｦ-ﾟ][^<]*)</td>").Cast(Of Match).Select(Function(m) m.Groups(1).Value).ToArray()
    End Function

#End Region

End Class
