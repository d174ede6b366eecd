<%@ Control AutoEventWireup="false" Inherits="TORDALOR.Web.UI.Pages.AdminPrintLogDelete" %>
<p><asp:Label ID="lbDeletePrintLog" runat="server" Font-Bold="true" Text="印刷ログの削除" /></p>
<p><asp:Label ID="lblMsg" runat="server" ForeColor="Red" /></p>
<asp:Panel ID="Panel1" runat="server">
<p>削除する印刷ログの期間を選択して [削除] をクリックしてください。</p>
<p><asp:DropDownList ID="ddlFY" runat="server" /> 年 <asp:DropDownList ID="ddlFM" runat="server" /> 月 <asp:DropDownList ID="ddlFD" runat="server" /> 日 ～
<asp:DropDownList ID="ddlTY" runat="server" /> 年 <asp:DropDownList ID="ddlTM" runat="server" /> 月 <asp:DropDownList ID="ddlTD" runat="server" /> 日</p>
<p><asp:Button ID="btnDelete" runat="server" Text="削除" /></p>
</asp:Panel>
<p><asp:Button ID="btnBackHome" runat="server" Text="ホームへ戻る" /> <asp:Button ID="btnBackOnOne" runat="server" Text="戻る" /></p>
