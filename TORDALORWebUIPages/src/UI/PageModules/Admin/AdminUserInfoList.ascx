<%@ Control AutoEventWireup="false" Inherits="TORDALOR.Web.UI.Pages.AdminUserInfoList" %>
<p><b>ユーザー情報の管理</b></p>
<p>ユーザー名をクリックすると、そのユーザーの情報を変更できます。</p>
<asp:DataGrid ID="dgAdminUserList" runat="server" AutoGenerateColumns="false" CellPadding="3" BorderColor="#DCDCDC">
<HeaderStyle BackColor="#DCDCDC" Font-Bold="true" />
<Columns>
<asp:BoundColumn DataField="GroupCode" HeaderText="グループ" />
<asp:TemplateColumn HeaderText="ユーザー">
<ItemTemplate><asp:HyperLink runat="server" Text='<%# Eval("UserName") %>' NavigateUrl='<%# "~/default.aspx?pid=642&" + Resources.Resource.SessionSelectedSerialNo + "=" + Eval("SerialNo") %>' /></ItemTemplate>
</asp:TemplateColumn>
</Columns>
</asp:DataGrid>
