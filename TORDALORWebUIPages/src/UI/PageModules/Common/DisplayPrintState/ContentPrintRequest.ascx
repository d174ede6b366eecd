<%@ Control AutoEventWireup="false" Inherits="TORDALOR.Web.UI.Pages.UI_PageModules_Common_DisplayPrintState_ContentPrintRequest" %>
<p><asp:HyperLink ID="hlTop" runat="server" NavigateUrl="~/default.aspx?pid=1" Text="ISec" /> &gt;
<asp:HyperLink ID="hlSub1" runat="server" /> &gt;
<asp:HyperLink ID="hlSub2" runat="server" /> &gt;
<asp:HyperLink ID="hlSub3" runat="server" /> &gt;
<asp:HyperLink ID="hlSub4" runat="server" /></p>
<p><asp:Button ID="btnBackHome" runat="server" Text="ホームへ戻る" />&nbsp;<asp:Button ID="btnBackOnOne" runat="server" Text="1 つ前へ戻る" /></p>
<h3><asp:Label ID="lblContentPrintRequest" runat="server" Text="ジョブの詳細" /></h3>
<asp:Label ID="lblMsg" runat="server" ForeColor="Red" />
<table border="1" cellpadding="3" style="border-collapse: collapse">
<tr><td>ジョブ ID</td><td><asp:Label ID="lblJobID" runat="server" /></td></tr>
<tr><td>状況</td><td><asp:Label ID="lblEventState" runat="server" /></td></tr>
<tr><td>イベント日付</td><td><asp:Label ID="lblEventDay" runat="server" /></td></tr>
<tr><td>イベント時刻</td><td><asp:Label ID="lblEventTime" runat="server" /></td></tr>
<tr><td>ユーザー名</td><td><asp:Label ID="lblUserName" runat="server" /></td></tr>
<tr><td>コンピューター名</td><td><asp:Label ID="lblComputerName" runat="server" /></td></tr>
<tr><td>IP アドレス</td><td><asp:Label ID="lblIPAddress" runat="server" /></td></tr>
<tr><td>ホスト名</td><td><asp:Label ID="lblHostname" runat="server" /></td></tr>
<tr><td>MAC アドレス</td><td><asp:Label ID="lblMacAddress" runat="server" /></td></tr>
<tr><td>印刷開始日時</td><td><asp:Label ID="lblStartTime" runat="server" /></td></tr>
<tr><td>印刷終了日時</td><td><asp:Label ID="lblEndTime" runat="server" /></td></tr>
<tr><td>ドキュメント名</td><td><asp:Label ID="lblDocumentName" runat="server" /></td></tr>
<tr><td>印刷枚数</td><td><asp:Label ID="lblPages" runat="server" /></td></tr>
<tr><td>用紙名</td><td><asp:Label ID="lblPaperName" runat="server" /></td></tr>
<tr><td>用紙サイズ</td><td><asp:Label ID="lblPaperSize" runat="server" /></td></tr>
<tr><td>カラー</td><td><asp:Label ID="lblColor" runat="server" /></td></tr>
<tr><td>両面印刷</td><td><asp:Label ID="lblDuplex" runat="server" /></td></tr>
<tr><td>部数</td><td><asp:Label ID="lblCopies" runat="server" /></td></tr>
<tr><td>プリンター名</td><td><asp:Label ID="lblPrinterName" runat="server" /></td></tr>
<tr><td>ポート名</td><td><asp:Label ID="lblPortName" runat="server" /></td></tr>
<tr><td>アプリケーション</td><td><asp:Label ID="lblApplication" runat="server" /></td></tr>
<tr><td>OS</td><td><asp:Label ID="lblOS" runat="server" /></td></tr>
<tr><td>ヘッダー</td><td><asp:Label ID="lblHeader" runat="server" /></td></tr>
<tr><td>フッター</td><td><asp:Label ID="lblFooter" runat="server" /></td></tr>
<tr><td>透かし</td><td><asp:Label ID="lblWaterMark" runat="server" /></td></tr>
<tr><td>累計印刷枚数</td><td><asp:Label ID="lblTotalPages" runat="server" /></td></tr>
<tr><td>承認者名</td><td><asp:Label ID="lblApproverName" runat="server" /></td></tr>
<tr><td>説明</td><td><asp:Label ID="lblDescription" runat="server" /></td></tr>
<tr><td colspan="2"><asp:Label ID="lblProManagInfo" runat="server" Text="クライアント情報" /></td></tr>
<tr><td>クライアント バージョン</td><td><asp:Label ID="lblClientVersion" runat="server" /></td></tr>
<tr><td>設定バージョン</td><td><asp:Label ID="lblSettingVersion" runat="server" /></td></tr>
<tr><td>ローカル ログ</td><td><asp:Label ID="lblLocalLog" runat="server" /></td></tr>
</table>
