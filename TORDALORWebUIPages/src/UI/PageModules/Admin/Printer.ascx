<%@ Control AutoEventWireup="false" Inherits="TORDALOR.Web.UI.Pages.UI_PageModules_Admin_Printer" %>
<script type="text/javascript">
function vldNewPrinterName_Validate(source, args) { var v = args.Value.replace(/^\s+|\s+$/g, ""); args.IsValid = v.length > 0 && v.length <= 256; }
</script>
<p><asp:HyperLink ID="hlTop" runat="server" NavigateUrl="~/default.aspx?pid=1" Text="ISec" /> &gt;
<asp:HyperLink ID="hlSub1" runat="server" NavigateUrl="~/default.aspx?pid=6" Text="管理者メニュー" /> &gt;
<asp:HyperLink ID="hlSub2" runat="server" NavigateUrl="~/default.aspx?pid=65" Text="プリンターの管理" /></p>
<p><asp:Label ID="lblMP" runat="server" Font-Bold="true" Text="プリンターの管理" /></p>
<p><asp:Label ID="lblIntroduction" runat="server" Text="印刷の可否と印刷制限の対象を設定して [保存] をクリックしてください。" /></p>
<asp:Panel ID="PnlManagePrinter" runat="server">
<p><asp:Label ID="lblJ1" runat="server" Text="登録済みのプリンター" Font-Bold="true" /></p>
<asp:ValidationSummary ID="ValidationSummary3" runat="server" ForeColor="Red" />
<p>印刷可: <asp:HyperLink ID="hlF1" runat="server" NavigateUrl="~/default.aspx?pid=65&link=F1" Text="すべて選択" />
<asp:HyperLink ID="hlF2" runat="server" NavigateUrl="~/default.aspx?pid=65&link=F2" Text="すべて解除" />
&nbsp; 印刷制限: <asp:HyperLink ID="hlF3" runat="server" NavigateUrl="~/default.aspx?pid=65&link=F3" Text="すべて選択" />
<asp:HyperLink ID="hlF4" runat="server" NavigateUrl="~/default.aspx?pid=65&link=F4" Text="すべて解除" /></p>
<asp:DataGrid ID="dgPrinter" runat="server" AutoGenerateColumns="false" AllowPaging="true" PageSize="10" CellPadding="3" BorderColor="#DCDCDC">
<HeaderStyle BackColor="#DCDCDC" Font-Bold="true" />
<PagerStyle Mode="NumericPages" HorizontalAlign="Right" />
<Columns>
<asp:TemplateColumn>
<HeaderTemplate><asp:HyperLink runat="server" NavigateUrl="~/default.aspx?pid=65&SortBy=1" Text="プリンター名" /></HeaderTemplate>
<ItemTemplate><asp:TextBox ID="PrinterName" runat="server" Columns="40" MaxLength="256" Text='<%# Eval("PrinterName") %>' /></ItemTemplate>
</asp:TemplateColumn>
<asp:TemplateColumn ItemStyle-HorizontalAlign="Center">
<HeaderTemplate><asp:HyperLink runat="server" NavigateUrl="~/default.aspx?pid=65&SortBy=2" Text="印刷可" /></HeaderTemplate>
<ItemTemplate><asp:CheckBox ID="chkPrintable" runat="server" Checked='<%# true.Equals(Eval("Printable")) %>' /></ItemTemplate>
</asp:TemplateColumn>
<asp:TemplateColumn ItemStyle-HorizontalAlign="Center">
<HeaderTemplate><asp:HyperLink runat="server" NavigateUrl="~/default.aspx?pid=65&SortBy=3" Text="印刷制限" /></HeaderTemplate>
<ItemTemplate><asp:CheckBox ID="chkLimitation" runat="server" Checked='<%# true.Equals(Eval("Limitation")) %>' /></ItemTemplate>
</asp:TemplateColumn>
<asp:ButtonColumn CommandName="Delete" Text="削除" ButtonType="PushButton" />
</Columns>
</asp:DataGrid>
<p><asp:Button ID="btnSave" runat="server" Text="保存" /></p>
</asp:Panel>
<asp:Panel ID="PnlAddPrinter" runat="server">
<p><asp:Label ID="lblJ4" runat="server" Text="プリンターの追加" Font-Bold="true" /></p>
<p><asp:Label ID="Label1" runat="server" Text="追加するプリンターの名前を入力して [追加] をクリックしてください。" /></p>
<p><asp:Label ID="lblErrorMsg" runat="server" ForeColor="Red" /></p>
<asp:ValidationSummary ID="ValidationSummary2" runat="server" ValidationGroup="AddPrinter" ForeColor="Red" />
<p><asp:Label ID="lblJ5" runat="server" Text="プリンター名:" /> <asp:TextBox ID="txtNewPrinterName" runat="server" Columns="40" MaxLength="256" />
<asp:RequiredFieldValidator ID="RqVldPrinterName" runat="server" ControlToValidate="txtNewPrinterName" ValidationGroup="AddPrinter" Display="Dynamic" Text="*" ErrorMessage="プリンター名を入力してください。" />
<asp:CustomValidator ID="vldNewPrinterName" runat="server" ControlToValidate="txtNewPrinterName" ValidationGroup="AddPrinter" ClientValidationFunction="vldNewPrinterName_Validate" Display="Dynamic" Text="*" ErrorMessage="プリンター名は空白以外の 256 文字以内で入力してください。" /></p>
<p><asp:CheckBox ID="chkBoxPrint" runat="server" Text="印刷可" Checked="true" /> <asp:CheckBox ID="chkBoxLimitation" runat="server" Text="印刷制限" /></p>
<p><asp:Button ID="btnAdd" runat="server" Text="追加" ValidationGroup="AddPrinter" /></p>
</asp:Panel>
<p><asp:Button ID="btnBackHome" runat="server" Text="ホームへ戻る" CausesValidation="false" /> <asp:Button ID="btnBackOnOne" runat="server" Text="戻る" CausesValidation="false" /></p>
