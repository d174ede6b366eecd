<%@ Control AutoEventWireup="false" Inherits="TORDALOR.Web.UI.Pages.AdminSetENVUpdated" %>
<p><asp:HyperLink ID="hlTop" runat="server" NavigateUrl="~/default.aspx?pid=1" Text="ISec" /> &gt;
<asp:HyperLink ID="hlSub1" runat="server" NavigateUrl="~/default.aspx?pid=6" Text="管理者メニュー" /> &gt;
<asp:HyperLink ID="hlSub2" runat="server" NavigateUrl="~/default.aspx?pid=61" Text="環境設定" /></p>
<p>環境設定を変更しました。</p>
<p><asp:HyperLink ID="btnChangEnvTop" runat="server" NavigateUrl="~/default.aspx?pid=61" Text="環境設定に戻る" /></p>
<p><asp:Button ID="btnBackHome" runat="server" Text="ホームへ戻る" /> <asp:Button ID="btnBackOnOne" runat="server" Text="戻る" /></p>
