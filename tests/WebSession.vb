''' <summary>
''' テスト用の小さなブラウザ：クッキーを保ち、直前のページのフォーム（__VIEWSTATE ほか）を送り返す。
''' サイトの URL は環境変数 SITE_URL（tests/run.sh が設定する）。
''' </summary>
Public Class WebSession

    Public Shared ReadOnly Property SiteUrl As String
        Get
            ' When SITE_URL is unset, a local address is used. The base must end in a slash
            ' because page paths are appended to it directly.
            Return If(Environment.GetEnvironmentVariable("SITE_URL"), "http://127.0.0.1:8080/")
        End Get
    End Property

    ''' <summary>
    ''' All requests of one instance share these cookies, so the sign-in session carries over.
    ''' Separate WebSession objects are separate sessions.
    ''' </summary>
    Private ReadOnly mCookies As New CookieContainer()

    ''' <summary>直前に受け取った HTML と、リダイレクト後の URL</summary>
    Public Html As String = ""
    ''' <summary>
    ''' Send overwrites Url and Headers on every request. Url is the address after redirects, and
    ''' Headers stays Nothing until the first request.
    ''' </summary>
    Public Url As String = ""
    Public Headers As WebHeaderCollection = Nothing

    ''' <summary>送る値（name, 値 の組）。表示済みのメッセージはページのスクリプトと同じく空にして送る。</summary>
    Public Shared Function Fields(ParamArray strPairs() As String) As Dictionary(Of String, String)
        ' hidMessage is always present and empty, so a message shown by the previous response is
        ' not sent back. A caller can still override it by passing hidMessage.
        Dim objFields As New Dictionary(Of String, String) From {{"hidMessage", ""}}
        ' Pairs are read two at a time. An odd last element is ignored, and an empty list adds
        ' nothing.
        For intIndex As Integer = 0 To strPairs.Length - 2 Step 2
            objFields(strPairs(intIndex)) = strPairs(intIndex + 1)
        Next
        Return objFields
    End Function

    ''' <summary>ボタンを押す（strFields は name, 値 の組）</summary>
    Public Function Press(strButton As String, ParamArray strFields() As String) As String
        Return Post(strButton, Fields(strFields))
    End Function

    ''' <summary>ログイン画面でユーザーIDと閲覧番号を入れて確認を押す</summary>
    Public Shared Function Identify(strUser As String, strNumber As String) As WebSession
        Dim objWeb As New WebSession
        ' The login page is fetched first, so the post carries its view state and the session
        ' cookie.
        objWeb.GetPage("login.aspx")
        objWeb.Post("btnIdentify", Fields("txtUserID", strUser, "txtInspectNumber", strNumber))
        Return objWeb
    End Function

    ''' <summary>確認のあと確認書類にチェックしてログインする（strFields はほかに送る値）</summary>
    Public Shared Function SignIn(strUser As String, strNumber As String, ParamArray strFields() As String) As WebSession
        Dim objWeb As WebSession = Identify(strUser, strNumber)
        ' The identity check box is put first. Extra fields come after it and overwrite any key
        ' with the same name.
        objWeb.Post("btnLogin", Fields({"chkIdentify01", "on"}.Concat(strFields).ToArray()))
        Return objWeb
    End Function

    Public Function GetPage(strPath As String) As String
        Return Send(SiteUrl & strPath, Nothing)
    End Function

    ''' <summary>
    ''' 直前のページのフォームを、ブラウザと同じ値で送る。strButton はクリックしたボタンの name、
    ''' objFields は入力した値（name → 値）。
    ''' </summary>
    Public Function Post(strButton As String, Optional objFields As IDictionary(Of String, String) = Nothing) As String
        ' Posting starts from the values in the last page's form and overlays the given fields.
        ' Fields not given keep the values a browser would send.
        Dim objForm As Dictionary(Of String, String) = FormFields()
        If objFields IsNot Nothing Then
            For Each objPair As KeyValuePair(Of String, String) In objFields
                objForm(objPair.Key) = objPair.Value
            Next
        End If
        ' FormFields skips submit inputs, so only the clicked button is sent, as a browser does.
        ' If the button is not found, Nothing is sent as an empty value.
        If strButton IsNot Nothing Then objForm(strButton) = InputValue(strButton)
        ' The action is taken from the first form tag and decoded for entities such as &amp;. It
        ' is then resolved against the current Url, so a missing action posts back to the same
        ' address.
        Dim strAction As String = Regex.Match(Html, "<form[^>]*action=""([^""]*)""").Groups(1).Value
        Dim objTarget As New Uri(New Uri(Url), WebUtility.HtmlDecode(strAction))
        Return Send(objTarget.ToString(), objForm)
    End Function

    ''' <summary>AutoPostBack のコントロール（__doPostBack）の送信</summary>
    Public Function PostBack(strTarget As String, Optional objFields As IDictionary(Of String, String) = Nothing) As String
        Dim objAll As New Dictionary(Of String, String)
        If objFields IsNot Nothing Then
            For Each objPair As KeyValuePair(Of String, String) In objFields
                objAll(objPair.Key) = objPair.Value
            Next
        End If
        ' __EVENTTARGET is set after copying the fields, so a caller cannot replace it. No button
        ' is posted.
        objAll("__EVENTTARGET") = strTarget
        Return Post(Nothing, objAll)
    End Function

    ''' <summary>フォームの現在値：input（無効のものと、チェックされていない checkbox/radio を除く）、選択中の option、textarea</summary>
    Public Function FormFields() As Dictionary(Of String, String)
        Dim objForm As New Dictionary(Of String, String)
        For Each objTag As Match In Regex.Matches(Html, "<input\b[^>]*>", RegexOptions.IgnoreCase)
            Dim strType As String = Attr(objTag.Value, "type").ToLower()
            Dim strName As String = Attr(objTag.Value, "name")
            ' Nameless inputs and button-like inputs are never part of the posted form.
            If strName.Length = 0 OrElse strType = "submit" OrElse strType = "button" OrElse strType = "image" Then Continue For
            ' Disabled inputs are left out as in a browser. A disabled checked box such as
            ' chkOtherSkipMoved is therefore never posted.
            If Regex.IsMatch(objTag.Value, "\sdisabled\b") Then Continue For
            If (strType = "checkbox" OrElse strType = "radio") AndAlso Not Regex.IsMatch(objTag.Value, "\schecked\b") Then Continue For
            ' A checked box without a value posts "on", the browser default.
            objForm(strName) = If(strType = "checkbox" AndAlso Attr(objTag.Value, "value").Length = 0, "on", Attr(objTag.Value, "value"))
        Next
        For Each objSelect As Match In Regex.Matches(Html, "<select\b[^>]*>(.*?)</select>", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            Dim objOptions As MatchCollection = Regex.Matches(objSelect.Groups(1).Value, "<option\b[^>]*>", RegexOptions.IgnoreCase)
            If objOptions.Count = 0 Then Continue For
            ' The first option is used unless one is marked selected. If several are marked, the
            ' last one wins.
            Dim strValue As String = Attr(objOptions(0).Value, "value")
            For Each objOption As Match In objOptions
                If Regex.IsMatch(objOption.Value, "\sselected\b") Then strValue = Attr(objOption.Value, "value")
            Next
            ' The name is read from the opening select tag only, so option attributes cannot be
            ' mistaken for it.
            objForm(Attr(objSelect.Value.Substring(0, objSelect.Value.IndexOf(">"c) + 1), "name")) = strValue
        Next
        For Each objArea As Match In Regex.Matches(Html, "<textarea\b[^>]*>(.*?)</textarea>", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            ' Leading line feeds are dropped, since HTML ignores a newline right after the opening
            ' textarea tag.
            objForm(Attr(objArea.Value, "name")) = WebUtility.HtmlDecode(objArea.Groups(1).Value).TrimStart(ControlChars.Lf)
        Next
        Return objForm
    End Function

    ''' <summary>name または id で探した input の value</summary>
    Public Function InputValue(strName As String) As String
        For Each objTag As Match In Regex.Matches(Html, "<input\b[^>]*>", RegexOptions.IgnoreCase)
            ' The first input matching by name or by id wins. Nothing is returned when none
            ' matches.
            If Attr(objTag.Value, "name") = strName OrElse Attr(objTag.Value, "id") = strName Then Return Attr(objTag.Value, "value")
        Next
        Return Nothing
    End Function

    ''' <summary>id を持つ要素の中身（タグを除いた文字列）</summary>
    Public Function Text(strId As String) As String
        ' The match ends at the first closing tag with the same element name after the id.
        Dim objMatch As Match = Regex.Match(Html, "<(\w+)\b[^>]*\bid=""" & Regex.Escape(strId) & """[^>]*>(.*?)</\1>", RegexOptions.Singleline)
        If Not objMatch.Success Then Return Nothing
        Return WebUtility.HtmlDecode(Regex.Replace(objMatch.Groups(2).Value, "<[^>]*>", "")).Trim()
    End Function

    ''' <summary>ページにその id の要素があるか（表示中のビューか）</summary>
    Public Function Has(strId As String) As Boolean
        ' This is a plain text search for the id attribute, so an element counts even when it is
        ' hidden by style.
        Return Html.Contains("id=""" & strId & """")
    End Function

    Private Shared Function Attr(strTag As String, strName As String) As String
        ' The attribute must be in double quotes. An absent attribute gives "", so an input
        ' without a type is treated like a text field.
        Dim objMatch As Match = Regex.Match(strTag, "\s" & strName & "=""([^""]*)""", RegexOptions.IgnoreCase)
        Return If(objMatch.Success, WebUtility.HtmlDecode(objMatch.Groups(1).Value), "")
    End Function

    Private Function Send(strUrl As String, objForm As Dictionary(Of String, String)) As String
        Dim objRequest As HttpWebRequest = CType(WebRequest.Create(strUrl), HttpWebRequest)
        objRequest.CookieContainer = mCookies
        ' Redirects are followed, and each request may take up to two minutes.
        objRequest.AllowAutoRedirect = True
        objRequest.Timeout = 120000
        If objForm IsNot Nothing Then
            ' Nothing values are sent as empty.
            Dim strBody As String = String.Join("&", objForm.Select(Function(p) WebUtility.UrlEncode(p.Key) & "=" & WebUtility.UrlEncode(If(p.Value, ""))))
            Dim bytBody As Byte() = System.Text.Encoding.UTF8.GetBytes(strBody)
            objRequest.Method = "POST"
            objRequest.ContentType = "application/x-www-form-urlencoded"
            objRequest.ContentLength = bytBody.Length
            Using objStream As IO.Stream = objRequest.GetRequestStream()
                objStream.Write(bytBody, 0, bytBody.Length)
            End Using
        End If
        Dim objResponse As HttpWebResponse
        Try
            objResponse = CType(objRequest.GetResponse(), HttpWebResponse)
        Catch ex As WebException When ex.Response IsNot Nothing
            objResponse = CType(ex.Response, HttpWebResponse)
        End Try
        Using objResponse
            ' ResponseUri is the address after redirects. This is how tests see that they were
            ' sent to login.aspx.
            Url = objResponse.ResponseUri.ToString()
            Headers = objResponse.Headers
            ' The body is always decoded as UTF-8, whatever charset the response declares.
            Using objReader As New IO.StreamReader(objResponse.GetResponseStream(), System.Text.Encoding.UTF8)
                Html = objReader.ReadToEnd()
            End Using
        End Using
        Return Html
    End Function

End Class
