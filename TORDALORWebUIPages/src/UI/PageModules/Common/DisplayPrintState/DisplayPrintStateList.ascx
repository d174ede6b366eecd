<%@ Control AutoEventWireup="false" Inherits="TORDALOR.Web.UI.Pages.DisplayPrintStateList" %>
<p><asp:HyperLink ID="hlTop" runat="server" NavigateUrl="~/default.aspx?pid=1" Text="ISec" /> &gt;
<asp:HyperLink ID="hlSub1" runat="server" /> &gt;
<asp:HyperLink ID="hlSub2" runat="server" /> &gt;
<asp:HyperLink ID="hlSub3" runat="server" /></p>
<p><asp:Button ID="btnBackHome" runat="server" Text="ホームへ戻る" />&nbsp;<asp:Button ID="btnBackOnOne" runat="server" Text="1 つ前へ戻る" /></p>
<h3><asp:Label ID="lblDPS" runat="server" Text="印刷状況一覧" /></h3>
<asp:Label ID="lblMsg" runat="server" ForeColor="Red" />
<asp:DataGrid ID="dgPrintLogList" runat="server" AutoGenerateColumns="false" AllowPaging="true" CellPadding="3" GridLines="Both" BorderWidth="1" Width="100%">
<HeaderStyle BackColor="#DCDCDC" />
<PagerStyle Mode="NumericPages" HorizontalAlign="Right" />
<Columns>
<asp:TemplateColumn HeaderText="ジョブ ID">
<ItemTemplate><asp:HyperLink ID="hlJobID" runat="server" Text='<%# Eval("JobID") %>'
 NavigateUrl='<%# "~/default.aspx?pid=" + (Convert.ToString(Session[Resources.Resource.SessionPageTypeID]) == "1" ? "622" : Convert.ToString(Session[Resources.Resource.SessionPageTypeID]) == "2" ? "512" : "412") + "&JobID=" + Eval("JobID") %>' /></ItemTemplate>
</asp:TemplateColumn>
<asp:BoundColumn DataField="Status" HeaderText="状況" />
<asp:BoundColumn DataField="StartTime" HeaderText="印刷開始日時" />
<asp:BoundColumn DataField="UserName" HeaderText="ユーザー名" />
<asp:BoundColumn DataField="DocumentName" HeaderText="ドキュメント名" />
<asp:BoundColumn DataField="Pages" HeaderText="印刷枚数" />
<asp:BoundColumn DataField="PagesCurrent" HeaderText="累計印刷枚数" />
</Columns>
</asp:DataGrid>
<asp:Label ID="lblNumRecords" runat="server" />
<p><asp:CheckBox ID="cbHeadings" runat="server" Checked="true" Text="列見出しを付ける" />&nbsp;<asp:Button ID="btnDownloadCSV" runat="server" Text="CSV ファイルのダウンロード" /></p>
