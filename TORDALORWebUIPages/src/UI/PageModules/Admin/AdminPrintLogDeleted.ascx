<%@ Control AutoEventWireup="false" Inherits="TORDALOR.Web.UI.Pages.AdminPrintLogDeleted" %>
<p><b>印刷ログの削除</b></p>
<p>印刷ログを削除しました。</p>
<p><asp:HyperLink ID="hlDeletePrintLogTop" runat="server" NavigateUrl="~/default.aspx?pid=63" Text="印刷ログの削除に戻る" /></p>
<p><asp:Button ID="btnBackHome" runat="server" Text="ホームへ戻る" /> <asp:Button ID="btnBackOnOne" runat="server" Text="戻る" /></p>
