Imports System.Drawing
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Namespace ASP

    ''' <summary>
    ''' Page class for sampling.aspx. It builds a fixed control tree and assigns each control to a
    ''' field declared in the base class sampling, so the base class works on these exact instances.
    ''' Three views render by position: RenderVewSearch, RenderVewSelectTown/RenderVewSelectWard and
    ''' RenderVewMain read their view's children by index. The order of AddParsedSubObject calls in
    ''' a view builder and the indices in its Render method must always change together.
    ''' </summary>
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class sampling_aspx
        Inherits sampling

        ''' <summary>
        ''' Shared by every instance in the application domain. The string resource and the file
        ''' dependency list are prepared once, by the first instance constructed, and reused by all
        ''' later requests.
        ''' </summary>
        Private Shared initialized As Boolean
        ''' <summary>
        ''' Holds the object that ReadStringResource returned for the first instance.
        ''' FrameworkInitialize passes it to SetStringResourcePointer on every request, so all the
        ''' resource-based literals in every request read from this one object.
        ''' </summary>
        Private Shared stringResource As Object
        ''' <summary>
        ''' Holds the wrapped form of the two paths listed in the constructor. It is built once and
        ''' then passed to AddWrappedFileDependencies in FrameworkInitialize, so each instance
        ''' attaches the same prepared list without rebuilding it.
        ''' </summary>
        Private Shared fileDependencies As Object

        ''' <summary>
        ''' DebuggerNonUserCode marks a member as not user code, so a debugger with Just My Code
        ''' turned on steps over it. Every builder in this class carries the attribute. The four
        ''' Render methods and SupportAutoEvents do not, so breakpoints in the Render methods are
        ''' hit normally.
        ''' </summary>
        <DebuggerNonUserCode()>
        Public Sub New()
            ' Set on every instance, before the shared setup, so code that resolves ~/ or relative
            ' paths for this page works against ~/sampling.aspx. The same path is the first entry
            ' in the dependency list below.
            Me.AppRelativeVirtualPath = "~/sampling.aspx"
            ' initialized is set only after stringResource and fileDependencies are both assigned,
            ' so an instance that sees the flag also sees both values.
            If Not initialized Then
                ' Only the first instance reads the resource. The numeric offsets given to
                ' CreateResourceBasedLiteralControl later in this class all index into the object
                ' stored here.
                stringResource = Me.ReadStringResource()
                ' Dim dependencies(1) declares indices 0 and 1, which is two entries: the markup
                ' file and its code file.
                Dim dependencies(1) As String
                ' Both paths are app-relative (~/), so they name the same files wherever the
                ' application is mounted.
                dependencies(0) = "~/sampling.aspx"
                dependencies(1) = "~/sampling.aspx.vb"
                ' GetWrappedFileDependencies turns the plain virtual paths into the object that
                ' AddWrappedFileDependencies accepts. Storing the result in the shared field
                ' avoids repeating the conversion on each request.
                fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                ' Once this is True, later constructors skip the whole block and go straight to
                ' the script timeout, reusing both shared values as they are.
                initialized = True
            End If
            ' ScriptTimeout is in seconds. 30,000,000 s is about 347 days (30,000,000 / 86,400 ≈
            ' 347.2), so in practice no request on this page is cut off by the script timeout.
            ' ASP.NET applies this timeout only when debugging is off in configuration. It is set
            ' per instance, so it covers every request to this page.
            Me.Server.ScriptTimeout = 30000000
        End Sub

        ''' <summary>
        ''' With False, methods named Page_Load, Page_Init and so on are not bound by name. Every
        ''' page and control event handler has to be attached with Handles or AddHandler.
        ''' </summary>
        Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Builds the compatibility meta element that goes first in the head. Only the http-equiv
        ''' attribute and the content value are set; there is no ID, so the element is not reachable
        ''' through a field.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControlHeadMeta() As HtmlMeta
            ' Built first so it is the first element in the head. Internet Explorer honours
            ' X-UA-Compatible only when it comes before every other element except title and other
            ' meta tags. Moving it below the links or scripts makes IE ignore it.
            Dim ctrl As New HtmlMeta()
            ' Going through IAttributeAccessor puts http-equiv into the control's attribute
            ' collection, and it renders with exactly this name and value.
            CType(ctrl, IAttributeAccessor).SetAttribute("http-equiv", "X-UA-Compatible")
            ' emulateIE7 tells Internet Explorer to render a standards-mode page as IE7 standards
            ' mode and a quirks-mode page in quirks mode.
            ctrl.Content = "IE=emulateIE7"
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the head's title element with one literal child. Page.Header.Title, which each
        ''' Render method writes into its h1, reads back the text held by this element.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControlHeadTitle() As HtmlTitle
            Dim ctrl As New HtmlTitle()
            ' The literal is handed over as a parsed child, the same path that text inside a title
            ' tag in markup would take.
            Dim parser As IParserAccessor = ctrl
            ' This literal is the page title. Each Render method writes Header.Title into its h1,
            ' so changing the text here changes the heading on every view.
            parser.AddParsedSubObject(New LiteralControl("抽出一覧条件"))
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the print stylesheet link. Type, rel and media are raw attributes; Href is the
        ''' only property set through the control.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControlPrintStyleLink() As HtmlLink
            Dim ctrl As New HtmlLink()
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "text/css")
            CType(ctrl, IAttributeAccessor).SetAttribute("rel", "stylesheet")
            ' A relative path with no ~, so the browser resolves it against the page's own URL.
            ' The css folder is expected beside sampling.aspx, and the two script files in the
            ' head use the same folder.
            ctrl.Href = "css/commonp.css"
            ' Only print is listed here, and the two screen sheets list every media type except
            ' print. Printed output therefore uses commonp.css alone and never picks up common.css
            ' or sampling.css.
            CType(ctrl, IAttributeAccessor).SetAttribute("media", "print")
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the general screen stylesheet link. It is added before sampling.css, so when
        ''' rules in both sheets have equal specificity the later sampling.css wins under the CSS
        ''' cascade.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControlCommonStyleLink() As HtmlLink
            Dim ctrl As New HtmlLink()
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "text/css")
            CType(ctrl, IAttributeAccessor).SetAttribute("rel", "stylesheet")
            ctrl.Href = "css/common.css"
            CType(ctrl, IAttributeAccessor).SetAttribute("media", "screen,projection,handheld,tty,aural,braille,tv")
            Return ctrl
        End Function

        ''' <summary>
        ''' Same attributes as the common sheet except for Href. Keep both media lists identical so
        ''' the two screen sheets always apply under the same conditions.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControlSamplingStyleLink() As HtmlLink
            Dim ctrl As New HtmlLink()
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "text/css")
            CType(ctrl, IAttributeAccessor).SetAttribute("rel", "stylesheet")
            ctrl.Href = "css/sampling.css"
            CType(ctrl, IAttributeAccessor).SetAttribute("media", "screen,projection,handheld,tty,aural,braille,tv")
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the head in a fixed order: the meta element, the title, the three stylesheets,
        ''' then the script literal. The string passed to the HtmlHead constructor is the tag name,
        ''' so the control renders as a head element. Once it initialises, Page.Header refers to it,
        ''' and that is how Me.Header reaches it in the Render methods.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControlHead() As HtmlHead
            Dim ctrl As New HtmlHead("head")
            Dim parser As IParserAccessor = ctrl
            ' Added first because of the compatibility rule already noted in BuildControlHeadMeta.
            ' Everything else in the head follows it.
            parser.AddParsedSubObject(Me.BuildControlHeadMeta())
            parser.AddParsedSubObject(Me.BuildControlHeadTitle())
            ' The print sheet comes before both screen sheets, but its media list never overlaps
            ' theirs, so its position has no effect on which rules win on screen.
            parser.AddParsedSubObject(Me.BuildControlPrintStyleLink())
            parser.AddParsedSubObject(Me.BuildControlCommonStyleLink())
            parser.AddParsedSubObject(Me.BuildControlSamplingStyleLink())
            ' Written as raw markup inside the head, after the stylesheets. Every fnc function
            ' named in an OnClientClick on this page is called from inline handlers. These two
            ' files are the only script files the page links, so renaming a function there means
            ' changing the OnClientClick strings here.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    <script type=""text/JavaScript"" language=""JavaScript1.4"" src=""css/common.js""></script>" & vbCrLf & "    <script type=""text/JavaScript"" language=""JavaScript1.4"" src=""css/sampling.js""></script>" & vbCrLf))
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the hidden field hidMessage and stores it in the base-class field, so code there
        ''' reads and writes this instance. Only the ID is set, so the value starts empty.
        ''' HiddenField keeps Value in view state and updates it from the posted form on postback.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControlhidMessage() As HiddenField
            Dim ctrl As New HiddenField()
            ' The field is assigned before the ID is set. The field and the control tree share one
            ' instance, so a value written through the field is exactly what renders.
            Me.hidMessage = ctrl
            ctrl.ID = "hidMessage"
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds hidResetScroll the same way as hidMessage: an empty hidden field reached through
        ''' the base-class field. It renders inside the form but outside the MultiView.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControlhidResetScroll() As HiddenField
            Dim ctrl As New HiddenField()
            Me.hidResetScroll = ctrl
            ctrl.ID = "hidResetScroll"
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the first birth-date button, at index 0 of vewSearch. It has no OnClientClick, so
        ''' a click posts back directly with no client-side check first.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControlbtnInputAge1() As Button
            Dim ctrl As New Button()
            Me.btnInputAge1 = ctrl
            ' ApplyStyleSheetSkin applies the page's stylesheet theme before the other properties
            ' are set. Values assigned after it (ID, Text, CssClass and so on) override the skin.
            ' Every builder below follows this order.
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnInputAge1"
            ctrl.Text = "生年月日"
            ctrl.CssClass = "cssButton"
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the first birth-date display box, at index 1. RenderVewSearch writes it into the
        ''' dd that ends with ～.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControltxtAge1() As TextBox
            Dim ctrl As New TextBox()
            Me.txtAge1 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txtAge1"
            ' cssTextBoxShowOnly is the class for every read-only box on the page. The
            ' HtmlInputText boxes in the three input panels set it as a raw class attribute
            ' instead.
            ctrl.CssClass = "cssTextBoxShowOnly"
            ' ASP.NET does not apply a posted value to a TextBox whose ReadOnly is True. Text put
            ' into txtAge1 by client script does not reach Text on postback; such a value has to
            ' come back some other way, for example through a hidden field. The same holds for
            ' txtAge2.
            ctrl.ReadOnly = True
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the second birth-date button, at index 2. RenderVewSearch places it after the ～,
        ''' so it labels the other end of the range. The text is the same as on the first button.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControlbtnInputAge2() As Button
            Dim ctrl As New Button()
            Me.btnInputAge2 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnInputAge2"
            ctrl.Text = "生年月日"
            ctrl.CssClass = "cssButton"
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the second birth-date box, at index 3. It is read-only in the same way as
        ''' txtAge1, so a value set by script reaches the server only through some other field.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControltxtAge2() As TextBox
            Dim ctrl As New TextBox()
            Me.txtAge2 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txtAge2"
            ctrl.CssClass = "cssTextBoxShowOnly"
            ctrl.ReadOnly = True
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the first of the three sex radios, at index 4. The browser posts only the checked
        ''' radio's value under the group name. On postback each radio compares that value with its
        ''' own and sets Checked to match, so the initial True here only decides the state of the
        ''' first render.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControlrdoSexAll() As RadioButton
            Dim ctrl As New RadioButton()
            Me.rdoSexAll = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "rdoSexAll"
            ctrl.Text = "限定しない"
            ' All three radio buttons share GroupName rdoSex, so the browser lets only one of them
            ' be checked. This one, no restriction, is checked when the page opens.
            ctrl.GroupName = "rdoSex"
            ctrl.Checked = True
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the second radio, at index 5. Checked is never set, so it starts cleared.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControlrdoSexOnlyM() As RadioButton
            Dim ctrl As New RadioButton()
            Me.rdoSexOnlyM = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "rdoSexOnlyM"
            ctrl.Text = "男性のみ"
            ctrl.GroupName = "rdoSex"
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the third radio, at index 6. It starts cleared like the second, which leaves
        ''' rdoSexAll as the only one checked on first render.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControlrdoSexOnlyF() As RadioButton
            Dim ctrl As New RadioButton()
            Me.rdoSexOnlyF = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "rdoSexOnlyF"
            ctrl.Text = "女性のみ"
            ctrl.GroupName = "rdoSex"
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the town button, at index 7. It sits in the first dt of dlInputTown, and its box
        ''' txtInputTown follows it at index 8.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControlbtnSelectTown() As Button
            Dim ctrl As New Button()
            Me.btnSelectTown = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnSelectTown"
            ctrl.Text = "町丁目"
            ctrl.CssClass = "cssButton"
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the town box, at index 8. Unlike the birth-date boxes it is editable, so typed
        ''' text posts back and reaches Text.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControltxtInputTown() As TextBox
            Dim ctrl As New TextBox()
            Me.txtInputTown = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txtInputTown"
            ctrl.CssClass = "cssTextBox"
            ' MaxLength is rendered as the maxlength attribute, and only the browser enforces it.
            ' The server neither trims nor rejects a longer posted value. The same applies to
            ' every MaxLength on this page.
            ctrl.MaxLength = 10
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the 番地 button, at index 9. It is paired with txtInputBan at index 10 in the
        ''' second dt/dd of dlInputTown.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControlbtnInputBan() As Button
            Dim ctrl As New Button()
            Me.btnInputBan = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnInputBan"
            ctrl.Text = "番地"
            ctrl.CssClass = "cssButton"
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the 番地 box, at index 10. It is editable, with the same ten-character limit as the
        ''' town box.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControltxtInputBan() As TextBox
            Dim ctrl As New TextBox()
            Me.txtInputBan = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txtInputBan"
            ctrl.CssClass = "cssTextBox"
            ctrl.MaxLength = 10
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the 号 button, at index 11. Its box follows at index 12.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControlbtnInputGou() As Button
            Dim ctrl As New Button()
            Me.btnInputGou = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnInputGou"
            ctrl.Text = "号"
            ctrl.CssClass = "cssButton"
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the 号 box, at index 12. It is editable and limited to ten characters in the
        ''' browser.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControltxtInputGou() As TextBox
            Dim ctrl As New TextBox()
            Me.txtInputGou = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txtInputGou"
            ctrl.CssClass = "cssTextBox"
            ctrl.MaxLength = 10
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the 枝番 button, at index 13, the last button in dlInputTown.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControlbtnInputEda() As Button
            Dim ctrl As New Button()
            Me.btnInputEda = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnInputEda"
            ctrl.Text = "枝番"
            ctrl.CssClass = "cssButton"
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the 枝番 box, at index 14. The dd written after it closes dlInputTown.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControltxtInputEda() As TextBox
            Dim ctrl As New TextBox()
            Me.txtInputEda = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txtInputEda"
            ctrl.CssClass = "cssTextBox"
            ctrl.MaxLength = 10
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the polling district button, at index 15. It is the only dt in dlInputWard.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControlbtnSelectWard() As Button
            Dim ctrl As New Button()
            Me.btnSelectWard = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnSelectWard"
            ctrl.Text = "投票区"
            ctrl.CssClass = "cssButton"
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the polling district box, at index 16. It is the only dd in dlInputWard and the
        ''' shortest editable box on the form.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControltxtInputWard() As TextBox
            Dim ctrl As New TextBox()
            Me.txtInputWard = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txtInputWard"
            ctrl.CssClass = "cssTextBox"
            ' 4 characters for the polling district box.
            ctrl.MaxLength = 4
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the first check box, at index 17. Checked is not set, so it starts cleared. An
        ''' unchecked box posts nothing, and on postback ASP.NET reads that absence as False.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControlchkOtherSkipMoved() As CheckBox
            Dim ctrl As New CheckBox()
            Me.chkOtherSkipMoved = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "chkOtherSkipMoved"
            ctrl.Text = "転出者を除く"
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the second check box, at index 18, the last item in the その他 list.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControlchkOtherOnlyFirst() As CheckBox
            Dim ctrl As New CheckBox()
            Me.chkOtherOnlyFirst = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "chkOtherOnlyFirst"
            ctrl.Text = "初めて名簿に載った人のみ"
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the check box at index 19. RenderVewSearch writes it alone in a p after
        ''' dlInputOther, not inside the その他 list with the other two boxes.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControlchkAllShow() As CheckBox
            Dim ctrl As New CheckBox()
            Me.chkAllShow = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "chkAllShow"
            ctrl.Text = "該当者全員"
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the count button, at index 20, the first dt of dlInputCount.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControlbtnInputGetCount() As Button
            Dim ctrl As New Button()
            Me.btnInputGetCount = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnInputGetCount"
            ctrl.Text = "抽出人数"
            ctrl.CssClass = "cssButton"
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the count box, at index 21. MaxLength limits only length, not content, so any
        ''' characters can be typed. The value arrives on the server as a string.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControltxtGetCount() As TextBox
            Dim ctrl As New TextBox()
            Me.txtGetCount = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txtGetCount"
            ' Editable, with the plain cssTextBox class like the address and district boxes,
            ' unlike the read-only birth-date boxes.
            ctrl.CssClass = "cssTextBox"
            ' 3 characters, so the largest count that can be typed is 999.
            ctrl.MaxLength = 3
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the interval button, at index 22. Its box at index 23 is followed in the same dd
        ''' by the unit text and the auto-calculation button.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControlbtnInputGetSkip() As Button
            Dim ctrl As New Button()
            Me.btnInputGetSkip = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnInputGetSkip"
            ctrl.Text = "抽出間隔"
            ctrl.CssClass = "cssButton"
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the interval box, at index 23. RenderVewSearch follows it with 人置き and then
        ''' btnGetSkipAuto.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControltxtGetSkip() As TextBox
            Dim ctrl As New TextBox()
            Me.txtGetSkip = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txtGetSkip"
            ctrl.CssClass = "cssTextBox"
            ' 5 characters, so the largest interval that can be typed is 99999.
            ctrl.MaxLength = 5
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the auto-calculation button, at index 24. Its client script can cancel the
        ''' postback.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControlbtnGetSkipAuto() As Button
            Dim ctrl As New Button()
            Me.btnGetSkipAuto = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnGetSkipAuto"
            ctrl.Text = "自動計算"
            ctrl.CssClass = "cssButton"
            ' Because the handler uses return, a false result from fncCheckInputAutoSkip cancels
            ' the postback. Handlers written without return, such as those on btnOutputFile,
            ' btnPause and btnInputSearch, post back whatever their script returns.
            ctrl.OnClientClick = "javascript:return fncCheckInputAutoSkip();"
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the start button, at index 25, the last dt in dlInputCount.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControlbtnInputGetStart() As Button
            Dim ctrl As New Button()
            Me.btnInputGetStart = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnInputGetStart"
            ctrl.Text = "抽出開始"
            ctrl.CssClass = "cssButton"
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the start box, at index 26. RenderVewSearch writes 人目から after it and then
        ''' btnGetNextStart.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControltxtGetStart() As TextBox
            Dim ctrl As New TextBox()
            Me.txtGetStart = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txtGetStart"
            ctrl.CssClass = "cssTextBox"
            ' 6 characters, so the largest start position that can be typed is 999999.
            ctrl.MaxLength = 6
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the next-start button, at index 27. Here CssClass and OnClientClick are set
        ''' before Text. Each assignment sets an independent property, so the order of the three has
        ''' no effect.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControlbtnGetNextStart() As Button
            Dim ctrl As New Button()
            Me.btnGetNextStart = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnGetNextStart"
            ctrl.CssClass = "cssButton"
            ' The handler uses return, so a false result from fncCheckInputNextStart stops the
            ' postback, the same way as on btnGetSkipAuto.
            ctrl.OnClientClick = "javascript:return fncCheckInputNextStart();"
            ctrl.Text = "次を取得"
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the clear button, at index 28. It has no client script, so a click always posts
        ''' back with no check in the browser.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControlbtnInputClear() As Button
            Dim ctrl As New Button()
            Me.btnInputClear = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnInputClear"
            ctrl.Text = "クリア"
            ctrl.CssClass = "cssButton"
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the search button, at index 29. cssSearch is used by no other control built in
        ''' this class.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControlbtnSearch() As Button
            Dim ctrl As New Button()
            Me.btnSearch = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnSearch"
            ctrl.Text = "検索"
            ctrl.CssClass = "cssSearch"
            ' The search postback happens only when fncCheckInputSearch returns something other
            ' than false.
            ctrl.OnClientClick = "javascript:return fncCheckInputSearch();"
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the end button, at index 30, the last button in prgButtonSearch. cssSubmit is
        ''' shared with btnEnd2, btnPause and the three 入力終了 buttons.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControlbtnEnd() As Button
            Dim ctrl As New Button()
            Me.btnEnd = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnEnd"
            ctrl.Text = "終了"
            ctrl.CssClass = "cssSubmit"
            ' btnEnd2 on the result view uses the same confirmation script.
            ctrl.OnClientClick = "javascript:return fncAskEnd();"
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the label in the number input panel. It starts as 年齢. Label keeps Text in view
        ''' state, so a value set by server code survives later postbacks.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControllblInputNumTitle() As Label
            Dim ctrl As New Label()
            Me.lblInputNumTitle = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lblInputNumTitle"
            ctrl.Text = "年齢"
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the number box in pnlInputNumber as an HtmlInputText. On postback HtmlInputText
        ''' copies the posted value into Value without looking at the readonly attribute, so a value
        ''' set by script does reach the server, which is not the case for the TextBox read-only
        ''' boxes.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControltxtInputNum() As HtmlInputText
            Dim ctrl As New HtmlInputText()
            Me.txtInputNum = ctrl
            ctrl.ID = "txtInputNum"
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "text")
            ' HtmlInputText has no ReadOnly property, so readonly is set as a raw attribute. The
            ' server does not treat this attribute the way it treats TextBox.ReadOnly.
            CType(ctrl, IAttributeAccessor).SetAttribute("readonly", "readonly")
            CType(ctrl, IAttributeAccessor).SetAttribute("class", "cssTextBoxShowOnly")
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the 入力終了 button of the number panel. It is a normal submit button with no client
        ''' script.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControlbtnEndInputNum() As Button
            Dim ctrl As New Button()
            Me.btnEndInputNum = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnEndInputNum"
            ctrl.Text = "入力終了"
            ctrl.CssClass = "cssSubmit"
            ' A positive TabIndex puts this button ahead of every element without a tab index in
            ' keyboard order. The other two input panels use the same value.
            ctrl.TabIndex = 1
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the panel's hidden field. It is added after the resource literal, so it renders
        ''' at the end of the panel.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControlhidInputNumber() As HiddenField
            Dim ctrl As New HiddenField()
            Me.hidInputNumber = ctrl
            ctrl.ID = "hidInputNumber"
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the number input panel, at index 31 of vewSearch. A Panel renders as a div, here
        ''' with class cssInputBase around all of its children.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControlpnlInputNumber() As Panel
            Dim ctrl As New Panel()
            Me.pnlInputNumber = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "pnlInputNumber"
            ctrl.CssClass = "cssInputBase"
            ' While Visible is False, the panel and everything in it, including hidInputNumber,
            ' render nothing at all. Client script cannot show the panel; it appears only after
            ' server code sets Visible to True and the page is rendered again.
            ctrl.Visible = False
            Dim parser As IParserAccessor = ctrl
            ' The p opened here holds the label, the read-only box and the 入力終了 button, since no
            ' literal comes between them.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    <div class=""cssInputNumberBase"">" & vbCrLf & "                        <p>"))
            parser.AddParsedSubObject(Me.BuildControllblInputNumTitle())
            parser.AddParsedSubObject(Me.BuildControltxtInputNum())
            parser.AddParsedSubObject(Me.BuildControlbtnEndInputNum())
            ' Writes a slice of the page's string resource. The first argument is the offset into
            ' the resource set by SetStringResourcePointer, the second is the length, and False
            ' marks the slice as not ASCII-only. The numbers here, in pnlInputDate and in
            ' pnlInputCode must match the resource exactly.
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(14079, 1285, False))
            parser.AddParsedSubObject(Me.BuildControlhidInputNumber())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                "))
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the first of the four read-only date boxes, G, in pnlInputDate. Like the others
        ''' it is an HtmlInputText with raw readonly and class attributes.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControltxtInputDateG() As HtmlInputText
            Dim ctrl As New HtmlInputText()
            Me.txtInputDateG = ctrl
            ctrl.ID = "txtInputDateG"
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "text")
            CType(ctrl, IAttributeAccessor).SetAttribute("readonly", "readonly")
            CType(ctrl, IAttributeAccessor).SetAttribute("class", "cssTextBoxShowOnly")
            ' 2 characters for the G box; the Y, M and D boxes allow 3.
            ctrl.MaxLength = 2
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the Y date box, the second of the four.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControltxtInputDateY() As HtmlInputText
            Dim ctrl As New HtmlInputText()
            Me.txtInputDateY = ctrl
            ctrl.ID = "txtInputDateY"
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "text")
            CType(ctrl, IAttributeAccessor).SetAttribute("readonly", "readonly")
            CType(ctrl, IAttributeAccessor).SetAttribute("class", "cssTextBoxShowOnly")
            ctrl.MaxLength = 3
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the M date box, the third of the four.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControltxtInputDateM() As HtmlInputText
            Dim ctrl As New HtmlInputText()
            Me.txtInputDateM = ctrl
            ctrl.ID = "txtInputDateM"
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "text")
            CType(ctrl, IAttributeAccessor).SetAttribute("readonly", "readonly")
            CType(ctrl, IAttributeAccessor).SetAttribute("class", "cssTextBoxShowOnly")
            ctrl.MaxLength = 3
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the D date box, the last of the four. The 入力終了 button follows it in the panel.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControltxtInputDateD() As HtmlInputText
            Dim ctrl As New HtmlInputText()
            Me.txtInputDateD = ctrl
            ctrl.ID = "txtInputDateD"
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "text")
            CType(ctrl, IAttributeAccessor).SetAttribute("readonly", "readonly")
            CType(ctrl, IAttributeAccessor).SetAttribute("class", "cssTextBoxShowOnly")
            ctrl.MaxLength = 3
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the 入力終了 button of the date panel. It has the same text, class and tab index as
        ''' the other two panels' buttons.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControlbtnEndInputDate() As Button
            Dim ctrl As New Button()
            Me.btnEndInputDate = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnEndInputDate"
            ctrl.Text = "入力終了"
            ctrl.CssClass = "cssSubmit"
            ctrl.TabIndex = 1
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds hidInputDate, the first hidden field after the date panel's resource literal.
        ''' HiddenField keeps Value in view state and takes the posted value on postback.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControlhidInputDate() As HiddenField
            Dim ctrl As New HiddenField()
            Me.hidInputDate = ctrl
            ctrl.ID = "hidInputDate"
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds one of the four hidden fields that share their suffix (G, Y, M, D) with the
        ''' visible boxes. Each renders only while pnlInputDate is visible.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControlhidInputDateG() As HiddenField
            Dim ctrl As New HiddenField()
            Me.hidInputDateG = ctrl
            ctrl.ID = "hidInputDateG"
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the Y hidden field, the third hidden field in the panel.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControlhidInputDateY() As HiddenField
            Dim ctrl As New HiddenField()
            Me.hidInputDateY = ctrl
            ctrl.ID = "hidInputDateY"
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the M hidden field, the fourth hidden field in the panel.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControlhidInputDateM() As HiddenField
            Dim ctrl As New HiddenField()
            Me.hidInputDateM = ctrl
            ctrl.ID = "hidInputDateM"
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the D hidden field, the last child before the panel's closing whitespace.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControlhidInputDateD() As HiddenField
            Dim ctrl As New HiddenField()
            Me.hidInputDateD = ctrl
            ctrl.ID = "hidInputDateD"
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the date input panel, at index 32 of vewSearch. It holds five visible controls,
        ''' one resource slice and five hidden fields.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControlpnlInputDate() As Panel
            Dim ctrl As New Panel()
            Me.pnlInputDate = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "pnlInputDate"
            ctrl.CssClass = "cssInputBase"
            ' Hidden until server code shows it, like the other two input panels. The five hidden
            ' fields inside it are not rendered, and so not posted, while it is hidden.
            ctrl.Visible = False
            Dim parser As IParserAccessor = ctrl
            ' The span label and the four read-only boxes after it form one line. The hidden
            ' fields follow the resource literal, so they render after the visible part.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    <div class=""cssInputDateBase"">" & vbCrLf & "                        <p><span>生年月日</span>"))
            parser.AddParsedSubObject(Me.BuildControltxtInputDateG())
            parser.AddParsedSubObject(Me.BuildControltxtInputDateY())
            parser.AddParsedSubObject(Me.BuildControltxtInputDateM())
            parser.AddParsedSubObject(Me.BuildControltxtInputDateD())
            parser.AddParsedSubObject(Me.BuildControlbtnEndInputDate())
            ' The offset 15364 is 14079 + 1285, exactly where pnlInputNumber's slice ends, so this
            ' slice follows it directly in the resource. Changing the earlier length without
            ' moving this offset would overlap or skip characters.
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(15364, 2802, False))
            parser.AddParsedSubObject(Me.BuildControlhidInputDate())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    "))
            ' The whitespace literals between the hidden fields change only the output text, not
            ' which fields post back.
            parser.AddParsedSubObject(Me.BuildControlhidInputDateG())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    "))
            parser.AddParsedSubObject(Me.BuildControlhidInputDateY())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    "))
            parser.AddParsedSubObject(Me.BuildControlhidInputDateM())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    "))
            parser.AddParsedSubObject(Me.BuildControlhidInputDateD())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                "))
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the label of the code input panel. It starts as 番地, the same text as the 番地
        ''' button on the search form.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControllblInputCodeTitle() As Label
            Dim ctrl As New Label()
            Me.lblInputCodeTitle = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lblInputCodeTitle"
            ctrl.Text = "番地"
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the read-only box of the code panel. Unlike the four date boxes it sets no
        ''' MaxLength.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControltxtInputCode() As HtmlInputText
            Dim ctrl As New HtmlInputText()
            Me.txtInputCode = ctrl
            ctrl.ID = "txtInputCode"
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "text")
            CType(ctrl, IAttributeAccessor).SetAttribute("readonly", "readonly")
            CType(ctrl, IAttributeAccessor).SetAttribute("class", "cssTextBoxShowOnly")
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the 入力終了 button of the code panel, with the same text, class and tab index as the
        ''' other two panels' buttons.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControlbtnEndInputCode() As Button
            Dim ctrl As New Button()
            Me.btnEndInputCode = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnEndInputCode"
            ctrl.Text = "入力終了"
            ctrl.CssClass = "cssSubmit"
            ctrl.TabIndex = 1
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the code panel's single hidden field, placed after the resource slice.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControlhidInputCode() As HiddenField
            Dim ctrl As New HiddenField()
            Me.hidInputCode = ctrl
            ctrl.ID = "hidInputCode"
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the code input panel, at index 33, the last child of vewSearch.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControlpnlInputCode() As Panel
            Dim ctrl As New Panel()
            Me.pnlInputCode = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "pnlInputCode"
            ctrl.CssClass = "cssInputBase"
            ' Starts hidden, like pnlInputNumber and pnlInputDate.
            ctrl.Visible = False
            Dim parser As IParserAccessor = ctrl
            ' As in the number panel, the p opened here holds the label, the box and the button,
            ' with no literal between them.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    <div class=""cssInputCodeBase"">" & vbCrLf & "                        <p>"))
            parser.AddParsedSubObject(Me.BuildControllblInputCodeTitle())
            parser.AddParsedSubObject(Me.BuildControltxtInputCode())
            parser.AddParsedSubObject(Me.BuildControlbtnEndInputCode())
            ' 18166 is 15364 + 2802, where the date panel's slice ends, so this slice follows it
            ' directly in the resource.
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(18166, 3885, False))
            parser.AddParsedSubObject(Me.BuildControlhidInputCode())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                "))
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the search view. It adds 34 children with no whitespace literals between them,
        ''' because RenderVewSearch writes all the surrounding markup itself. A literal inserted
        ''' here would take an index and shift every control after it.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControlvewSearch() As View
            Dim ctrl As New View()
            Me.vewSearch = ctrl
            ctrl.ID = "vewSearch"
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(Me.BuildControlbtnInputAge1())
            parser.AddParsedSubObject(Me.BuildControltxtAge1())
            parser.AddParsedSubObject(Me.BuildControlbtnInputAge2())
            parser.AddParsedSubObject(Me.BuildControltxtAge2())
            parser.AddParsedSubObject(Me.BuildControlrdoSexAll())
            parser.AddParsedSubObject(Me.BuildControlrdoSexOnlyM())
            parser.AddParsedSubObject(Me.BuildControlrdoSexOnlyF())
            parser.AddParsedSubObject(Me.BuildControlbtnSelectTown())
            parser.AddParsedSubObject(Me.BuildControltxtInputTown())
            parser.AddParsedSubObject(Me.BuildControlbtnInputBan())
            parser.AddParsedSubObject(Me.BuildControltxtInputBan())
            parser.AddParsedSubObject(Me.BuildControlbtnInputGou())
            parser.AddParsedSubObject(Me.BuildControltxtInputGou())
            parser.AddParsedSubObject(Me.BuildControlbtnInputEda())
            parser.AddParsedSubObject(Me.BuildControltxtInputEda())
            parser.AddParsedSubObject(Me.BuildControlbtnSelectWard())
            parser.AddParsedSubObject(Me.BuildControltxtInputWard())
            parser.AddParsedSubObject(Me.BuildControlchkOtherSkipMoved())
            parser.AddParsedSubObject(Me.BuildControlchkOtherOnlyFirst())
            parser.AddParsedSubObject(Me.BuildControlchkAllShow())
            parser.AddParsedSubObject(Me.BuildControlbtnInputGetCount())
            parser.AddParsedSubObject(Me.BuildControltxtGetCount())
            parser.AddParsedSubObject(Me.BuildControlbtnInputGetSkip())
            parser.AddParsedSubObject(Me.BuildControltxtGetSkip())
            parser.AddParsedSubObject(Me.BuildControlbtnGetSkipAuto())
            parser.AddParsedSubObject(Me.BuildControlbtnInputGetStart())
            parser.AddParsedSubObject(Me.BuildControltxtGetStart())
            parser.AddParsedSubObject(Me.BuildControlbtnGetNextStart())
            parser.AddParsedSubObject(Me.BuildControlbtnInputClear())
            parser.AddParsedSubObject(Me.BuildControlbtnSearch())
            parser.AddParsedSubObject(Me.BuildControlbtnEnd())
            parser.AddParsedSubObject(Me.BuildControlpnlInputNumber())
            parser.AddParsedSubObject(Me.BuildControlpnlInputDate())
            parser.AddParsedSubObject(Me.BuildControlpnlInputCode())
            ' From here on this view renders through RenderVewSearch, which writes the children by
            ' index 0 to 33 in the order they are added above. Inserting, removing or reordering a
            ' control here shifts every later index in that method.
            ctrl.SetRenderMethodDelegate(New RenderMethod(AddressOf Me.RenderVewSearch))
            Return ctrl
        End Function

        ''' <summary>
        ''' Renders vewSearch by child index. 0–3 are the two birth-date buttons and boxes, 4–6 the
        ''' sex radios, and 7–14 the town, 番地, 号 and 枝番 button and box pairs. 15–16 are the polling
        ''' district pair, 17–19 the three check boxes, and 20–27 the count, interval and start
        ''' controls. 28–30 are the clear, search and end buttons, and 31–33 the three input panels.
        ''' Each pair of button and box shares one dt/dd row.
        ''' </summary>
        Private Sub RenderVewSearch(ByVal writer As HtmlTextWriter, ByVal parameterContainer As Control)
            ' Once the render delegate is set, the view writes only what this method writes plus
            ' the children it renders explicitly. A child that is never rendered here produces no
            ' output, even if it is Visible.
            writer.Write(vbCrLf & "                <h1 class=""cssTitle"">")
            ' Title is written as is, without HTML encoding. A title set from code must not
            ' contain markup characters.
            writer.Write(Me.Header.Title)
            writer.Write("</h1>" & vbCrLf & "                <dl id=""dlInputAge"" class=""cssSideList"">" & vbCrLf & "                    <dt>")
            ' RenderControl writes nothing for a child whose Visible is False. Hiding a control
            ' leaves its dt or dd empty, but the surrounding tags are still written.
            parameterContainer.Controls(0).RenderControl(writer)
            writer.Write("</dt><dd>")
            parameterContainer.Controls(1).RenderControl(writer)
            ' The ～ between index 1 and index 2 marks the two dates as the ends of one range,
            ' inside a single dl.
            writer.Write("～</dd><dt>")
            parameterContainer.Controls(2).RenderControl(writer)
            writer.Write("</dt><dd>")
            parameterContainer.Controls(3).RenderControl(writer)
            ' The 性別 heading is fixed text, as is その他 further down. Every other dl group puts a
            ' server button in its dt instead.
            writer.Write("</dd></dl>" & vbCrLf & "                <dl id=""dlInputSex"" class=""cssSideList"">" & vbCrLf & "                    <dt>性別</dt><dd><ul class=""cssSideList"">" & vbCrLf & "                            <li>")
            parameterContainer.Controls(4).RenderControl(writer)
            writer.Write("</li>" & vbCrLf & "                            <li>")
            parameterContainer.Controls(5).RenderControl(writer)
            writer.Write("</li>" & vbCrLf & "                            <li>")
            parameterContainer.Controls(6).RenderControl(writer)
            ' Closes the sex list and opens dlInputTown, which holds four button and box pairs in
            ' a row.
            writer.Write("</li>" & vbCrLf & "                        </ul>" & vbCrLf & "                    </dd>" & vbCrLf & "                </dl>" & vbCrLf & "                <dl id=""dlInputTown"" class=""cssSideList"">" & vbCrLf & "                    <dt>")
            parameterContainer.Controls(7).RenderControl(writer)
            writer.Write("</dt><dd>")
            parameterContainer.Controls(8).RenderControl(writer)
            writer.Write("</dd><dt>")
            parameterContainer.Controls(9).RenderControl(writer)
            writer.Write("</dt><dd>")
            parameterContainer.Controls(10).RenderControl(writer)
            writer.Write("</dd><dt>")
            parameterContainer.Controls(11).RenderControl(writer)
            writer.Write("</dt><dd>")
            parameterContainer.Controls(12).RenderControl(writer)
            writer.Write("</dd><dt>")
            parameterContainer.Controls(13).RenderControl(writer)
            writer.Write("</dt><dd>")
            parameterContainer.Controls(14).RenderControl(writer)
            ' dlInputWard holds only the single district pair, at indices 15 and 16.
            writer.Write("</dd>" & vbCrLf & "                </dl>" & vbCrLf & "                <dl id=""dlInputWard"" class=""cssSideList"">" & vbCrLf & "                    <dt>")
            parameterContainer.Controls(15).RenderControl(writer)
            writer.Write("</dt><dd>")
            parameterContainer.Controls(16).RenderControl(writer)
            ' This ul has no class, unlike the cssSideList ul in the sex group, so the two lists
            ' can be styled differently.
            writer.Write("</dd>" & vbCrLf & "                </dl>" & vbCrLf & "                <dl id=""dlInputOther"" class=""cssSideList"">" & vbCrLf & "                    <dt>その他</dt><dd><ul>" & vbCrLf & "                            <li>")
            parameterContainer.Controls(17).RenderControl(writer)
            writer.Write("</li>" & vbCrLf & "                            <li>")
            parameterContainer.Controls(18).RenderControl(writer)
            ' chkAllShow gets its own p with class cssSideList, outside any dl.
            writer.Write("</li>" & vbCrLf & "                        </ul>" & vbCrLf & "                    </dd>" & vbCrLf & "                </dl>" & vbCrLf & "                <p class=""cssSideList"">")
            parameterContainer.Controls(19).RenderControl(writer)
            writer.Write("</p>" & vbCrLf & "                <dl id=""dlInputCount"" class=""cssSideList"">" & vbCrLf & "                    <dt>")
            parameterContainer.Controls(20).RenderControl(writer)
            writer.Write("</dt><dd>")
            parameterContainer.Controls(21).RenderControl(writer)
            ' The unit 人 follows the count box inside the same dd.
            writer.Write("人</dd><dt>")
            parameterContainer.Controls(22).RenderControl(writer)
            writer.Write("</dt><dd>")
            parameterContainer.Controls(23).RenderControl(writer)
            ' 人置き is written straight after the interval box, with no space before btnGetSkipAuto.
            writer.Write("人置き")
            ' The auto-calculation button is rendered in the same dd as the interval box, and the
            ' next-start button in the same dd as the start box. Both therefore depend on indices
            ' 24 and 27 staying next to their boxes.
            parameterContainer.Controls(24).RenderControl(writer)
            writer.Write("</dd><dt>")
            parameterContainer.Controls(25).RenderControl(writer)
            writer.Write("</dt><dd>")
            parameterContainer.Controls(26).RenderControl(writer)
            ' 人目から follows the start box, and btnGetNextStart comes directly after it in the same
            ' dd.
            writer.Write("人目から")
            parameterContainer.Controls(27).RenderControl(writer)
            ' The three buttons at indices 28, 29 and 30 are written back to back, with nothing
            ' between them, inside prgButtonSearch.
            writer.Write("</dd></dl>" & vbCrLf & "                <p id=""prgButtonSearch"">")
            parameterContainer.Controls(28).RenderControl(writer)
            parameterContainer.Controls(29).RenderControl(writer)
            parameterContainer.Controls(30).RenderControl(writer)
            writer.Write("</p>" & vbCrLf & "                ")
            ' The three input panels render last, after the search form. They produce no output
            ' while they are invisible.
            parameterContainer.Controls(31).RenderControl(writer)
            writer.Write(vbCrLf & "                ")
            parameterContainer.Controls(32).RenderControl(writer)
            writer.Write(vbCrLf & "                ")
            parameterContainer.Controls(33).RenderControl(writer)
            writer.Write(vbCrLf & "            ")
        End Sub

        ''' <summary>
        ''' Hides the town sheet's row header. The same choice is made in the sheet's DesignString
        ''' and through RowHeaderVisible, so all three settings agree.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Sub BuildControlSelectTownRowHeader(ByVal header As FarPoint.Web.Spread.RowHeader)
            header.Visible = False
        End Sub

        ''' <summary>
        ''' Blanks the automatic column header text and hides the header. Both also appear in the
        ''' sheet's DesignString and in its own properties.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Sub BuildControlSelectTownColumnHeader(ByVal header As FarPoint.Web.Spread.ColumnHeader)
            header.AutoText = FarPoint.Web.Spread.HeaderAutoText.Blank
            header.Visible = False
        End Sub

        ''' <summary>
        ''' Builds the single sheet of the town selection spread: two columns and one row as defined
        ''' in the XML, with hidden headers and no paging.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControlSelectTownSheet() As FarPoint.Web.Spread.SheetView
            Dim sheet As New FarPoint.Web.Spread.SheetView()
            ' The DesignString XML and the property assignments after it carry the same settings.
            ' These are sheet name shtMain, blank column header text, hidden row and column
            ' headers, page size 20, paging off, no grid lines, white background and selection
            ' colour #ccff99. Change both together so the result does not depend on which one is
            ' applied last. In the XML, column 1 is 200 wide; the ward sheet uses 350.
            sheet.DesignString = "<?xml version=""1.0"" encoding=""utf-8""?><Sheet><Data><RowHeader class=""FarPoint.Web.Spread.Model.DefaultSheetDataModel"" rows=""1"" columns=""1""><AutoCalculation>True</AutoCalculation><AutoGenerateColumns>True</AutoGenerateColumns><ReferenceStyle>A1</ReferenceStyle><Iteration>False</Iteration><MaximumIterations>1</MaximumIterations><MaximumChange>0.001</MaximumChange></RowHeader><ColumnHeader class=""FarPoint.Web.Spread.Model.DefaultSheetDataModel"" rows=""1"" columns=""2""><AutoCalculation>True</AutoCalculation><AutoGenerateColumns>True</AutoGenerateColumns><ReferenceStyle>A1</ReferenceStyle><Iteration>False</Iteration><MaximumIterations>1</MaximumIterations><MaximumChange>0.001</MaximumChange></ColumnHeader><DataArea class=""FarPoint.Web.Spread.Model.DefaultSheetDataModel"" rows=""1"" columns=""2""><AutoCalculation>False</AutoCalculation><AutoGenerateColumns>True</AutoGenerateColumns><ReferenceStyle>A1</ReferenceStyle><Iteration>False</Iteration><MaximumIterations>1</MaximumIterations><MaximumChange>0.001</MaximumChange><SheetName>shtMain</SheetName></DataArea></Data><Presentation><ActiveSkin class=""FarPoint.Web.Spread.SheetSkin""><Name>Default</Name><BackColor>Empty</BackColor><CellBackColor>Empty</CellBackColor><CellForeColor>Empty</CellForeColor><CellSpacing>0</CellSpacing><GridLines>Both</GridLines><GridLineColor>LightGray</GridLineColor><HeaderBackColor>Empty</HeaderBackColor><HeaderForeColor>Empty</HeaderForeColor><FlatColumnHeader>False</FlatColumnHeader><FlatRowHeader>False</FlatRowHeader><HeaderFontBold>False</HeaderFontBold><SelectionBackColor>LightBlue</SelectionBackColor><SelectionForeColor>Empty</SelectionForeColor><EvenRowBackColor>Empty</EvenRowBackColor><OddRowBackColor>Empty</OddRowBackColor><ShowColumnHeader>True</ShowColumnHeader><ShowRowHeader>True</ShowRowHeader></ActiveSkin><HeaderGrayAreaColor>#7aafde</HeaderGrayAreaColor><AxisModels><Row class=""FarPoint.Web.Spread.Model.DefaultSheetAxisModel"" defaultSize=""22"" orientation=""Vertical"" count=""1""><Items><Item index=""-1""><Size>22</Size></Item></Items></Row><Column class=""FarPoint.Web.Spread.Model.DefaultSheetAxisModel"" defaultSize=""90"" orientation=""Horizontal"" count=""2""><Items><Item index=""-1""><Size>90</Size><SortIndicator>Ascending</SortIndicator></Item><Item index=""1""><Size>200</Size></Item></Items></Column><RowHeaderColumn class=""FarPoint.Web.Spread.Model.DefaultSheetAxisModel"" defaultSize=""40"" orientation=""Horizontal"" count=""1""><Items><Item index=""-1""><Size>40</Size><SortIndicator>Ascending</SortIndicator></Item></Items></RowHeaderColumn><ColumnHeaderRow class=""FarPoint.Web.Spread.Model.DefaultSheetAxisModel"" defaultSize=""22"" orientation=""Vertical"" count=""1""><Items><Item index=""-1""><Size>22</Size></Item></Items></ColumnHeaderRow></AxisModels><SpanModels><ColumnHeader class=""FarPoint.Web.Spread.Model.DefaultSheetSpanModel""><CellRange Row=""0"" Column=""0"" RowCount=""1"" ColumnCount=""2"" /></ColumnHeader></SpanModels><StyleModels><RowHeader class=""FarPoint.Web.Spread.Model.DefaultSheetStyleModel"" Rows=""1"" Columns=""1""><AltRowCount>2</AltRowCount><DefaultStyle class=""FarPoint.Web.Spread.NamedStyle"" Parent=""HeaderDefault""><BackColor>Control</BackColor><Border class=""FarPoint.Web.Spread.Border"" Size=""1"" Style=""Solid""><Bottom Color=""ControlDark"" /><Left Size=""0"" /><Right Color=""ControlDark"" /><Top Size=""0"" /></Border><HorizontalAlign>Center</HorizontalAlign></DefaultStyle><ConditionalFormatCollections /></RowHeader><ColumnHeader class=""FarPoint.Web.Spread.Model.DefaultSheetStyleModel"" Rows=""1"" Columns=""2""><AltRowCount>2</AltRowCount><DefaultStyle class=""FarPoint.Web.Spread.NamedStyle"" Parent=""HeaderDefault""><BackColor>#7aafde</BackColor><Border class=""FarPoint.Web.Spread.Border"" Color=""SteelBlue"" Size=""1"" Style=""Solid""><Left Size=""0"" /><Top Size=""0"" /></Border><ForeColor>White</ForeColor><HorizontalAlign>Center</HorizontalAlign></DefaultStyle><ConditionalFormatCollections /></ColumnHeader><DataArea class=""FarPoint.Web.Spread.Model.DefaultSheetStyleModel"" Rows=""1"" Columns=""2""><AltRowCount>2</AltRowCount><DefaultStyle class=""FarPoint.Web.Spread.NamedStyle"" Parent=""DataAreaDefault"" /><AltRowStyles><AltRowStyle Index=""0"" class=""FarPoint.Web.Spread.StyleInfo""><CellType class=""FarPoint.Web.Spread.LabelCellType""><LabelCellType /></CellType></AltRowStyle><AltRowStyle Index=""1"" class=""FarPoint.Web.Spread.StyleInfo""><CellType class=""FarPoint.Web.Spread.LabelCellType""><LabelCellType /></CellType></AltRowStyle></AltRowStyles><ColumnStyles><ColumnStyle Index=""0"" class=""FarPoint.Web.Spread.StyleInfo""><CellType class=""FarPoint.Web.Spread.TextCellType""><TextCellType /></CellType><HorizontalAlign>Center</HorizontalAlign><VerticalAlign>Middle</VerticalAlign></ColumnStyle><ColumnStyle Index=""1"" class=""FarPoint.Web.Spread.StyleInfo""><CellType class=""FarPoint.Web.Spread.TextCellType""><TextCellType /></CellType><HorizontalAlign>Center</HorizontalAlign><VerticalAlign>Middle</VerticalAlign></ColumnStyle></ColumnStyles><CellStyles><CellStyle Row=""0"" Column=""0"" class=""FarPoint.Web.Spread.StyleInfo""><Border class=""FarPoint.Web.Spread.Border""><Bottom Color=""#e0e0e0"" Size=""1"" Style=""Solid"" /><Left Color=""#e0e0e0"" Size=""1"" Style=""Solid"" /><Top Color=""#e0e0e0"" Size=""1"" Style=""Solid"" /></Border></CellStyle><CellStyle Row=""0"" Column=""1"" class=""FarPoint.Web.Spread.StyleInfo""><Border class=""FarPoint.Web.Spread.Border""><Bottom Color=""#e0e0e0"" Size=""1"" Style=""Solid"" /><Right Color=""#e0e0e0"" Size=""1"" Style=""Solid"" /><Top Color=""#e0e0e0"" Size=""1"" Style=""Solid"" /></Border></CellStyle></CellStyles><ConditionalFormatCollections /></DataArea></StyleModels><MessageRowStyle class=""FarPoint.Web.Spread.Appearance""><BackColor>LightYellow</BackColor><ForeColor>Red</ForeColor></MessageRowStyle><SheetCornerStyle class=""FarPoint.Web.Spread.NamedStyle"" Parent=""HeaderDefault""><BackColor>#7aafde</BackColor><ForeColor>White</ForeColor></SheetCornerStyle><AllowLoadOnDemand>false</AllowLoadOnDemand><LoadRowIncrement >10</LoadRowIncrement ><LoadInitRowCount >30</LoadInitRowCount ><TopRow>0</TopRow></Presentation><Settings><Name>shtMain</Name><Categories><Appearance><StartingRowNumber>0</StartingRowNumber><StartingColumnNumber>0</StartingColumnNumber><ColumnHeaderAutoText>Blank</ColumnHeaderAutoText><RowHeaderVisible>False</RowHeaderVisible><ColumnHeaderVisible>False</ColumnHeaderVisible><SelectionBorder class=""FarPoint.Web.Spread.Border"" /><SelectionBackColor>#ccff99</SelectionBackColor><HeaderGrayAreaColor>#7aafde</HeaderGrayAreaColor><GridLines>None</GridLines><BackColor>White</BackColor></Appearance><Behavior><PageSize>20</PageSize><AllowPage>False</AllowPage><AllowUserFormulas>False</AllowUserFormulas></Behavior><Layout><ColumnCount>2</ColumnCount><RowCount>1</RowCount><ColumnHeaderRowCount>1</ColumnHeaderRowCount><RowHeaderColumnCount>1</RowHeaderColumnCount></Layout></Categories><ColumnHeaderRowCount>1</ColumnHeaderRowCount></Settings></Sheet>"
            sheet.SheetName = "shtMain"
            sheet.ColumnHeaderAutoText = FarPoint.Web.Spread.HeaderAutoText.Blank
            sheet.RowHeaderVisible = False
            sheet.BackColor = Color.White
            sheet.PageSize = 20
            sheet.StartingColumnNumber = 0
            sheet.StartingRowNumber = 0
            sheet.AllowUserFormulas = False
            sheet.AllowPage = False
            sheet.ColumnHeaderVisible = False
            sheet.GridLines = GridLines.None
            ' 204, 255, 153 is 0xCC, 0xFF, 0x99, which is #ccff99, the same selection colour as in
            ' the DesignString.
            sheet.SelectionBackColor = Color.FromArgb(204, 255, 153)
            ' The header builders run last, after the DesignString has been applied, so their
            ' values are the final ones for the row and column headers.
            Me.BuildControlSelectTownRowHeader(sheet.RowHeader)
            Me.BuildControlSelectTownColumnHeader(sheet.ColumnHeader)
            Return sheet
        End Function

        ''' <summary>
        ''' Creates the town sheet and appends it to the spread's own Sheets collection, which
        ''' BuildControlsprSelectTown passes in.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Sub BuildControlSelectTownSheets(ByVal sheets As FarPoint.Web.Spread.SheetViewCollection)
            Dim sheet As FarPoint.Web.Spread.SheetView = Me.BuildControlSelectTownSheet()
            sheets.Add(sheet)
        End Sub

        ''' <summary>
        ''' TabControlPolicy.Never keeps the sheet tab strip from ever being shown, so the spread
        ''' shows no sheet tab.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Sub BuildControlSelectTownTab(ByVal tab As FarPoint.Web.Spread.TabInfo)
            tab.TabControlPolicy = FarPoint.Web.Spread.TabControlPolicy.Never
        End Sub

        ''' <summary>
        ''' Sets the command bar's font flags and hides the bar. The font settings only matter if
        ''' server code later makes the bar visible.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Sub BuildControlSelectTownCommandBar(ByVal commandBar As FarPoint.Web.Spread.CommandBarInfo)
            commandBar.Font.Bold = False
            commandBar.Font.Italic = False
            commandBar.Font.Overline = False
            commandBar.Font.Strikeout = False
            commandBar.Font.Underline = False
            commandBar.Visible = False
        End Sub

        ''' <summary>
        ''' Builds the town selection spread, index 0 of vewSelectTown. It has a black, solid,
        ''' one-pixel border, one sheet, no tabs and a hidden command bar.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControlsprSelectTown() As FarPoint.Web.Spread.FpSpread
            Dim ctrl As New FarPoint.Web.Spread.FpSpread()
            Me.sprSelectTown = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "sprSelectTown"
            ctrl.BorderColor = Color.Black
            ctrl.BorderStyle = BorderStyle.Solid
            ctrl.BorderWidth = New Unit(1.0R, UnitType.Pixel)
            ' The spread-level DesignString is an empty Spread element, so all layout comes from
            ' the sheet built by BuildControlSelectTownSheet.
            ctrl.DesignString = "<?xml version=""1.0"" encoding=""utf-8""?><Spread />"
            ' Index 0 is valid only because BuildControlSelectTownSheets adds exactly one sheet.
            ctrl.ActiveSheetViewIndex = 0
            ' With HierarchicalView False, rows are shown flat and no child views are expanded.
            ctrl.HierarchicalView = False
            ctrl.TabIndex = 1
            ' cursor: hand is a value that only older Internet Explorer understands. sprList and
            ' sprOutput use the standard value pointer.
            CType(ctrl, IAttributeAccessor).SetAttribute("Style", "cursor: hand")
            ' The sheet, tab and command bar are configured through their builders after the
            ' spread's own properties are set. Each builder receives the spread's existing object,
            ' not a new one.
            Me.BuildControlSelectTownSheets(ctrl.Sheets)
            Me.BuildControlSelectTownTab(ctrl.Tab)
            Me.BuildControlSelectTownCommandBar(ctrl.CommandBar)
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the 選択 button of the town view, index 1. It has no client script, so a click
        ''' posts back at once.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControlbtnSelectDecisionTown() As Button
            Dim ctrl As New Button()
            Me.btnSelectDecisionTown = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnSelectDecisionTown"
            ctrl.Text = "選択"
            ctrl.CssClass = "cssButtonSelect"
            ' Tab order in this view: the spread 1, 選択 2, the plain ↑ and ↓ buttons written in
            ' RenderVewSelectTown 3 and 4, 選択しない 5, 戻る 6. Renumbering any one of these leaves a
            ' gap or a clash in that sequence. The ward view uses the same numbers.
            ctrl.TabIndex = 2
            ' The ward view repeats the access keys S, C and B. A MultiView renders only its
            ' active view, so the keys never appear twice on one page.
            ctrl.AccessKey = "S"
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the 選択しない button of the town view, index 2. Its tab index of 5 comes after the
        ''' two plain move buttons, which have 3 and 4.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControlbtnSelectClearTown() As Button
            Dim ctrl As New Button()
            Me.btnSelectClearTown = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnSelectClearTown"
            ctrl.Text = "選択しない"
            ctrl.CssClass = "cssButtonSelect"
            ctrl.TabIndex = 5
            ctrl.AccessKey = "C"
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the 戻る button of the town view, index 3, the last in tab order at 6.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControlbtnSelectCancelTown() As Button
            Dim ctrl As New Button()
            Me.btnSelectCancelTown = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnSelectCancelTown"
            ctrl.Text = "戻る"
            ctrl.CssClass = "cssButtonSelect"
            ctrl.TabIndex = 6
            ctrl.AccessKey = "B"
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the town selection view with four children and no literals between them, matching
        ''' the four indices RenderVewSelectTown reads.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControlvewSelectTown() As View
            Dim ctrl As New View()
            Me.vewSelectTown = ctrl
            ctrl.ID = "vewSelectTown"
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(Me.BuildControlsprSelectTown())
            parser.AddParsedSubObject(Me.BuildControlbtnSelectDecisionTown())
            parser.AddParsedSubObject(Me.BuildControlbtnSelectClearTown())
            parser.AddParsedSubObject(Me.BuildControlbtnSelectCancelTown())
            ' From here on this view renders through RenderVewSelectTown by index: 0 spread, 1 選択,
            ' 2 選択しない, 3 戻る.
            ctrl.SetRenderMethodDelegate(New RenderMethod(AddressOf Me.RenderVewSelectTown))
            Return ctrl
        End Function

        ''' <summary>
        ''' Writes the shared h1, the spread, then one div holding 選択, the two plain move buttons,
        ''' 選択しない and 戻る, in that order.
        ''' </summary>
        Private Sub RenderVewSelectTown(ByVal writer As HtmlTextWriter, ByVal parameterContainer As Control)
            writer.Write(vbCrLf & "                <h1 class=""cssTitle"">")
            writer.Write(Me.Header.Title)
            writer.Write("</h1>" & vbCrLf & "                ")
            ' The spread is written directly after the heading, outside the button div.
            parameterContainer.Controls(0).RenderControl(writer)
            writer.Write(vbCrLf & "                <div class=""cssSelectButtonBase"">" & vbCrLf & "                    ")
            parameterContainer.Controls(1).RenderControl(writer)
            ' Plain HTML buttons, not server controls, so they raise no server events. A button
            ' element without a type attribute inside a form submits the form, so a click posts
            ' back unless client script stops it.
            writer.Write("<button id=""btnSelectTownUp"" class=""cssButtonSelectMove"" tabindex=""3"">↑</button><button id=""btnSelectTownDown"" class=""cssButtonSelectMove"" tabindex=""4"">↓</button>")
            ' 選択しない and 戻る follow the move buttons with no separator, inside the same
            ' cssSelectButtonBase div.
            parameterContainer.Controls(2).RenderControl(writer)
            parameterContainer.Controls(3).RenderControl(writer)
            writer.Write(vbCrLf & "                </div>" & vbCrLf & "            ")
        End Sub

        ''' <summary>
        ''' Hides the ward sheet's row header, as the town builder does for its sheet.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Sub BuildControlSelectWardRowHeader(ByVal header As FarPoint.Web.Spread.RowHeader)
            header.Visible = False
        End Sub

        ''' <summary>
        ''' Makes the same two settings as the town header builder, in the other order. The two
        ''' settings are independent, so the order does not matter.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Sub BuildControlSelectWardColumnHeader(ByVal header As FarPoint.Web.Spread.ColumnHeader)
            header.Visible = False
            header.AutoText = FarPoint.Web.Spread.HeaderAutoText.Blank
        End Sub

        ''' <summary>
        ''' Builds the single sheet of the ward selection spread. Its settings match the town sheet
        ''' apart from the width of column 1.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControlSelectWardSheet() As FarPoint.Web.Spread.SheetView
            Dim sheet As New FarPoint.Web.Spread.SheetView()
            ' Here these four properties are set before the DesignString, while the town sheet
            ' sets them after. The XML holds the same values, so the order makes no difference as
            ' long as the two stay equal.
            sheet.ColumnHeaderAutoText = FarPoint.Web.Spread.HeaderAutoText.Blank
            sheet.RowHeaderVisible = False
            sheet.AllowPage = False
            sheet.ColumnHeaderVisible = False
            ' Same layout as the town sheet, except that column 1 is 350 wide instead of 200.
            sheet.DesignString = "<?xml version=""1.0"" encoding=""utf-8""?><Sheet><Data><RowHeader class=""FarPoint.Web.Spread.Model.DefaultSheetDataModel"" rows=""1"" columns=""1""><AutoCalculation>True</AutoCalculation><AutoGenerateColumns>True</AutoGenerateColumns><ReferenceStyle>A1</ReferenceStyle><Iteration>False</Iteration><MaximumIterations>1</MaximumIterations><MaximumChange>0.001</MaximumChange></RowHeader><ColumnHeader class=""FarPoint.Web.Spread.Model.DefaultSheetDataModel"" rows=""1"" columns=""2""><AutoCalculation>True</AutoCalculation><AutoGenerateColumns>True</AutoGenerateColumns><ReferenceStyle>A1</ReferenceStyle><Iteration>False</Iteration><MaximumIterations>1</MaximumIterations><MaximumChange>0.001</MaximumChange></ColumnHeader><DataArea class=""FarPoint.Web.Spread.Model.DefaultSheetDataModel"" rows=""1"" columns=""2""><AutoCalculation>False</AutoCalculation><AutoGenerateColumns>True</AutoGenerateColumns><ReferenceStyle>A1</ReferenceStyle><Iteration>False</Iteration><MaximumIterations>1</MaximumIterations><MaximumChange>0.001</MaximumChange><SheetName>shtMain</SheetName></DataArea></Data><Presentation><ActiveSkin class=""FarPoint.Web.Spread.SheetSkin""><Name>Default</Name><BackColor>Empty</BackColor><CellBackColor>Empty</CellBackColor><CellForeColor>Empty</CellForeColor><CellSpacing>0</CellSpacing><GridLines>Both</GridLines><GridLineColor>LightGray</GridLineColor><HeaderBackColor>Empty</HeaderBackColor><HeaderForeColor>Empty</HeaderForeColor><FlatColumnHeader>False</FlatColumnHeader><FlatRowHeader>False</FlatRowHeader><HeaderFontBold>False</HeaderFontBold><SelectionBackColor>LightBlue</SelectionBackColor><SelectionForeColor>Empty</SelectionForeColor><EvenRowBackColor>Empty</EvenRowBackColor><OddRowBackColor>Empty</OddRowBackColor><ShowColumnHeader>True</ShowColumnHeader><ShowRowHeader>True</ShowRowHeader></ActiveSkin><HeaderGrayAreaColor>#7aafde</HeaderGrayAreaColor><AxisModels><Row class=""FarPoint.Web.Spread.Model.DefaultSheetAxisModel"" defaultSize=""22"" orientation=""Vertical"" count=""1""><Items><Item index=""-1""><Size>22</Size></Item></Items></Row><Column class=""FarPoint.Web.Spread.Model.DefaultSheetAxisModel"" defaultSize=""90"" orientation=""Horizontal"" count=""2""><Items><Item index=""-1""><Size>90</Size><SortIndicator>Ascending</SortIndicator></Item><Item index=""1""><Size>350</Size></Item></Items></Column><RowHeaderColumn class=""FarPoint.Web.Spread.Model.DefaultSheetAxisModel"" defaultSize=""40"" orientation=""Horizontal"" count=""1""><Items><Item index=""-1""><Size>40</Size><SortIndicator>Ascending</SortIndicator></Item></Items></RowHeaderColumn><ColumnHeaderRow class=""FarPoint.Web.Spread.Model.DefaultSheetAxisModel"" defaultSize=""22"" orientation=""Vertical"" count=""1""><Items><Item index=""-1""><Size>22</Size></Item></Items></ColumnHeaderRow></AxisModels><SpanModels><ColumnHeader class=""FarPoint.Web.Spread.Model.DefaultSheetSpanModel""><CellRange Row=""0"" Column=""0"" RowCount=""1"" ColumnCount=""2"" /></ColumnHeader></SpanModels><StyleModels><RowHeader class=""FarPoint.Web.Spread.Model.DefaultSheetStyleModel"" Rows=""1"" Columns=""1""><AltRowCount>2</AltRowCount><DefaultStyle class=""FarPoint.Web.Spread.NamedStyle"" Parent=""HeaderDefault""><BackColor>Control</BackColor><Border class=""FarPoint.Web.Spread.Border"" Size=""1"" Style=""Solid""><Bottom Color=""ControlDark"" /><Left Size=""0"" /><Right Color=""ControlDark"" /><Top Size=""0"" /></Border><HorizontalAlign>Center</HorizontalAlign></DefaultStyle><ConditionalFormatCollections /></RowHeader><ColumnHeader class=""FarPoint.Web.Spread.Model.DefaultSheetStyleModel"" Rows=""1"" Columns=""2""><AltRowCount>2</AltRowCount><DefaultStyle class=""FarPoint.Web.Spread.NamedStyle"" Parent=""HeaderDefault""><BackColor>#7aafde</BackColor><Border class=""FarPoint.Web.Spread.Border"" Color=""SteelBlue"" Size=""1"" Style=""Solid""><Left Size=""0"" /><Top Size=""0"" /></Border><ForeColor>White</ForeColor><HorizontalAlign>Center</HorizontalAlign></DefaultStyle><ConditionalFormatCollections /></ColumnHeader><DataArea class=""FarPoint.Web.Spread.Model.DefaultSheetStyleModel"" Rows=""1"" Columns=""2""><AltRowCount>2</AltRowCount><DefaultStyle class=""FarPoint.Web.Spread.NamedStyle"" Parent=""DataAreaDefault"" /><AltRowStyles><AltRowStyle Index=""0"" class=""FarPoint.Web.Spread.StyleInfo""><CellType class=""FarPoint.Web.Spread.LabelCellType""><LabelCellType /></CellType></AltRowStyle><AltRowStyle Index=""1"" class=""FarPoint.Web.Spread.StyleInfo""><CellType class=""FarPoint.Web.Spread.LabelCellType""><LabelCellType /></CellType></AltRowStyle></AltRowStyles><ColumnStyles><ColumnStyle Index=""0"" class=""FarPoint.Web.Spread.StyleInfo""><CellType class=""FarPoint.Web.Spread.TextCellType""><TextCellType /></CellType><HorizontalAlign>Center</HorizontalAlign><VerticalAlign>Middle</VerticalAlign></ColumnStyle><ColumnStyle Index=""1"" class=""FarPoint.Web.Spread.StyleInfo""><CellType class=""FarPoint.Web.Spread.TextCellType""><TextCellType /></CellType><HorizontalAlign>Center</HorizontalAlign><VerticalAlign>Middle</VerticalAlign></ColumnStyle></ColumnStyles><CellStyles><CellStyle Row=""0"" Column=""0"" class=""FarPoint.Web.Spread.StyleInfo""><Border class=""FarPoint.Web.Spread.Border""><Bottom Color=""#e0e0e0"" Size=""1"" Style=""Solid"" /><Left Color=""#e0e0e0"" Size=""1"" Style=""Solid"" /><Top Color=""#e0e0e0"" Size=""1"" Style=""Solid"" /></Border></CellStyle><CellStyle Row=""0"" Column=""1"" class=""FarPoint.Web.Spread.StyleInfo""><Border class=""FarPoint.Web.Spread.Border""><Bottom Color=""#e0e0e0"" Size=""1"" Style=""Solid"" /><Right Color=""#e0e0e0"" Size=""1"" Style=""Solid"" /><Top Color=""#e0e0e0"" Size=""1"" Style=""Solid"" /></Border></CellStyle></CellStyles><ConditionalFormatCollections /></DataArea></StyleModels><MessageRowStyle class=""FarPoint.Web.Spread.Appearance""><BackColor>LightYellow</BackColor><ForeColor>Red</ForeColor></MessageRowStyle><SheetCornerStyle class=""FarPoint.Web.Spread.NamedStyle"" Parent=""HeaderDefault""><BackColor>#7aafde</BackColor><ForeColor>White</ForeColor></SheetCornerStyle><AllowLoadOnDemand>false</AllowLoadOnDemand><LoadRowIncrement >10</LoadRowIncrement ><LoadInitRowCount >30</LoadInitRowCount ><TopRow>0</TopRow></Presentation><Settings><Name>shtMain</Name><Categories><Appearance><StartingRowNumber>0</StartingRowNumber><StartingColumnNumber>0</StartingColumnNumber><ColumnHeaderAutoText>Blank</ColumnHeaderAutoText><RowHeaderVisible>False</RowHeaderVisible><ColumnHeaderVisible>False</ColumnHeaderVisible><SelectionBorder class=""FarPoint.Web.Spread.Border"" /><SelectionBackColor>#ccff99</SelectionBackColor><HeaderGrayAreaColor>#7aafde</HeaderGrayAreaColor><GridLines>None</GridLines><BackColor>White</BackColor></Appearance><Behavior><PageSize>20</PageSize><AllowPage>False</AllowPage><AllowUserFormulas>False</AllowUserFormulas></Behavior><Layout><ColumnCount>2</ColumnCount><RowCount>1</RowCount><ColumnHeaderRowCount>1</ColumnHeaderRowCount><RowHeaderColumnCount>1</RowHeaderColumnCount></Layout></Categories><ColumnHeaderRowCount>1</ColumnHeaderRowCount></Settings></Sheet>"
            sheet.SheetName = "shtMain"
            sheet.StartingRowNumber = 0
            sheet.BackColor = Color.White
            sheet.StartingColumnNumber = 0
            sheet.AllowUserFormulas = False
            sheet.PageSize = 20
            sheet.GridLines = GridLines.None
            ' #ccff99 again (204, 255, 153), matching the DesignString and the other three sheets.
            sheet.SelectionBackColor = Color.FromArgb(204, 255, 153)
            ' As on the town sheet, the header builders run after the DesignString, so their
            ' settings are the final ones.
            Me.BuildControlSelectWardRowHeader(sheet.RowHeader)
            Me.BuildControlSelectWardColumnHeader(sheet.ColumnHeader)
            Return sheet
        End Function

        ''' <summary>
        ''' Appends the ward sheet to the spread's own Sheets collection, the only sheet it will
        ''' hold.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Sub BuildControlSelectWardSheets(ByVal sheets As FarPoint.Web.Spread.SheetViewCollection)
            Dim sheet As FarPoint.Web.Spread.SheetView = Me.BuildControlSelectWardSheet()
            sheets.Add(sheet)
        End Sub

        ''' <summary>
        ''' Keeps the ward spread's sheet tabs hidden, as on the town spread.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Sub BuildControlSelectWardTab(ByVal tab As FarPoint.Web.Spread.TabInfo)
            tab.TabControlPolicy = FarPoint.Web.Spread.TabControlPolicy.Never
        End Sub

        ''' <summary>
        ''' Hides the command bar first and then sets the font flags. The order differs from the
        ''' town builder, but each line sets a separate property.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Sub BuildControlSelectWardCommandBar(ByVal commandBar As FarPoint.Web.Spread.CommandBarInfo)
            commandBar.Visible = False
            commandBar.Font.Italic = False
            commandBar.Font.Strikeout = False
            commandBar.Font.Underline = False
            commandBar.Font.Overline = False
            commandBar.Font.Bold = False
        End Sub

        ''' <summary>
        ''' Builds the ward selection spread with the same property values as sprSelectTown,
        ''' assigned in a different order. The values, not the order, decide the result.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControlsprSelectWard() As FarPoint.Web.Spread.FpSpread
            Dim ctrl As New FarPoint.Web.Spread.FpSpread()
            Me.sprSelectWard = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "sprSelectWard"
            ctrl.TabIndex = 1
            ctrl.HierarchicalView = False
            ' Index 0 refers to the one sheet added by BuildControlSelectWardSheets.
            ctrl.ActiveSheetViewIndex = 0
            ctrl.DesignString = "<?xml version=""1.0"" encoding=""utf-8""?><Spread />"
            ctrl.BorderWidth = New Unit(1.0R, UnitType.Pixel)
            ctrl.BorderStyle = BorderStyle.Solid
            ctrl.BorderColor = Color.Black
            ' Uses the same cursor value as the town spread, which sprList and sprOutput do not.
            CType(ctrl, IAttributeAccessor).SetAttribute("Style", "cursor: hand")
            Me.BuildControlSelectWardSheets(ctrl.Sheets)
            Me.BuildControlSelectWardTab(ctrl.Tab)
            Me.BuildControlSelectWardCommandBar(ctrl.CommandBar)
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the 選択 button of the ward view, index 1, with the same tab index and access key
        ''' as its town counterpart.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControlbtnSelectDecisionWard() As Button
            Dim ctrl As New Button()
            Me.btnSelectDecisionWard = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnSelectDecisionWard"
            ctrl.Text = "選択"
            ctrl.CssClass = "cssButtonSelect"
            ctrl.TabIndex = 2
            ctrl.AccessKey = "S"
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the 選択しない button of the ward view, index 2, tab index 5.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControlbtnSelectClearWard() As Button
            Dim ctrl As New Button()
            Me.btnSelectClearWard = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnSelectClearWard"
            ctrl.Text = "選択しない"
            ctrl.CssClass = "cssButtonSelect"
            ctrl.TabIndex = 5
            ctrl.AccessKey = "C"
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the 戻る button of the ward view, index 3, tab index 6.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControlbtnSelectCancelWard() As Button
            Dim ctrl As New Button()
            Me.btnSelectCancelWard = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnSelectCancelWard"
            ctrl.Text = "戻る"
            ctrl.CssClass = "cssButtonSelect"
            ctrl.TabIndex = 6
            ctrl.AccessKey = "B"
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the ward selection view with the same four-child layout as the town view.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControlvewSelectWard() As View
            Dim ctrl As New View()
            Me.vewSelectWard = ctrl
            ctrl.ID = "vewSelectWard"
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(Me.BuildControlsprSelectWard())
            parser.AddParsedSubObject(Me.BuildControlbtnSelectDecisionWard())
            parser.AddParsedSubObject(Me.BuildControlbtnSelectClearWard())
            parser.AddParsedSubObject(Me.BuildControlbtnSelectCancelWard())
            ' Renders through RenderVewSelectWard by the same index layout as the town view: 0
            ' spread, 1 選択, 2 選択しない, 3 戻る.
            ctrl.SetRenderMethodDelegate(New RenderMethod(AddressOf Me.RenderVewSelectWard))
            Return ctrl
        End Function

        ''' <summary>
        ''' Writes the same markup as RenderVewSelectTown. Only the ids of the two plain move
        ''' buttons differ.
        ''' </summary>
        Private Sub RenderVewSelectWard(ByVal writer As HtmlTextWriter, ByVal parameterContainer As Control)
            writer.Write(vbCrLf & "                <h1 class=""cssTitle"">")
            writer.Write(Me.Header.Title)
            writer.Write("</h1>" & vbCrLf & "                ")
            parameterContainer.Controls(0).RenderControl(writer)
            writer.Write(vbCrLf & "                <div class=""cssSelectButtonBase"">" & vbCrLf & "                    ")
            parameterContainer.Controls(1).RenderControl(writer)
            ' Plain submit-type buttons, like the ↑ and ↓ buttons on the town view. Their tab
            ' indices 3 and 4 fill the gap between 選択 and 選択しない.
            writer.Write("<button id=""btnSelectWardUp"" class=""cssButtonSelectMove"" tabindex=""3"">↑</button><button id=""btnSelectWardDown"" class=""cssButtonSelectMove"" tabindex=""4"">↓</button>")
            parameterContainer.Controls(2).RenderControl(writer)
            parameterContainer.Controls(3).RenderControl(writer)
            writer.Write(vbCrLf & "                </div>" & vbCrLf & "            ")
        End Sub

        ''' <summary>
        ''' Builds the th cell of the birth-date row. HtmlTableCell("th") renders a header cell, and
        ''' its label is a fixed literal.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControlAgeHeaderCell() As HtmlTableCell
            Dim cell As New HtmlTableCell("th")
            Dim parser As IParserAccessor = cell
            parser.AddParsedSubObject(New LiteralControl("生年月日"))
            Return cell
        End Function

        ''' <summary>
        ''' Builds ltrAge, the value holder of the birth-date row. A Literal writes Text without
        ''' HTML encoding in its default mode and keeps Text in view state. Until server code sets
        ''' it, the td is empty.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControlltrAge() As Literal
            Dim ctrl As New Literal()
            Me.ltrAge = ctrl
            ctrl.ID = "ltrAge"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildControlAgeValueCell() As HtmlTableCell
            Dim cell As New HtmlTableCell("td")
            Dim parser As IParserAccessor = cell
            parser.AddParsedSubObject(Me.BuildControlltrAge())
            Return cell
        End Function

        ''' <summary>
        ''' Adds th and then td, so in each condition row the label comes before the value.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Sub BuildControlAgeCells(ByVal cells As HtmlTableCellCollection)
            cells.Add(Me.BuildControlAgeHeaderCell())
            cells.Add(Me.BuildControlAgeValueCell())
        End Sub

        <DebuggerNonUserCode()>
        Private Function BuildControltrAge() As HtmlTableRow
            Dim ctrl As New HtmlTableRow()
            ' Each condition row has its own ID and field, so server code can reach the whole row,
            ' not just its Literal.
            Me.trAge = ctrl
            ctrl.ID = "trAge"
            Me.BuildControlAgeCells(ctrl.Cells)
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the th cell of the sex row, labelled 性別.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControlSexHeaderCell() As HtmlTableCell
            Dim cell As New HtmlTableCell("th")
            Dim parser As IParserAccessor = cell
            parser.AddParsedSubObject(New LiteralControl("性別"))
            Return cell
        End Function

        ''' <summary>
        ''' Builds ltrSex, empty until server code sets it, like every ltr literal in the condition
        ''' table.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControlltrSex() As Literal
            Dim ctrl As New Literal()
            Me.ltrSex = ctrl
            ctrl.ID = "ltrSex"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildControlSexValueCell() As HtmlTableCell
            Dim cell As New HtmlTableCell("td")
            Dim parser As IParserAccessor = cell
            parser.AddParsedSubObject(Me.BuildControlltrSex())
            Return cell
        End Function

        ''' <summary>
        ''' Same th-then-td order as the birth-date row.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Sub BuildControlSexCells(ByVal cells As HtmlTableCellCollection)
            cells.Add(Me.BuildControlSexHeaderCell())
            cells.Add(Me.BuildControlSexValueCell())
        End Sub

        ''' <summary>
        ''' Builds trSex, index 1 of vewMain, with its own field so the whole row can be hidden or
        ''' changed.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControltrSex() As HtmlTableRow
            Dim ctrl As New HtmlTableRow()
            Me.trSex = ctrl
            ctrl.ID = "trSex"
            Me.BuildControlSexCells(ctrl.Cells)
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the th cell of the address row, labelled 住所.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControlAddressHeaderCell() As HtmlTableCell
            Dim cell As New HtmlTableCell("th")
            Dim parser As IParserAccessor = cell
            parser.AddParsedSubObject(New LiteralControl("住所"))
            Return cell
        End Function

        ''' <summary>
        ''' Builds ltrAddress, the value holder of the address row.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControlltrAddress() As Literal
            Dim ctrl As New Literal()
            Me.ltrAddress = ctrl
            ctrl.ID = "ltrAddress"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildControlAddressValueCell() As HtmlTableCell
            Dim cell As New HtmlTableCell("td")
            Dim parser As IParserAccessor = cell
            parser.AddParsedSubObject(Me.BuildControlltrAddress())
            Return cell
        End Function

        <DebuggerNonUserCode()>
        Private Sub BuildControlAddressCells(ByVal cells As HtmlTableCellCollection)
            cells.Add(Me.BuildControlAddressHeaderCell())
            cells.Add(Me.BuildControlAddressValueCell())
        End Sub

        ''' <summary>
        ''' Builds trAddress, index 2 of vewMain.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControltrAddress() As HtmlTableRow
            Dim ctrl As New HtmlTableRow()
            Me.trAddress = ctrl
            ctrl.ID = "trAddress"
            Me.BuildControlAddressCells(ctrl.Cells)
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the th cell of the district row, labelled 投票区.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControlWardHeaderCell() As HtmlTableCell
            Dim cell As New HtmlTableCell("th")
            Dim parser As IParserAccessor = cell
            parser.AddParsedSubObject(New LiteralControl("投票区"))
            Return cell
        End Function

        ''' <summary>
        ''' Builds ltrWard, the value holder of the district row.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControlltrWard() As Literal
            Dim ctrl As New Literal()
            Me.ltrWard = ctrl
            ctrl.ID = "ltrWard"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildControlWardValueCell() As HtmlTableCell
            Dim cell As New HtmlTableCell("td")
            Dim parser As IParserAccessor = cell
            parser.AddParsedSubObject(Me.BuildControlltrWard())
            Return cell
        End Function

        <DebuggerNonUserCode()>
        Private Sub BuildControlWardCells(ByVal cells As HtmlTableCellCollection)
            cells.Add(Me.BuildControlWardHeaderCell())
            cells.Add(Me.BuildControlWardValueCell())
        End Sub

        ''' <summary>
        ''' Builds trWard, index 3 of vewMain.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControltrWard() As HtmlTableRow
            Dim ctrl As New HtmlTableRow()
            Me.trWard = ctrl
            ctrl.ID = "trWard"
            Me.BuildControlWardCells(ctrl.Cells)
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the th cell of the その他 row.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControlOtherHeaderCell() As HtmlTableCell
            Dim cell As New HtmlTableCell("th")
            Dim parser As IParserAccessor = cell
            parser.AddParsedSubObject(New LiteralControl("その他"))
            Return cell
        End Function

        ''' <summary>
        ''' Builds ltrOther, the value holder of the その他 row.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControlltrOther() As Literal
            Dim ctrl As New Literal()
            Me.ltrOther = ctrl
            ctrl.ID = "ltrOther"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildControlOtherValueCell() As HtmlTableCell
            Dim cell As New HtmlTableCell("td")
            Dim parser As IParserAccessor = cell
            parser.AddParsedSubObject(Me.BuildControlltrOther())
            Return cell
        End Function

        <DebuggerNonUserCode()>
        Private Sub BuildControlOtherCells(ByVal cells As HtmlTableCellCollection)
            cells.Add(Me.BuildControlOtherHeaderCell())
            cells.Add(Me.BuildControlOtherValueCell())
        End Sub

        ''' <summary>
        ''' Builds trOther, index 4 of vewMain.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControltrOther() As HtmlTableRow
            Dim ctrl As New HtmlTableRow()
            Me.trOther = ctrl
            ctrl.ID = "trOther"
            Me.BuildControlOtherCells(ctrl.Cells)
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the th cell of the count row, labelled 抽出人数.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControlGetCountHeaderCell() As HtmlTableCell
            Dim cell As New HtmlTableCell("th")
            Dim parser As IParserAccessor = cell
            parser.AddParsedSubObject(New LiteralControl("抽出人数"))
            Return cell
        End Function

        ''' <summary>
        ''' Builds ltrGetCount, the value holder of the count row.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControlltrGetCount() As Literal
            Dim ctrl As New Literal()
            Me.ltrGetCount = ctrl
            ctrl.ID = "ltrGetCount"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildControlGetCountValueCell() As HtmlTableCell
            Dim cell As New HtmlTableCell("td")
            Dim parser As IParserAccessor = cell
            parser.AddParsedSubObject(Me.BuildControlltrGetCount())
            Return cell
        End Function

        <DebuggerNonUserCode()>
        Private Sub BuildControlGetCountCells(ByVal cells As HtmlTableCellCollection)
            cells.Add(Me.BuildControlGetCountHeaderCell())
            cells.Add(Me.BuildControlGetCountValueCell())
        End Sub

        ''' <summary>
        ''' Builds trGetCount, index 5 of vewMain.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControltrGetCount() As HtmlTableRow
            Dim ctrl As New HtmlTableRow()
            Me.trGetCount = ctrl
            ctrl.ID = "trGetCount"
            Me.BuildControlGetCountCells(ctrl.Cells)
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the th cell of the start row, labelled 抽出開始.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControlGetStartHeaderCell() As HtmlTableCell
            Dim cell As New HtmlTableCell("th")
            Dim parser As IParserAccessor = cell
            parser.AddParsedSubObject(New LiteralControl("抽出開始"))
            Return cell
        End Function

        ''' <summary>
        ''' Builds ltrGetStart, the value holder of the start row.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControlltrGetStart() As Literal
            Dim ctrl As New Literal()
            Me.ltrGetStart = ctrl
            ctrl.ID = "ltrGetStart"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildControlGetStartValueCell() As HtmlTableCell
            Dim cell As New HtmlTableCell("td")
            Dim parser As IParserAccessor = cell
            parser.AddParsedSubObject(Me.BuildControlltrGetStart())
            Return cell
        End Function

        <DebuggerNonUserCode()>
        Private Sub BuildControlGetStartCells(ByVal cells As HtmlTableCellCollection)
            cells.Add(Me.BuildControlGetStartHeaderCell())
            cells.Add(Me.BuildControlGetStartValueCell())
        End Sub

        ''' <summary>
        ''' Builds trGetStart, index 6 of vewMain. It is added before trGetSkip, so the result table
        ''' lists 抽出開始 above 抽出間隔. The search form has the reverse order, with the interval at
        ''' indices 22–24 before the start at 25–27.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControltrGetStart() As HtmlTableRow
            Dim ctrl As New HtmlTableRow()
            Me.trGetStart = ctrl
            ctrl.ID = "trGetStart"
            Me.BuildControlGetStartCells(ctrl.Cells)
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the th cell of the interval row, labelled 抽出間隔.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControlGetSkipHeaderCell() As HtmlTableCell
            Dim cell As New HtmlTableCell("th")
            Dim parser As IParserAccessor = cell
            parser.AddParsedSubObject(New LiteralControl("抽出間隔"))
            Return cell
        End Function

        ''' <summary>
        ''' Builds ltrGetSkip, the value holder of the interval row.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControlltrGetSkip() As Literal
            Dim ctrl As New Literal()
            Me.ltrGetSkip = ctrl
            ctrl.ID = "ltrGetSkip"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildControlGetSkipValueCell() As HtmlTableCell
            Dim cell As New HtmlTableCell("td")
            Dim parser As IParserAccessor = cell
            parser.AddParsedSubObject(Me.BuildControlltrGetSkip())
            Return cell
        End Function

        <DebuggerNonUserCode()>
        Private Sub BuildControlGetSkipCells(ByVal cells As HtmlTableCellCollection)
            cells.Add(Me.BuildControlGetSkipHeaderCell())
            cells.Add(Me.BuildControlGetSkipValueCell())
        End Sub

        ''' <summary>
        ''' Builds trGetSkip, index 7, the last condition row inside tbody.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControltrGetSkip() As HtmlTableRow
            Dim ctrl As New HtmlTableRow()
            Me.trGetSkip = ctrl
            ctrl.ID = "trGetSkip"
            Me.BuildControlGetSkipCells(ctrl.Cells)
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the file output button, index 8 of vewMain, first in divButtonBase's first p.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControlbtnOutputFile() As Button
            Dim ctrl As New Button()
            Me.btnOutputFile = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnOutputFile"
            ctrl.Text = "ファイル出力"
            ctrl.CssClass = "cssButton"
            ' No return, so the postback always goes ahead after fncShowWaitOutPut runs, whatever
            ' it returns.
            ctrl.OnClientClick = "javascript:fncShowWaitOutPut();"
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the 休止 button, index 9. It shares cssSubmit with the end buttons, so it is styled
        ''' like them rather than like ファイル出力.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControlbtnPause() As Button
            Dim ctrl As New Button()
            Me.btnPause = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnPause"
            ctrl.Text = "休止"
            ctrl.CssClass = "cssSubmit"
            ' No return here either, so 休止 always posts back once the script has run.
            ctrl.OnClientClick = "javascript:fncShowWaitAndListScrollSave();"
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the result view's end button, index 10. It uses the same return-style fncAskEnd
        ''' script and class as btnEnd, so either end button can be cancelled in the browser.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControlbtnEnd2() As Button
            Dim ctrl As New Button()
            Me.btnEnd2 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnEnd2"
            ctrl.Text = "終了"
            ctrl.CssClass = "cssSubmit"
            ctrl.OnClientClick = "javascript:return fncAskEnd();"
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the 条件指定 button, index 11, the only server button in divButtonBase's second p.
        ''' There is no return in the script, so the postback always follows fncShowWait.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControlbtnInputSearch() As Button
            Dim ctrl As New Button()
            Me.btnInputSearch = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnInputSearch"
            ctrl.Text = "条件指定"
            ctrl.CssClass = "cssButton"
            ctrl.OnClientClick = "javascript:fncShowWait();"
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds ltrCount, index 12. RenderVewMain writes it between 該当人数： and 人.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControlltrCount() As Literal
            Dim ctrl As New Literal()
            Me.ltrCount = ctrl
            ctrl.ID = "ltrCount"
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the previous-page button. The @ in its text renders as written unless server code
        ''' changes Text.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControlbtnListPagePrev() As Button
            Dim ctrl As New Button()
            Me.btnListPagePrev = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnListPagePrev"
            ctrl.CssClass = "cssButtonDE"
            ' A disabled Button renders the disabled attribute and cannot be clicked. Both paging
            ' buttons stay inactive until server code enables them, and their panel starts hidden
            ' as well.
            ctrl.Enabled = False
            ctrl.Text = "前の@件"
            ctrl.OnClientClick = "javascript:fncShowWait();"
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the next-page button. It is disabled like the previous-page button, and the same
        ''' wait script runs before its postback.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControlbtnListPageNext() As Button
            Dim ctrl As New Button()
            Me.btnListPageNext = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnListPageNext"
            ctrl.CssClass = "cssButtonDE"
            ctrl.Enabled = False
            ctrl.Text = "次の@件"
            ctrl.OnClientClick = "javascript:fncShowWait();"
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the paging panel, index 13. No CssClass is set, so its div renders with no class
        ''' attribute.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControlpnlListMovePage() As Panel
            Dim ctrl As New Panel()
            Me.pnlListMovePage = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "pnlListMovePage"
            ' Hidden until server code shows it. The two paging buttons inside it render nothing
            ' until then.
            ctrl.Visible = False
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        "))
            parser.AddParsedSubObject(Me.BuildControlbtnListPagePrev())
            parser.AddParsedSubObject(Me.BuildControlbtnListPageNext())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    "))
            Return ctrl
        End Function

        ''' <summary>
        ''' Hides the list sheet's row header, which also matches RowHeaderVisible False on the
        ''' sheet.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Sub BuildControlListRowHeader(ByVal header As FarPoint.Web.Spread.RowHeader)
            header.Visible = False
        End Sub

        ''' <summary>
        ''' Sets only the blank automatic text. The list sheet's column header stays visible, unlike
        ''' on the two selection sheets.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Sub BuildControlListColumnHeader(ByVal header As FarPoint.Web.Spread.ColumnHeader)
            header.AutoText = FarPoint.Web.Spread.HeaderAutoText.Blank
        End Sub

        ''' <summary>
        ''' Builds the single sheet of the result list spread. The XML defines one column and one
        ''' row, so any other size has to be set by server code after construction.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControlListSheet() As FarPoint.Web.Spread.SheetView
            Dim sheet As New FarPoint.Web.Spread.SheetView()
            sheet.AllowPage = False
            sheet.AllowUserFormulas = False
            sheet.BackColor = Color.White
            sheet.ColumnHeaderAutoText = FarPoint.Web.Spread.HeaderAutoText.Blank
            sheet.DesignString = "<?xml version=""1.0"" encoding=""utf-8""?><Sheet><Data><RowHeader class=""FarPoint.Web.Spread.Model.DefaultSheetDataModel"" rows=""1"" columns=""1""><AutoCalculation>True</AutoCalculation><AutoGenerateColumns>True</AutoGenerateColumns><ReferenceStyle>A1</ReferenceStyle><Iteration>False</Iteration><MaximumIterations>1</MaximumIterations><MaximumChange>0.001</MaximumChange></RowHeader><ColumnHeader class=""FarPoint.Web.Spread.Model.DefaultSheetDataModel"" rows=""1"" columns=""1""><AutoCalculation>True</AutoCalculation><AutoGenerateColumns>True</AutoGenerateColumns><ReferenceStyle>A1</ReferenceStyle><Iteration>False</Iteration><MaximumIterations>1</MaximumIterations><MaximumChange>0.001</MaximumChange></ColumnHeader><DataArea class=""FarPoint.Web.Spread.Model.DefaultSheetDataModel"" rows=""1"" columns=""1""><AutoCalculation>True</AutoCalculation><AutoGenerateColumns>True</AutoGenerateColumns><ReferenceStyle>A1</ReferenceStyle><Iteration>False</Iteration><MaximumIterations>1</MaximumIterations><MaximumChange>0.001</MaximumChange><SheetName>shtMain</SheetName></DataArea></Data><Presentation><ActiveSkin class=""FarPoint.Web.Spread.SheetSkin""><Name>Default</Name><BackColor>Empty</BackColor><CellBackColor>Empty</CellBackColor><CellForeColor>Empty</CellForeColor><CellSpacing>0</CellSpacing><GridLines>Both</GridLines><GridLineColor>LightGray</GridLineColor><HeaderBackColor>Empty</HeaderBackColor><HeaderForeColor>Empty</HeaderForeColor><FlatColumnHeader>False</FlatColumnHeader><FlatRowHeader>False</FlatRowHeader><HeaderFontBold>False</HeaderFontBold><SelectionBackColor>LightBlue</SelectionBackColor><SelectionForeColor>Empty</SelectionForeColor><EvenRowBackColor>Empty</EvenRowBackColor><OddRowBackColor>Empty</OddRowBackColor><ShowColumnHeader>True</ShowColumnHeader><ShowRowHeader>True</ShowRowHeader></ActiveSkin><HeaderGrayAreaColor>Empty</HeaderGrayAreaColor><AxisModels><Row class=""FarPoint.Web.Spread.Model.DefaultSheetAxisModel"" defaultSize=""22"" orientation=""Vertical"" count=""1""><Items><Item index=""-1""><Size>22</Size></Item></Items></Row><Column class=""FarPoint.Web.Spread.Model.DefaultSheetAxisModel"" defaultSize=""90"" orientation=""Horizontal"" count=""1""><Items><Item index=""-1""><Size>90</Size><SortIndicator>Ascending</SortIndicator></Item></Items></Column><RowHeaderColumn class=""FarPoint.Web.Spread.Model.DefaultSheetAxisModel"" defaultSize=""40"" orientation=""Horizontal"" count=""1""><Items><Item index=""-1""><Size>40</Size><SortIndicator>Ascending</SortIndicator></Item></Items></RowHeaderColumn><ColumnHeaderRow class=""FarPoint.Web.Spread.Model.DefaultSheetAxisModel"" defaultSize=""22"" orientation=""Vertical"" count=""1""><Items><Item index=""-1""><Size>22</Size></Item></Items></ColumnHeaderRow></AxisModels><StyleModels><RowHeader class=""FarPoint.Web.Spread.Model.DefaultSheetStyleModel"" Rows=""1"" Columns=""1""><AltRowCount>2</AltRowCount><DefaultStyle class=""FarPoint.Web.Spread.NamedStyle"" Parent=""HeaderDefault""><BackColor>Control</BackColor><Border class=""FarPoint.Web.Spread.Border"" Size=""1"" Style=""Solid""><Left Size=""0"" /><Top Size=""0"" /></Border><HorizontalAlign>Center</HorizontalAlign></DefaultStyle><ConditionalFormatCollections /></RowHeader><ColumnHeader class=""FarPoint.Web.Spread.Model.DefaultSheetStyleModel"" Rows=""1"" Columns=""1""><AltRowCount>2</AltRowCount><DefaultStyle class=""FarPoint.Web.Spread.NamedStyle"" Parent=""HeaderDefault""><BackColor>#7aafde</BackColor><Border class=""FarPoint.Web.Spread.Border"" Size=""1"" Style=""Solid""><Bottom Color=""#7aafde"" /><Left Color=""Black"" Size=""0"" /><Right Color=""Black"" /><Top Color=""#7aafde"" Size=""0"" /></Border><Font><Bold>True</Bold><Italic>False</Italic><Overline>False</Overline><Strikeout>False</Strikeout><Underline>False</Underline></Font><ForeColor>White</ForeColor><HorizontalAlign>Center</HorizontalAlign></DefaultStyle><ConditionalFormatCollections /></ColumnHeader><DataArea class=""FarPoint.Web.Spread.Model.DefaultSheetStyleModel"" Rows=""1"" Columns=""1""><AltRowCount>2</AltRowCount><DefaultStyle class=""FarPoint.Web.Spread.NamedStyle"" Parent=""DataAreaDefault"" /><RowStyles><RowStyle Index=""0"" class=""FarPoint.Web.Spread.StyleInfo""><CellType class=""FarPoint.Web.Spread.TextCellType""><TextCellType /></CellType></RowStyle></RowStyles><ConditionalFormatCollections /></DataArea></StyleModels><MessageRowStyle class=""FarPoint.Web.Spread.Appearance""><BackColor>LightYellow</BackColor><ForeColor>Red</ForeColor></MessageRowStyle><SheetCornerStyle class=""FarPoint.Web.Spread.NamedStyle"" Parent=""HeaderDefault""><BackColor>#7aafde</BackColor><ForeColor>White</ForeColor></SheetCornerStyle><AllowLoadOnDemand>false</AllowLoadOnDemand><LoadRowIncrement >10</LoadRowIncrement ><LoadInitRowCount >30</LoadInitRowCount ><TopRow>0</TopRow></Presentation><Settings><Name>shtMain</Name><Categories><Appearance><StartingRowNumber>0</StartingRowNumber><StartingColumnNumber>0</StartingColumnNumber><ColumnHeaderAutoText>Blank</ColumnHeaderAutoText><RowHeaderVisible>False</RowHeaderVisible><SelectionBorder class=""FarPoint.Web.Spread.Border"" /><SelectionBackColor>#ccff99</SelectionBackColor><HeaderGrayAreaColor>Empty</HeaderGrayAreaColor><GridLines>None</GridLines><GridLineColor>Empty</GridLineColor><BackColor>White</BackColor></Appearance><Behavior><PageSize>20</PageSize><AllowPage>False</AllowPage><AllowUserFormulas>False</AllowUserFormulas><OperationMode>MultiSelect</OperationMode></Behavior><Layout><ColumnCount>1</ColumnCount><RowCount>1</RowCount><ColumnHeaderRowCount>1</ColumnHeaderRowCount><RowHeaderColumnCount>1</RowHeaderColumnCount></Layout></Categories><ColumnHeaderRowCount>1</ColumnHeaderRowCount></Settings></Sheet>"
            ' An empty grid line colour together with GridLines.None leaves the list without grid
            ' lines, as the XML also specifies.
            sheet.GridLineColor = Color.Empty
            sheet.GridLines = GridLines.None
            ' MultiSelect lets the user select several rows, matching the OperationMode in the
            ' DesignString. Unlike the two selection sheets, this sheet keeps its column header
            ' visible.
            sheet.OperationMode = FarPoint.Web.Spread.OperationMode.MultiSelect
            sheet.PageSize = 20
            sheet.RowHeaderVisible = False
            sheet.SheetName = "shtMain"
            sheet.StartingColumnNumber = 0
            sheet.StartingRowNumber = 0
            sheet.SelectionBackColor = Color.FromArgb(204, 255, 153)
            Me.BuildControlListRowHeader(sheet.RowHeader)
            Me.BuildControlListColumnHeader(sheet.ColumnHeader)
            Return sheet
        End Function

        <DebuggerNonUserCode()>
        Private Sub BuildControlListSheets(ByVal sheets As FarPoint.Web.Spread.SheetViewCollection)
            Dim sheet As FarPoint.Web.Spread.SheetView = Me.BuildControlListSheet()
            sheets.Add(sheet)
        End Sub

        ''' <summary>
        ''' Keeps the list spread's sheet tabs hidden, like the other three spreads.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Sub BuildControlListTab(ByVal tab As FarPoint.Web.Spread.TabInfo)
            tab.TabControlPolicy = FarPoint.Web.Spread.TabControlPolicy.Never
        End Sub

        ''' <summary>
        ''' Hides the list spread's command bar. The font flags only take effect if it is ever
        ''' shown.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Sub BuildControlListCommandBar(ByVal commandBar As FarPoint.Web.Spread.CommandBarInfo)
            commandBar.Font.Bold = False
            commandBar.Font.Italic = False
            commandBar.Font.Overline = False
            commandBar.Font.Strikeout = False
            commandBar.Font.Underline = False
            commandBar.Visible = False
        End Sub

        ''' <summary>
        ''' Builds the result list spread. Unlike sprOutput and the two selection spreads, it sets
        ''' no border.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControlsprList() As FarPoint.Web.Spread.FpSpread
            Dim ctrl As New FarPoint.Web.Spread.FpSpread()
            Me.sprList = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "sprList"
            ' Refers to the single sheet that BuildControlListSheets adds below.
            ctrl.ActiveSheetViewIndex = 0
            ctrl.DesignString = "<?xml version=""1.0"" encoding=""utf-8""?><Spread />"
            ctrl.HierarchicalView = False
            CType(ctrl, IAttributeAccessor).SetAttribute("Style", "cursor: pointer")
            ' sprOutput uses the same tab index, 19. While sprOutput is invisible, only sprList
            ' takes part in keyboard order.
            ctrl.TabIndex = 19
            Me.BuildControlListSheets(ctrl.Sheets)
            Me.BuildControlListTab(ctrl.Tab)
            Me.BuildControlListCommandBar(ctrl.CommandBar)
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the list panel, index 14 of vewMain. Visible is never set to False here, so
        ''' sprList renders whenever vewMain is the active view.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControlpnlListBase() As Panel
            Dim ctrl As New Panel()
            Me.pnlListBase = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "pnlListBase"
            ctrl.CssClass = "cssDivListBase"
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    "))
            parser.AddParsedSubObject(Me.BuildControlsprList())
            Return ctrl
        End Function

        ''' <summary>
        ''' Sets only the blank header text. No row header builder exists for this sheet.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Sub BuildControlOutputColumnHeader(ByVal header As FarPoint.Web.Spread.ColumnHeader)
            header.AutoText = FarPoint.Web.Spread.HeaderAutoText.Blank
        End Sub

        ''' <summary>
        ''' Builds the single sheet of sprOutput. It uses the same one-row, one-column, multi-select
        ''' layout as the list sheet.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControlOutputSheet() As FarPoint.Web.Spread.SheetView
            Dim sheet As New FarPoint.Web.Spread.SheetView()
            sheet.AllowPage = False
            sheet.AllowUserFormulas = False
            sheet.BackColor = Color.White
            sheet.ColumnHeaderAutoText = FarPoint.Web.Spread.HeaderAutoText.Blank
            ' Same layout as the list sheet, except that the XML does not hide the row header and
            ' no row header builder is called, so this sheet keeps its row header.
            sheet.DesignString = "<?xml version=""1.0"" encoding=""utf-8""?><Sheet><Data><RowHeader class=""FarPoint.Web.Spread.Model.DefaultSheetDataModel"" rows=""1"" columns=""1""><AutoCalculation>True</AutoCalculation><AutoGenerateColumns>True</AutoGenerateColumns><ReferenceStyle>A1</ReferenceStyle><Iteration>False</Iteration><MaximumIterations>1</MaximumIterations><MaximumChange>0.001</MaximumChange></RowHeader><ColumnHeader class=""FarPoint.Web.Spread.Model.DefaultSheetDataModel"" rows=""1"" columns=""1""><AutoCalculation>True</AutoCalculation><AutoGenerateColumns>True</AutoGenerateColumns><ReferenceStyle>A1</ReferenceStyle><Iteration>False</Iteration><MaximumIterations>1</MaximumIterations><MaximumChange>0.001</MaximumChange></ColumnHeader><DataArea class=""FarPoint.Web.Spread.Model.DefaultSheetDataModel"" rows=""1"" columns=""1""><AutoCalculation>True</AutoCalculation><AutoGenerateColumns>True</AutoGenerateColumns><ReferenceStyle>A1</ReferenceStyle><Iteration>False</Iteration><MaximumIterations>1</MaximumIterations><MaximumChange>0.001</MaximumChange><SheetName>shtMain</SheetName></DataArea></Data><Presentation><ActiveSkin class=""FarPoint.Web.Spread.SheetSkin""><Name>Default</Name><BackColor>Empty</BackColor><CellBackColor>Empty</CellBackColor><CellForeColor>Empty</CellForeColor><CellSpacing>0</CellSpacing><GridLines>Both</GridLines><GridLineColor>LightGray</GridLineColor><HeaderBackColor>Empty</HeaderBackColor><HeaderForeColor>Empty</HeaderForeColor><FlatColumnHeader>False</FlatColumnHeader><FlatRowHeader>False</FlatRowHeader><HeaderFontBold>False</HeaderFontBold><SelectionBackColor>LightBlue</SelectionBackColor><SelectionForeColor>Empty</SelectionForeColor><EvenRowBackColor>Empty</EvenRowBackColor><OddRowBackColor>Empty</OddRowBackColor><ShowColumnHeader>True</ShowColumnHeader><ShowRowHeader>True</ShowRowHeader></ActiveSkin><HeaderGrayAreaColor>Empty</HeaderGrayAreaColor><AxisModels><Row class=""FarPoint.Web.Spread.Model.DefaultSheetAxisModel"" defaultSize=""22"" orientation=""Vertical"" count=""1""><Items><Item index=""-1""><Size>22</Size></Item></Items></Row><Column class=""FarPoint.Web.Spread.Model.DefaultSheetAxisModel"" defaultSize=""90"" orientation=""Horizontal"" count=""1""><Items><Item index=""-1""><Size>90</Size><SortIndicator>Ascending</SortIndicator></Item></Items></Column><RowHeaderColumn class=""FarPoint.Web.Spread.Model.DefaultSheetAxisModel"" defaultSize=""40"" orientation=""Horizontal"" count=""1""><Items><Item index=""-1""><Size>40</Size><SortIndicator>Ascending</SortIndicator></Item></Items></RowHeaderColumn><ColumnHeaderRow class=""FarPoint.Web.Spread.Model.DefaultSheetAxisModel"" defaultSize=""22"" orientation=""Vertical"" count=""1""><Items><Item index=""-1""><Size>22</Size></Item></Items></ColumnHeaderRow></AxisModels><StyleModels><RowHeader class=""FarPoint.Web.Spread.Model.DefaultSheetStyleModel"" Rows=""1"" Columns=""1""><AltRowCount>2</AltRowCount><DefaultStyle class=""FarPoint.Web.Spread.NamedStyle"" Parent=""HeaderDefault""><BackColor>Control</BackColor><Border class=""FarPoint.Web.Spread.Border"" Size=""1"" Style=""Solid""><Left Size=""0"" /><Top Size=""0"" /></Border><HorizontalAlign>Center</HorizontalAlign></DefaultStyle><ConditionalFormatCollections /></RowHeader><ColumnHeader class=""FarPoint.Web.Spread.Model.DefaultSheetStyleModel"" Rows=""1"" Columns=""1""><AltRowCount>2</AltRowCount><DefaultStyle class=""FarPoint.Web.Spread.NamedStyle"" Parent=""HeaderDefault""><BackColor>#7aafde</BackColor><Border class=""FarPoint.Web.Spread.Border"" Size=""1"" Style=""Solid""><Bottom Color=""#7aafde"" /><Left Color=""Black"" Size=""0"" /><Right Color=""Black"" /><Top Color=""#7aafde"" Size=""0"" /></Border><Font><Bold>True</Bold><Italic>False</Italic><Overline>False</Overline><Strikeout>False</Strikeout><Underline>False</Underline></Font><ForeColor>White</ForeColor><HorizontalAlign>Center</HorizontalAlign></DefaultStyle><ConditionalFormatCollections /></ColumnHeader><DataArea class=""FarPoint.Web.Spread.Model.DefaultSheetStyleModel"" Rows=""1"" Columns=""1""><AltRowCount>2</AltRowCount><DefaultStyle class=""FarPoint.Web.Spread.NamedStyle"" Parent=""DataAreaDefault"" /><RowStyles><RowStyle Index=""0"" class=""FarPoint.Web.Spread.StyleInfo""><CellType class=""FarPoint.Web.Spread.TextCellType""><TextCellType /></CellType></RowStyle></RowStyles><ConditionalFormatCollections /></DataArea></StyleModels><MessageRowStyle class=""FarPoint.Web.Spread.Appearance""><BackColor>LightYellow</BackColor><ForeColor>Red</ForeColor></MessageRowStyle><SheetCornerStyle class=""FarPoint.Web.Spread.NamedStyle"" Parent=""HeaderDefault""><BackColor>#7aafde</BackColor><ForeColor>White</ForeColor></SheetCornerStyle><AllowLoadOnDemand>false</AllowLoadOnDemand><LoadRowIncrement >10</LoadRowIncrement ><LoadInitRowCount >30</LoadInitRowCount ><TopRow>0</TopRow></Presentation><Settings><Name>shtMain</Name><Categories><Appearance><StartingRowNumber>0</StartingRowNumber><StartingColumnNumber>0</StartingColumnNumber><ColumnHeaderAutoText>Blank</ColumnHeaderAutoText><SelectionBorder class=""FarPoint.Web.Spread.Border"" /><SelectionBackColor>#ccff99</SelectionBackColor><HeaderGrayAreaColor>Empty</HeaderGrayAreaColor><GridLines>None</GridLines><GridLineColor>Empty</GridLineColor><BackColor>White</BackColor></Appearance><Behavior><PageSize>20</PageSize><AllowPage>False</AllowPage><AllowUserFormulas>False</AllowUserFormulas><OperationMode>MultiSelect</OperationMode></Behavior><Layout><ColumnCount>1</ColumnCount><RowCount>1</RowCount><ColumnHeaderRowCount>1</ColumnHeaderRowCount><RowHeaderColumnCount>1</RowHeaderColumnCount></Layout></Categories><ColumnHeaderRowCount>1</ColumnHeaderRowCount></Settings></Sheet>"
            sheet.GridLineColor = Color.Empty
            sheet.GridLines = GridLines.None
            sheet.OperationMode = FarPoint.Web.Spread.OperationMode.MultiSelect
            sheet.PageSize = 20
            sheet.SheetName = "shtMain"
            sheet.StartingColumnNumber = 0
            sheet.StartingRowNumber = 0
            sheet.SelectionBackColor = Color.FromArgb(204, 255, 153)
            Me.BuildControlOutputColumnHeader(sheet.ColumnHeader)
            Return sheet
        End Function

        <DebuggerNonUserCode()>
        Private Sub BuildControlOutputSheets(ByVal sheets As FarPoint.Web.Spread.SheetViewCollection)
            Dim sheet As FarPoint.Web.Spread.SheetView = Me.BuildControlOutputSheet()
            sheets.Add(sheet)
        End Sub

        <DebuggerNonUserCode()>
        Private Sub BuildControlOutputTab(ByVal tab As FarPoint.Web.Spread.TabInfo)
            tab.TabControlPolicy = FarPoint.Web.Spread.TabControlPolicy.Never
        End Sub

        <DebuggerNonUserCode()>
        Private Sub BuildControlOutputCommandBar(ByVal commandBar As FarPoint.Web.Spread.CommandBarInfo)
            commandBar.Font.Bold = False
            commandBar.Font.Italic = False
            commandBar.Font.Overline = False
            commandBar.Font.Strikeout = False
            commandBar.Font.Underline = False
            commandBar.Visible = False
        End Sub

        ''' <summary>
        ''' Builds the output spread, index 15 of vewMain. Its horizontal and vertical scroll bars
        ''' are AsNeeded, so they appear only when the content overflows. sprList leaves both
        ''' policies at their defaults.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControlsprOutput() As FarPoint.Web.Spread.FpSpread
            Dim ctrl As New FarPoint.Web.Spread.FpSpread()
            Me.sprOutput = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "sprOutput"
            ctrl.ActiveSheetViewIndex = 0
            ctrl.DesignString = "<?xml version=""1.0"" encoding=""utf-8""?><Spread />"
            ctrl.HierarchicalView = False
            ctrl.HorizontalScrollBarPolicy = FarPoint.Web.Spread.ScrollBarPolicy.AsNeeded
            CType(ctrl, IAttributeAccessor).SetAttribute("Style", "cursor: pointer")
            ctrl.TabIndex = 19
            ctrl.VerticalScrollBarPolicy = FarPoint.Web.Spread.ScrollBarPolicy.AsNeeded
            ctrl.BorderColor = Color.Black
            ctrl.BorderStyle = BorderStyle.Solid
            ctrl.BorderWidth = New Unit(1.0R, UnitType.Pixel)
            ' Built but not rendered while Visible is False. Server code can still fill and read
            ' the sheet without anything being sent to the browser.
            ctrl.Visible = False
            Me.BuildControlOutputSheets(ctrl.Sheets)
            Me.BuildControlOutputTab(ctrl.Tab)
            Me.BuildControlOutputCommandBar(ctrl.CommandBar)
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the result view with 16 children at indices 0 to 15 and no literals between them.
        ''' Every index is read by RenderVewMain.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControlvewMain() As View
            Dim ctrl As New View()
            Me.vewMain = ctrl
            ctrl.ID = "vewMain"
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(Me.BuildControltrAge())
            parser.AddParsedSubObject(Me.BuildControltrSex())
            parser.AddParsedSubObject(Me.BuildControltrAddress())
            parser.AddParsedSubObject(Me.BuildControltrWard())
            parser.AddParsedSubObject(Me.BuildControltrOther())
            parser.AddParsedSubObject(Me.BuildControltrGetCount())
            parser.AddParsedSubObject(Me.BuildControltrGetStart())
            parser.AddParsedSubObject(Me.BuildControltrGetSkip())
            parser.AddParsedSubObject(Me.BuildControlbtnOutputFile())
            parser.AddParsedSubObject(Me.BuildControlbtnPause())
            parser.AddParsedSubObject(Me.BuildControlbtnEnd2())
            parser.AddParsedSubObject(Me.BuildControlbtnInputSearch())
            parser.AddParsedSubObject(Me.BuildControlltrCount())
            parser.AddParsedSubObject(Me.BuildControlpnlListMovePage())
            parser.AddParsedSubObject(Me.BuildControlpnlListBase())
            parser.AddParsedSubObject(Me.BuildControlsprOutput())
            ' From here on this view renders through RenderVewMain by index. 0–7 are the condition
            ' rows, 8 ファイル出力, 9 休止, 10 終了, 11 条件指定, 12 the count literal, 13 the paging panel, 14
            ' the list panel and 15 sprOutput.
            ctrl.SetRenderMethodDelegate(New RenderMethod(AddressOf Me.RenderVewMain))
            Return ctrl
        End Function

        ''' <summary>
        ''' Writes the shared h1, a table of the eight condition rows, two button paragraphs, the
        ''' count line, the paging panel, the list panel, a hidden input and finally sprOutput.
        ''' </summary>
        Private Sub RenderVewMain(ByVal writer As HtmlTextWriter, ByVal parameterContainer As Control)
            writer.Write(vbCrLf & "                <h1 class=""cssTitle"">")
            writer.Write(Me.Header.Title)
            ' The eight condition rows (indices 0–7) are rendered inside tbody, so each must stay
            ' an HtmlTableRow.
            writer.Write("</h1>" & vbCrLf & "                <div id=""divShowSerachBase"">" & vbCrLf & "                    <table id=""tblShowSerach"">" & vbCrLf & "                        <caption>抽出条件</caption>" & vbCrLf & "                        <tbody>" & vbCrLf & "                            ")
            parameterContainer.Controls(0).RenderControl(writer)
            writer.Write(vbCrLf & "                            ")
            parameterContainer.Controls(1).RenderControl(writer)
            writer.Write(vbCrLf & "                            ")
            parameterContainer.Controls(2).RenderControl(writer)
            writer.Write(vbCrLf & "                            ")
            parameterContainer.Controls(3).RenderControl(writer)
            writer.Write(vbCrLf & "                            ")
            parameterContainer.Controls(4).RenderControl(writer)
            writer.Write(vbCrLf & "                            ")
            parameterContainer.Controls(5).RenderControl(writer)
            writer.Write(vbCrLf & "                            ")
            parameterContainer.Controls(6).RenderControl(writer)
            writer.Write(vbCrLf & "                            ")
            parameterContainer.Controls(7).RenderControl(writer)
            writer.Write(vbCrLf & "                        </tbody>" & vbCrLf & "                    </table>" & vbCrLf & "                    <div id=""divButtonBase"">" & vbCrLf & "                        <p>")
            ' ファイル出力, 休止 and 終了 are written back to back in one p, with no separators.
            parameterContainer.Controls(8).RenderControl(writer)
            parameterContainer.Controls(9).RenderControl(writer)
            parameterContainer.Controls(10).RenderControl(writer)
            writer.Write("</p>" & vbCrLf & "                        <p>")
            parameterContainer.Controls(11).RenderControl(writer)
            ' Two more plain buttons without a type attribute. Inside the form, a click posts back
            ' unless client script stops it.
            writer.Write("<button id=""btnRowMoveUp"" class=""cssButton"">↑</button><button id=""btnRowMoveDown"" class=""cssButton"">↓</button></p>" & vbCrLf & "                    </div>" & vbCrLf & "                    <p>該当人数：")
            ' Only the literal's text comes between the fixed 該当人数： and 人, so an empty ltrCount
            ' leaves just those two pieces of text.
            parameterContainer.Controls(12).RenderControl(writer)
            writer.Write("人</p>" & vbCrLf & "                    ")
            ' The paging panel is written inside divShowSerachBase, before that div closes. The
            ' list panel comes after it, outside the div.
            parameterContainer.Controls(13).RenderControl(writer)
            writer.Write(vbCrLf & "                </div>" & vbCrLf & "                ")
            parameterContainer.Controls(14).RenderControl(writer)
            ' A plain input written as markup, not a server control. It has an id but no name
            ' attribute, so browsers leave it out of the form post, and its value can only be read
            ' within the page itself.
            writer.Write(vbCrLf & "                <input id=""hidListRowBlock"" type=""hidden"" value=""")
            ' Read at render time, so the value is sprList's column header row count after all
            ' event handling in this request. writer.Write with an Integer writes it in decimal:
            ' the DesignString defines one header row, which gives value="1" unless server code
            ' changes the count.
            writer.Write(Me.sprList.ActiveSheetView.ColumnHeader.RowCount)
            writer.Write(""" />" & vbCrLf & "                ")
            ' sprOutput is written last, after the hidden input. It produces nothing while it
            ' stays invisible.
            parameterContainer.Controls(15).RenderControl(writer)
            writer.Write(vbCrLf & "            ")
        End Sub

        ''' <summary>
        ''' Builds the 離席中 button of the pause view. It is the only button here with no CssClass,
        ''' and fncShowWait runs before its postback with no way to cancel it.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControlbtnEndPause() As Button
            Dim ctrl As New Button()
            Me.btnEndPause = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnEndPause"
            ctrl.Text = "離席中"
            ctrl.OnClientClick = "javascript:fncShowWait();"
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the pause view. It has no render delegate, so it renders its three children in
        ''' order: whitespace, the button, whitespace.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControlvewPause() As View
            Dim ctrl As New View()
            Me.vewPause = ctrl
            ctrl.ID = "vewPause"
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                "))
            parser.AddParsedSubObject(Me.BuildControlbtnEndPause())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            "))
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the error label. Its text is empty until server code sets it, and it shares the
        ''' cssError class with the fixed heading above it.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControllblDBErrorMsg() As Label
            Dim ctrl As New Label()
            Me.lblDBErrorMsg = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lblDBErrorMsg"
            ctrl.CssClass = "cssError"
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the error view. It has no render delegate; the fixed message, the label and the
        ''' closing p render in the order added.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControlvewDBError() As View
            Dim ctrl As New View()
            Me.vewDBError = ctrl
            ctrl.ID = "vewDBError"
            Dim parser As IParserAccessor = ctrl
            ' The heading is fixed text. The detail comes from lblDBErrorMsg, whose text Label
            ' writes without HTML encoding.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                <p class=""cssError"">データベースの処理中にエラーが発生しました。</p>" & vbCrLf & "                <p>"))
            parser.AddParsedSubObject(Me.BuildControllblDBErrorMsg())
            parser.AddParsedSubObject(New LiteralControl("</p>" & vbCrLf & "            "))
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildControlmtvSampling() As MultiView
            Dim ctrl As New MultiView()
            Me.mtvSampling = ctrl
            ctrl.ID = "mtvSampling"
            ' A MultiView keeps only View children and skips the whitespace literals added between
            ' them. Views are indexed in the order added below: 0 vewSearch, 1 vewSelectTown, 2
            ' vewSelectWard, 3 vewMain, 4 vewPause, 5 vewDBError. Index 0 makes the search form
            ' the first view shown, and reordering the views changes what every ActiveViewIndex
            ' value selects.
            ctrl.ActiveViewIndex = 0
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            "))
            parser.AddParsedSubObject(Me.BuildControlvewSearch())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            "))
            parser.AddParsedSubObject(Me.BuildControlvewSelectTown())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            "))
            parser.AddParsedSubObject(Me.BuildControlvewSelectWard())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            "))
            parser.AddParsedSubObject(Me.BuildControlvewMain())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            "))
            parser.AddParsedSubObject(Me.BuildControlvewPause())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            "))
            parser.AddParsedSubObject(Me.BuildControlvewDBError())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the server form. HtmlForm renders the form element with post as its method, and
        ''' every server button on the page lies inside it, which is required for them to post back.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildControlfrmSampling() As HtmlForm
            Dim ctrl As New HtmlForm()
            Me.frmSampling = ctrl
            ctrl.ID = "frmSampling"
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
            ' These two hidden fields sit outside the MultiView, so they render and post back
            ' whichever view is active.
            parser.AddParsedSubObject(Me.BuildControlhidMessage())
            parser.AddParsedSubObject(Me.BuildControlhidResetScroll())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
            ' The MultiView is the form's last server child, so only the active view's markup
            ' follows the two hidden fields.
            parser.AddParsedSubObject(Me.BuildControlmtvSampling())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the page's own children in order: the leading resource slice, the head, the body
        ''' opening literal, the form and the closing literal. Nothing else is added at page level.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Sub BuildControlTree(ByVal page As sampling_aspx)
            ' Runs before any control is created, so the request culture is set up before the
            ' control tree is built.
            Me.InitializeCulture()
            Dim parser As IParserAccessor = page
            ' Writes the leading slice of the string resource before the head. The offset is
            ' 22051, the length 291, and True marks the slice as ASCII-only.
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(22051, 291, True))
            ' The head goes straight after the leading slice, so the meta element is the first
            ' element inside it.
            parser.AddParsedSubObject(Me.BuildControlHead())
            ' Shown only when the browser has scripting turned off. The page relies on script for
            ' its confirmations, checks and waiting displays.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "<body>" & vbCrLf & "    <noscript>" & vbCrLf & "        <p><strong style=""color: #E11B22; font-weight: bold;"">JavaScriptを有効にしてご利用ください。</strong></p>" & vbCrLf & "    </noscript>" & vbCrLf & "    "))
            ' The form is the only server control in the body. Everything else in the body is
            ' fixed literal text.
            parser.AddParsedSubObject(Me.BuildControlfrmSampling())
            ' Closes body and html after the form. Nothing is written after this literal.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf))
        End Sub

        ''' <summary>
        ''' ASP.NET calls this once per request early in processing, before the Init events, so the
        ''' whole control tree exists before any Init handler runs.
        ''' </summary>
        <DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            ' The base setup runs first, before this class adds any children.
            MyBase.FrameworkInitialize()
            ' Must come before BuildControlTree. The CreateResourceBasedLiteralControl calls made
            ' while building the tree read from this resource, and they would have nothing to read
            ' if the order were reversed.
            Me.SetStringResourcePointer(stringResource, 0)
            ' Me is both the page and the root the tree is built into, so every field assignment
            ' in the builders happens on this instance.
            Me.BuildControlTree(Me)
            ' Attaches the two files registered in the constructor, the markup and its code file,
            ' as dependencies of this page.
            Me.AddWrappedFileDependencies(fileDependencies)
            ' Turns on request validation. Form, query string and cookie values are checked when
            ' first read, and content that looks like markup or script raises
            ' HttpRequestValidationException. This runs after the tree is built but before posted
            ' values are loaded into the controls.
            Me.Request.ValidateInput()
        End Sub

        ''' <summary>
        ''' Returns a fixed number, so every instance of this page type reports the same value.
        ''' ASP.NET uses this hash when checking the view state posted back to the page type.
        ''' </summary>
        <DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            Return -1007156756
        End Function

        ''' <summary>
        ''' The public entry point for a request to this page.
        ''' </summary>
        <DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As HttpContext)
            ' Only forwards to the base class; the whole page lifecycle, including
            ' FrameworkInitialize above, runs inside this call.
            MyBase.ProcessRequest(context)
        End Sub

    End Class

End Namespace
