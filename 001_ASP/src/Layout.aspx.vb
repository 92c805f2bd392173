' Shows a sample results list in a paged grid. Page_Init hands this page's multiview, error label,
' grid, pager controls and scroll-reset field to inherited fields. Page_Load then fills the grid
' on the first request only, showing the row count or passing the error message to SetDBError.
Partial Public Class layout
    Inherits clsListPage
    Implements System.Web.SessionState.IRequiresSessionState

    '画面表示区分（マルチビュー用）
    Private Enum enmViewIndex
        LAYOUT_MAIN = 0
        DB_ERROR = 1
    End Enum

    Protected Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init

        '一覧のページングで使用するコントロールを設定
        mMultiView = mtvLayout
        ' Index 1 of the multiview, distinct from the main layout view at index 0.
        mDBErrorIndex = enmViewIndex.DB_ERROR
        mDBErrorMsg = lblDBErrorMsg
        mList = sprList
        mListBase = pnlListBase
        mPagerBase = pnlListMovePage
        mPagerPrev = btnListPagePrev
        mPagerNext = btnListPageNext
        mResetScroll = hidResetScroll

    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        'ページのタイトルを設定
        Me.Header.Title = "抄本検索（レイアウト表示）"

        If Me.IsPostBack = True Then

            'ポストバック時
            hidMessage.Value = Me.Request.Form("hidMessage")

        Else

            '初期表示処理
            sprList.UseClipboard = False
            sprList.RenderCSSClass = True

            '一覧レイアウト表示
            Dim intCnt As Integer = 10
            Dim strMsgErr As String = ShowSampleList(intCnt)
            If strMsgErr.Length = 0 Then
                ' Reached only when ShowSampleList returns an empty message; invariant formatting
                ' with "#,0" turns 1000 into "1,000".
                ltrAreaDataCount.Text = intCnt.ToString("#,0", System.Globalization.CultureInfo.InvariantCulture)
            End If
            If strMsgErr.Length > 0 Then SetDBError(strMsgErr)

        End If

    End Sub

End Class
