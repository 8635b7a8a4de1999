<%@ Control Language="vb" Inherits="forms_control_details_phonelist" %>
<asp:Panel id="panDane" runat="server">
<table cellpadding="3">
  <tr><td>Nazwa:</td><td><b><asp:Literal id="litNazwa" runat="server" /></b></td></tr>
  <tr><td>Od:</td><td><asp:Literal id="litDateStart" runat="server" /></td></tr>
  <tr><td>Do:</td><td><asp:Literal id="litDateStop" runat="server" /></td></tr>
  <tr><td id="tdGoEdit" runat="server" colspan="2">
    <asp:ImageButton id="ibGoEdit" runat="server" ImageUrl="img/button.png" AlternateText="Edytuj" CausesValidation="False" /></td></tr>
</table>
</asp:Panel>
<asp:Panel id="panMod" runat="server">
<table cellpadding="3">
  <tr><td>Nazwa:</td><td><asp:TextBox id="tbNazwa" runat="server" Columns="50" MaxLength="300" />
    <asp:RequiredFieldValidator id="rfNazwa" runat="server" ControlToValidate="tbNazwa" ValidationGroup="dane" ErrorMessage="Podaj nazwę." /></td></tr>
  <tr><td>Od (rrrr-mm-dd):</td><td><asp:TextBox id="tbDateStart" runat="server" Columns="10" MaxLength="10" />
    <asp:RegularExpressionValidator id="reDatStart" runat="server" ControlToValidate="tbDateStart" ValidationGroup="dane"
      ValidationExpression="\d{4}-\d{2}-\d{2}" ErrorMessage="Datę podaj jako rrrr-mm-dd." /></td></tr>
  <tr><td>Do (rrrr-mm-dd):</td><td><asp:TextBox id="tbDateStop" runat="server" Columns="10" MaxLength="10" />
    <asp:RegularExpressionValidator id="reDatStop" runat="server" ControlToValidate="tbDateStop" ValidationGroup="dane"
      ValidationExpression="\d{4}-\d{2}-\d{2}" ErrorMessage="Datę podaj jako rrrr-mm-dd." /></td></tr>
  <tr><td colspan="2">
    <asp:ImageButton id="ibSave" runat="server" ImageUrl="img/button.png" AlternateText="Zapisz" ValidationGroup="dane" />
    <asp:ImageButton id="ibUndo" runat="server" ImageUrl="img/button.png" AlternateText="Anuluj" CausesValidation="False" />
    <asp:Label id="lblErr" runat="server" ForeColor="Red" EnableViewState="False" /></td></tr>
</table>
</asp:Panel>
