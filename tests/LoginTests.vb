''' <summary>
''' ログイン画面：L1 サインイン、L2 閲覧番号の検索、L3 閲覧者確認。見本の利用者と閲覧番号で、人と同じく画面を進める。
''' </summary>
Public Class LoginTests

    <Fact>
    Public Sub L1_SignInOpensThePageOfTheWay()
        ' Each case gives the user, the number, the viewing method label shown and the page that
        ' sign-in opens.
        For Each strCase As String() In {
                New String() {"user1", "20261201001", "抄本検索", "inspection.aspx"},
                New String() {"user2", "20261201002", "特定個人", "personal.aspx"},
                New String() {"user4", "20261201003", "抽出一覧", "sampling.aspx"}}
            Dim objWeb As WebSession = Identify(strCase(0), strCase(1))
            Assert.Contains("<th>閲覧方法</th><td>" & strCase(2) & "</td>", objWeb.Html)
            ' The confirmation box must be ticked before the login button moves on.
            objWeb.Press("btnLogin", "chkIdentify01", "on")
            Assert.EndsWith("/" & strCase(3), objWeb.Url)
        Next
    End Sub

    <Fact>
    Public Sub L1_RefusalsKeepThePersonOnTheStartView()
        ' Each case gives a user, a number and a fragment of the refusal message: empty fields, a
        ' 10-digit number, an unknown user or number, an unapproved number, and a method the user
        ' may not use.
        For Each strCase As String() In {
                New String() {"", "20261201001", "ユーザーIDを入力"},
                New String() {"user1", "", "閲覧番号を入力"},
                New String() {"user1", "2026120100", "11桁"},
                New String() {"nobody", "20261201001", "ユーザーIDが登録されていません"},
                New String() {"user1", "20261201009", "閲覧番号が登録されていない"},
                New String() {"user1", "20261202002", "承認されていません"},
                New String() {"user1", "20261201002", "「特定個人」の閲覧はできません"},
                New String() {"user2", "20261201003", "「抽出一覧」の閲覧はできません"}}
            Dim objWeb As WebSession = Identify(strCase(0), strCase(1))
            ' The user and number are passed as the failure text so a failing case can be told
            ' apart.
            Assert.True(objWeb.Has("tblStart"), strCase(0) & " " & strCase(1))
            Assert.Contains(strCase(2), objWeb.InputValue("hidMessage"))
        Next
    End Sub

    <Fact>
    Public Sub L2_SearchNumberListsPagesAndPutsThePickedNumber()
        Dim objWeb As New WebSession
        objWeb.GetPage("login.aspx")
        objWeb.Press("btnSearchNumber", "txtUserID", "user1")
        ' Year 8 is taken as Reiwa 8, so the range runs from 1 November to 31 December.
        objWeb.Press("btnSearchDate", "txtYear1", "8", "txtMonth1", "11", "txtDay1", "1", "txtYear2", "8", "txtMonth2", "12", "txtDay2", "31")
        ' 31 行：20 行と 11 行
        Assert.Equal(20, Regex.Matches(objWeb.Html, ">令和8年1[12]月\d+日<").Count)
        objWeb.Post("btnListPageNext")
        Assert.Equal(11, Regex.Matches(objWeb.Html, ">令和8年1[12]月\d+日<").Count)
        ' Picking row 3 on the second list page returns to the start view with that number filled
        ' in.
        objWeb.Press("btnInputSelect", "sprList", "3,-1,1,-1")
        Assert.True(objWeb.Has("tblStart"))
        Assert.Equal("20261124001", objWeb.InputValue("txtInspectNumber"))

        ' クリアは範囲を空に、戻るは開始画面へ
        objWeb.Post("btnSearchNumber")
        ' Values typed into the range are posted and then cleared by the button.
        objWeb.Press("btnClearDate", "txtYear1", "8", "txtMonth1", "11")
        Assert.Equal("", objWeb.InputValue("txtYear1"))
        Assert.Equal("", objWeb.InputValue("txtMonth1"))
        objWeb.Post("btnInputCancel")
        Assert.True(objWeb.Has("tblStart"))
    End Sub

    <Fact>
    Public Sub L3_ChooseRegisterAndViewer()
        Dim objWeb As WebSession = Identify("user2", "20261201002")
        ' 抄本登録日は新しい順、閲覧者は3人
        Assert.Matches("<select name=""ddlEntryDay""[^>]*>\s*<option selected=""selected"" value=""2"">令和6年9月2日", objWeb.Html)
        ' The count covers only the options inside the viewer list.
        Assert.Equal(3, Regex.Matches(Regex.Match(objWeb.Html, "<select name=""ddlInspecterName"".*?</select>", RegexOptions.Singleline).Value, "<option").Count)

        ' 閲覧者を選ぶと住所が変わり、チェックは残る
        objWeb.PostBack("ddlInspecterName", Fields("ddlInspecterName", "3", "chkIdentify03", "on"))
        Assert.Contains("<th>閲覧者の住所</th><td>港町6番6号</td>", objWeb.Html)
        Assert.Matches("<input id=""chkIdentify03""[^>]*checked", objWeb.Html)

        ' Picking register 1 carries its older date through to the personal page.
        objWeb.Press("btnLogin", "ddlEntryDay", "1")
        Assert.EndsWith("/personal.aspx", objWeb.Url)
        Assert.Equal("令和6年3月1日", objWeb.InputValue("txtEntryDate"))

        ' 戻る
        Dim objBack As WebSession = Identify("user2", "20261201002")
        ' Back from the confirmation view returns to the start view.
        objBack.Post("btnBack")
        Assert.True(objBack.Has("tblStart"))
    End Sub

End Class
