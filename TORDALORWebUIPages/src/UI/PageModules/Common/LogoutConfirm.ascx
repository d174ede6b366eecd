<%@ Control AutoEventWireup="false" Inherits="TORDALOR.Web.UI.Pages.LogoutConfirm" %>
<p><asp:Button ID="btnBackHome" runat="server" Text="ホームへ戻る" /></p>
<h3>ログアウト</h3>
<p>ログアウトしますか?</p>
<asp:Button ID="btnYes" runat="server" Text="はい" />&nbsp;<asp:Button ID="btnNo" runat="server" Text="いいえ" />
