''' <summary>
''' ブラウザ側（css/ のスクリプトと sampling のページ文字列リソース）：C3 のメッセージ、I3 と S2 の入力パネル。
''' HTTP で確かめる：ページがメッセージとスクリプトを渡すこと、パネルの HTML とキー、キーで入れた値が受け付けられること。
''' </summary>
Public Class ClientTests

    Private Shared Function Fields(ParamArray strPairs As String()) As Dictionary(Of String, String)
        Dim objFields As New Dictionary(Of String, String)
        For i As Integer = 0 To strPairs.Length - 1 Step 2
            objFields(strPairs(i)) = strPairs(i + 1)
        Next
        Return objFields
    End Function

    Private Shared Function SignIn(strUser As String, strNumber As String) As WebSession
        Dim objWeb As New WebSession()
        objWeb.GetPage("login.aspx")
        objWeb.Post("btnIdentify", Fields("txtUserID", strUser, "txtInspectNumber", strNumber))
        objWeb.Post("btnLogin", Fields("chkIdentify01", "on"))
        Return objWeb
    End Function

    ''' <summary>パネル（id）の中の input type="button" の値</summary>
    Private Shared Function KeyValues(objWeb As WebSession, strId As String) As List(Of String)
        Dim strPanel As String = Regex.Match(objWeb.Html, "<div id=""" & strId & """.*?</div>", RegexOptions.Singleline).Value
        Return Regex.Matches(strPanel, "<input type=""button"" value=""([^""]*)""").Cast(Of Match)().Select(Function(m) m.Groups(1).Value).ToList()
    End Function

    <Fact>
    Public Sub C3_ServerMessageGoesToThePageScript()
        Dim objWeb As New WebSession()
        objWeb.GetPage("login.aspx")
        objWeb.Post("btnIdentify", Fields("txtUserID", "nouser", "txtInspectNumber", "20261201001"))
        Assert.NotEqual("", objWeb.InputValue("hidMessage"))
        Assert.Contains("src=""css/common.js""", objWeb.Html)
        ' 読込時に空でない hidMessage を alert して空にするのは common.js
        Dim strScript As String = objWeb.GetPage("css/common.js")
        Assert.Matches("fncAddLoad\(fncCommonLoad\)", strScript)
        Assert.Matches("alert\(strMessage\)", strScript)
    End Sub

    <Fact>
    Public Sub I3_NumberPanelTakesTheBook()
        Dim objWeb As WebSession = SignIn("user1", "20261201001")
        objWeb.Post("btnBook", Fields("txtWardCode", "01"))
        ' キーは common.js が cssInputNumberBase の中に作る
        Assert.Contains("class=""cssInputNumberBase""", objWeb.Html)
        Assert.Contains("readonly=""readonly""", Regex.Match(objWeb.Html, "<input[^>]*id=""txtInputNum""[^>]*>").Value)
        Assert.Contains("簿冊まで", objWeb.Text("lblInputNumArea"))
        objWeb.Post("btnEndInputNum", Fields("txtInputNum", "2"))
        Assert.False(objWeb.Has("txtInputNum"))
        Assert.Equal("2", objWeb.InputValue("txtBookNum"))
    End Sub

    <Fact>
    Public Sub S2_PanelsHaveKeysAndFillTheBoxes()
        Dim objWeb As WebSession = SignIn("user4", "20261201003")
        Dim objSex As Dictionary(Of String, String) = Fields("rdoSex", "rdoSexAll")

        objWeb.Post("btnInputGetCount", objSex)
        Assert.Equal({"7", "8", "9", "4", "5", "6", "1", "2", "3", "0", "←", "クリア"}, KeyValues(objWeb, "divKeysNum"))
        objWeb.Post("btnEndInputNum", Fields("txtInputNum", "25"))
        Assert.Equal("25", objWeb.InputValue("txtGetCount"))

        objWeb.Post("btnInputAge1", objSex)
        Dim lstDate As List(Of String) = KeyValues(objWeb, "divKeysDate")
        For Each strKey As String In {"明治", "大正", "昭和", "平成", "令和", "0", "9", "年", "月", "日", "クリア"}
            Assert.Contains(strKey, lstDate)
        Next
        objWeb.Post("btnEndInputDate", Fields("txtInputDateG", "昭和", "txtInputDateY", "45年", "txtInputDateM", "7月", "txtInputDateD", "1日"))
        Assert.Equal("昭和45年7月1日", objWeb.InputValue("txtAge1"))

        objWeb.Post("btnInputBan", objSex)
        Dim lstCode As List(Of String) = KeyValues(objWeb, "divKeysCode")
        Assert.Equal(39, lstCode.Count)
        Assert.Contains("Z", lstCode)
        Assert.Contains("-", lstCode)
        objWeb.Post("btnEndInputCode", Fields("txtInputCode", "12-A"))
        Assert.Equal("12-A", objWeb.InputValue("txtInputBan"))

        ' パネルで入れた生年月日は検索で受け付けられる
        objWeb.Post("btnSearch", Fields("rdoSex", "rdoSexAll", "chkAllShow", "on", "txtInputBan", ""))
        Assert.DoesNotContain("生年月日", objWeb.InputValue("hidMessage"))
    End Sub

End Class
