<%@ Page Language="C#" AutoEventWireup="false" Inherits="personal"
    Debug="true" EnableSessionState="True" %>

<%@ Register Assembly="FarPoint.Web.SpreadJ" Namespace="FarPoint.Web.Spread" TagPrefix="FSP" %>

<!DOCTYPE html PUBLIC "-//W3C//DTD XHTML 1.0 Transitional//EN" "http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd">
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="X-UA-Compatible" content="IE=emulateIE7" />
    <title>特定個人検索条件</title>
    <link type="text/css" rel="stylesheet" href="css/commonp.css" media="print" />
    <link type="text/css" rel="stylesheet" href="css/common.css" media="screen,projection,handheld,tty,aural,braille,tv" />
    <link type="text/css" rel="stylesheet" href="css/personal.css" media="screen,projection,handheld,tty,aural,braille,tv" />
    <script type="text/JavaScript" language="JavaScript1.4" src="css/common.js"></script>
    <script type="text/JavaScript" language="JavaScript1.4" src="css/personal.js"></script>
</head>
<body>
    <noscript>
        <p><strong style="color: #E11B22; font-weight: bold;">JavaScriptを有効にしてご利用ください。</strong></p>
    </noscript>
    <form id="frmPersonal" method="post" runat="server">
        <asp:HiddenField ID="hidMessage" runat="server" /><asp:HiddenField ID="hidResetScroll" runat="server" />
        <asp:MultiView ID="mtvPersonal" runat="server" ActiveViewIndex="0">
            <asp:View ID="vewSearch" runat="server">
                <h1 class="cssTitle"><%= Header.Title%></h1>
                <table id="tblSearchBase" runat="server" class="cssDataTable">
                    <tr>
                        <th>登録日</th>
                        <td><asp:TextBox ID="txtEntryDate" runat="server" ReadOnly="True" CssClass="cssTextBoxShowOnly" TabIndex="1"></asp:TextBox></td>
                    </tr>
                    <tr>
                        <th><asp:Button ID="btnInputName" runat="server" Text="氏名（カナ）" CssClass="cssButton" TabIndex="2"
                                OnClientClick="javascript:fncShowWaitFew();" /></th>
                        <td><asp:TextBox ID="txtName" runat="server" ReadOnly="True" CssClass="cssTextBoxShowOnly" MaxLength="30" TabIndex="3"></asp:TextBox><asp:CheckBox
                                ID="chkSeion" runat="server" Text="清音" TabIndex="4" /></td>
                    </tr>
                    <tr>
                        <th><asp:Button ID="btnInputBDay" runat="server" Text="生年月日" CssClass="cssButton" TabIndex="5"
                                OnClientClick="javascript:fncShowWaitFew();" /></th>
                        <td><asp:TextBox ID="txtBDay" runat="server" ReadOnly="True" CssClass="cssTextBoxShowOnly" TabIndex="6"></asp:TextBox></td>
                    </tr>
                    <tr>
                        <th><asp:Button ID="btnSelectTown" runat="server" Text="町丁目" CssClass="cssButton" TabIndex="7"
                                OnClientClick="javascript:fncListScrollSave();" /></th>
                        <td><asp:TextBox ID="txtTownCode" runat="server" CssClass="cssTextBox" MaxLength="6" TabIndex="8"></asp:TextBox><asp:TextBox
                                ID="txtTownName" runat="server" ReadOnly="True" CssClass="cssTextBoxShowOnly" TabIndex="9"></asp:TextBox></td>
                    </tr>
                    <tr>
                        <th><asp:Button ID="btnSelectWard" runat="server" Text="投票区" CssClass="cssButton" TabIndex="10"
                                OnClientClick="javascript:fncListScrollSave();" /></th>
                        <td><asp:TextBox ID="txtWardCode" runat="server" CssClass="cssTextBox" MaxLength="4" TabIndex="11"></asp:TextBox></td>
                    </tr>
                    <tr>
                        <th>番号</th>
                        <td><asp:Button ID="btnBook" runat="server" Text="簿冊" CssClass="cssButton" TabIndex="12"
                                OnClientClick="javascript:fncShowWaitFew();" /><asp:TextBox
                                ID="txtBookNum" runat="server" CssClass="cssTextBox" MaxLength="4" TabIndex="13"></asp:TextBox><asp:Button
                                ID="btnPage" runat="server" Text="頁" CssClass="cssButton" TabIndex="14"
                                OnClientClick="javascript:fncShowWaitFew();" /><asp:TextBox
                                ID="txtPageNum" runat="server" CssClass="cssTextBox" MaxLength="4" TabIndex="15"></asp:TextBox><asp:Button
                                ID="btnLine" runat="server" Text="行" CssClass="cssButton" TabIndex="16"
                                OnClientClick="javascript:fncShowWaitFew();" /><asp:TextBox
                                ID="txtLineNum" runat="server" CssClass="cssTextBox" MaxLength="4" TabIndex="17"></asp:TextBox></td>
                    </tr>
                    <tr>
                        <th>検索範囲</th>
                        <td><asp:CheckBox ID="chkAllEntry" runat="server" Text="全名簿" TabIndex="18" /><asp:CheckBox
                                ID="chkAllShow" runat="server" Text="強制表示" TabIndex="19" /></td>
                    </tr>
                </table>
                <p id="prgSearchButton" class="cssToolBox"><asp:Button ID="btnSearch" runat="server" Text="検索" CssClass="cssSearch" TabIndex="20"
                        OnClientClick="javascript:return fncCheckInput();" /><asp:Button
                        ID="btnEnd" runat="server" Text="終了" CssClass="cssSubmit" TabIndex="21"
                        CausesValidation="false" OnClientClick="javascript:return fncAskEnd();" /></p>
                <asp:Panel ID="pnlInputText" runat="server" CssClass="cssInputBase" Visible="False">
                    <div class="cssInputTextBase">
                        <p><span>氏名（カナ）</span><input id="txtInputText" type="text" runat="server" class="cssTextBox" /><asp:Button
                                ID="btnEndInputText" runat="server" Text="入力終了" CssClass="cssSubmit" TabIndex="1"
                                OnClientClick="javascript:fncShowWaitFew();" /></p>
                    </div>
                </asp:Panel>
                <asp:Panel ID="pnlInputDate" runat="server" CssClass="cssInputBase" Visible="False">
                    <div class="cssInputDateBase">
                        <p><span>生年月日</span><input id="txtInputDateG" type="text" readonly="readonly" runat="server" class="cssTextBoxShowOnly" /><input
                                id="txtInputDateY" type="text" readonly="readonly" runat="server" class="cssTextBoxShowOnly" /><input
                                id="txtInputDateM" type="text" readonly="readonly" runat="server" class="cssTextBoxShowOnly" /><input
                                id="txtInputDateD" type="text" readonly="readonly" runat="server" class="cssTextBoxShowOnly" /><asp:Button
                                ID="btnEndInputDate" runat="server" Text="入力終了" CssClass="cssSubmit" TabIndex="1"
                                OnClientClick="javascript:return fncCheckInputBDay();" /></p>
                    </div>
                </asp:Panel>
                <asp:Panel ID="pnlInputNumber" runat="server" CssClass="cssInputBase" Visible="False">
                    <div class="cssInputNumberBase">
                        <p><asp:Label ID="lblInputNumTitle" runat="server" Text="簿冊"></asp:Label><input id="txtInputNum" type="text" readonly="readonly" runat="server" class="cssTextBoxShowOnly" /><asp:Button
                                ID="btnEndInputNum" runat="server" Text="入力終了" CssClass="cssSubmit" TabIndex="1"
                                OnClientClick="javascript:fncShowWaitFewAndListScrollSave();" />&nbsp;<asp:Label ID="lblInputNumArea" runat="server"
                                Text="空欄のみ有効"></asp:Label></p>
                    </div>
                </asp:Panel>
            </asp:View>
            <asp:View ID="vewMain" runat="server">
                <h1 class="cssTitle"><%= Header.Title%></h1>
                <table id="tblSearchCondition" class="cssDataTable">
                    <tr>
                        <th>氏名（カナ）</th>
                        <td><asp:Literal ID="ltrName" runat="server"></asp:Literal></td>
                        <th>生年月日</th>
                        <td><asp:Literal ID="ltrBDay" runat="server"></asp:Literal></td>
                    </tr>
                    <tr>
                        <th>町丁目</th>
                        <td><asp:Literal ID="ltrAdd" runat="server"></asp:Literal></td>
                        <th>番号</th>
                        <td><asp:Literal ID="ltrNumber" runat="server"></asp:Literal></td>
                    </tr>
                </table>
                <div id="divButtonArea">
                    <p id="prgCount">該当：<asp:Label ID="lblCount" runat="server"></asp:Label></p>
                    <p id="prgButtonSys" class="cssToolBox"><asp:Button ID="btnDetails" runat="server" Text="詳細" CssClass="cssSubmit" TabIndex="1"
                            OnClientClick="javascript:fncShowWaitAndListScrollSave();" /><asp:Button
                            ID="btnInputSearch" runat="server" Text="条件指定" CssClass="cssSubmit" TabIndex="2"
                            OnClientClick="javascript:fncShowWait();" /><asp:Button
                            ID="btnPause" runat="server" Text="休止" CssClass="cssSubmit" TabIndex="3"
                            OnClientClick="javascript:fncShowWaitAndListScrollSave();" /><asp:Button
                            ID="btnEnd2" runat="server" Text="終了" CssClass="cssSubmit" TabIndex="4"
                            CausesValidation="false" OnClientClick="javascript:return fncAskEnd();" /></p>
                </div>
                <asp:Panel ID="pnlListMovePage" runat="server" Visible="false">
                    <asp:Button ID="btnListPagePrev" runat="server" CssClass="cssButtonDE" Enabled="false"
                        Text="前の@件" OnClientClick="javascript:fncShowWait();" TabIndex="5" /><asp:Button ID="btnListPageNext" runat="server" CssClass="cssButtonDE" Enabled="false"
                        Text="次の@件" OnClientClick="javascript:fncShowWait();" TabIndex="6" />
                </asp:Panel>
                <asp:Panel ID="pnlListBase" runat="server" CssClass="cssDivListBase">
                    <FSP:FpSpread ID="sprList" runat="server" DesignString='&lt;?xml version="1.0" encoding="utf-8"?&gt;&lt;Spread /&gt;'
                        ActiveSheetViewIndex="0" HierarchicalView="false" TabIndex="24" Style="cursor: pointer;" BorderColor="Black"
                        BorderStyle="Solid" BorderWidth="1px" >
                        <Sheets>
                            <FSP:SheetView DesignString='&lt;?xml version="1.0" encoding="utf-8"?&gt;&lt;Sheet&gt;&lt;Data&gt;&lt;RowHeader class="FarPoint.Web.Spread.Model.DefaultSheetDataModel" rows="1" columns="1"&gt;&lt;AutoCalculation&gt;True&lt;/AutoCalculation&gt;&lt;AutoGenerateColumns&gt;True&lt;/AutoGenerateColumns&gt;&lt;ReferenceStyle&gt;A1&lt;/ReferenceStyle&gt;&lt;Iteration&gt;False&lt;/Iteration&gt;&lt;MaximumIterations&gt;1&lt;/MaximumIterations&gt;&lt;MaximumChange&gt;0.001&lt;/MaximumChange&gt;&lt;/RowHeader&gt;&lt;ColumnHeader class="FarPoint.Web.Spread.Model.DefaultSheetDataModel" rows="1" columns="1"&gt;&lt;AutoCalculation&gt;True&lt;/AutoCalculation&gt;&lt;AutoGenerateColumns&gt;True&lt;/AutoGenerateColumns&gt;&lt;ReferenceStyle&gt;A1&lt;/ReferenceStyle&gt;&lt;Iteration&gt;False&lt;/Iteration&gt;&lt;MaximumIterations&gt;1&lt;/MaximumIterations&gt;&lt;MaximumChange&gt;0.001&lt;/MaximumChange&gt;&lt;/ColumnHeader&gt;&lt;DataArea class="FarPoint.Web.Spread.Model.DefaultSheetDataModel" rows="1" columns="1"&gt;&lt;AutoCalculation&gt;True&lt;/AutoCalculation&gt;&lt;AutoGenerateColumns&gt;True&lt;/AutoGenerateColumns&gt;&lt;ReferenceStyle&gt;A1&lt;/ReferenceStyle&gt;&lt;Iteration&gt;False&lt;/Iteration&gt;&lt;MaximumIterations&gt;1&lt;/MaximumIterations&gt;&lt;MaximumChange&gt;0.001&lt;/MaximumChange&gt;&lt;SheetName&gt;shtMain&lt;/SheetName&gt;&lt;/DataArea&gt;&lt;/Data&gt;&lt;Presentation&gt;&lt;ActiveSkin class="FarPoint.Web.Spread.SheetSkin"&gt;&lt;Name&gt;Default&lt;/Name&gt;&lt;BackColor&gt;Empty&lt;/BackColor&gt;&lt;CellBackColor&gt;Empty&lt;/CellBackColor&gt;&lt;CellForeColor&gt;Empty&lt;/CellForeColor&gt;&lt;CellSpacing&gt;0&lt;/CellSpacing&gt;&lt;GridLines&gt;Both&lt;/GridLines&gt;&lt;GridLineColor&gt;LightGray&lt;/GridLineColor&gt;&lt;HeaderBackColor&gt;Empty&lt;/HeaderBackColor&gt;&lt;HeaderForeColor&gt;Empty&lt;/HeaderForeColor&gt;&lt;FlatColumnHeader&gt;False&lt;/FlatColumnHeader&gt;&lt;FlatRowHeader&gt;False&lt;/FlatRowHeader&gt;&lt;HeaderFontBold&gt;False&lt;/HeaderFontBold&gt;&lt;SelectionBackColor&gt;LightBlue&lt;/SelectionBackColor&gt;&lt;SelectionForeColor&gt;Empty&lt;/SelectionForeColor&gt;&lt;EvenRowBackColor&gt;Empty&lt;/EvenRowBackColor&gt;&lt;OddRowBackColor&gt;Empty&lt;/OddRowBackColor&gt;&lt;ShowColumnHeader&gt;True&lt;/ShowColumnHeader&gt;&lt;ShowRowHeader&gt;True&lt;/ShowRowHeader&gt;&lt;/ActiveSkin&gt;&lt;HeaderGrayAreaColor&gt;Empty&lt;/HeaderGrayAreaColor&gt;&lt;AxisModels&gt;&lt;Row class="FarPoint.Web.Spread.Model.DefaultSheetAxisModel" defaultSize="22" orientation="Vertical" count="1"&gt;&lt;Items&gt;&lt;Item index="-1"&gt;&lt;Size&gt;22&lt;/Size&gt;&lt;/Item&gt;&lt;/Items&gt;&lt;/Row&gt;&lt;Column class="FarPoint.Web.Spread.Model.DefaultSheetAxisModel" defaultSize="90" orientation="Horizontal" count="1"&gt;&lt;Items&gt;&lt;Item index="-1"&gt;&lt;Size&gt;90&lt;/Size&gt;&lt;SortIndicator&gt;Ascending&lt;/SortIndicator&gt;&lt;/Item&gt;&lt;/Items&gt;&lt;/Column&gt;&lt;RowHeaderColumn class="FarPoint.Web.Spread.Model.DefaultSheetAxisModel" defaultSize="40" orientation="Horizontal" count="1"&gt;&lt;Items&gt;&lt;Item index="-1"&gt;&lt;Size&gt;40&lt;/Size&gt;&lt;SortIndicator&gt;Ascending&lt;/SortIndicator&gt;&lt;/Item&gt;&lt;/Items&gt;&lt;/RowHeaderColumn&gt;&lt;ColumnHeaderRow class="FarPoint.Web.Spread.Model.DefaultSheetAxisModel" defaultSize="22" orientation="Vertical" count="1"&gt;&lt;Items&gt;&lt;Item index="-1"&gt;&lt;Size&gt;22&lt;/Size&gt;&lt;/Item&gt;&lt;/Items&gt;&lt;/ColumnHeaderRow&gt;&lt;/AxisModels&gt;&lt;StyleModels&gt;&lt;RowHeader class="FarPoint.Web.Spread.Model.DefaultSheetStyleModel" Rows="1" Columns="1"&gt;&lt;AltRowCount&gt;2&lt;/AltRowCount&gt;&lt;DefaultStyle class="FarPoint.Web.Spread.NamedStyle" Parent="HeaderDefault"&gt;&lt;BackColor&gt;Control&lt;/BackColor&gt;&lt;Border class="FarPoint.Web.Spread.Border" Size="1" Style="Solid"&gt;&lt;Left Size="0" /&gt;&lt;Top Size="0" /&gt;&lt;/Border&gt;&lt;HorizontalAlign&gt;Center&lt;/HorizontalAlign&gt;&lt;/DefaultStyle&gt;&lt;ConditionalFormatCollections /&gt;&lt;/RowHeader&gt;&lt;ColumnHeader class="FarPoint.Web.Spread.Model.DefaultSheetStyleModel" Rows="1" Columns="1"&gt;&lt;AltRowCount&gt;2&lt;/AltRowCount&gt;&lt;DefaultStyle class="FarPoint.Web.Spread.NamedStyle" Parent="HeaderDefault"&gt;&lt;BackColor&gt;#7aafde&lt;/BackColor&gt;&lt;Border class="FarPoint.Web.Spread.Border" Size="1" Style="Solid"&gt;&lt;Bottom Color="#7aafde" /&gt;&lt;Left Color="Black" Size="0" /&gt;&lt;Right Color="Black" /&gt;&lt;Top Color="#7aafde" Size="0" /&gt;&lt;/Border&gt;&lt;Font&gt;&lt;Bold&gt;True&lt;/Bold&gt;&lt;Italic&gt;False&lt;/Italic&gt;&lt;Overline&gt;False&lt;/Overline&gt;&lt;Strikeout&gt;False&lt;/Strikeout&gt;&lt;Underline&gt;False&lt;/Underline&gt;&lt;/Font&gt;&lt;ForeColor&gt;White&lt;/ForeColor&gt;&lt;HorizontalAlign&gt;Center&lt;/HorizontalAlign&gt;&lt;/DefaultStyle&gt;&lt;ConditionalFormatCollections /&gt;&lt;/ColumnHeader&gt;&lt;DataArea class="FarPoint.Web.Spread.Model.DefaultSheetStyleModel" Rows="1" Columns="1"&gt;&lt;AltRowCount&gt;2&lt;/AltRowCount&gt;&lt;DefaultStyle class="FarPoint.Web.Spread.NamedStyle" Parent="DataAreaDefault" /&gt;&lt;RowStyles&gt;&lt;RowStyle Index="0" class="FarPoint.Web.Spread.StyleInfo"&gt;&lt;CellType class="FarPoint.Web.Spread.TextCellType"&gt;&lt;TextCellType /&gt;&lt;/CellType&gt;&lt;/RowStyle&gt;&lt;/RowStyles&gt;&lt;ConditionalFormatCollections /&gt;&lt;/DataArea&gt;&lt;/StyleModels&gt;&lt;MessageRowStyle class="FarPoint.Web.Spread.Appearance"&gt;&lt;BackColor&gt;LightYellow&lt;/BackColor&gt;&lt;ForeColor&gt;Red&lt;/ForeColor&gt;&lt;/MessageRowStyle&gt;&lt;SheetCornerStyle class="FarPoint.Web.Spread.NamedStyle" Parent="HeaderDefault"&gt;&lt;BackColor&gt;#7aafde&lt;/BackColor&gt;&lt;ForeColor&gt;White&lt;/ForeColor&gt;&lt;/SheetCornerStyle&gt;&lt;AllowLoadOnDemand&gt;false&lt;/AllowLoadOnDemand&gt;&lt;LoadRowIncrement &gt;10&lt;/LoadRowIncrement &gt;&lt;LoadInitRowCount &gt;30&lt;/LoadInitRowCount &gt;&lt;TopRow&gt;0&lt;/TopRow&gt;&lt;/Presentation&gt;&lt;Settings&gt;&lt;Name&gt;shtMain&lt;/Name&gt;&lt;Categories&gt;&lt;Appearance&gt;&lt;StartingRowNumber&gt;0&lt;/StartingRowNumber&gt;&lt;StartingColumnNumber&gt;0&lt;/StartingColumnNumber&gt;&lt;ColumnHeaderAutoText&gt;Blank&lt;/ColumnHeaderAutoText&gt;&lt;RowHeaderVisible&gt;False&lt;/RowHeaderVisible&gt;&lt;SelectionBorder class="FarPoint.Web.Spread.Border" /&gt;&lt;SelectionBackColor&gt;#ccff99&lt;/SelectionBackColor&gt;&lt;HeaderGrayAreaColor&gt;Empty&lt;/HeaderGrayAreaColor&gt;&lt;GridLines&gt;None&lt;/GridLines&gt;&lt;GridLineColor&gt;Empty&lt;/GridLineColor&gt;&lt;BackColor&gt;White&lt;/BackColor&gt;&lt;/Appearance&gt;&lt;Behavior&gt;&lt;PageSize&gt;20&lt;/PageSize&gt;&lt;AllowPage&gt;False&lt;/AllowPage&gt;&lt;AllowUserFormulas&gt;False&lt;/AllowUserFormulas&gt;&lt;OperationMode&gt;MultiSelect&lt;/OperationMode&gt;&lt;/Behavior&gt;&lt;Layout&gt;&lt;ColumnCount&gt;1&lt;/ColumnCount&gt;&lt;RowCount&gt;1&lt;/RowCount&gt;&lt;ColumnHeaderRowCount&gt;1&lt;/ColumnHeaderRowCount&gt;&lt;RowHeaderColumnCount&gt;1&lt;/RowHeaderColumnCount&gt;&lt;/Layout&gt;&lt;/Categories&gt;&lt;ColumnHeaderRowCount&gt;1&lt;/ColumnHeaderRowCount&gt;&lt;/Settings&gt;&lt;/Sheet&gt;'
                                SheetName="shtMain" ColumnHeaderAutoText="Blank" 
                                RowHeaderVisible="False" BackColor="White" OperationMode="MultiSelect" 
                                PageSize="20" StartingColumnNumber="0" StartingRowNumber="0" 
                                AllowUserFormulas="False" GridLineColor="Empty" GridLines="None" 
                                AllowPage="False" SelectionBackColor="#ccff99">
                                <RowHeader Visible="False">
                                </RowHeader>
                                <ColumnHeader AutoText="Blank">
                                </ColumnHeader>
                            </FSP:SheetView>
                        </Sheets>
                        <commandbar>
                    <font Italic="False" Bold="False" Overline="False" Strikeout="False" Underline="False"></font>
                    <visible>False</visible>
                </commandbar>
                        <Tab TabControlPolicy="Smart"></Tab>
                    </FSP:FpSpread>
                    <input id="hidListRowBlock" type="hidden" value="<%=sprList.ActiveSheetView.ColumnHeader.RowCount %>" />
                </asp:Panel>
            </asp:View>
            <asp:View ID="vewDetails" runat="server">
                <h1 class="cssTitle"><%= Header.Title%></h1>
                <table id="tblDetails" class="cssDataTable">
                    <tr>
                        <th>登録日</th>
                        <td colspan="3"><asp:TextBox ID="txtDetails00" runat="server" ReadOnly="True" CssClass="cssTextBoxShowOnly"></asp:TextBox></td>
                    </tr>
                    <tr>
                        <th>最終登録日</th>
                        <td><asp:TextBox ID="txtDetails01" runat="server" ReadOnly="True" CssClass="cssTextBoxShowOnly"></asp:TextBox></td>
                        <th>初回登録日</th>
                        <td><asp:TextBox ID="txtDetails02" runat="server" ReadOnly="True" CssClass="cssTextBoxShowOnly"></asp:TextBox></td>
                    </tr>
                    <tr>
                        <th>自治体コード</th>
                        <td colspan="3"><asp:TextBox ID="txtDetails03" runat="server" ReadOnly="True" CssClass="cssTextBoxShowOnly"></asp:TextBox></td>
                    </tr>
                    <tr>
                        <th>投票区</th>
                        <td><asp:TextBox ID="txtDetails04" runat="server" ReadOnly="True" CssClass="cssTextBoxShowOnly"></asp:TextBox></td>
                        <th>簿冊</th>
                        <td><asp:TextBox ID="txtDetails05" runat="server" ReadOnly="True" CssClass="cssTextBoxShowOnly"></asp:TextBox></td>
                    </tr>
                    <tr>
                        <th>頁</th>
                        <td><asp:TextBox ID="txtDetails06" runat="server" ReadOnly="True" CssClass="cssTextBoxShowOnly"></asp:TextBox></td>
                        <th>行</th>
                        <td><asp:TextBox ID="txtDetails07" runat="server" ReadOnly="True" CssClass="cssTextBoxShowOnly"></asp:TextBox></td>
                    </tr>
                    <tr>
                        <th>個人番号</th>
                        <td colspan="3"><asp:TextBox ID="txtDetails08" runat="server" ReadOnly="True" CssClass="cssTextBoxShowOnly"></asp:TextBox></td>
                    </tr>
                    <tr>
                        <th>カナ氏名</th>
                        <td><asp:TextBox ID="txtDetails09" runat="server" ReadOnly="True" CssClass="cssTextBoxShowOnly"></asp:TextBox></td>
                        <th>漢字氏名</th>
                        <td><asp:TextBox ID="txtDetails10" runat="server" ReadOnly="True" CssClass="cssTextBoxShowOnly"></asp:TextBox></td>
                    </tr>
                    <tr>
                        <th>生年月日</th>
                        <td><asp:TextBox ID="txtDetails11" runat="server" ReadOnly="True" CssClass="cssTextBoxShowOnly"></asp:TextBox></td>
                        <th>性別</th>
                        <td><asp:TextBox ID="txtDetails12" runat="server" ReadOnly="True" CssClass="cssTextBoxShowOnly"></asp:TextBox></td>
                    </tr>
                    <tr>
                        <th>世帯コード</th>
                        <td><asp:TextBox ID="txtDetails13" runat="server" ReadOnly="True" CssClass="cssTextBoxShowOnly"></asp:TextBox></td>
                        <th>続柄</th>
                        <td><asp:TextBox ID="txtDetails14a" runat="server" ReadOnly="True" CssClass="cssTextBoxShowOnly"></asp:TextBox><asp:TextBox
                                ID="txtDetails14b" runat="server" ReadOnly="True" CssClass="cssTextBoxShowOnly"></asp:TextBox></td>
                    </tr>
                    <tr>
                        <th>町丁目</th>
                        <td colspan="3"><asp:TextBox ID="txtDetails15a" runat="server" ReadOnly="True" CssClass="cssTextBoxShowOnly"></asp:TextBox><asp:TextBox
                                ID="txtDetails15b" runat="server" ReadOnly="True" CssClass="cssTextBoxShowOnly"></asp:TextBox></td>
                    </tr>
                    <tr>
                        <th>現住所</th>
                        <td colspan="3"><asp:TextBox ID="txtDetails16a" runat="server" ReadOnly="True" CssClass="cssTextBoxShowOnly"></asp:TextBox><asp:TextBox
                                ID="txtDetails16b" runat="server" ReadOnly="True" CssClass="cssTextBoxShowOnly"></asp:TextBox></td>
                    </tr>
                    <tr>
                        <th>異動</th>
                        <td colspan="3"><asp:TextBox ID="txtDetails17" runat="server" ReadOnly="True" CssClass="cssTextBoxShowOnly" TextMode="MultiLine" Rows="4"></asp:TextBox></td>
                    </tr>
                    <tr>
                        <th>属性</th>
                        <td colspan="3"><asp:TextBox ID="txtDetails18" runat="server" ReadOnly="True" CssClass="cssTextBoxShowOnly"></asp:TextBox></td>
                    </tr>
                    <tr>
                        <th>異動先自治体コード</th>
                        <td colspan="3"><asp:TextBox ID="txtDetails19" runat="server" ReadOnly="True" CssClass="cssTextBoxShowOnly"></asp:TextBox></td>
                    </tr>
                    <tr>
                        <th>異動先住所</th>
                        <td colspan="3"><asp:TextBox ID="txtDetails20a" runat="server" ReadOnly="True" CssClass="cssTextBoxShowOnly"></asp:TextBox><asp:TextBox
                                ID="txtDetails20b" runat="server" ReadOnly="True" CssClass="cssTextBoxShowOnly"></asp:TextBox></td>
                    </tr>
                </table>
                <p id="prgDetailsButton" class="cssToolBox"><asp:Button ID="btnHistory" runat="server" Text="住所・番号履歴" CssClass="cssSubmit" TabIndex="1"
                        OnClientClick="javascript:fncShowWaitFew();" /><asp:Button
                        ID="btnEndDetails" runat="server" Text="戻る" CssClass="cssSubmit" TabIndex="2"
                        OnClientClick="javascript:fncShowWaitFew();" /><asp:Button
                        ID="btnPause2" runat="server" Text="休止" CssClass="cssSubmit" TabIndex="3"
                        OnClientClick="javascript:fncShowWaitAndListScrollSave();" /><asp:Button
                        ID="btnEnd3" runat="server" Text="終了" CssClass="cssSubmit" TabIndex="4"
                        CausesValidation="false" OnClientClick="javascript:return fncAskEnd();" /></p>
                <asp:Panel ID="pnlHistory" runat="server" CssClass="cssInputBase" Visible="False">
                    <div class="cssInputHistoryBase">
                        <p><span>個人番号</span><asp:TextBox ID="txtHistory00" runat="server" ReadOnly="True" CssClass="cssTextBoxShowOnly"></asp:TextBox><span>カナ氏名</span><asp:TextBox
                                ID="txtHistory01" runat="server" ReadOnly="True" CssClass="cssTextBoxShowOnly"></asp:TextBox><span>漢字氏名</span><asp:TextBox
                                ID="txtHistory02" runat="server" ReadOnly="True" CssClass="cssTextBoxShowOnly"></asp:TextBox><asp:Button
                                ID="btnEndHistory" runat="server" Text="戻る" CssClass="cssSubmit" TabIndex="1"
                                OnClientClick="javascript:fncShowWaitFew();" /></p>
                        <FSP:FpSpread ID="sprHistory" runat="server" DesignString='&lt;?xml version="1.0" encoding="utf-8"?&gt;&lt;Spread /&gt;'
                            ActiveSheetViewIndex="0" HierarchicalView="false" TabIndex="2" BorderColor="Black"
                            BorderStyle="Solid" BorderWidth="1px">
                            <Sheets>
                                <FSP:SheetView DesignString='&lt;?xml version="1.0" encoding="utf-8"?&gt;&lt;Sheet&gt;&lt;Data&gt;&lt;RowHeader class="FarPoint.Web.Spread.Model.DefaultSheetDataModel" rows="0" columns="1"&gt;&lt;AutoCalculation&gt;True&lt;/AutoCalculation&gt;&lt;AutoGenerateColumns&gt;True&lt;/AutoGenerateColumns&gt;&lt;ReferenceStyle&gt;A1&lt;/ReferenceStyle&gt;&lt;Iteration&gt;False&lt;/Iteration&gt;&lt;MaximumIterations&gt;1&lt;/MaximumIterations&gt;&lt;MaximumChange&gt;0.001&lt;/MaximumChange&gt;&lt;/RowHeader&gt;&lt;ColumnHeader class="FarPoint.Web.Spread.Model.DefaultSheetDataModel" rows="1" columns="5"&gt;&lt;AutoCalculation&gt;True&lt;/AutoCalculation&gt;&lt;AutoGenerateColumns&gt;True&lt;/AutoGenerateColumns&gt;&lt;ReferenceStyle&gt;A1&lt;/ReferenceStyle&gt;&lt;Iteration&gt;False&lt;/Iteration&gt;&lt;MaximumIterations&gt;1&lt;/MaximumIterations&gt;&lt;MaximumChange&gt;0.001&lt;/MaximumChange&gt;&lt;Cells&gt;&lt;Cell row="0" column="0"&gt;&lt;Data type="System.String"&gt;登録日&lt;/Data&gt;&lt;/Cell&gt;&lt;Cell row="0" column="1"&gt;&lt;Data type="System.String"&gt;投票区&lt;/Data&gt;&lt;/Cell&gt;&lt;Cell row="0" column="2"&gt;&lt;Data type="System.String"&gt;簿冊&lt;/Data&gt;&lt;/Cell&gt;&lt;Cell row="0" column="3"&gt;&lt;Data type="System.String"&gt;頁&lt;/Data&gt;&lt;/Cell&gt;&lt;Cell row="0" column="4"&gt;&lt;Data type="System.String"&gt;行&lt;/Data&gt;&lt;/Cell&gt;&lt;/Cells&gt;&lt;/ColumnHeader&gt;&lt;DataArea class="FarPoint.Web.Spread.Model.DefaultSheetDataModel" rows="0" columns="5"&gt;&lt;AutoCalculation&gt;True&lt;/AutoCalculation&gt;&lt;AutoGenerateColumns&gt;True&lt;/AutoGenerateColumns&gt;&lt;ReferenceStyle&gt;A1&lt;/ReferenceStyle&gt;&lt;Iteration&gt;False&lt;/Iteration&gt;&lt;MaximumIterations&gt;1&lt;/MaximumIterations&gt;&lt;MaximumChange&gt;0.001&lt;/MaximumChange&gt;&lt;SheetName&gt;shtMain&lt;/SheetName&gt;&lt;/DataArea&gt;&lt;/Data&gt;&lt;Presentation&gt;&lt;HeaderGrayAreaColor&gt;#7aafde&lt;/HeaderGrayAreaColor&gt;&lt;AxisModels&gt;&lt;Row class="FarPoint.Web.Spread.Model.DefaultSheetAxisModel" defaultSize="22" orientation="Vertical" count="0"&gt;&lt;Items&gt;&lt;Item index="-1"&gt;&lt;Size&gt;22&lt;/Size&gt;&lt;/Item&gt;&lt;/Items&gt;&lt;/Row&gt;&lt;Column class="FarPoint.Web.Spread.Model.DefaultSheetAxisModel" defaultSize="60" orientation="Horizontal" count="5"&gt;&lt;Items&gt;&lt;Item index="-1"&gt;&lt;Size&gt;60&lt;/Size&gt;&lt;/Item&gt;&lt;Item index="0"&gt;&lt;Size&gt;150&lt;/Size&gt;&lt;/Item&gt;&lt;Item index="1"&gt;&lt;Size&gt;60&lt;/Size&gt;&lt;/Item&gt;&lt;Item index="2"&gt;&lt;Size&gt;60&lt;/Size&gt;&lt;/Item&gt;&lt;Item index="3"&gt;&lt;Size&gt;60&lt;/Size&gt;&lt;/Item&gt;&lt;Item index="4"&gt;&lt;Size&gt;60&lt;/Size&gt;&lt;/Item&gt;&lt;/Items&gt;&lt;/Column&gt;&lt;RowHeaderColumn class="FarPoint.Web.Spread.Model.DefaultSheetAxisModel" defaultSize="40" orientation="Horizontal" count="1"&gt;&lt;Items&gt;&lt;Item index="-1"&gt;&lt;Size&gt;40&lt;/Size&gt;&lt;/Item&gt;&lt;/Items&gt;&lt;/RowHeaderColumn&gt;&lt;ColumnHeaderRow class="FarPoint.Web.Spread.Model.DefaultSheetAxisModel" defaultSize="22" orientation="Vertical" count="1"&gt;&lt;Items&gt;&lt;Item index="-1"&gt;&lt;Size&gt;22&lt;/Size&gt;&lt;/Item&gt;&lt;/Items&gt;&lt;/ColumnHeaderRow&gt;&lt;/AxisModels&gt;&lt;StyleModels&gt;&lt;ColumnHeader class="FarPoint.Web.Spread.Model.DefaultSheetStyleModel" Rows="1" Columns="5"&gt;&lt;AltRowCount&gt;2&lt;/AltRowCount&gt;&lt;DefaultStyle class="FarPoint.Web.Spread.NamedStyle" Parent="HeaderDefault"&gt;&lt;BackColor&gt;#7aafde&lt;/BackColor&gt;&lt;ForeColor&gt;White&lt;/ForeColor&gt;&lt;HorizontalAlign&gt;Center&lt;/HorizontalAlign&gt;&lt;/DefaultStyle&gt;&lt;ConditionalFormatCollections /&gt;&lt;/ColumnHeader&gt;&lt;DataArea class="FarPoint.Web.Spread.Model.DefaultSheetStyleModel" Rows="0" Columns="5"&gt;&lt;AltRowCount&gt;2&lt;/AltRowCount&gt;&lt;DefaultStyle class="FarPoint.Web.Spread.NamedStyle" Parent="DataAreaDefault"&gt;&lt;CellType class="FarPoint.Web.Spread.LabelCellType"&gt;&lt;LabelCellType /&gt;&lt;/CellType&gt;&lt;HorizontalAlign&gt;Center&lt;/HorizontalAlign&gt;&lt;/DefaultStyle&gt;&lt;ConditionalFormatCollections /&gt;&lt;/DataArea&gt;&lt;/StyleModels&gt;&lt;TopRow&gt;0&lt;/TopRow&gt;&lt;/Presentation&gt;&lt;Settings&gt;&lt;Name&gt;shtMain&lt;/Name&gt;&lt;Categories&gt;&lt;Appearance&gt;&lt;StartingRowNumber&gt;0&lt;/StartingRowNumber&gt;&lt;StartingColumnNumber&gt;0&lt;/StartingColumnNumber&gt;&lt;RowHeaderAutoText&gt;Blank&lt;/RowHeaderAutoText&gt;&lt;ColumnHeaderAutoText&gt;Blank&lt;/ColumnHeaderAutoText&gt;&lt;SelectionBackColor&gt;#ccff99&lt;/SelectionBackColor&gt;&lt;BackColor&gt;White&lt;/BackColor&gt;&lt;/Appearance&gt;&lt;Behavior&gt;&lt;PageSize&gt;100&lt;/PageSize&gt;&lt;AllowPage&gt;False&lt;/AllowPage&gt;&lt;AllowUserFormulas&gt;False&lt;/AllowUserFormulas&gt;&lt;OperationMode&gt;ReadOnly&lt;/OperationMode&gt;&lt;/Behavior&gt;&lt;Layout&gt;&lt;ColumnCount&gt;5&lt;/ColumnCount&gt;&lt;RowCount&gt;0&lt;/RowCount&gt;&lt;ColumnHeaderRowCount&gt;1&lt;/ColumnHeaderRowCount&gt;&lt;RowHeaderColumnCount&gt;1&lt;/RowHeaderColumnCount&gt;&lt;/Layout&gt;&lt;/Categories&gt;&lt;ColumnHeaderRowCount&gt;1&lt;/ColumnHeaderRowCount&gt;&lt;/Settings&gt;&lt;/Sheet&gt;'
                                    SheetName="shtMain" RowHeaderAutoText="Blank" ColumnHeaderAutoText="Blank"
                                    BackColor="White" PageSize="100" AllowPage="False" StartingColumnNumber="0" StartingRowNumber="0"
                                    AllowUserFormulas="False" SelectionBackColor="#ccff99">
                                    <RowHeader AutoText="Blank">
                                    </RowHeader>
                                    <ColumnHeader AutoText="Blank">
                                    </ColumnHeader>
                                </FSP:SheetView>
                            </Sheets>
                            <commandbar>
                                <font Italic="False" Bold="False" Overline="False" Strikeout="False" Underline="False"></font>
                                <visible>False</visible>
                            </commandbar>
                            <Tab TabControlPolicy="Smart"></Tab>
                        </FSP:FpSpread>
                    </div>
                </asp:Panel>
            </asp:View>
            <asp:View ID="vewSelectTown" runat="server">
                <h1 class="cssTitle"><%=Header.Title%></h1>
                <FSP:FpSpread ID="sprSelectTown" runat="server" BorderColor="Black" BorderStyle="Solid" BorderWidth="1px"
                    DesignString='&lt;?xml version="1.0" encoding="utf-8"?&gt;&lt;Spread /&gt;'
                    ActiveSheetViewIndex="0" HierarchicalView="false" TabIndex="1" Style="cursor: hand">
                    <Sheets>
                        <FSP:SheetView DesignString='&lt;?xml version="1.0" encoding="utf-8"?&gt;&lt;Sheet&gt;&lt;Data&gt;&lt;RowHeader class="FarPoint.Web.Spread.Model.DefaultSheetDataModel" rows="1" columns="1"&gt;&lt;AutoCalculation&gt;True&lt;/AutoCalculation&gt;&lt;AutoGenerateColumns&gt;True&lt;/AutoGenerateColumns&gt;&lt;ReferenceStyle&gt;A1&lt;/ReferenceStyle&gt;&lt;Iteration&gt;False&lt;/Iteration&gt;&lt;MaximumIterations&gt;1&lt;/MaximumIterations&gt;&lt;MaximumChange&gt;0.001&lt;/MaximumChange&gt;&lt;/RowHeader&gt;&lt;ColumnHeader class="FarPoint.Web.Spread.Model.DefaultSheetDataModel" rows="1" columns="2"&gt;&lt;AutoCalculation&gt;True&lt;/AutoCalculation&gt;&lt;AutoGenerateColumns&gt;True&lt;/AutoGenerateColumns&gt;&lt;ReferenceStyle&gt;A1&lt;/ReferenceStyle&gt;&lt;Iteration&gt;False&lt;/Iteration&gt;&lt;MaximumIterations&gt;1&lt;/MaximumIterations&gt;&lt;MaximumChange&gt;0.001&lt;/MaximumChange&gt;&lt;/ColumnHeader&gt;&lt;DataArea class="FarPoint.Web.Spread.Model.DefaultSheetDataModel" rows="1" columns="2"&gt;&lt;AutoCalculation&gt;False&lt;/AutoCalculation&gt;&lt;AutoGenerateColumns&gt;True&lt;/AutoGenerateColumns&gt;&lt;ReferenceStyle&gt;A1&lt;/ReferenceStyle&gt;&lt;Iteration&gt;False&lt;/Iteration&gt;&lt;MaximumIterations&gt;1&lt;/MaximumIterations&gt;&lt;MaximumChange&gt;0.001&lt;/MaximumChange&gt;&lt;SheetName&gt;shtMain&lt;/SheetName&gt;&lt;/DataArea&gt;&lt;/Data&gt;&lt;Presentation&gt;&lt;ActiveSkin class="FarPoint.Web.Spread.SheetSkin"&gt;&lt;Name&gt;Default&lt;/Name&gt;&lt;BackColor&gt;Empty&lt;/BackColor&gt;&lt;CellBackColor&gt;Empty&lt;/CellBackColor&gt;&lt;CellForeColor&gt;Empty&lt;/CellForeColor&gt;&lt;CellSpacing&gt;0&lt;/CellSpacing&gt;&lt;GridLines&gt;Both&lt;/GridLines&gt;&lt;GridLineColor&gt;LightGray&lt;/GridLineColor&gt;&lt;HeaderBackColor&gt;Empty&lt;/HeaderBackColor&gt;&lt;HeaderForeColor&gt;Empty&lt;/HeaderForeColor&gt;&lt;FlatColumnHeader&gt;False&lt;/FlatColumnHeader&gt;&lt;FlatRowHeader&gt;False&lt;/FlatRowHeader&gt;&lt;HeaderFontBold&gt;False&lt;/HeaderFontBold&gt;&lt;SelectionBackColor&gt;LightBlue&lt;/SelectionBackColor&gt;&lt;SelectionForeColor&gt;Empty&lt;/SelectionForeColor&gt;&lt;EvenRowBackColor&gt;Empty&lt;/EvenRowBackColor&gt;&lt;OddRowBackColor&gt;Empty&lt;/OddRowBackColor&gt;&lt;ShowColumnHeader&gt;True&lt;/ShowColumnHeader&gt;&lt;ShowRowHeader&gt;True&lt;/ShowRowHeader&gt;&lt;/ActiveSkin&gt;&lt;HeaderGrayAreaColor&gt;#7aafde&lt;/HeaderGrayAreaColor&gt;&lt;AxisModels&gt;&lt;Row class="FarPoint.Web.Spread.Model.DefaultSheetAxisModel" defaultSize="22" orientation="Vertical" count="1"&gt;&lt;Items&gt;&lt;Item index="-1"&gt;&lt;Size&gt;22&lt;/Size&gt;&lt;/Item&gt;&lt;/Items&gt;&lt;/Row&gt;&lt;Column class="FarPoint.Web.Spread.Model.DefaultSheetAxisModel" defaultSize="90" orientation="Horizontal" count="2"&gt;&lt;Items&gt;&lt;Item index="-1"&gt;&lt;Size&gt;90&lt;/Size&gt;&lt;SortIndicator&gt;Ascending&lt;/SortIndicator&gt;&lt;/Item&gt;&lt;Item index="1"&gt;&lt;Size&gt;200&lt;/Size&gt;&lt;/Item&gt;&lt;/Items&gt;&lt;/Column&gt;&lt;RowHeaderColumn class="FarPoint.Web.Spread.Model.DefaultSheetAxisModel" defaultSize="40" orientation="Horizontal" count="1"&gt;&lt;Items&gt;&lt;Item index="-1"&gt;&lt;Size&gt;40&lt;/Size&gt;&lt;SortIndicator&gt;Ascending&lt;/SortIndicator&gt;&lt;/Item&gt;&lt;/Items&gt;&lt;/RowHeaderColumn&gt;&lt;ColumnHeaderRow class="FarPoint.Web.Spread.Model.DefaultSheetAxisModel" defaultSize="22" orientation="Vertical" count="1"&gt;&lt;Items&gt;&lt;Item index="-1"&gt;&lt;Size&gt;22&lt;/Size&gt;&lt;/Item&gt;&lt;/Items&gt;&lt;/ColumnHeaderRow&gt;&lt;/AxisModels&gt;&lt;SpanModels&gt;&lt;ColumnHeader class="FarPoint.Web.Spread.Model.DefaultSheetSpanModel"&gt;&lt;CellRange Row="0" Column="0" RowCount="1" ColumnCount="2" /&gt;&lt;/ColumnHeader&gt;&lt;/SpanModels&gt;&lt;StyleModels&gt;&lt;RowHeader class="FarPoint.Web.Spread.Model.DefaultSheetStyleModel" Rows="1" Columns="1"&gt;&lt;AltRowCount&gt;2&lt;/AltRowCount&gt;&lt;DefaultStyle class="FarPoint.Web.Spread.NamedStyle" Parent="HeaderDefault"&gt;&lt;BackColor&gt;Control&lt;/BackColor&gt;&lt;Border class="FarPoint.Web.Spread.Border" Size="1" Style="Solid"&gt;&lt;Bottom Color="ControlDark" /&gt;&lt;Left Size="0" /&gt;&lt;Right Color="ControlDark" /&gt;&lt;Top Size="0" /&gt;&lt;/Border&gt;&lt;HorizontalAlign&gt;Center&lt;/HorizontalAlign&gt;&lt;/DefaultStyle&gt;&lt;ConditionalFormatCollections /&gt;&lt;/RowHeader&gt;&lt;ColumnHeader class="FarPoint.Web.Spread.Model.DefaultSheetStyleModel" Rows="1" Columns="2"&gt;&lt;AltRowCount&gt;2&lt;/AltRowCount&gt;&lt;DefaultStyle class="FarPoint.Web.Spread.NamedStyle" Parent="HeaderDefault"&gt;&lt;BackColor&gt;#7aafde&lt;/BackColor&gt;&lt;Border class="FarPoint.Web.Spread.Border" Color="SteelBlue" Size="1" Style="Solid"&gt;&lt;Left Size="0" /&gt;&lt;Top Size="0" /&gt;&lt;/Border&gt;&lt;ForeColor&gt;White&lt;/ForeColor&gt;&lt;HorizontalAlign&gt;Center&lt;/HorizontalAlign&gt;&lt;/DefaultStyle&gt;&lt;ConditionalFormatCollections /&gt;&lt;/ColumnHeader&gt;&lt;DataArea class="FarPoint.Web.Spread.Model.DefaultSheetStyleModel" Rows="1" Columns="2"&gt;&lt;AltRowCount&gt;2&lt;/AltRowCount&gt;&lt;DefaultStyle class="FarPoint.Web.Spread.NamedStyle" Parent="DataAreaDefault" /&gt;&lt;AltRowStyles&gt;&lt;AltRowStyle Index="0" class="FarPoint.Web.Spread.StyleInfo"&gt;&lt;CellType class="FarPoint.Web.Spread.LabelCellType"&gt;&lt;LabelCellType /&gt;&lt;/CellType&gt;&lt;/AltRowStyle&gt;&lt;AltRowStyle Index="1" class="FarPoint.Web.Spread.StyleInfo"&gt;&lt;CellType class="FarPoint.Web.Spread.LabelCellType"&gt;&lt;LabelCellType /&gt;&lt;/CellType&gt;&lt;/AltRowStyle&gt;&lt;/AltRowStyles&gt;&lt;ColumnStyles&gt;&lt;ColumnStyle Index="0" class="FarPoint.Web.Spread.StyleInfo"&gt;&lt;CellType class="FarPoint.Web.Spread.TextCellType"&gt;&lt;TextCellType /&gt;&lt;/CellType&gt;&lt;HorizontalAlign&gt;Center&lt;/HorizontalAlign&gt;&lt;VerticalAlign&gt;Middle&lt;/VerticalAlign&gt;&lt;/ColumnStyle&gt;&lt;ColumnStyle Index="1" class="FarPoint.Web.Spread.StyleInfo"&gt;&lt;CellType class="FarPoint.Web.Spread.TextCellType"&gt;&lt;TextCellType /&gt;&lt;/CellType&gt;&lt;HorizontalAlign&gt;Center&lt;/HorizontalAlign&gt;&lt;VerticalAlign&gt;Middle&lt;/VerticalAlign&gt;&lt;/ColumnStyle&gt;&lt;/ColumnStyles&gt;&lt;CellStyles&gt;&lt;CellStyle Row="0" Column="0" class="FarPoint.Web.Spread.StyleInfo"&gt;&lt;Border class="FarPoint.Web.Spread.Border"&gt;&lt;Bottom Color="#e0e0e0" Size="1" Style="Solid" /&gt;&lt;Left Color="#e0e0e0" Size="1" Style="Solid" /&gt;&lt;Top Color="#e0e0e0" Size="1" Style="Solid" /&gt;&lt;/Border&gt;&lt;/CellStyle&gt;&lt;CellStyle Row="0" Column="1" class="FarPoint.Web.Spread.StyleInfo"&gt;&lt;Border class="FarPoint.Web.Spread.Border"&gt;&lt;Bottom Color="#e0e0e0" Size="1" Style="Solid" /&gt;&lt;Right Color="#e0e0e0" Size="1" Style="Solid" /&gt;&lt;Top Color="#e0e0e0" Size="1" Style="Solid" /&gt;&lt;/Border&gt;&lt;/CellStyle&gt;&lt;/CellStyles&gt;&lt;ConditionalFormatCollections /&gt;&lt;/DataArea&gt;&lt;/StyleModels&gt;&lt;MessageRowStyle class="FarPoint.Web.Spread.Appearance"&gt;&lt;BackColor&gt;LightYellow&lt;/BackColor&gt;&lt;ForeColor&gt;Red&lt;/ForeColor&gt;&lt;/MessageRowStyle&gt;&lt;SheetCornerStyle class="FarPoint.Web.Spread.NamedStyle" Parent="HeaderDefault"&gt;&lt;BackColor&gt;#7aafde&lt;/BackColor&gt;&lt;ForeColor&gt;White&lt;/ForeColor&gt;&lt;/SheetCornerStyle&gt;&lt;AllowLoadOnDemand&gt;false&lt;/AllowLoadOnDemand&gt;&lt;LoadRowIncrement &gt;10&lt;/LoadRowIncrement &gt;&lt;LoadInitRowCount &gt;30&lt;/LoadInitRowCount &gt;&lt;TopRow&gt;0&lt;/TopRow&gt;&lt;/Presentation&gt;&lt;Settings&gt;&lt;Name&gt;shtMain&lt;/Name&gt;&lt;Categories&gt;&lt;Appearance&gt;&lt;StartingRowNumber&gt;0&lt;/StartingRowNumber&gt;&lt;StartingColumnNumber&gt;0&lt;/StartingColumnNumber&gt;&lt;ColumnHeaderAutoText&gt;Blank&lt;/ColumnHeaderAutoText&gt;&lt;RowHeaderVisible&gt;False&lt;/RowHeaderVisible&gt;&lt;ColumnHeaderVisible&gt;False&lt;/ColumnHeaderVisible&gt;&lt;SelectionBorder class="FarPoint.Web.Spread.Border" /&gt;&lt;SelectionBackColor&gt;#ccff99&lt;/SelectionBackColor&gt;&lt;HeaderGrayAreaColor&gt;#7aafde&lt;/HeaderGrayAreaColor&gt;&lt;GridLines&gt;None&lt;/GridLines&gt;&lt;BackColor&gt;White&lt;/BackColor&gt;&lt;/Appearance&gt;&lt;Behavior&gt;&lt;PageSize&gt;20&lt;/PageSize&gt;&lt;AllowPage&gt;False&lt;/AllowPage&gt;&lt;AllowUserFormulas&gt;False&lt;/AllowUserFormulas&gt;&lt;/Behavior&gt;&lt;Layout&gt;&lt;ColumnCount&gt;2&lt;/ColumnCount&gt;&lt;RowCount&gt;1&lt;/RowCount&gt;&lt;ColumnHeaderRowCount&gt;1&lt;/ColumnHeaderRowCount&gt;&lt;RowHeaderColumnCount&gt;1&lt;/RowHeaderColumnCount&gt;&lt;/Layout&gt;&lt;/Categories&gt;&lt;ColumnHeaderRowCount&gt;1&lt;/ColumnHeaderRowCount&gt;&lt;/Settings&gt;&lt;/Sheet&gt;'
                            SheetName="shtMain" ColumnHeaderAutoText="Blank" 
                            RowHeaderVisible="False" AllowPage="False" ColumnHeaderVisible="False" 
                            BackColor="White" StartingColumnNumber="0" StartingRowNumber="0" 
                            AllowUserFormulas="False" PageSize="20" GridLines="None" 
                            SelectionBackColor="#ccff99">
                            <RowHeader Visible="False">
                            </RowHeader>
                            <ColumnHeader AutoText="Blank" Visible="False">
                            </ColumnHeader>
                        </FSP:SheetView>
                    </Sheets>
                    <Tab TabControlPolicy="Smart"></Tab>
                    <commandbar>
                    <visible>False</visible><font Italic="False" Strikeout="False" Underline="False" Overline="False" Bold="False"></font>
                </commandbar>
                </FSP:FpSpread>
                <div class="cssSelectButtonBase">
                    <asp:Button ID="btnSelectDecisionTown" runat="server" Text="選択" CssClass="cssButtonSelect" TabIndex="2" AccessKey="S" /><button id="btnSelectTownUp" class="cssButtonSelectMove" tabindex="3">↑</button><button id="btnSelectTownDown" class="cssButtonSelectMove" tabindex="4">↓</button><asp:Button
                        ID="btnSelectClearTown" runat="server" Text="選択しない" CssClass="cssButtonSelect" TabIndex="5" AccessKey="C" /><asp:Button
                        ID="btnSelectCancelTown" runat="server" Text="戻る" CssClass="cssButtonSelect" TabIndex="6" AccessKey="B" /></div>
            </asp:View>
            <asp:View ID="vewSelectWard" runat="server">
                <h1 class="cssTitle"><%=Header.Title%></h1>
                <FSP:FpSpread ID="sprSelectWard" runat="server" TabIndex="1" HierarchicalView="false" ActiveSheetViewIndex="0"
                    DesignString='&lt;?xml version="1.0" encoding="utf-8"?&gt;&lt;Spread /&gt;'
                    BorderWidth="1px" BorderStyle="Solid" BorderColor="Black" Style="cursor: hand">
                    <Sheets>
                        <FSP:SheetView ColumnHeaderAutoText="Blank" RowHeaderVisible="False" 
                            AllowPage="False" ColumnHeaderVisible="False" 
                            DesignString='&lt;?xml version="1.0" encoding="utf-8"?&gt;&lt;Sheet&gt;&lt;Data&gt;&lt;RowHeader class="FarPoint.Web.Spread.Model.DefaultSheetDataModel" rows="1" columns="1"&gt;&lt;AutoCalculation&gt;True&lt;/AutoCalculation&gt;&lt;AutoGenerateColumns&gt;True&lt;/AutoGenerateColumns&gt;&lt;ReferenceStyle&gt;A1&lt;/ReferenceStyle&gt;&lt;Iteration&gt;False&lt;/Iteration&gt;&lt;MaximumIterations&gt;1&lt;/MaximumIterations&gt;&lt;MaximumChange&gt;0.001&lt;/MaximumChange&gt;&lt;/RowHeader&gt;&lt;ColumnHeader class="FarPoint.Web.Spread.Model.DefaultSheetDataModel" rows="1" columns="2"&gt;&lt;AutoCalculation&gt;True&lt;/AutoCalculation&gt;&lt;AutoGenerateColumns&gt;True&lt;/AutoGenerateColumns&gt;&lt;ReferenceStyle&gt;A1&lt;/ReferenceStyle&gt;&lt;Iteration&gt;False&lt;/Iteration&gt;&lt;MaximumIterations&gt;1&lt;/MaximumIterations&gt;&lt;MaximumChange&gt;0.001&lt;/MaximumChange&gt;&lt;/ColumnHeader&gt;&lt;DataArea class="FarPoint.Web.Spread.Model.DefaultSheetDataModel" rows="1" columns="2"&gt;&lt;AutoCalculation&gt;False&lt;/AutoCalculation&gt;&lt;AutoGenerateColumns&gt;True&lt;/AutoGenerateColumns&gt;&lt;ReferenceStyle&gt;A1&lt;/ReferenceStyle&gt;&lt;Iteration&gt;False&lt;/Iteration&gt;&lt;MaximumIterations&gt;1&lt;/MaximumIterations&gt;&lt;MaximumChange&gt;0.001&lt;/MaximumChange&gt;&lt;SheetName&gt;shtMain&lt;/SheetName&gt;&lt;/DataArea&gt;&lt;/Data&gt;&lt;Presentation&gt;&lt;ActiveSkin class="FarPoint.Web.Spread.SheetSkin"&gt;&lt;Name&gt;Default&lt;/Name&gt;&lt;BackColor&gt;Empty&lt;/BackColor&gt;&lt;CellBackColor&gt;Empty&lt;/CellBackColor&gt;&lt;CellForeColor&gt;Empty&lt;/CellForeColor&gt;&lt;CellSpacing&gt;0&lt;/CellSpacing&gt;&lt;GridLines&gt;Both&lt;/GridLines&gt;&lt;GridLineColor&gt;LightGray&lt;/GridLineColor&gt;&lt;HeaderBackColor&gt;Empty&lt;/HeaderBackColor&gt;&lt;HeaderForeColor&gt;Empty&lt;/HeaderForeColor&gt;&lt;FlatColumnHeader&gt;False&lt;/FlatColumnHeader&gt;&lt;FlatRowHeader&gt;False&lt;/FlatRowHeader&gt;&lt;HeaderFontBold&gt;False&lt;/HeaderFontBold&gt;&lt;SelectionBackColor&gt;LightBlue&lt;/SelectionBackColor&gt;&lt;SelectionForeColor&gt;Empty&lt;/SelectionForeColor&gt;&lt;EvenRowBackColor&gt;Empty&lt;/EvenRowBackColor&gt;&lt;OddRowBackColor&gt;Empty&lt;/OddRowBackColor&gt;&lt;ShowColumnHeader&gt;True&lt;/ShowColumnHeader&gt;&lt;ShowRowHeader&gt;True&lt;/ShowRowHeader&gt;&lt;/ActiveSkin&gt;&lt;HeaderGrayAreaColor&gt;#7aafde&lt;/HeaderGrayAreaColor&gt;&lt;AxisModels&gt;&lt;Row class="FarPoint.Web.Spread.Model.DefaultSheetAxisModel" defaultSize="22" orientation="Vertical" count="1"&gt;&lt;Items&gt;&lt;Item index="-1"&gt;&lt;Size&gt;22&lt;/Size&gt;&lt;/Item&gt;&lt;/Items&gt;&lt;/Row&gt;&lt;Column class="FarPoint.Web.Spread.Model.DefaultSheetAxisModel" defaultSize="90" orientation="Horizontal" count="2"&gt;&lt;Items&gt;&lt;Item index="-1"&gt;&lt;Size&gt;90&lt;/Size&gt;&lt;SortIndicator&gt;Ascending&lt;/SortIndicator&gt;&lt;/Item&gt;&lt;Item index="1"&gt;&lt;Size&gt;350&lt;/Size&gt;&lt;/Item&gt;&lt;/Items&gt;&lt;/Column&gt;&lt;RowHeaderColumn class="FarPoint.Web.Spread.Model.DefaultSheetAxisModel" defaultSize="40" orientation="Horizontal" count="1"&gt;&lt;Items&gt;&lt;Item index="-1"&gt;&lt;Size&gt;40&lt;/Size&gt;&lt;SortIndicator&gt;Ascending&lt;/SortIndicator&gt;&lt;/Item&gt;&lt;/Items&gt;&lt;/RowHeaderColumn&gt;&lt;ColumnHeaderRow class="FarPoint.Web.Spread.Model.DefaultSheetAxisModel" defaultSize="22" orientation="Vertical" count="1"&gt;&lt;Items&gt;&lt;Item index="-1"&gt;&lt;Size&gt;22&lt;/Size&gt;&lt;/Item&gt;&lt;/Items&gt;&lt;/ColumnHeaderRow&gt;&lt;/AxisModels&gt;&lt;SpanModels&gt;&lt;ColumnHeader class="FarPoint.Web.Spread.Model.DefaultSheetSpanModel"&gt;&lt;CellRange Row="0" Column="0" RowCount="1" ColumnCount="2" /&gt;&lt;/ColumnHeader&gt;&lt;/SpanModels&gt;&lt;StyleModels&gt;&lt;RowHeader class="FarPoint.Web.Spread.Model.DefaultSheetStyleModel" Rows="1" Columns="1"&gt;&lt;AltRowCount&gt;2&lt;/AltRowCount&gt;&lt;DefaultStyle class="FarPoint.Web.Spread.NamedStyle" Parent="HeaderDefault"&gt;&lt;BackColor&gt;Control&lt;/BackColor&gt;&lt;Border class="FarPoint.Web.Spread.Border" Size="1" Style="Solid"&gt;&lt;Bottom Color="ControlDark" /&gt;&lt;Left Size="0" /&gt;&lt;Right Color="ControlDark" /&gt;&lt;Top Size="0" /&gt;&lt;/Border&gt;&lt;HorizontalAlign&gt;Center&lt;/HorizontalAlign&gt;&lt;/DefaultStyle&gt;&lt;ConditionalFormatCollections /&gt;&lt;/RowHeader&gt;&lt;ColumnHeader class="FarPoint.Web.Spread.Model.DefaultSheetStyleModel" Rows="1" Columns="2"&gt;&lt;AltRowCount&gt;2&lt;/AltRowCount&gt;&lt;DefaultStyle class="FarPoint.Web.Spread.NamedStyle" Parent="HeaderDefault"&gt;&lt;BackColor&gt;#7aafde&lt;/BackColor&gt;&lt;Border class="FarPoint.Web.Spread.Border" Color="SteelBlue" Size="1" Style="Solid"&gt;&lt;Left Size="0" /&gt;&lt;Top Size="0" /&gt;&lt;/Border&gt;&lt;ForeColor&gt;White&lt;/ForeColor&gt;&lt;HorizontalAlign&gt;Center&lt;/HorizontalAlign&gt;&lt;/DefaultStyle&gt;&lt;ConditionalFormatCollections /&gt;&lt;/ColumnHeader&gt;&lt;DataArea class="FarPoint.Web.Spread.Model.DefaultSheetStyleModel" Rows="1" Columns="2"&gt;&lt;AltRowCount&gt;2&lt;/AltRowCount&gt;&lt;DefaultStyle class="FarPoint.Web.Spread.NamedStyle" Parent="DataAreaDefault" /&gt;&lt;AltRowStyles&gt;&lt;AltRowStyle Index="0" class="FarPoint.Web.Spread.StyleInfo"&gt;&lt;CellType class="FarPoint.Web.Spread.LabelCellType"&gt;&lt;LabelCellType /&gt;&lt;/CellType&gt;&lt;/AltRowStyle&gt;&lt;AltRowStyle Index="1" class="FarPoint.Web.Spread.StyleInfo"&gt;&lt;CellType class="FarPoint.Web.Spread.LabelCellType"&gt;&lt;LabelCellType /&gt;&lt;/CellType&gt;&lt;/AltRowStyle&gt;&lt;/AltRowStyles&gt;&lt;ColumnStyles&gt;&lt;ColumnStyle Index="0" class="FarPoint.Web.Spread.StyleInfo"&gt;&lt;CellType class="FarPoint.Web.Spread.TextCellType"&gt;&lt;TextCellType /&gt;&lt;/CellType&gt;&lt;HorizontalAlign&gt;Center&lt;/HorizontalAlign&gt;&lt;VerticalAlign&gt;Middle&lt;/VerticalAlign&gt;&lt;/ColumnStyle&gt;&lt;ColumnStyle Index="1" class="FarPoint.Web.Spread.StyleInfo"&gt;&lt;CellType class="FarPoint.Web.Spread.TextCellType"&gt;&lt;TextCellType /&gt;&lt;/CellType&gt;&lt;HorizontalAlign&gt;Center&lt;/HorizontalAlign&gt;&lt;VerticalAlign&gt;Middle&lt;/VerticalAlign&gt;&lt;/ColumnStyle&gt;&lt;/ColumnStyles&gt;&lt;CellStyles&gt;&lt;CellStyle Row="0" Column="0" class="FarPoint.Web.Spread.StyleInfo"&gt;&lt;Border class="FarPoint.Web.Spread.Border"&gt;&lt;Bottom Color="#e0e0e0" Size="1" Style="Solid" /&gt;&lt;Left Color="#e0e0e0" Size="1" Style="Solid" /&gt;&lt;Top Color="#e0e0e0" Size="1" Style="Solid" /&gt;&lt;/Border&gt;&lt;/CellStyle&gt;&lt;CellStyle Row="0" Column="1" class="FarPoint.Web.Spread.StyleInfo"&gt;&lt;Border class="FarPoint.Web.Spread.Border"&gt;&lt;Bottom Color="#e0e0e0" Size="1" Style="Solid" /&gt;&lt;Right Color="#e0e0e0" Size="1" Style="Solid" /&gt;&lt;Top Color="#e0e0e0" Size="1" Style="Solid" /&gt;&lt;/Border&gt;&lt;/CellStyle&gt;&lt;/CellStyles&gt;&lt;ConditionalFormatCollections /&gt;&lt;/DataArea&gt;&lt;/StyleModels&gt;&lt;MessageRowStyle class="FarPoint.Web.Spread.Appearance"&gt;&lt;BackColor&gt;LightYellow&lt;/BackColor&gt;&lt;ForeColor&gt;Red&lt;/ForeColor&gt;&lt;/MessageRowStyle&gt;&lt;SheetCornerStyle class="FarPoint.Web.Spread.NamedStyle" Parent="HeaderDefault"&gt;&lt;BackColor&gt;#7aafde&lt;/BackColor&gt;&lt;ForeColor&gt;White&lt;/ForeColor&gt;&lt;/SheetCornerStyle&gt;&lt;AllowLoadOnDemand&gt;false&lt;/AllowLoadOnDemand&gt;&lt;LoadRowIncrement &gt;10&lt;/LoadRowIncrement &gt;&lt;LoadInitRowCount &gt;30&lt;/LoadInitRowCount &gt;&lt;TopRow&gt;0&lt;/TopRow&gt;&lt;/Presentation&gt;&lt;Settings&gt;&lt;Name&gt;shtMain&lt;/Name&gt;&lt;Categories&gt;&lt;Appearance&gt;&lt;StartingRowNumber&gt;0&lt;/StartingRowNumber&gt;&lt;StartingColumnNumber&gt;0&lt;/StartingColumnNumber&gt;&lt;ColumnHeaderAutoText&gt;Blank&lt;/ColumnHeaderAutoText&gt;&lt;RowHeaderVisible&gt;False&lt;/RowHeaderVisible&gt;&lt;ColumnHeaderVisible&gt;False&lt;/ColumnHeaderVisible&gt;&lt;SelectionBorder class="FarPoint.Web.Spread.Border" /&gt;&lt;SelectionBackColor&gt;#ccff99&lt;/SelectionBackColor&gt;&lt;HeaderGrayAreaColor&gt;#7aafde&lt;/HeaderGrayAreaColor&gt;&lt;GridLines&gt;None&lt;/GridLines&gt;&lt;BackColor&gt;White&lt;/BackColor&gt;&lt;/Appearance&gt;&lt;Behavior&gt;&lt;PageSize&gt;20&lt;/PageSize&gt;&lt;AllowPage&gt;False&lt;/AllowPage&gt;&lt;AllowUserFormulas&gt;False&lt;/AllowUserFormulas&gt;&lt;/Behavior&gt;&lt;Layout&gt;&lt;ColumnCount&gt;2&lt;/ColumnCount&gt;&lt;RowCount&gt;1&lt;/RowCount&gt;&lt;ColumnHeaderRowCount&gt;1&lt;/ColumnHeaderRowCount&gt;&lt;RowHeaderColumnCount&gt;1&lt;/RowHeaderColumnCount&gt;&lt;/Layout&gt;&lt;/Categories&gt;&lt;ColumnHeaderRowCount&gt;1&lt;/ColumnHeaderRowCount&gt;&lt;/Settings&gt;&lt;/Sheet&gt;'
                            SheetName="shtMain" StartingRowNumber="0" BackColor="White" StartingColumnNumber="0" 
                            AllowUserFormulas="False" PageSize="20" GridLines="None" 
                            SelectionBackColor="#ccff99">
                            <RowHeader Visible="False">
                            </RowHeader>
                            <ColumnHeader Visible="False" AutoText="Blank">
                            </ColumnHeader>
                        </FSP:SheetView>
                    </Sheets>
                    <Tab TabControlPolicy="Smart"></Tab>
                    <commandbar>
                    <visible>False</visible><font Italic="False" Strikeout="False" Underline="False" Overline="False" Bold="False"></font>
                </commandbar>
                </FSP:FpSpread>
                <div class="cssSelectButtonBase">
                    <asp:Button ID="btnSelectDecisionWard" runat="server" Text="選択" CssClass="cssButtonSelect" TabIndex="2" AccessKey="S" /><button id="btnSelectWardUp" class="cssButtonSelectMove" tabindex="3">↑</button><button id="btnSelectWardDown" class="cssButtonSelectMove" tabindex="4">↓</button><asp:Button
                        ID="btnSelectClearWard" runat="server" Text="選択しない" CssClass="cssButtonSelect" TabIndex="5" AccessKey="C" /><asp:Button
                        ID="btnSelectCancelWard" runat="server" Text="戻る" CssClass="cssButtonSelect" TabIndex="6" AccessKey="B" />
                </div>
            </asp:View>
            <asp:View ID="vewPause" runat="server">
                <asp:Button ID="btnEndPause" runat="server" Text="離席中" OnClientClick="javascript:fncShowWait();" TabIndex="1" />
                <asp:HiddenField ID="hidPauseKind" runat="server" />
            </asp:View>
            <asp:View ID="vewDBError" runat="server">
                <p class="cssError">データベースの処理中にエラーが発生しました。</p>
                <p><asp:Label ID="lblDBErrorMsg" runat="server" CssClass="cssError"></asp:Label></p>
            </asp:View>
        </asp:MultiView>
    </form>
</body>
</html>
