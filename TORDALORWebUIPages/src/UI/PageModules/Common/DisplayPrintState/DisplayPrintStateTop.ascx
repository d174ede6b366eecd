<%@ Control AutoEventWireup="false" Inherits="TORDALOR.Web.UI.Pages.DisplayPrintStateTop" %>
<p><asp:HyperLink ID="hlTop" runat="server" NavigateUrl="~/default.aspx?pid=1" Text="ISec" /> &gt;
<asp:HyperLink ID="hlSub1" runat="server" /> &gt;
<asp:HyperLink ID="hlSub2" runat="server" /></p>
<p><asp:Button ID="btnBackHome" runat="server" Text="ホームへ戻る" />&nbsp;<asp:Button ID="btnBackOnOne" runat="server" Text="1 つ前へ戻る" /></p>
<h3><asp:Label ID="lblUser" runat="server" Text="印刷状況の表示" /></h3>
<asp:Label ID="lblMsg" runat="server" ForeColor="Red" />
<asp:Panel ID="pnlDPSTop" runat="server">
<p>表示する期間、イベント、表示件数を選んで [表示] を押してください。</p>
<asp:Panel ID="PanelGroup" runat="server" Visible="false">
<p>グループ (複数選択可):<br /><asp:ListBox ID="lblGroup" runat="server" SelectionMode="Multiple" Rows="5" /></p>
</asp:Panel>
<table>
<tr><td>期間</td>
<td><asp:DropDownList ID="ddlFY" runat="server" />年
<asp:DropDownList ID="ddlFM" runat="server" />月
<asp:DropDownList ID="ddlFD" runat="server" />日 ～
<asp:DropDownList ID="ddlTY" runat="server" />年
<asp:DropDownList ID="ddlTM" runat="server" />月
<asp:DropDownList ID="ddlTD" runat="server" />日</td></tr>
<tr><td valign="top"><asp:Label ID="lblPrintOperation" runat="server" Text="イベント" /></td>
<td><asp:CheckBox ID="cbEventRequested" runat="server" Checked="true" Text="印刷要求" /><br />
<asp:CheckBox ID="cbEventDirectPrintRejected" runat="server" Checked="true" Text="直接印刷 (拒否)" /><br />
<asp:CheckBox ID="cbEventDirectPrintPrinted" runat="server" Checked="true" Text="直接印刷 (印刷済み)" /></td></tr>
<tr><td>表示件数</td>
<td><asp:DropDownList ID="ddlDisplayNumber" runat="server" /></td></tr>
</table>
<p><asp:Button ID="btnView" runat="server" Text="表示" /></p>
</asp:Panel>
