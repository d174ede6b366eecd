<%@ Control AutoEventWireup="false" Inherits="TORDALOR.Web.UI.Pages.ApproverUserInfoList" %>
<table cellpadding="4" width="100%">
<tr><td><b>ユーザー情報の管理</b></td></tr>
<tr><td><asp:Label ID="lblIntroPage" runat="server" Text="ユーザー名をクリックすると、そのユーザーの情報を変更できます。" /></td></tr>
<tr><td><asp:Label ID="lblMsg" runat="server" ForeColor="Red" /></td></tr>
<tr><td>
<asp:DataGrid ID="dgApproverUserList" runat="server" AutoGenerateColumns="false" AllowPaging="true" PageSize="20" CellPadding="3" BorderColor="#DCDCDC" Width="100%">
<HeaderStyle BackColor="#DCDCDC" Font-Bold="true" />
<PagerStyle Mode="NumericPages" HorizontalAlign="Right" />
<Columns>
<asp:BoundColumn DataField="GroupCode" HeaderText="グループ" />
<asp:TemplateColumn HeaderText="ユーザー">
<ItemTemplate><asp:HyperLink runat="server" Text='<%# Eval("UserName") %>' NavigateUrl='<%# "~/default.aspx?pid=521&" + Resources.Resource.SessionSelectedSerialNo + "=" + Eval("SerialNo") %>' /></ItemTemplate>
</asp:TemplateColumn>
<asp:BoundColumn DataField="Role" HeaderText="利用エリア (ユーザー / 承認者 / 管理者)" />
<asp:BoundColumn DataField="ApproverName" HeaderText="グループ管理者" />
</Columns>
</asp:DataGrid>
</td></tr>
<tr><td><asp:Button ID="btnBackHome" runat="server" Text="ホームへ戻る" /> <asp:Button ID="btnBackOnOne" runat="server" Text="戻る" /></td></tr>
</table>
