<%@ Control AutoEventWireup="false" Inherits="TORDALOR.Web.UI.Pages.AdminUserInfoList" %>
<p><b>ユーザー情報の管理</b></p>
<p>ユーザー名をクリックすると、そのユーザーの情報を変更できます。</p>
<p><asp:Label ID="lblMsg" runat="server" ForeColor="Red" /></p>
<asp:DataGrid ID="dgAdminUserList" runat="server" AutoGenerateColumns="false" AllowPaging="true" PageSize="20" CellPadding="3" BorderColor="#DCDCDC" Width="100%">
<HeaderStyle BackColor="#DCDCDC" Font-Bold="true" />
<PagerStyle Mode="NumericPages" HorizontalAlign="Right" />
<Columns>
<asp:BoundColumn DataField="GroupCode" HeaderText="グループ" />
<asp:TemplateColumn HeaderText="ユーザー">
<ItemTemplate><asp:HyperLink runat="server" Text='<%# Eval("UserName") %>' NavigateUrl='<%# "~/default.aspx?pid=642&" + Resources.Resource.SessionSelectedSerialNo + "=" + Eval("SerialNo") %>' /></ItemTemplate>
</asp:TemplateColumn>
<asp:BoundColumn DataField="Role" HeaderText="ロール" />
<asp:BoundColumn DataField="ApproverName" HeaderText="グループ管理者" />
</Columns>
</asp:DataGrid>
<p><asp:Button ID="btnBackOnOne" runat="server" Text="戻る" /></p>
