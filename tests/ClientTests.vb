''' <summary>
''' ブラウザ側（css/ のスクリプトと sampling のページ文字列リソース）：C3 のメッセージ、I3 と S2 の入力パネル。
''' HTTP で確かめる：ページがメッセージとスクリプトを渡すこと、パネルの HTML とキー、キーで入れた値が受け付けられること。
''' </summary>
Public Class ClientTests

    ''' <summary>パネル（id）の中の input type="button" の値</summary>
    Private Shared Function KeyValues(objWeb As WebSession, strId As String) As List(Of String)
        ' The non-greedy match ends at the first closing div, so keys placed after a nested div
        ' are not seen; if no element has the id, the text is empty and no keys are returned.
        Dim strPanel As String = Regex.Match(objWeb.Html, "<div id=""" & strId & """.*?</div>", RegexOptions.Singleline).Value
        ' The pattern needs type and value in exactly this order with nothing between them, so
        ' keys rendered any other way are not counted.
        Return Regex.Matches(strPanel, "<input type=""button"" value=""([^""]*)""").Cast(Of Match)().Select(Function(m) m.Groups(1).Value).ToList()
    End Function

    <Fact>
    Public Sub C3_ServerMessageGoesToThePageScript()
        Dim objWeb As New WebSession()
        objWeb.GetPage("login.aspx")
        ' An unknown user ID makes the server put a refusal into hidMessage.
        objWeb.Press("btnIdentify", "txtUserID", "nouser", "txtInspectNumber", "20261201001")
        Assert.NotEqual("", objWeb.InputValue("hidMessage"))
        Assert.Contains("src=""css/common.js""", objWeb.Html)
        ' 読込時に空でない hidMessage を alert して空にするのは common.js
        Dim strScript As String = objWeb.GetPage("css/common.js")
        ' These checks only look at the script text: it registers a load handler and alerts the
        ' message.
        Assert.Matches("fncAddLoad\(fncCommonLoad\)", strScript)
        Assert.Matches("alert\(strMessage\)", strScript)
    End Sub

    <Fact>
    Public Sub I3_NumberPanelTakesTheBook()
        Dim objWeb As WebSession = SignIn("user1", "20261201001")
        objWeb.Press("btnBook", "txtWardCode", "01")
        ' キーは common.js が cssInputNumberBase の中に作る
        Assert.Contains("class=""cssInputNumberBase""", objWeb.Html)
        ' The number box is rendered readonly, so on the page its value is entered through the
        ' generated keys.
        Assert.Contains("readonly=""readonly""", Regex.Match(objWeb.Html, "<input[^>]*id=""txtInputNum""[^>]*>").Value)
        Assert.Contains("簿冊まで", objWeb.Text("lblInputNumArea"))
        ' The test posts the value directly, as if it had been keyed in, and ending input closes
        ' the panel.
        objWeb.Press("btnEndInputNum", "txtInputNum", "2")
        Assert.False(objWeb.Has("txtInputNum"))
        Assert.Equal("2", objWeb.InputValue("txtBookNum"))
    End Sub

    <Fact>
    Public Sub S2_PanelsHaveKeysAndFillTheBoxes()
        Dim objWeb As WebSession = SignIn("user4", "20261201003")
        ' The sex radio choice is posted with each panel-opening button so that the form keeps a
        ' valid selection.
        Dim objSex As Dictionary(Of String, String) = Fields("rdoSex", "rdoSexAll")

        objWeb.Post("btnInputGetCount", objSex)
        ' The keys run in keypad order, top row 7 8 9 first, and end with backspace and clear.
        Assert.Equal({"7", "8", "9", "4", "5", "6", "1", "2", "3", "0", "←", "クリア"}, KeyValues(objWeb, "divKeysNum"))
        objWeb.Press("btnEndInputNum", "txtInputNum", "25")
        Assert.Equal("25", objWeb.InputValue("txtGetCount"))

        objWeb.Post("btnInputAge1", objSex)
        Dim lstDate As List(Of String) = KeyValues(objWeb, "divKeysDate")
        For Each strKey As String In {"明治", "大正", "昭和", "平成", "令和", "0", "9", "年", "月", "日", "クリア"}
            Assert.Contains(strKey, lstDate)
        Next
        ' Each part is posted with its unit suffix, and the page joins the four parts into one era
        ' date.
        objWeb.Press("btnEndInputDate", "txtInputDateG", "昭和", "txtInputDateY", "45年", "txtInputDateM", "7月", "txtInputDateD", "1日")
        Assert.Equal("昭和45年7月1日", objWeb.InputValue("txtAge1"))

        objWeb.Post("btnInputBan", objSex)
        Dim lstCode As List(Of String) = KeyValues(objWeb, "divKeysCode")
        ' The code panel has 39 keys, letters and a hyphen among them.
        Assert.Equal(39, lstCode.Count)
        Assert.Contains("Z", lstCode)
        Assert.Contains("-", lstCode)
        ' Text mixing digits, a hyphen and a letter is copied unchanged into the code box.
        objWeb.Press("btnEndInputCode", "txtInputCode", "12-A")
        Assert.Equal("12-A", objWeb.InputValue("txtInputBan"))

        ' パネルで入れた生年月日は検索で受け付けられる
        objWeb.Press("btnSearch", "rdoSex", "rdoSexAll", "chkAllShow", "on", "txtInputBan", "")
        ' No error message names the birth date field, so the date built by the panel is valid
        ' search input.
        Assert.DoesNotContain("生年月日", objWeb.InputValue("hidMessage"))
    End Sub

End Class
