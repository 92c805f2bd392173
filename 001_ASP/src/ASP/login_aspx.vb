' Builds, in code, the whole control tree of a login page and attaches it to a page class derived
' from login. FrameworkInitialize drives the work through __BuildControlTree. That method emits
' the document skeleton and head, then a form whose MultiView holds four views: user ID and number
' entry, record selection from a date-filtered grid, a confirmation table, and a database error
' message. Each small builder creates one control, stores it in the page member of the same name,
' sets its properties and returns it, and its parent adds it in render order. Shared fields cache
' the string resource and the file dependencies once the first instance has built them.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Namespace ASP
    ''' <summary>
    ''' Fills members such as txtUserID, sprList and mtvLogin that this class uses but does not
    ''' declare, so they come from the inherited login type.
    ''' </summary>
    <System.Runtime.CompilerServices.CompilerGlobalScope()> _
    Public Class login_aspx
        Inherits login

        ''' <summary>
        ''' Starts False and is set True by the first constructor to run; after that, new instances
        ''' reuse the two cached values below instead of rebuilding them.
        ''' </summary>
        Private Shared __initialized As Boolean
        ''' <summary>
        ''' Holds what ReadStringResource returned; FrameworkInitialize passes it to
        ''' SetStringResourcePointer at offset 0 for every instance.
        ''' </summary>
        Private Shared __stringResource As Object
        ''' <summary>
        ''' Wrapped form of the two dependency paths, the markup file and its code file; each
        ''' instance registers it in FrameworkInitialize.
        ''' </summary>
        Private Shared __fileDependencies As Object

        ''' <summary>
        ''' The constructor sets the page path, does the one-time shared setup, then sets the
        ''' per-instance timeout.
        ''' </summary>
        <DebuggerNonUserCode()> _
        Public Sub New()
            ' Assigned on every instance, before the shared cache is checked, so each page object
            ' carries its own app-relative path.
            Me.AppRelativeVirtualPath = "~/login.aspx"
            ' The flag is set only after both shared values are assigned, so a True flag means
            ' both caches hold results.
            If Not __initialized Then
                __stringResource = Me.ReadStringResource()
                ' In VB the bound 1 gives two elements, indexes 0 and 1, one for each path below.
                Dim dependencies(1) As String
                dependencies(0) = "~/login.aspx"
                dependencies(1) = "~/login.aspx.vb"
                __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                __initialized = True
            End If
            ' This runs for every instance, outside the one-time block; ScriptTimeout counts
            ' seconds, so 30000000 is about 347 days (30000000 / 86400).
            Me.Server.ScriptTimeout = 30000000
        End Sub

        ''' <summary>
        ''' Returning False turns off wiring of Page_ methods by name, so page events reach only
        ''' handlers that are attached explicitly.
        ''' </summary>
        Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
            Get
                Return False
            End Get
        End Property

        <DebuggerNonUserCode()> _
        Private Function __BuildControlMeta() As HtmlMeta
            ' The X-UA-Compatible meta asks the browser for an older compatibility document mode;
            ' it is added first in the head, ahead of the title, stylesheets and scripts.
            Dim ctrl As New HtmlMeta()
            CType(ctrl, IAttributeAccessor).SetAttribute("http-equiv", "X-UA-Compatible")
            ctrl.Content = "IE=emulateIE7"
            Return ctrl
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControlTitle() As HtmlTitle
            Dim ctrl As New HtmlTitle()
            ' The title text is attached as a parsed child literal, the same way every container
            ' in this tree receives its content.
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl("ログイン"))
            Return ctrl
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControlCommonCss() As HtmlLink
            Dim ctrl As New HtmlLink()
            ' HtmlLink exposes only Href as a typed property, so type and rel are written as raw
            ' attributes; their order here differs from the login stylesheet builder, which makes
            ' no difference to the tag.
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "text/css")
            CType(ctrl, IAttributeAccessor).SetAttribute("rel", "stylesheet")
            ctrl.Href = "css/common.css"
            Return ctrl
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControlLoginCss() As HtmlLink
            Dim ctrl As New HtmlLink()
            ctrl.Href = "css/login.css"
            CType(ctrl, IAttributeAccessor).SetAttribute("rel", "stylesheet")
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "text/css")
            Return ctrl
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControlHead() As HtmlHead
            ' The "head" argument sets the rendered tag name. Children render in the order added:
            ' meta, title, common stylesheet, page stylesheet, then the two script tags.
            Dim ctrl As New HtmlHead("head")
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(__BuildControlMeta())
            parser.AddParsedSubObject(__BuildControlTitle())
            parser.AddParsedSubObject(__BuildControlCommonCss())
            parser.AddParsedSubObject(__BuildControlLoginCss())
            ' The script tags are plain literal text rather than server controls, so their src
            ' values are fixed and cannot be changed from the page's code.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & _
                "    <script type=""text/JavaScript"" language=""JavaScript1.4"" src=""css/common.js""></script>" & vbCrLf & _
                "    <script type=""text/JavaScript"" language=""JavaScript1.4"" src=""css/login.js""></script>" & vbCrLf))
            Return ctrl
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControlhidMessage() As HiddenField
            Dim ctrl As New HiddenField()
            ' The control is stored in hidMessage before its ID is set, so the page member and the
            ' tree hold the same instance.
            hidMessage = ctrl
            ctrl.ID = "hidMessage"
            Return ctrl
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControltxtUserID() As TextBox
            Dim ctrl As New TextBox()
            txtUserID = ctrl
            ' The theme skin is applied before CssClass and TabIndex are set, so these explicit
            ' values override anything the skin supplies.
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txtUserID"
            ctrl.CssClass = "cssTextBox"
            ' Tab order restarts in each view: 1 to 5 here and 1 to 13 in the search view. The
            ' numbers do not clash because the MultiView renders one view at a time.
            ctrl.TabIndex = 1S
            Return ctrl
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControltxtInspectNumber() As TextBox
            Dim ctrl As New TextBox()
            txtInspectNumber = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txtInspectNumber"
            ctrl.CssClass = "cssTextBox"
            ctrl.TabIndex = 2S
            Return ctrl
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControlbtnSearchNumber() As Button
            Dim ctrl As New Button()
            btnSearchNumber = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnSearchNumber"
            ctrl.CssClass = "cssButton"
            ctrl.Text = "番号検索"
            ' Because the script's result is returned, a false result from fncCheckInputGetNumber
            ' cancels the postback, and the server click never fires.
            ctrl.OnClientClick = "javascript:return fncCheckInputGetNumber();"
            ctrl.TabIndex = 3S
            Return ctrl
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControlbtnIdentify() As Button
            Dim ctrl As New Button()
            btnIdentify = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnIdentify"
            ctrl.Text = "確認"
            ctrl.CssClass = "cssSubmit"
            ' Works the same way as the number search: fncCheckInputIdentify must return true for
            ' the form to submit.
            ctrl.OnClientClick = "javascript:return fncCheckInputIdentify();"
            ctrl.TabIndex = 4S
            Return ctrl
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControlvewStart() As View
            Dim ctrl As New View()
            vewStart = ctrl
            ctrl.ID = "vewStart"
            Dim parser As IParserAccessor = ctrl
            ' Server controls sit between literal fragments, so tags opened in one literal are
            ' closed in a later one. For example, the td opened at the end of this text is closed
            ' by the "</td></tr>" literal that follows txtUserID.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & _
                "                <h1 class=""cssTitle"">閲覧番号入力</h1>" & vbCrLf & _
                "                <table id=""tblStart"" class=""cssDataTable"">" & vbCrLf & _
                "                    <tbody>" & vbCrLf & _
                "                        <tr><th><span>ユーザーID</span></th><td>"))
            parser.AddParsedSubObject(__BuildControltxtUserID())
            parser.AddParsedSubObject(New LiteralControl("</td></tr>" & vbCrLf & _
                "                        <tr><th><span>閲覧番号</span></th><td>"))
            parser.AddParsedSubObject(__BuildControltxtInspectNumber())
            ' No literal separates the number box and its search button, so both render inside the
            ' same table cell.
            parser.AddParsedSubObject(__BuildControlbtnSearchNumber())
            parser.AddParsedSubObject(New LiteralControl("</td></tr>" & vbCrLf & _
                "                    </tbody>" & vbCrLf & _
                "                </table>" & vbCrLf & _
                "                <p id=""prgStartButton"" class=""cssDataTable"">"))
            parser.AddParsedSubObject(__BuildControlbtnIdentify())
            ' The clear button is raw HTML with type="button", so it does not submit the form and
            ' has no server-side counterpart. Its tabindex 5 follows btnIdentify's 4.
            parser.AddParsedSubObject(New LiteralControl("<button id=""btnClear"" class=""cssSubmit"" type=""button"" tabindex=""5"">クリア</button></p>" & vbCrLf & _
                "            "))
            Return ctrl
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControlltrGengo1() As Literal
            Dim ctrl As New Literal()
            ltrGengo1 = ctrl
            ctrl.ID = "ltrGengo1"
            ' Both era literals start with the same fixed era text, and the year boxes beside them
            ' take the year within that era.
            ctrl.Text = "平成"
            Return ctrl
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControltxtYear1() As TextBox
            Dim ctrl As New TextBox()
            txtYear1 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txtYear1"
            ctrl.CssClass = "cssTextBox"
            ' MaxLength 2 accepts entries such as 7 or 31 but stops a third character being typed.
            ctrl.MaxLength = 2
            ctrl.TabIndex = 1S
            Return ctrl
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControltxtMonth1() As TextBox
            Dim ctrl As New TextBox()
            txtMonth1 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txtMonth1"
            ctrl.CssClass = "cssTextBox"
            ctrl.MaxLength = 2
            ctrl.TabIndex = 2S
            Return ctrl
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControltxtDay1() As TextBox
            Dim ctrl As New TextBox()
            txtDay1 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txtDay1"
            ctrl.CssClass = "cssTextBox"
            ctrl.MaxLength = 2
            ' The first date uses tab indices 1 to 3, the second date continues at 4 to 6, then
            ' search and clear take 7 and 8.
            ctrl.TabIndex = 3S
            Return ctrl
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControlltrGengo2() As Literal
            Dim ctrl As New Literal()
            ltrGengo2 = ctrl
            ctrl.ID = "ltrGengo2"
            ctrl.Text = "平成"
            Return ctrl
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControltxtYear2() As TextBox
            Dim ctrl As New TextBox()
            ' This and the next two boxes form the second, closing date of the range, with the
            ' same two-character limit as the first date.
            txtYear2 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txtYear2"
            ctrl.CssClass = "cssTextBox"
            ctrl.MaxLength = 2
            ctrl.TabIndex = 4S
            Return ctrl
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControltxtMonth2() As TextBox
            Dim ctrl As New TextBox()
            txtMonth2 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txtMonth2"
            ctrl.CssClass = "cssTextBox"
            ctrl.MaxLength = 2
            ctrl.TabIndex = 5S
            Return ctrl
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControltxtDay2() As TextBox
            Dim ctrl As New TextBox()
            txtDay2 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txtDay2"
            ctrl.CssClass = "cssTextBox"
            ctrl.MaxLength = 2
            ctrl.TabIndex = 6S
            Return ctrl
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControlbtnSearchDate() As Button
            Dim ctrl As New Button()
            btnSearchDate = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnSearchDate"
            ctrl.Text = "検索"
            ctrl.CssClass = "cssButton"
            ' fncCheckInputDate gates the date search in the same return-or-cancel way as the
            ' other client checks.
            ctrl.OnClientClick = "javascript:return fncCheckInputDate();"
            ctrl.TabIndex = 7S
            Return ctrl
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControlbtnClearDate() As Button
            Dim ctrl As New Button()
            btnClearDate = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnClearDate"
            ctrl.Text = "クリア"
            ctrl.CssClass = "cssButton"
            ' No OnClientClick is set, so a click submits the form without any client-side check.
            ctrl.TabIndex = 8S
            Return ctrl
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControlbtnListPagePrev() As Button
            Dim ctrl As New Button()
            btnListPagePrev = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnListPagePrev"
            ctrl.CssClass = "cssButtonDE"
            ' Starts disabled with the cssButtonDE class. Both paging buttons also sit inside a
            ' panel that is hidden at build time.
            ctrl.Enabled = False
            ctrl.Text = "前の@件"
            ' No return is used here, so the postback goes ahead whatever fncShowWait returns.
            ctrl.OnClientClick = "javascript:fncShowWait();"
            ctrl.TabIndex = 9S
            Return ctrl
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControlbtnListPageNext() As Button
            Dim ctrl As New Button()
            btnListPageNext = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnListPageNext"
            ctrl.CssClass = "cssButtonDE"
            ctrl.Enabled = False
            ctrl.Text = "次の@件"
            ctrl.OnClientClick = "javascript:fncShowWait();"
            ctrl.TabIndex = 10S
            Return ctrl
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControlpnlListMovePage() As Panel
            Dim ctrl As New Panel()
            pnlListMovePage = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "pnlListMovePage"
            ' A control with Visible False renders nothing, including its children, so neither
            ' paging button appears until the panel is shown.
            ctrl.Visible = False
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    "))
            parser.AddParsedSubObject(__BuildControlbtnListPagePrev())
            parser.AddParsedSubObject(__BuildControlbtnListPageNext())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                "))
            Return ctrl
        End Function

        <DebuggerNonUserCode()> _
        Private Sub __BuildControlRowHeader(ByVal ctrl As FarPoint.Web.Spread.RowHeader)
            ' Blank auto text removes the automatic row numbers, leaving the 40-pixel row header
            ' column set in the sheet design string empty.
            ctrl.AutoText = FarPoint.Web.Spread.HeaderAutoText.Blank
        End Sub

        <DebuggerNonUserCode()> _
        Private Sub __BuildControlColumnHeader(ByVal ctrl As FarPoint.Web.Spread.ColumnHeader)
            ' Blank removes automatic column letters, so the header shows only the nine captions
            ' defined in the design string cells.
            ctrl.AutoText = FarPoint.Web.Spread.HeaderAutoText.Blank
        End Sub

        <DebuggerNonUserCode()> _
        Private Function __BuildControlSheetMain() As FarPoint.Web.Spread.SheetView
            Dim ctrl As New FarPoint.Web.Spread.SheetView()
            ctrl.AllowUserFormulas = False
            ' The design string sets the sheet layout: one header row of nine captions, zero data
            ' rows, and 22-pixel rows. Column widths are 150, 250, 150, 300, 150, 300, 250, 250
            ' and 300, which total 2100 pixels, plus a 40-pixel row header. It also sets 20 rows
            ' per page, single selection, and columns 0 and 1 marked unlocked.
            ctrl.DesignString = "<?xml version=""1.0"" encoding=""utf-8""?><Sheet><Data>" & _
                "<RowHeader class=""FarPoint.Web.Spread.Model.DefaultSheetDataModel"" rows=""0"" columns=""1""><AutoCalculation>True</AutoCalculation><AutoGenerateColumns>True</AutoGenerateColumns><ReferenceStyle>A1</ReferenceStyle><Iteration>False</Iteration><MaximumIterations>1</MaximumIterations><MaximumChange>0.001</MaximumChange></RowHeader>" & _
                "<ColumnHeader class=""FarPoint.Web.Spread.Model.DefaultSheetDataModel"" rows=""1"" columns=""9""><AutoCalculation>True</AutoCalculation><AutoGenerateColumns>True</AutoGenerateColumns><ReferenceStyle>A1</ReferenceStyle><Iteration>False</Iteration><MaximumIterations>1</MaximumIterations><MaximumChange>0.001</MaximumChange>" & _
                "<Cells><Cell row=""0"" column=""0""><Data type=""System.String"">申請日</Data></Cell><Cell row=""0"" column=""1""><Data type=""System.String"">活動の内容</Data></Cell><Cell row=""0"" column=""2""><Data type=""System.String"">申出者の氏名</Data></Cell><Cell row=""0"" column=""3""><Data type=""System.String"">申出者の住所</Data></Cell><Cell row=""0"" column=""4""><Data type=""System.String"">閲覧者の氏名</Data></Cell><Cell row=""0"" column=""5""><Data type=""System.String"">閲覧者の住所</Data></Cell><Cell row=""0"" column=""6""><Data type=""System.String"">閲覧者に関する事項</Data></Cell><Cell row=""0"" column=""7""><Data type=""System.String"">利用の目的</Data></Cell><Cell row=""0"" column=""8""><Data type=""System.String"">対象者の範囲</Data></Cell></Cells></ColumnHeader>" & _
                "<DataArea class=""FarPoint.Web.Spread.Model.DefaultSheetDataModel"" rows=""0"" columns=""9""><AutoCalculation>True</AutoCalculation><AutoGenerateColumns>True</AutoGenerateColumns><ReferenceStyle>A1</ReferenceStyle><Iteration>False</Iteration><MaximumIterations>1</MaximumIterations><MaximumChange>0.001</MaximumChange><SheetName>shtMain</SheetName></DataArea></Data>" & _
                "<Presentation><HeaderGrayAreaColor>#7aafde</HeaderGrayAreaColor><AxisModels>" & _
                "<Row class=""FarPoint.Web.Spread.Model.DefaultSheetAxisModel"" defaultSize=""22"" orientation=""Vertical"" count=""0""><Items><Item index=""-1""><Size>22</Size></Item></Items></Row>" & _
                "<Column class=""FarPoint.Web.Spread.Model.DefaultSheetAxisModel"" defaultSize=""150"" orientation=""Horizontal"" count=""9""><Items><Item index=""-1""><Size>150</Size><SortIndicator>Ascending</SortIndicator></Item><Item index=""0""><Size>150</Size></Item><Item index=""1""><Size>250</Size></Item><Item index=""2""><Size>150</Size></Item><Item index=""3""><Size>300</Size></Item><Item index=""4""><Size>150</Size></Item><Item index=""5""><Size>300</Size></Item><Item index=""6""><Size>250</Size></Item><Item index=""7""><Size>250</Size></Item><Item index=""8""><Size>300</Size></Item></Items></Column>" & _
                "<RowHeaderColumn class=""FarPoint.Web.Spread.Model.DefaultSheetAxisModel"" defaultSize=""40"" orientation=""Horizontal"" count=""1""><Items><Item index=""-1""><Size>40</Size><SortIndicator>Ascending</SortIndicator></Item></Items></RowHeaderColumn>" & _
                "<ColumnHeaderRow class=""FarPoint.Web.Spread.Model.DefaultSheetAxisModel"" defaultSize=""22"" orientation=""Vertical"" count=""1""><Items><Item index=""-1""><Size>22</Size></Item></Items></ColumnHeaderRow></AxisModels>" & _
                "<StyleModels><RowHeader class=""FarPoint.Web.Spread.Model.DefaultSheetStyleModel"" Rows=""0"" Columns=""1""><AltRowCount>2</AltRowCount><DefaultStyle class=""FarPoint.Web.Spread.NamedStyle""><CellType class=""FarPoint.Web.Spread.LabelCellType""><AllowWrap>False</AllowWrap><CssClass>cssCellHeader</CssClass><LabelCellType /></CellType></DefaultStyle><ConditionalFormatCollections /></RowHeader>" & _
                "<ColumnHeader class=""FarPoint.Web.Spread.Model.DefaultSheetStyleModel"" Rows=""1"" Columns=""9""><AltRowCount>2</AltRowCount><DefaultStyle class=""FarPoint.Web.Spread.NamedStyle""><CellType class=""FarPoint.Web.Spread.LabelCellType""><AllowWrap>False</AllowWrap><CssClass>cssCellHeader</CssClass><LabelCellType /></CellType></DefaultStyle><ConditionalFormatCollections /></ColumnHeader>" & _
                "<DataArea class=""FarPoint.Web.Spread.Model.DefaultSheetStyleModel"" Rows=""0"" Columns=""9""><AltRowCount>2</AltRowCount><ColumnStyles><ColumnStyle Index=""0"" class=""FarPoint.Web.Spread.StyleInfo""><Locked>False</Locked></ColumnStyle><ColumnStyle Index=""1"" class=""FarPoint.Web.Spread.StyleInfo""><Locked>False</Locked></ColumnStyle></ColumnStyles><ConditionalFormatCollections /></DataArea></StyleModels>" & _
                "<MessageRowStyle class=""FarPoint.Web.Spread.Appearance""><BackColor>LightYellow</BackColor><ForeColor>Red</ForeColor></MessageRowStyle><SheetCornerStyle class=""FarPoint.Web.Spread.NamedStyle"" Parent=""HeaderDefault""><BackColor>#7aafde</BackColor><ForeColor>White</ForeColor></SheetCornerStyle><AllowLoadOnDemand>false</AllowLoadOnDemand><LoadRowIncrement >10</LoadRowIncrement ><LoadInitRowCount >30</LoadInitRowCount ><TopRow>0</TopRow></Presentation>" & _
                "<Settings><Name>shtMain</Name><Categories><Appearance><StartingRowNumber>0</StartingRowNumber><StartingColumnNumber>0</StartingColumnNumber><RowHeaderAutoText>Blank</RowHeaderAutoText><ColumnHeaderAutoText>Blank</ColumnHeaderAutoText><SelectionBorder class=""FarPoint.Web.Spread.Border"" /><SelectionBackColor>#ccff99</SelectionBackColor><HeaderGrayAreaColor>#7aafde</HeaderGrayAreaColor><GridLineColor>Empty</GridLineColor><BackColor>White</BackColor><GroupBarBackColor>Empty</GroupBarBackColor></Appearance>" & _
                "<Behavior><PageSize>20</PageSize><AllowUserFormulas>False</AllowUserFormulas><OperationMode>SingleSelect</OperationMode></Behavior><Layout><DefaultColumnWidth>150</DefaultColumnWidth><ColumnCount>9</ColumnCount><RowCount>0</RowCount><ColumnHeaderRowCount>1</ColumnHeaderRowCount><RowHeaderColumnCount>1</RowHeaderColumnCount></Layout></Categories><ColumnHeaderRowCount>1</ColumnHeaderRowCount></Settings></Sheet>"
            ' These typed assignments run after DesignString and restate its Behavior and
            ' Appearance values: SingleSelect, page size 20, name shtMain and width 150. Keep both
            ' places in step when changing one, since the later assignment is what the object ends
            ' up holding.
            ctrl.OperationMode = FarPoint.Web.Spread.OperationMode.SingleSelect
            ctrl.PageSize = 20
            ctrl.SheetName = "shtMain"
            ctrl.ColumnHeaderAutoText = FarPoint.Web.Spread.HeaderAutoText.Blank
            ctrl.RowHeaderAutoText = FarPoint.Web.Spread.HeaderAutoText.Blank
            ctrl.GridLineColor = System.Drawing.Color.Empty
            ctrl.GroupBarBackColor = System.Drawing.Color.Empty
            ctrl.StartingColumnNumber = 0
            ctrl.StartingRowNumber = 0
            ctrl.DefaultColumnWidth = 150
            ' In hex, 204, 255 and 153 are cc, ff and 99, which is the same #ccff99 selection
            ' color named in the design string.
            ctrl.SelectionBackColor = System.Drawing.Color.FromArgb(204, 255, 153)
            ctrl.BackColor = System.Drawing.Color.White
            ' The header builders run last, after the design string has been loaded, so their
            ' Blank auto text is applied to the sheet's header objects.
            __BuildControlRowHeader(ctrl.RowHeader)
            __BuildControlColumnHeader(ctrl.ColumnHeader)
            Return ctrl
        End Function

        <DebuggerNonUserCode()> _
        Private Sub __BuildControlSheets(ByVal ctrl As FarPoint.Web.Spread.SheetViewCollection)
            ' Exactly one sheet is added, so the ActiveSheetViewIndex of 0 set in the spread
            ' builder refers to shtMain.
            Dim sheet As FarPoint.Web.Spread.SheetView = __BuildControlSheetMain()
            ctrl.Add(sheet)
        End Sub

        <DebuggerNonUserCode()> _
        Private Sub __BuildControlCommandBar(ByVal ctrl As FarPoint.Web.Spread.CommandBarInfo)
            ctrl.Font.Bold = False
            ctrl.Font.Italic = False
            ctrl.Font.Overline = False
            ctrl.Font.Strikeout = False
            ctrl.Font.Underline = False
            ' Setting Visible to False hides the grid's built-in command bar; the font flags above
            ' only reset its text styling.
            ctrl.Visible = False
        End Sub

        <DebuggerNonUserCode()> _
        Private Sub __BuildControlPager(ByVal ctrl As FarPoint.Web.Spread.PagerInfo)
            ' Only the pager's font flags are reset here; every other pager setting is left at its
            ' default.
            ctrl.Font.Bold = False
            ctrl.Font.Italic = False
            ctrl.Font.Overline = False
            ctrl.Font.Strikeout = False
            ctrl.Font.Underline = False
        End Sub

        <DebuggerNonUserCode()> _
        Private Function __BuildControlsprList() As FarPoint.Web.Spread.FpSpread
            Dim ctrl As New FarPoint.Web.Spread.FpSpread()
            sprList = ctrl
            ' FpSpread is cast to Control, WebControl and IAttributeAccessor to reach the members
            ' those types expose, in the same way the other builders use them.
            CType(ctrl, Control).ApplyStyleSheetSkin(Me)
            CType(ctrl, Control).ID = "sprList"
            ' The spread's own design string is an empty element. ActiveSheetViewIndex 0 is set
            ' before __BuildControlSheets adds the single sheet that index points to.
            ctrl.DesignString = "<?xml version=""1.0"" encoding=""utf-8""?><Spread />"
            ctrl.ActiveSheetViewIndex = 0
            ctrl.HierarchicalView = False
            ctrl.TabIndex = 11S
            ' The raw Style attribute gives the whole grid a pointer cursor; the 1-pixel solid
            ' black border is set through the typed WebControl properties below.
            CType(ctrl, IAttributeAccessor).SetAttribute("Style", "cursor: pointer;")
            CType(ctrl, WebControl).BorderColor = System.Drawing.Color.Black
            CType(ctrl, WebControl).BorderStyle = System.Web.UI.WebControls.BorderStyle.Solid
            CType(ctrl, WebControl).BorderWidth = New Unit(1.0, UnitType.Pixel)
            ' The sheet is added first, then the command bar and pager are styled; all three act
            ' on objects the new FpSpread already owns.
            __BuildControlSheets(ctrl.Sheets)
            __BuildControlCommandBar(ctrl.CommandBar)
            __BuildControlPager(ctrl.Pager)
            Return ctrl
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControlbtnInputSelect() As Button
            Dim ctrl As New Button()
            btnInputSelect = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnInputSelect"
            ctrl.Text = "選択"
            ctrl.CssClass = "cssSubmitDE"
            ' Starts disabled with the DE-suffixed class, like the paging buttons, so this step
            ' cannot be submitted until the button is enabled.
            ctrl.Enabled = False
            ctrl.TabIndex = 12S
            Return ctrl
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControlbtnInputCancel() As Button
            Dim ctrl As New Button()
            btnInputCancel = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnInputCancel"
            ctrl.Text = "戻る"
            ctrl.CssClass = "cssSubmit"
            ' Has no client handler, so a click posts back at once.
            ctrl.TabIndex = 13S
            Return ctrl
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControlvewSearchNumber() As View
            Dim ctrl As New View()
            vewSearchNumber = ctrl
            ctrl.ID = "vewSearchNumber"
            Dim parser As IParserAccessor = ctrl
            ' The date range reads era, year 年, month 月, day 日, then ～ and the second date. The
            ' hidden paging panel, the grid inside divListBase, and the select and back buttons
            ' follow it.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & _
                "                <h1 class=""cssTitle"">閲覧者選択</h1>" & vbCrLf & _
                "                <div id=""divSearchDate"">" & vbCrLf & _
                "                    <p>申請日<span>"))
            parser.AddParsedSubObject(__BuildControlltrGengo1())
            parser.AddParsedSubObject(__BuildControltxtYear1())
            parser.AddParsedSubObject(New LiteralControl("年"))
            parser.AddParsedSubObject(__BuildControltxtMonth1())
            parser.AddParsedSubObject(New LiteralControl("月"))
            parser.AddParsedSubObject(__BuildControltxtDay1())
            ' This literal closes the first date with 日 and adds the ～ range mark before the
            ' second era literal.
            parser.AddParsedSubObject(New LiteralControl("日～"))
            parser.AddParsedSubObject(__BuildControlltrGengo2())
            parser.AddParsedSubObject(__BuildControltxtYear2())
            parser.AddParsedSubObject(New LiteralControl("年"))
            parser.AddParsedSubObject(__BuildControltxtMonth2())
            parser.AddParsedSubObject(New LiteralControl("月"))
            parser.AddParsedSubObject(__BuildControltxtDay2())
            parser.AddParsedSubObject(New LiteralControl("日</span>"))
            parser.AddParsedSubObject(__BuildControlbtnSearchDate())
            parser.AddParsedSubObject(__BuildControlbtnClearDate())
            parser.AddParsedSubObject(New LiteralControl("</p>" & vbCrLf & _
                "                </div>" & vbCrLf & _
                "                "))
            ' The paging panel is placed between the date filter and the grid, so the paging
            ' buttons would render above the list once the panel is shown.
            parser.AddParsedSubObject(__BuildControlpnlListMovePage())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & _
                "                <div id=""divListBase"">" & vbCrLf & _
                "                    "))
            parser.AddParsedSubObject(__BuildControlsprList())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & _
                "                </div>" & vbCrLf & _
                "                <p class=""cssDataTable"">"))
            parser.AddParsedSubObject(__BuildControlbtnInputSelect())
            parser.AddParsedSubObject(__BuildControlbtnInputCancel())
            parser.AddParsedSubObject(New LiteralControl("</p>" & vbCrLf & "            "))
            Return ctrl
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControlltrNumber() As Literal
            Dim ctrl As New Literal()
            ' The confirmation literals have no Text at build time, so each table cell renders
            ' empty unless the page assigns it a value.
            ltrNumber = ctrl
            ctrl.ID = "ltrNumber"
            Return ctrl
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControlltrApplicant() As Literal
            Dim ctrl As New Literal()
            ltrApplicant = ctrl
            ctrl.ID = "ltrApplicant"
            Return ctrl
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControlltrActivities() As Literal
            Dim ctrl As New Literal()
            ltrActivities = ctrl
            ctrl.ID = "ltrActivities"
            Return ctrl
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControlltrObjective() As Literal
            Dim ctrl As New Literal()
            ltrObjective = ctrl
            ctrl.ID = "ltrObjective"
            Return ctrl
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControlltrDataArea() As Literal
            Dim ctrl As New Literal()
            ltrDataArea = ctrl
            ctrl.ID = "ltrDataArea"
            Return ctrl
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControlltrWayKind() As Literal
            Dim ctrl As New Literal()
            ltrWayKind = ctrl
            ctrl.ID = "ltrWayKind"
            Return ctrl
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControlltrEntryDay() As Literal
            Dim ctrl As New Literal()
            ltrEntryDay = ctrl
            ctrl.ID = "ltrEntryDay"
            Return ctrl
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControlddlEntryDay() As DropDownList
            Dim ctrl As New DropDownList()
            ' ddlEntryDay shares its cell with ltrEntryDay, and neither is hidden at build time,
            ' so both render side by side.
            ddlEntryDay = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "ddlEntryDay"
            ctrl.CssClass = "cssTextBox"
            Return ctrl
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControlltrInspecterName() As Literal
            Dim ctrl As New Literal()
            ltrInspecterName = ctrl
            ctrl.ID = "ltrInspecterName"
            Return ctrl
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControlddlInspecterName() As DropDownList
            Dim ctrl As New DropDownList()
            ddlInspecterName = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "ddlInspecterName"
            ctrl.CssClass = "cssTextBox"
            ' AutoPostBack makes a change of selection submit the form immediately, unlike the
            ' entry-day and address lists.
            ctrl.AutoPostBack = True
            Return ctrl
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControlltrInspecterAdd() As Literal
            Dim ctrl As New Literal()
            ltrInspecterAdd = ctrl
            ctrl.ID = "ltrInspecterAdd"
            Return ctrl
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControlddlInspecterAdd() As DropDownList
            Dim ctrl As New DropDownList()
            ddlInspecterAdd = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "ddlInspecterAdd"
            ctrl.CssClass = "cssTextBox"
            ' Hidden at build time, so the address row shows only ltrInspecterAdd until this list
            ' is made visible.
            ctrl.Visible = False
            Return ctrl
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControlpnlIdentify() As Panel
            Dim ctrl As New Panel()
            ' No children are added here, so the panel renders as an empty container at the start
            ' of the document-check cell, before the text box and the hidden list.
            pnlIdentify = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "pnlIdentify"
            Return ctrl
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControltxtIdentifyOther() As TextBox
            Dim ctrl As New TextBox()
            txtIdentifyOther = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txtIdentifyOther"
            ctrl.Columns = 50
            ctrl.CssClass = "cssTextBox"
            ctrl.MaxLength = 100
            ctrl.Rows = 2
            ' MultiLine renders a textarea sized by Rows 2 and Columns 50.
            ctrl.TextMode = TextBoxMode.MultiLine
            Return ctrl
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControlddlIdentify() As DropDownList
            Dim ctrl As New DropDownList()
            ddlIdentify = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "ddlIdentify"
            ' Hidden at build time, so the document-check cell shows the panel and the free-text
            ' box until this list is made visible.
            ctrl.Visible = False
            Return ctrl
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControlbtnLogin() As Button
            Dim ctrl As New Button()
            btnLogin = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnLogin"
            ctrl.Text = "ログイン"
            ctrl.CssClass = "cssSubmit"
            ' Same client gate as the other submit buttons: fncCheckInputLogin must return true
            ' for the login to post.
            ctrl.OnClientClick = "javascript:return fncCheckInputLogin();"
            Return ctrl
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControlbtnBack() As Button
            Dim ctrl As New Button()
            btnBack = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnBack"
            ctrl.Text = "戻る"
            ctrl.CssClass = "cssSubmit"
            ' No client check is attached, so a click posts back directly.
            Return ctrl
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControlvewIdentify() As View
            Dim ctrl As New View()
            vewIdentify = ctrl
            ctrl.ID = "vewIdentify"
            Dim parser As IParserAccessor = ctrl
            ' The confirmation table has ten rows, from the number through the document check.
            ' Each row pairs a th caption with a td holding a literal, plus an optional dropdown
            ' list or input.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & _
                "                <h1 class=""cssTitle"">閲覧者確認</h1>" & vbCrLf & _
                "                <table id=""tblIdentify"" class=""cssDataTable"">" & vbCrLf & _
                "                    <tbody>" & vbCrLf & _
                "                        <tr><th>閲覧番号</th><td>"))
            parser.AddParsedSubObject(__BuildControlltrNumber())
            parser.AddParsedSubObject(New LiteralControl("</td></tr>" & vbCrLf & _
                "                        <tr><th>申出者</th><td>"))
            parser.AddParsedSubObject(__BuildControlltrApplicant())
            parser.AddParsedSubObject(New LiteralControl("</td></tr>" & vbCrLf & _
                "                        <tr><th>活動の内容</th><td>"))
            parser.AddParsedSubObject(__BuildControlltrActivities())
            parser.AddParsedSubObject(New LiteralControl("</td></tr>" & vbCrLf & _
                "                        <tr><th>利用の目的</th><td>"))
            parser.AddParsedSubObject(__BuildControlltrObjective())
            parser.AddParsedSubObject(New LiteralControl("</td></tr>" & vbCrLf & _
                "                        <tr><th>対象者の範囲</th><td>"))
            parser.AddParsedSubObject(__BuildControlltrDataArea())
            parser.AddParsedSubObject(New LiteralControl("</td></tr>" & vbCrLf & _
                "                        <tr><th>閲覧方法</th><td>"))
            parser.AddParsedSubObject(__BuildControlltrWayKind())
            parser.AddParsedSubObject(New LiteralControl("</td></tr>" & vbCrLf & _
                "                        <tr><th>抄本登録日</th><td>"))
            parser.AddParsedSubObject(__BuildControlltrEntryDay())
            ' The literal and the dropdown list are added with no separator, so both land in the
            ' entry-day cell; the same pattern repeats for the name and address rows.
            parser.AddParsedSubObject(__BuildControlddlEntryDay())
            parser.AddParsedSubObject(New LiteralControl("</td></tr>" & vbCrLf & _
                "                        <tr><th>閲覧者の氏名</th><td>"))
            parser.AddParsedSubObject(__BuildControlltrInspecterName())
            parser.AddParsedSubObject(__BuildControlddlInspecterName())
            parser.AddParsedSubObject(New LiteralControl("</td></tr>" & vbCrLf & _
                "                        <tr><th>閲覧者の住所</th><td>"))
            parser.AddParsedSubObject(__BuildControlltrInspecterAdd())
            parser.AddParsedSubObject(__BuildControlddlInspecterAdd())
            parser.AddParsedSubObject(New LiteralControl("</td></tr>" & vbCrLf & _
                "                        <tr><th>確認書類</th><td>"))
            ' The document-check cell holds three controls in order: the empty panel, the
            ' multiline text box, and the hidden dropdown list.
            parser.AddParsedSubObject(__BuildControlpnlIdentify())
            parser.AddParsedSubObject(__BuildControltxtIdentifyOther())
            parser.AddParsedSubObject(__BuildControlddlIdentify())
            parser.AddParsedSubObject(New LiteralControl("</td></tr>" & vbCrLf & _
                "                    </tbody>" & vbCrLf & _
                "                </table>" & vbCrLf & _
                "                <p id=""prgIdentifyButton"" class=""cssDataTable"">"))
            parser.AddParsedSubObject(__BuildControlbtnLogin())
            parser.AddParsedSubObject(__BuildControlbtnBack())
            parser.AddParsedSubObject(New LiteralControl("</p>" & vbCrLf & "            "))
            Return ctrl
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControllblDBErrorMsg() As Label
            Dim ctrl As New Label()
            lblDBErrorMsg = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lblDBErrorMsg"
            ' The cssError class on the label matches the fixed error paragraph above it in the
            ' error view.
            ctrl.CssClass = "cssError"
            Return ctrl
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControlvewDBError() As View
            Dim ctrl As New View()
            vewDBError = ctrl
            ctrl.ID = "vewDBError"
            Dim parser As IParserAccessor = ctrl
            ' A fixed error paragraph is always shown in this view, and the label in the following
            ' paragraph carries any extra message text.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & _
                "                <p class=""cssError"">データベースの処理中にエラーが発生しました。</p>" & vbCrLf & _
                "                <p>"))
            parser.AddParsedSubObject(__BuildControllblDBErrorMsg())
            parser.AddParsedSubObject(New LiteralControl("</p>" & vbCrLf & "            "))
            Return ctrl
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControlmtvLogin() As MultiView
            Dim ctrl As New MultiView()
            ' No ActiveViewIndex is set here. With the MultiView default of -1, no view renders
            ' unless one is activated.
            mtvLogin = ctrl
            ctrl.ID = "mtvLogin"
            Dim parser As IParserAccessor = ctrl
            ' MultiView accepts only View children through this call; the whitespace literals
            ' between the views are discarded rather than rendered.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            "))
            parser.AddParsedSubObject(__BuildControlvewStart())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            "))
            parser.AddParsedSubObject(__BuildControlvewSearchNumber())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            "))
            parser.AddParsedSubObject(__BuildControlvewIdentify())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            "))
            parser.AddParsedSubObject(__BuildControlvewDBError())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
            Return ctrl
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControlfrmLogin() As HtmlForm
            Dim ctrl As New HtmlForm()
            frmLogin = ctrl
            ctrl.ID = "frmLogin"
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
            ' hidMessage sits directly inside the form rather than in a view, so it is posted with
            ' every submit, whichever view is active.
            parser.AddParsedSubObject(__BuildControlhidMessage())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
            parser.AddParsedSubObject(__BuildControlmtvLogin())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
            Return ctrl
        End Function

        <DebuggerNonUserCode()> _
        Private Sub __BuildControlTree(ByVal ctrl As login_aspx)
            ' InitializeCulture runs before any control is created, so culture-dependent settings
            ' are already in place while the tree is built.
            Me.InitializeCulture()
            Dim parser As IParserAccessor = ctrl
            ' The doctype and html tags are literal text, and the head and the form are the only
            ' server-built children at this level.
            parser.AddParsedSubObject(New LiteralControl("<!DOCTYPE html PUBLIC ""-//W3C//DTD XHTML 1.0 Transitional//EN"" ""http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd"">" & vbCrLf & _
                "<html xmlns=""http://www.w3.org/1999/xhtml"">" & vbCrLf))
            parser.AddParsedSubObject(__BuildControlHead())
            ' The noscript block warns users who have JavaScript turned off, because the buttons'
            ' input checks and the clear button depend on script.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & _
                "<body>" & vbCrLf & _
                "    <noscript>" & vbCrLf & _
                "        <p><strong style=""color: #E11B22; font-weight: bold;"">JavaScriptを有効にしてご利用ください。</strong></p>" & vbCrLf & _
                "    </noscript>" & vbCrLf & _
                "    "))
            parser.AddParsedSubObject(__BuildControlfrmLogin())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & _
                "</body>" & vbCrLf & _
                "</html>" & vbCrLf))
        End Sub

        <DebuggerNonUserCode()> _
        Protected Overrides Sub FrameworkInitialize()
            ' The base setup runs first. The string resource pointer is set before the tree is
            ' built, and the file dependencies are registered after it.
            MyBase.FrameworkInitialize()
            Me.SetStringResourcePointer(__stringResource, 0)
            __BuildControlTree(Me)
            Me.AddWrappedFileDependencies(__fileDependencies)
            ' ValidateInput turns on request validation, so form, query string and cookie values
            ' are checked for markup-like content when first read, and an exception is raised
            ' instead of returning a value that fails.
            Me.Request.ValidateInput()
        End Sub

        <DebuggerNonUserCode()> _
        Public Overrides Function GetTypeHashCode() As Integer
            ' Returns a fixed integer that the page framework uses to identify this page type, for
            ' example when checking view state. Changing it breaks view state posted from pages
            ' rendered before the change.
            Return -1865094112
        End Function

        <DebuggerNonUserCode()> _
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            ' Hands the request straight to the base page, which runs the full page lifecycle,
            ' including FrameworkInitialize above.
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
