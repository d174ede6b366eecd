<%@ Control AutoEventWireup="false" Inherits="TORDALOR.Web.UI.Pages.AdminUserInfo" %>
<p><asp:Label ID="lbManageUserTop" runat="server" Font-Bold="true" Text="ユーザー情報の管理" /></p>
<p><asp:Label ID="lblMsg" runat="server" ForeColor="Red" /></p>
<p><asp:Label ID="Label1" runat="server" Text="表示するグループを選択して [表示] をクリックしてください (複数選択可)。" /></p>
<p><asp:ListBox ID="lblGroupCode" runat="server" SelectionMode="Multiple" Rows="10" /></p>
<p><asp:Button ID="btnView" runat="server" Text="表示" /></p>
<p><asp:Button ID="btnBackHome" runat="server" Text="ホームへ戻る" /> <asp:Button ID="btnBackOnOne" runat="server" Text="戻る" /></p>
