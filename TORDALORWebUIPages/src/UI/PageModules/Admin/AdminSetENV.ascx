<%@ Control AutoEventWireup="false" Inherits="TORDALOR.Web.UI.Pages.AdminSetENV" %>
<asp:Panel ID="Panel1" runat="server">
<table cellpadding="4">
<tr><td colspan="2"><asp:Label ID="lblChangeEnvTop" runat="server" Font-Bold="true" Text="環境設定" /></td></tr>
<tr><td colspan="2"><asp:Label ID="lblMsg" runat="server" ForeColor="Red" /></td></tr>
<tr><td>Web タイムアウト</td><td><asp:TextBox ID="txtWebTimeout" runat="server" Columns="8" MaxLength="6" /> <asp:Label ID="lblJ2" runat="server" Text="分 (0 はタイムアウトなし)" /></td></tr>
<tr><td>問い合わせ先</td><td><asp:TextBox ID="txtWebContact" runat="server" Columns="40" MaxLength="64" /></td></tr>
</table>
<asp:Panel ID="pnlLOPSettings" runat="server">
<table cellpadding="4">
<tr><td colspan="2"><asp:Label ID="lblF1" runat="server" Font-Bold="true" Text="印刷枚数のリセット" /></td></tr>
<tr><td colspan="2"><asp:CheckBox ID="chkBoxLimitationEnabled" runat="server" Text="定期的にリセットする" /></td></tr>
<tr><td colspan="2"><asp:Label ID="lblF2" runat="server" Text="次回のリセット日時: " /></td></tr>
<tr><td colspan="2"><asp:Label ID="lblL2" runat="server" Text="リセットの周期" /></td></tr>
<tr><td><asp:RadioButton ID="LOPType1" runat="server" GroupName="LOPType" Text="日単位" /></td>
<td><asp:TextBox ID="Interval1" runat="server" Columns="4" MaxLength="3" /> 日ごと</td></tr>
<tr><td><asp:RadioButton ID="LOPType2" runat="server" GroupName="LOPType" Text="週単位" /></td>
<td><asp:TextBox ID="Interval2" runat="server" Columns="4" MaxLength="3" /> 週間ごとの <asp:DropDownList ID="ddlDayOfWeek" runat="server" /></td></tr>
<tr><td><asp:RadioButton ID="LOPType3" runat="server" GroupName="LOPType" Text="月単位" /></td>
<td><asp:TextBox ID="Interval3" runat="server" Columns="4" MaxLength="3" /> か月ごとの
<asp:RadioButton ID="LOPType31" runat="server" GroupName="LOPTypeMonth" /> <asp:DropDownList ID="ddlDayInMonth" runat="server" /> 日
<asp:RadioButton ID="LOPType32" runat="server" GroupName="LOPTypeMonth" Text="月末" /></td></tr>
<tr><td><asp:RadioButton ID="LOPType5" runat="server" GroupName="LOPType" Text="年単位" /></td>
<td><asp:TextBox ID="Interval4" runat="server" Columns="4" MaxLength="3" /> 年ごとの <asp:DropDownList ID="ddlMonth" runat="server" /> 月 <asp:DropDownList ID="ddlDate" runat="server" /> 日</td></tr>
<tr><td>リセット時刻</td><td><asp:DropDownList ID="ddlHour" runat="server" /> 時 <asp:DropDownList ID="ddlMinute" runat="server" /> 分</td></tr>
</table>
</asp:Panel>
<asp:HiddenField ID="HidFieldLimitationMode" runat="server" Value='<%# LimitationEnabled %>' />
<p><asp:Button ID="btnSend" runat="server" Text="変更" /></p>
<p><input type="button" id="cmdHome" runat="server" value="ホームへ戻る" /> <asp:Button ID="btnBackOnOne" runat="server" Text="戻る" /></p>
</asp:Panel>
