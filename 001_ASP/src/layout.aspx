<%@ Page Language="C#" AutoEventWireup="false" Inherits="layout"
    Debug="true" EnableSessionState="True" %>

<%@ Register Assembly="FarPoint.Web.SpreadJ" Namespace="FarPoint.Web.Spread" TagPrefix="FSP" %>

<!DOCTYPE html PUBLIC "-//W3C//DTD XHTML 1.0 Transitional//EN" "http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd">
<html xmlns="http://www.w3.org/1999/xhtml">
<head id="Head1" runat="server">
    <meta http-equiv="X-UA-Compatible" content="IE=emulateIE7" />
    <title>抄本検索（レイアウト表示）</title>
    <link type="text/css" rel="stylesheet" href="css/commonp.css" media="print" />
    <link type="text/css" rel="stylesheet" href="css/common.css" media="screen,projection,handheld,tty,aural,braille,tv" />
    <link type="text/css" rel="stylesheet" href="css/layout.css" media="screen,projection,handheld,tty,aural,braille,tv" />
    <script type="text/JavaScript" language="JavaScript1.4" src="css/common.js"></script>
    <script type="text/JavaScript" language="JavaScript1.4" src="css/layout.js"></script>
</head>
<body>
    <noscript>
        <p><strong style="color: #E11B22; font-weight: bold;">JavaScriptを有効にしてご利用ください。</strong></p>
    </noscript>
    <form id="frmLayout" method="post" runat="server">
        <asp:HiddenField ID="hidMessage" runat="server" /><asp:HiddenField ID="hidResetScroll" runat="server" />
        <asp:MultiView ID="mtvLayout" runat="server" ActiveViewIndex="0">
            <asp:View ID="vewMain" runat="server">
                <h1 class="cssTitle"><%= Header.Title%></h1>
                <p id="prgAreaDataCount">閲覧対象：<asp:Literal ID="ltrAreaDataCount" runat="server"></asp:Literal>件</p>
                <div id="divButtonArea">
                    <div id="divToolBase">
                        <p id="prgToolTown" class="cssToolBox"><asp:Button ID="btnSelectTown" runat="server" Text="町丁目" CssClass="cssButton" TabIndex="1"
                                OnClientClick="javascript:fncListScrollSave();" /><asp:TextBox
                                ID="txtTownCode" runat="server" CssClass="cssTextBox" MaxLength="6" TabIndex="2"></asp:TextBox><asp:TextBox
                                ID="txtTownName" runat="server" ReadOnly="True" CssClass="cssTextBoxShowOnly" TabIndex="3"></asp:TextBox><asp:Button
                                ID="btnSearch" runat="server" Text="検索" CssClass="cssSearch" TabIndex="4"
                                OnClientClick="javascript:return fncCheckInput();" /></p>
                        <p id="prgToolWard" class="cssToolBox"><asp:Button ID="btnSelectWard" runat="server" Text="投票区" CssClass="cssButton" TabIndex="5"
                                OnClientClick="javascript:fncListScrollSave();" /><asp:TextBox
                                ID="txtWardCode" runat="server" CssClass="cssTextBox" TabIndex="6" MaxLength="4"></asp:TextBox><asp:Button
                                ID="btnBook" runat="server" Text="簿冊" CssClass="cssButton" TabIndex="7"
                                OnClientClick="javascript:fncShowWaitFew();" /><asp:TextBox
                                ID="txtBookNum" runat="server" CssClass="cssTextBox" TabIndex="8" MaxLength="4"></asp:TextBox><asp:Button
                                ID="btnPage" runat="server" Text="頁" CssClass="cssButton" TabIndex="9"
                                OnClientClick="javascript:fncShowWaitFew();" /><asp:TextBox
                                ID="txtPageNum" runat="server" CssClass="cssTextBox" TabIndex="10" MaxLength="4"></asp:TextBox></p>
                    </div>
                    <div id="divButtonBase">
                        <p id="prgButtonSys" class="cssToolBox"><asp:Button ID="btnClear" runat="server" Text="クリア" CssClass="cssSubmit" TabIndex="11"
                                OnClientClick="javascript:fncShowWaitFew();" /><asp:Button
                                ID="btnPause" runat="server" Text="休止" CssClass="cssSubmit" TabIndex="12"
                                OnClientClick="javascript:fncShowWaitAndListScrollSave();" /><asp:Button
                                ID="btnEnd" runat="server" Text="終了" TabIndex="13" CssClass="cssSubmit"
                                CausesValidation="false" OnClientClick="javascript:return fncAskEnd();" /></p>
                    </div>
                </div>
                <asp:Panel ID="pnlListMovePage" runat="server" Visible="false">
                    <asp:Button ID="btnListPagePrev" runat="server" CssClass="cssButtonDE" Enabled="false"
                        Text="前の@件" OnClientClick="javascript:fncShowWait();" TabIndex="14" /><asp:Button ID="btnListPageNext" runat="server" CssClass="cssButtonDE" Enabled="false"
                        Text="次の@件" OnClientClick="javascript:fncShowWait();" TabIndex="15" />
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
            <asp:View ID="vewDBError" runat="server">
                <p class="cssError">データベースの処理中にエラーが発生しました。</p>
                <p><asp:Label ID="lblDBErrorMsg" runat="server" CssClass="cssError"></asp:Label></p>
            </asp:View>
        </asp:MultiView>
    </form>
</body>
</html>
