''' <summary>
''' 抽出一覧（sampling.aspx、閲覧方法 3）のジョブ S1-S6 と、その元になる抽出の規則。
''' 見本データで user4（レベル 4）か user8（レベル 8）と閲覧番号 20261201003（投票区 01-05）でサインインし、画面を人と同じ順に操作する。
''' 対象は台帳 2 の 76 人から転出者 3 人を除いた 73 行、表示は抹消者 2 人を除いた 71 人（名簿の順）。
''' メッセージはページのスクリプトと同じく、表示したら空にして送り返す。
''' </summary>
Public Class SamplingTests

    Private Shared Function SignIn(Optional strUser As String = "user4") As WebSession
        ' Every test signs in with the same inspect number. Only S5 passes user8, to compare what
        ' each level may do.
        Return WebSession.SignIn(strUser, "20261201003")
    End Function

    ''' <summary>性別「限定しない」で人数・間隔・開始を入れて検索し、一覧の漢字氏名を返す</summary>
    Private Shared Function Search(objWeb As WebSession, strCount As String, strSkip As String, strStart As String) As String()
        ' rdoSexAll is posted each time so the sex choice is never left from an earlier view.
        ' Count, interval and start go with the search button in the same post.
        objWeb.Press("btnSearch", "rdoSex", "rdoSexAll", "txtGetCount", strCount, "txtGetSkip", strSkip, "txtGetStart", strStart)
        Return Names(objWeb)
    End Function

    Private Shared Function Names(objWeb As WebSession) As String()
        ' Only column-1 cells containing an ideographic space (U+3000) are taken. Names are
        ' written with that space, so other column-1 text is skipped.
        Return Regex.Matches(objWeb.Html, "data-col=""1""[^>]*>([^<]*\u3000[^<]*)</td>").Cast(Of Match)().Select(Function(m) m.Groups(1).Value).ToArray()
    End Function

    Private Shared Function LogLines(strPattern As String) As Integer
        ' RUN_DIR must be set, because Path.Combine rejects Nothing.
        Dim strDir As String = IO.Path.Combine(Environment.GetEnvironmentVariable("RUN_DIR"), "www", "log")
        ' Lines are summed over every matching file. Tests compare the sum before and after an
        ' action, so lines written earlier do not matter.
        Return IO.Directory.GetFiles(strDir, strPattern).Sum(Function(f) IO.File.ReadAllLines(f, System.Text.Encoding.GetEncoding("shift_jis")).Length)
    End Function

    <Fact>
    Public Sub S1_OpenShowsTheConditionsView()
        Dim objWeb As WebSession = SignIn()
        Assert.EndsWith("/sampling.aspx", objWeb.Url)
        Assert.Contains("<h1 class=""cssTitle"">抽出一覧条件</h1>", objWeb.Html)
        Assert.True(objWeb.Has("txtGetCount") AndAlso objWeb.Has("btnGetSkipAuto") AndAlso objWeb.Has("btnSearch"))
        ' 転出者の表示フラグが 0 なので「転出者を除く」は外せない
        Assert.Matches("id=""chkOtherSkipMoved""[^>]*disabled=""disabled"" checked=""checked""", objWeb.Html)
    End Sub

    <Fact>
    Public Sub S2_ConditionsFromThePanelsNarrowTheSearch()
        ' 性別を選ぶ前に生年月日のパネルを開いても受け付ける
        Dim objWeb As WebSession = SignIn()
        ' The date panel opens even though no sex was chosen first. Era and year alone are
        ' accepted as the lower bound.
        objWeb.Press("btnInputAge1")
        Assert.True(objWeb.Has("pnlInputDate"))
        objWeb.Press("btnEndInputDate", "txtInputDateG", "昭和", "txtInputDateY", "55年")
        objWeb.Press("btnInputAge2")
        objWeb.Press("btnEndInputDate", "txtInputDateG", "昭和", "txtInputDateY", "57年", "txtInputDateM", "7月")
        ' With the day left empty, the age field shows era, year and month only.
        Assert.Equal("昭和57年7月", objWeb.InputValue("txtAge2"))
        ' Forced display is on, and only women are selected. Three people fall between the two
        ' bounds.
        objWeb.Press("btnSearch", "rdoSex", "rdoSexOnlyF", "chkAllShow", "on")
        Assert.Equal({"山田　花子", "清水　愛", "遠藤　真由美"}, Names(objWeb))

        ' A new sign-in makes sure the date bounds from the first half do not carry over.
        objWeb = SignIn()
        objWeb.Press("btnSelectTown")
        objWeb.Press("btnSelectDecisionTown", "sprSelectTown", "0,0,1,1")
        Assert.Equal("001001", objWeb.InputValue("txtInputTown"))
        objWeb.Press("btnInputBan")
        ' The address number is entered through the code panel. The list header then combines town
        ' name and number.
        objWeb.Press("btnEndInputCode", "txtInputCode", "20")
        objWeb.Press("btnInputGetCount")
        objWeb.Press("btnEndInputNum", "txtInputNum", "3")
        Assert.Equal("3", objWeb.InputValue("txtGetCount"))
        Assert.Equal({"山田　太郎", "山田　花子", "山田　一郎"}, Search(objWeb, "3", "1", "1"))
        ' Text decodes &nbsp; into U+00A0, so the expected string uses ChrW(160), not an ordinary
        ' space.
        Assert.Equal("住所中央一丁目" & ChrW(160) & "20番", objWeb.Text("trAddress"))
    End Sub

    <Fact>
    Public Sub S3_AutomaticIntervalAndNextStart()
        Dim objWeb As WebSession = SignIn()
        ' 71 人：5 人なら 14 → 10、4 人なら 17 → 15、20 人なら 3（5 以下はそのまま）
        For Each strCase As String() In {New String() {"5", "10"}, New String() {"4", "15"}, New String() {"20", "3"}}
            ' The interval is posted empty for each case. Otherwise the value computed by the
            ' previous case, which is in the returned form, would be sent back.
            objWeb.Post("btnGetSkipAuto", Fields("rdoSex", "rdoSexAll", "txtGetCount", strCase(0), "txtGetSkip", ""))
            Assert.Equal(strCase(1), objWeb.InputValue("txtGetSkip"))
        Next
        objWeb.Press("btnGetSkipAuto", "rdoSex", "rdoSexAll", "txtGetCount", "72")
        ' 72 exceeds the 71 people shown, so no interval is computed.
        Assert.Equal("抽出人数が多すぎます。", objWeb.InputValue("hidMessage"))
        objWeb.Press("btnGetNextStart", "rdoSex", "rdoSexAll", "txtGetCount", "5", "txtGetSkip", "10", "txtGetStart", "3")
        ' The next start is the start plus count times interval: 3 + 5 × 10 = 53.
        Assert.Equal("53", objWeb.InputValue("txtGetStart"))
    End Sub

    <Fact>
    Public Sub S4_SearchDrawsTheSampleShowsTheConditionsAndWritesTheLogs()
        Dim objWeb As WebSession = SignIn()
        ' Log line counts are taken before the search. The view log should gain one line per drawn
        ' person, and the condition log one line per search.
        Dim intView As Integer = LogLines("20261201_003_*.log")
        Dim intCondition As Integer = LogLines("SC20261201_003_*.log")
        ' 3 人目から 10 人おき：3, 13, 23, 33, 43 行目
        Assert.Equal({"山田　一郎", "阿部　学", "遠藤　真由美", "坂本　直人", "吉田　由美"}, Search(objWeb, "5", "10", "3"))
        Assert.Contains("該当人数：5人", objWeb.Html)
        Assert.Contains("3人目から", objWeb.Html)
        Assert.Contains("10人おき", objWeb.Html)
        Assert.Equal(intView + 5, LogLines("20261201_003_*.log"))
        Assert.Equal(intCondition + 1, LogLines("SC20261201_003_*.log"))
        ' 性別に触れずに検索しても「限定しない」と同じ人が出る
        objWeb = SignIn()
        ' The sex radio is not posted here, and the result must still match the rdoSexAll search
        ' above.
        objWeb.Press("btnSearch", "txtGetCount", "5", "txtGetSkip", "10", "txtGetStart", "3")
        Assert.Equal({"山田　一郎", "阿部　学", "遠藤　真由美", "坂本　直人", "吉田　由美"}, Names(objWeb))
    End Sub

    <Fact>
    Public Sub S5_ExportIsForLevel8AndLandsInTheOutputFolder()
        Dim objWeb As WebSession = SignIn("user4")
        Search(objWeb, "3", "2", "1")
        ' For user4 the button is hidden only by style. It is still in the form, so posting it
        ' reaches the server, which refuses.
        Assert.Matches("id=""btnOutputFile""[^>]*style=""visibility:hidden;""", objWeb.Html)
        objWeb.Press("btnOutputFile")
        Assert.Equal("ファイル出力を実行する権限がありません。", objWeb.InputValue("hidMessage"))

        Dim strDir As String = IO.Path.Combine(Environment.GetEnvironmentVariable("RUN_DIR"), "www", "output")
        objWeb = SignIn("user8")
        Search(objWeb, "3", "2", "1")
        Assert.DoesNotMatch("id=""btnOutputFile""[^>]*visibility", objWeb.Html)
        ' Files already in the folder are listed first. Except then leaves only the file this
        ' press creates.
        Dim strBefore() As String = IO.Directory.GetFiles(strDir, "20261201_003_*.xls")
        objWeb.Press("btnOutputFile")
        ' Headers hold the last response's headers. The download name is "output", 14 digits and
        ' ".xls".
        Assert.Matches("^attachment; filename=""output\d{14}\.xls""$", objWeb.Headers("Content-Disposition"))
        Dim strNew() As String = IO.Directory.GetFiles(strDir, "20261201_003_*.xls").Except(strBefore).ToArray()
        Assert.Single(strNew)
        ' 見出し 2 行と、1 人 2 行で 3 人分
        Using stmFile As New IO.FileStream(strNew(0), IO.FileMode.Open, IO.FileAccess.Read)
            ' HSSFWorkbook reads the legacy .xls format. PhysicalNumberOfRows counts existing
            ' rows: 2 + 3 × 2 = 8.
            Assert.Equal(2 + 3 * 2, New NPOI.HSSF.UserModel.HSSFWorkbook(stmFile).GetSheetAt(0).PhysicalNumberOfRows)
        End Using
    End Sub

    <Fact>
    Public Sub S6_PagingPauseBackClearAndEnd()
        Dim objWeb As WebSession = SignIn()
        ' 30 people at interval 2 fill a first page of 20 and leave 10 for the next page.
        Assert.Equal(20, Search(objWeb, "30", "2", "1").Length)
        objWeb.Press("btnListPageNext")
        Assert.Equal(10, Names(objWeb).Length)
        Assert.Contains("<h1 class=""cssTitle"">抽出一覧 令和6年9月2日登録選挙人名簿</h1>", objWeb.Html)
        objWeb.Press("btnPause")
        Assert.True(objWeb.Has("btnEndPause"))
        objWeb.Press("btnEndPause")
        Assert.Equal(10, Names(objWeb).Length)
        objWeb.Press("btnInputSearch")
        ' The search view keeps the last count, and clearing empties it.
        Assert.Equal("30", objWeb.InputValue("txtGetCount"))
        objWeb.Press("btnInputClear")
        Assert.Equal("", objWeb.InputValue("txtGetCount"))
        ' クリアしても、設定で固定の「転出者を除く」は外れず、性別は「限定しない」に戻る
        Assert.Matches("id=""chkOtherSkipMoved""[^>]*disabled=""disabled"" checked=""checked""", objWeb.Html)
        Assert.Matches("id=""rdoSexAll""[^>]*checked=""checked""", objWeb.Html)
        objWeb.Press("btnSearch", "txtGetCount", "5", "txtGetSkip", "10", "txtGetStart", "3")
        ' After clearing, the same search as in S4 draws the same fifth person.
        Assert.Equal("吉田　由美", Names(objWeb).Last())
        objWeb.Press("btnEnd2")
        Assert.EndsWith("/login.aspx", objWeb.Url)
        objWeb.GetPage("sampling.aspx")
        Assert.EndsWith("/login.aspx", objWeb.Url)
    End Sub

    <Fact>
    Public Sub DrawWrapsAroundTheEndAndPassesOverHiddenOrDrawnRows()
        Dim objWeb As WebSession = SignIn()
        ' 60, 80→7, 27, 47, 67 行目（67 行目は抹消者なので次の 68 行目）
        Assert.Equal({"鈴木　智子", "清水　千代", "加藤　誠", "遠藤　真由美", "橋本　稔"}, Search(objWeb, "5", "20", "60"))
        objWeb.Press("btnInputSearch")
        ' 間隔が行数と同じなら毎回抽出済みの行に戻り、その次を取る
        Assert.Equal({"山田　太郎", "山田　花子", "山田　一郎"}, Search(objWeb, "3", "73", "1"))
        objWeb.Press("btnInputSearch")
        ' 開始が行数を超えたら一周分ずつ戻す：146 は 73 と、74 は 1 と同じ
        Dim strLast() As String = Search(objWeb, "4", "10", "73")
        ' Start 73 is the last target row, so the first name is the person on that row.
        Assert.Equal("阿部　静香", strLast(0))
        objWeb.Press("btnInputSearch")
        ' 146 − 73 = 73, so this draw must equal the one from start 73.
        Assert.Equal(strLast, Search(objWeb, "4", "10", "146"))
        objWeb.Press("btnInputSearch")
        Dim strFirst() As String = Search(objWeb, "4", "10", "1")
        objWeb.Press("btnInputSearch")
        ' 74 − 73 = 1, so this draw must equal the one from start 1.
        Assert.Equal(strFirst, Search(objWeb, "4", "10", "74"))
    End Sub

    <Fact>
    Public Sub CountAndIntervalLimitsAndHiddenPeople()
        Dim objWeb As WebSession = SignIn()
        ' An interval of 74 is larger than the 73 rows. No one is drawn, and a message is set.
        Assert.Empty(Search(objWeb, "3", "74", "1"))
        Assert.Equal("抽出間隔が大きすぎます。", objWeb.InputValue("hidMessage"))
        ' A count of 1001 is refused with its own message.
        Assert.Empty(Search(objWeb, "1001", "1", "1"))
        Assert.Equal("抽出人数が大きすぎます。", objWeb.InputValue("hidMessage"))
        ' 該当者より多い人数は全員を一度ずつ。転出者（小林　恵）と抹消者（伊藤　清、渡辺　京子）は出ない
        Dim strAll As New List(Of String)(Search(objWeb, "100", "1", "1"))
        Assert.Contains("該当人数：71人", objWeb.Html)
        For intPage As Integer = 1 To 3
            objWeb.Press("btnListPageNext")
            strAll.AddRange(Names(objWeb))
        Next
        Assert.Equal(71, strAll.Count)
        Assert.DoesNotContain("小林　恵", strAll)
        Assert.DoesNotContain("伊藤　清", strAll)
        Assert.DoesNotContain("渡辺　京子", strAll)
    End Sub

End Class
