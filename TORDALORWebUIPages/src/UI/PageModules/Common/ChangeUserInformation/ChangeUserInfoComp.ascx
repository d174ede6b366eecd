<%@ Control AutoEventWireup="false" Inherits="TORDALOR.Web.UI.Pages.UI_PageModules_Common_ChangeUserInformation_ChangeUserInfoComp" %>
<p><asp:HyperLink ID="hlTop" runat="server" Text="ISec" /> &gt;
<asp:HyperLink ID="hlSub1" runat="server" /> &gt;
<asp:HyperLink ID="hlSub2" runat="server" /><asp:Label ID="LblSeparate" runat="server" Text=" &gt; " /><asp:HyperLink ID="hlSub3" runat="server" /></p>
<p><asp:Button ID="btnBackHome" runat="server" Text="ホームへ戻る" />&nbsp;<asp:Button ID="btnBackOnOne" runat="server" Text="1 つ前へ戻る" /></p>
<h3>ユーザー情報の変更完了</h3>
<p>ユーザー情報を変更しました。</p>
<p><asp:HyperLink ID="hlChangeUserInfoTop" runat="server" Text="続けて変更する" /></p>
