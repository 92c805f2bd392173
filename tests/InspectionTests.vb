''' <summary>
''' 抄本検索（inspection.aspx）：I1～I7、C1 を見本データで、人と同じく画面を進めて確かめる。
''' 規則（表示フラグの非表示行と空行、閲覧可能頁数、申出の範囲）はまとめて。
''' </summary>
Public Class InspectionTests

#Region "操作"

    ''' <summary>user1 で閲覧方法 1 の申出にサインインし（strEntry は台帳の番号）、抄本検索を開く</summary>
    Friend Shared Function SignIn(Optional strNumber As String = "20261201001", Optional strEntry As String = "2") As WebSession
        ' The register choice is posted as the ddlEntryDay value when the viewer signs in.
        Dim objWeb As WebSession = WebSession.SignIn("user1", strNumber, "ddlEntryDay", strEntry)
        ' Signing in with user1 must land on the inspection page, or the test stops here.
        Assert.EndsWith("/inspection.aspx", objWeb.Url)
        Return objWeb
    End Function

    ''' <summary>グリッド（id）の 1 列目：一覧では各件の行番号（空行は ""）、選択リストではコード</summary>
    Private Shared Function Column0(objWeb As WebSession, Optional strList As String = "sprList") As String()
        ' The grid is rendered as a table whose id is the grid id with "_table" added; the
        ' non-greedy match stops at its first closing tag.
        Dim strTable As String = Regex.Match(objWeb.Html, "id=""" & strList & "_table"".*?</table>", RegexOptions.Singleline).Value
        ' Non-breaking spaces are decoded and trimmed, so a blank row in the list comes back as
        ' "".
        Return Regex.Matches(strTable, "<td[^>]*data-col=""0""[^>]*>([^<]*)</td>").Cast(Of Match)().
            Select(Function(m) WebUtility.HtmlDecode(m.Groups(1).Value).Trim(" "c, ChrW(160))).ToArray()
    End Function

    ''' <summary>投票区/簿冊/頁 の欄</summary>
    Private Shared Function Filters(objWeb As WebSession) As String
        ' Joins ward, book and page with slashes; when all three boxes are empty the result is
        ' "//".
        Return objWeb.InputValue("txtWardCode") & "/" & objWeb.InputValue("txtBookNum") & "/" & objWeb.InputValue("txtPageNum")
    End Function

    ''' <summary>閲覧ログ（設定 41 の log、サイトの下）の行。サイトを tests/run.sh が起動していないときは Nothing</summary>
    Private Shared Function ViewLog(strApplyDay As String) As String()
        ' Without RUN_DIR there is no local site to read from, and Nothing tells callers to skip
        ' the log checks.
        Dim strRunDir As String = Environment.GetEnvironmentVariable("RUN_DIR")
        If String.IsNullOrEmpty(strRunDir) Then Return Nothing
        Dim strPath As String = IO.Path.Combine(strRunDir, "www", "log", strApplyDay & "_001_001.log")
        ' A missing file means no rows have been logged yet, so the result is an empty array and
        ' not Nothing.
        If Not IO.File.Exists(strPath) Then Return New String() {}
        ' The log is written in Shift_JIS, so it is read back with that encoding to match the
        ' Japanese text.
        Return IO.File.ReadAllLines(strPath, System.Text.Encoding.GetEncoding("shift_jis"))
    End Function

    ''' <summary>
    ''' The first 20 shown rows of ward 01, book 01, page 002; row 15 is not shown, so the twentieth
    ''' entry is 21.
    ''' </summary>
    Private Shared ReadOnly Page1Lines As String() = {"1", "2", "3", "4", "5", "6", "7", "8", "9", "10", "11", "12", "13", "14", "16", "17", "18", "19", "20", "21"}

#End Region

    <Fact>
    Public Sub I1_OpenShowsTitleCountLayoutAndLists()
        Dim objWeb As WebSession = SignIn()
        Assert.Contains(">抄本検索 令和6年9月2日登録選挙人名簿</h1>", objWeb.Html)
        Assert.Equal("閲覧対象：76件", objWeb.Text("prgAreaDataCount"))
        Assert.Matches(">カナ氏名</th>.*>生年月日</th>", objWeb.Html)
        objWeb.Press("btnSelectTown")
        ' Town codes are six digits and are listed in ascending order.
        Assert.Equal({"001001", "001002", "002000", "003000", "004001", "005000"}, Column0(objWeb, "sprSelectTown"))
        objWeb.Press("btnSelectCancelTown")
        objWeb.Press("btnSelectWard")
        Assert.Equal({"01", "02", "03", "05"}, Column0(objWeb, "sprSelectWard"))
        ' 台帳 1 を選んだときはその台帳の日付と件数
        objWeb = SignIn(strEntry:="1")
        Assert.Contains(">抄本検索 令和6年3月1日登録選挙人名簿</h1>", objWeb.Html)
        Assert.Equal("閲覧対象：74件", objWeb.Text("prgAreaDataCount"))
    End Sub

    <Fact>
    Public Sub I2_PickTownAndWardFromTheLists()
        Dim objWeb As WebSession = SignIn()
        objWeb.Press("btnSelectTown")
        ' The first number picks the grid row from zero, so row 2 is the third town code,
        ' "002000".
        objWeb.Press("btnSelectDecisionTown", "sprSelectTown", "2,0,1,1")
        Assert.Equal("002000", objWeb.InputValue("txtTownCode"))
        Assert.Equal("本町", objWeb.InputValue("txtTownName"))
        ' 投票区の一覧は町丁目で絞られ、選ぶと（直接検索）その投票区の最初の頁が出る
        objWeb.Press("btnSelectWard")
        ' With town 002000 chosen, only ward 02 remains in the ward list.
        Assert.Equal({"02"}, Column0(objWeb, "sprSelectWard"))
        objWeb.Press("btnSelectDecisionWard", "sprSelectWard", "0,0,1,1")
        ' The padded values show that picking a ward runs a search for that ward's first book and
        ' page.
        Assert.Equal("02/01/001", Filters(objWeb))
        Assert.Equal({"1", "2", "3", "4", "5", "6"}, Column0(objWeb))
        ' 戻るは何も変えない。選択しないは欄と一覧を空にする
        objWeb.Press("btnSelectWard")
        objWeb.Press("btnSelectCancelWard")
        Assert.Equal("02/01/001", Filters(objWeb))
        objWeb.Press("btnSelectTown")
        objWeb.Press("btnSelectClearTown")
        Assert.Equal("", objWeb.InputValue("txtTownCode"))
        Assert.Equal("", objWeb.InputValue("txtTownName"))
        ' Clearing the town also empties the result list.
        Assert.Empty(Column0(objWeb))
    End Sub

    <Fact>
    Public Sub I3_NumberPanelShowsTheNumbersThatExist()
        Dim objWeb As WebSession = SignIn()
        objWeb.Press("btnBook")
        ' Without a ward, the book panel cannot list books and asks for a ward instead.
        Assert.Equal("投票区に0以上の値を入力してください。", objWeb.Text("lblInputNumArea"))
        objWeb.Press("btnEndInputNum", "txtInputNum", "")
        objWeb.Press("btnBook", "txtWardCode", "01")
        ' Books 1, 2 and 4 exist in ward 01, and the label lists them as ranges; the arrow test
        ' later skips from book 2 to book 4.
        Assert.Equal("1～2，4簿冊まで", objWeb.Text("lblInputNumArea"))
        objWeb.Press("btnEndInputNum", "txtInputNum", "1")
        Assert.False(objWeb.Has("pnlInputNumber"))
        objWeb.Press("btnPage")
        ' Page 4 is missing from book 1, so from page 3 the next-page arrow goes to page 5.
        Assert.Equal("1～3，5頁まで", objWeb.Text("lblInputNumArea"))
        objWeb.Press("btnEndInputNum", "txtInputNum", "2")
        ' The panel copies the raw digits; only a search pads them, as with "1/1/2" becoming
        ' "01/01/002".
        Assert.Equal("01/1/2", Filters(objWeb))
    End Sub

    <Fact>
    Public Sub I4_SearchShowsTheFirstMatchingPageAndWritesTheViewLog()
        Dim objWeb As WebSession = SignIn("20261108001")
        ' If(…, {}) turns the Nothing returned without a site into a count of zero.
        Dim intBefore As Integer = If(ViewLog("20261108"), {}).Length
        objWeb.Press("btnSearch", "txtWardCode", "1", "txtBookNum", "1", "txtPageNum", "2")
        Assert.Equal("01/01/002", Filters(objWeb))
        Assert.Equal(Page1Lines, Column0(objWeb))
        ' 閲覧ログ：表示した 1 件に 1 行（申出日, 申出番号, 閲覧者番号, 開始日時, 時刻, 台帳, 区, 簿, 頁, 行）
        Dim strLog As String() = ViewLog("20261108")
        ' Log lines are checked only when the site was started by run.sh, because only then is
        ' RUN_DIR set.
        If strLog IsNot Nothing Then
            ' One line per shown person: 20 rows give 20 new lines, and the last one ends with row
            ' 021, the last entry of Page1Lines.
            Assert.Equal(intBefore + 20, strLog.Length)
            Assert.Matches("^20261108,001,001,\d{14},\d{6},2,01,01,002,021$", strLog(strLog.Length - 1))
        End If
        ' 条件が投票区だけ、町丁目だけのときは、その最初の頁
        objWeb.Press("btnSearch", "txtWardCode", "03", "txtBookNum", "", "txtPageNum", "")
        Assert.Equal("03/01/001", Filters(objWeb))
        ' Town "4001" is padded to 004001, and its first page is in ward 03, book 02, page 002.
        objWeb.Press("btnSearch", "txtTownCode", "4001", "txtWardCode", "", "txtBookNum", "", "txtPageNum", "")
        Assert.Equal("03/02/002", Filters(objWeb))
        Assert.Equal("緑ヶ丘一丁目", objWeb.InputValue("txtTownName"))
    End Sub

    <Fact>
    Public Sub I5_ArrowsMoveToTheNextOneThatExists()
        Dim objWeb As WebSession = SignIn()
        objWeb.Press("btnSearch", "txtWardCode", "01", "txtBookNum", "1", "txtPageNum", "3")
        objWeb.Press("btnSearchPageNext")
        Assert.Equal("01/01/005", Filters(objWeb))
        objWeb.Press("btnSearchPageNext")
        ' At the last page the arrow gives a message rather than moving to another book.
        Assert.Equal("次の頁の情報は存在しません。", objWeb.InputValue("hidMessage"))
        objWeb.Press("btnSearchBookNext")
        Assert.Equal("01/02/001", Filters(objWeb))
        objWeb.Press("btnSearchBookNext")
        ' Book 3 does not exist, so the next-book arrow jumps from book 02 to book 04.
        Assert.Equal("01/04/001", Filters(objWeb))
        Assert.Equal({"1", "2", "4"}, Column0(objWeb))
        objWeb.Press("btnSearchWardNext")
        Assert.Equal("02/01/001", Filters(objWeb))
        ' Going back to the previous ward lands on its first book and page, not on the page last
        ' seen there.
        objWeb.Press("btnSearchWardPrev")
        Assert.Equal("01/01/001", Filters(objWeb))
        objWeb.Press("btnSearchWardPrev")
        Assert.Equal("前の投票区の情報は存在しません。", objWeb.InputValue("hidMessage"))
    End Sub

    <Fact>
    Public Sub I6_PagerPagesThroughALongResult()
        Dim objWeb As WebSession = SignIn()
        objWeb.Press("btnSearch", "txtWardCode", "01", "txtBookNum", "01", "txtPageNum", "002")
        Assert.Equal(Page1Lines, Column0(objWeb))
        Assert.Equal("次の20件", objWeb.InputValue("btnListPageNext"))
        ' The pattern needs disabled to come before the id, which matches how the button is
        ' rendered.
        Assert.Matches("<input[^>]*disabled=""disabled""[^>]*id=""btnListPagePrev""", objWeb.Html)
        objWeb.Press("btnListPageNext")
        ' The second list page holds the remaining rows, 22 to 29, and the next button is then
        ' disabled.
        Assert.Equal({"22", "23", "24", "25", "26", "27", "28", "29"}, Column0(objWeb))
        Assert.Matches("<input[^>]*disabled=""disabled""[^>]*id=""btnListPageNext""", objWeb.Html)
        objWeb.Press("btnListPagePrev")
        Assert.Equal(Page1Lines, Column0(objWeb))
    End Sub

    <Fact>
    Public Sub I7_PauseClearAndEnd()
        Dim objWeb As WebSession = SignIn()
        objWeb.Press("btnSearch", "txtWardCode", "01", "txtBookNum", "1", "txtPageNum", "1")
        objWeb.Press("btnPause")
        Assert.True(objWeb.Has("btnEndPause"))
        ' While paused the list is not rendered at all, not just hidden.
        Assert.False(objWeb.Has("sprList"))
        objWeb.Press("btnEndPause")
        ' Ending the pause shows the same eight rows again.
        Assert.Equal(8, Column0(objWeb).Length)
        objWeb.Press("btnClear")
        Assert.Equal("//", Filters(objWeb))
        Assert.Empty(Column0(objWeb))
        objWeb.Press("btnEnd")
        Assert.EndsWith("/login.aspx", objWeb.Url)
        ' サインアウト済み
        objWeb.GetPage("inspection.aspx")
        Assert.EndsWith("/login.aspx", objWeb.Url)
    End Sub

    <Fact>
    Public Sub C1_ListPagesWithoutSignInOrWithALowerLevelGoToLogin()
        Dim objWeb As New WebSession
        objWeb.GetPage("inspection.aspx")
        Assert.EndsWith("/login.aspx", objWeb.Url)
        ' user1（レベル 1）は特定個人（2）と抽出一覧（4）を開けない
        For Each strPage As String In {"personal.aspx", "sampling.aspx"}
            ' A new sign-in for each page, because each refused request ends on the login page.
            objWeb = SignIn()
            objWeb.GetPage(strPage)
            Assert.EndsWith("/login.aspx", objWeb.Url)
        Next
    End Sub

#Region "規則"

    <Fact>
    Public Sub Rules_DisplayFlagsHideMovedOutAndBlankRemovedPersons()
        Dim objWeb As WebSession = SignIn("20261111001")
        Dim intBefore As Integer = If(ViewLog("20261111"), {}).Length
        ' 設定 4 転出者=0：行 2 は出ない。設定 3 抹消者=2：行 3（死亡）と行 5（四ヶ月抹消）はその位置に空行
        objWeb.Press("btnSearch", "txtWardCode", "03", "txtBookNum", "1", "txtPageNum", "1")
        ' Row 2 is left out entirely, while rows 3 and 5 keep their places as blank rows and their
        ' names are not rendered.
        Assert.Equal({"1", "", "4", "", "6"}, Column0(objWeb))
        For Each strName As String In {"中村　大輔", "伊藤　清", "渡辺　京子"}
            Assert.DoesNotContain(strName, objWeb.Html)
        Next
        ' 空行は閲覧ログに書かない
        Dim strLog As String() = ViewLog("20261111")
        ' Only rows 1, 4 and 6 show a person, so three lines are logged.
        If strLog IsNot Nothing Then Assert.Equal(intBefore + 3, strLog.Length)
        ' 設定 1 DV=1、設定 2 十一条=1：表示する
        objWeb.Press("btnSearch", "txtWardCode", "02", "txtBookNum", "1", "txtPageNum", "1")
        Assert.Equal({"1", "2", "3", "4", "5", "6"}, Column0(objWeb))
        Assert.Contains("鈴木　美咲", objWeb.Html)
        Assert.Contains(">第11条該当<", objWeb.Html)
        objWeb.Press("btnSearch", "txtWardCode", "01", "txtBookNum", "1", "txtPageNum", "3")
        ' On page 3 of book 1 in ward 01, row 2 is also absent from the list.
        Assert.Equal({"1", "3", "4", "5", "6"}, Column0(objWeb))
    End Sub

    <Fact>
    Public Sub Rules_SettingElevenLimitsTheSearches()
        Dim objWeb As WebSession = SignIn()
        ' Ten searches are allowed under the viewable page count.
        For intSearch As Integer = 1 To 10
            objWeb.Press("btnSearch", "txtWardCode", "01", "txtBookNum", "1", "txtPageNum", "1")
            Assert.Equal("", objWeb.InputValue("hidMessage"))
            Assert.Equal(8, Column0(objWeb).Length)
        Next
        ' The eleventh search is refused and the list is emptied.
        objWeb.Press("btnSearch")
        Assert.Equal("閲覧可能頁数を超えています。", objWeb.InputValue("hidMessage"))
        Assert.Empty(Column0(objWeb))
    End Sub

    <Fact>
    Public Sub Rules_TheApplicationsAreaIsNeverExceeded()
        ' 20261202001 は投票区 02 と町丁目 004001 に限る
        Dim objWeb As WebSession = SignIn("20261202001")
        ' The application's area limits both the count and the lists shown.
        Assert.Equal("閲覧対象：13件", objWeb.Text("prgAreaDataCount"))
        objWeb.Press("btnSelectTown")
        Assert.Equal({"002000", "003000", "004001"}, Column0(objWeb, "sprSelectTown"))
        objWeb.Press("btnSelectCancelTown")
        objWeb.Press("btnSelectWard")
        Assert.Equal({"02", "03"}, Column0(objWeb, "sprSelectWard"))
        objWeb.Press("btnSelectCancelWard")
        objWeb.Press("btnSearch", "txtWardCode", "01")
        ' A ward outside the application's area gives no rows, only a message.
        Assert.Equal("表示する情報がありません。", objWeb.InputValue("hidMessage"))
        Assert.Empty(Column0(objWeb))
        ' An empty ward field starts from the first page inside the area.
        objWeb.Press("btnSearch", "txtWardCode", "")
        Assert.Equal("02/01/001", Filters(objWeb))
        objWeb.Press("btnSearchWardNext")
        ' Moving to the next ward goes straight to the area's page in ward 03, book 02, page 002,
        ' which has three rows.
        Assert.Equal("03/02/002", Filters(objWeb))
        Assert.Equal({"1", "2", "3"}, Column0(objWeb))
        objWeb.Press("btnSearchWardNext")
        Assert.Equal("次の投票区の情報は存在しません。", objWeb.InputValue("hidMessage"))
        objWeb.Press("btnSearchWardPrev")
        ' From 03/02/002 the first press goes back to 02/01/001 and the second finds no earlier
        ' ward, so the filters stay at 02/01/001.
        objWeb.Press("btnSearchWardPrev")
        Assert.Equal("前の投票区の情報は存在しません。", objWeb.InputValue("hidMessage"))
        Assert.Equal("02/01/001", Filters(objWeb))
    End Sub

#End Region

End Class

''' <summary>
''' C2：検索の問い合わせが失敗するとエラー画面とその内容が出る。画面の入力では失敗させられないので、
''' 動いている代役の SQLite ファイル（$RUN_DIR/db）で台帳 1 の名簿の表を一時的に改名する。
''' 他のテストと同時に走らないよう、並列にしないコレクションに置く。
''' </summary>
<Collection("InspectionDatabaseFault")>
Public Class InspectionDatabaseFaultTests

    ''' <summary>
    ''' Runs one SQL statement on a SQLite file under RUN_DIR through python3's sqlite3 module and
    ''' commits it.
    ''' </summary>
    Private Shared Sub RunSql(strDatabase As String, strSql As String)
        Dim strFile As String = IO.Path.Combine(Environment.GetEnvironmentVariable("RUN_DIR"), "db", strDatabase & ".db")
        ' The statement is wrapped in double quotes on the command line, so it must not contain
        ' double quotes itself.
        Dim objInfo As New ProcessStartInfo("python3", "-c ""import sqlite3,sys; c=sqlite3.connect(sys.argv[1]); c.execute(sys.argv[2]); c.commit()"" """ & strFile & """ """ & strSql & """")
        objInfo.UseShellExecute = False
        Using objProcess As Process = Process.Start(objInfo)
            objProcess.WaitForExit()
            ' A non-zero exit means the statement failed, and the test stops before relying on the
            ' changed table.
            Assert.Equal(0, objProcess.ExitCode)
        End Using
    End Sub

    <Fact>
    Public Sub C2_AFailingQueryShowsTheErrorView()
        ' Fails straight away with a hint when the site was not started by run.sh.
        Assert.False(String.IsNullOrEmpty(Environment.GetEnvironmentVariable("RUN_DIR")), "RUN_DIR (tests/run.sh)")
        Dim objWeb As WebSession = InspectionTests.SignIn(strEntry:="1")
        ' The table is renamed only after sign-in, so only the search query fails.
        RunSql("SENDAI1", "ALTER TABLE E_SENDAI RENAME TO E_SENDAI_C2")
        Try
            objWeb.Press("btnSearch", "txtWardCode", "01")
        Finally
            ' The rename is undone in Finally, so the table is restored for other tests even if
            ' the press throws.
            RunSql("SENDAI1", "ALTER TABLE E_SENDAI_C2 RENAME TO E_SENDAI")
        End Try
        Assert.Contains("データベースの処理中にエラーが発生しました。", objWeb.Html)
        ' The error page shows the database's own message, which names the missing table.
        Assert.Contains("Invalid object name 'E_SENDAI'.", objWeb.Text("lblDBErrorMsg"))
        Assert.False(objWeb.Has("sprList"))
    End Sub

End Class

''' <summary>
''' Tests in this collection do not run in parallel, so no other test sees the table while it is
''' renamed.
''' </summary>
<CollectionDefinition("InspectionDatabaseFault", DisableParallelization:=True)>
Public Class InspectionDatabaseFaultCollection
End Class
