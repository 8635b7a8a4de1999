<%@ Control Language="vb" Inherits="forms_control_value" %>
<table cellpadding="2">
  <tr><td>Wartość:</td><td><asp:TextBox id="tbWartValue" runat="server" />
    <asp:RequiredFieldValidator id="rfVal" runat="server" ControlToValidate="tbWartValue" ErrorMessage="Podaj wartość." /></td></tr>
  <tr id="trKolDef" runat="server"><td>Pozycja:</td><td><asp:DropDownList id="DlKol" runat="server" />
    zaznaczona na początku: <asp:DropDownList id="DlReq" runat="server">
      <asp:ListItem Value="False">nie</asp:ListItem><asp:ListItem Value="True">tak</asp:ListItem></asp:DropDownList></td></tr>
  <tr><td colspan="2"><asp:ImageButton id="ibSaveVal" runat="server" ImageUrl="img/button.png" AlternateText="Zapisz" />
    <asp:ImageButton id="ibDelVal" runat="server" ImageUrl="img/button.png" AlternateText="Usuń" CausesValidation="False" />
    <asp:Label id="lblErr" runat="server" ForeColor="Red" /></td></tr>
</table>
