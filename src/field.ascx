<%@ Control Language="vb" Inherits="forms_control_field" %>
<table cellpadding="2">
<tr id="trText" runat="server"><td><table cellpadding="2">
  <tr><td>Nazwa:</td><td><asp:TextBox id="tbTxtFName" runat="server" MaxLength="50" />
    <asp:RequiredFieldValidator id="rfTxtFName" runat="server" ControlToValidate="tbTxtFName" ErrorMessage="Podaj nazwę." /></td></tr>
  <tr><td>Etykieta:</td><td><asp:TextBox id="tbTxtLabel" runat="server" Columns="40" MaxLength="4000" />
    <asp:RequiredFieldValidator id="rvTxtLabel" runat="server" ControlToValidate="tbTxtLabel" ErrorMessage="Podaj etykietę." /></td></tr>
  <tr><td colspan="2"><asp:ImageButton id="ibAddText" runat="server" ImageUrl="img/button.png" AlternateText="Zapisz" />
    <asp:ImageButton id="ibDelText" runat="server" ImageUrl="img/button.png" AlternateText="Usuń" CausesValidation="False" /></td></tr>
</table></td></tr>
<tr id="trTextBox" runat="server"><td><table cellpadding="2">
  <tr><td>Nazwa:</td><td><asp:TextBox id="tbTBFName" runat="server" MaxLength="50" />
    <asp:RequiredFieldValidator id="rfTBFName" runat="server" ControlToValidate="tbTBFName" ErrorMessage="Podaj nazwę." /></td></tr>
  <tr><td>Etykieta:</td><td><asp:TextBox id="tbTBLabel" runat="server" Columns="40" MaxLength="4000" />
    <asp:RequiredFieldValidator id="rfTBLabel" runat="server" ControlToValidate="tbTBLabel" ErrorMessage="Podaj etykietę." /></td></tr>
  <tr><td>Szerokość (znaki):</td><td><asp:TextBox id="tbTBCols" runat="server" Columns="4" Text="60" />
    <asp:RequiredFieldValidator id="rfTBCols" runat="server" ControlToValidate="tbTBCols" ErrorMessage="Podaj szerokość." />
    <asp:RangeValidator id="rvTBCols" runat="server" ControlToValidate="tbTBCols" Type="Integer" MinimumValue="1" MaximumValue="200" ErrorMessage="Od 1 do 200." /></td></tr>
  <tr><td>Wiersze:</td><td><asp:TextBox id="tbTBRows" runat="server" Columns="4" Text="1" />
    <asp:RequiredFieldValidator id="rfTBRows" runat="server" ControlToValidate="tbTBRows" ErrorMessage="Podaj liczbę wierszy." />
    <asp:RangeValidator id="rvTBRows" runat="server" ControlToValidate="tbTBRows" Type="Integer" MinimumValue="1" MaximumValue="50" ErrorMessage="Od 1 do 50." /></td></tr>
  <tr><td>Najmniej znaków:</td><td><asp:TextBox id="tbTBMinWidth" runat="server" Columns="4" Text="0" />
    <asp:RequiredFieldValidator id="rfTBMinWidth" runat="server" ControlToValidate="tbTBMinWidth" ErrorMessage="Podaj liczbę." />
    <asp:RangeValidator id="rvTBMinWidth" runat="server" ControlToValidate="tbTBMinWidth" Type="Integer" MinimumValue="0" MaximumValue="4000" ErrorMessage="Od 0 do 4000." /></td></tr>
  <tr><td>Najwięcej znaków (0: bez granicy):</td><td><asp:TextBox id="tbTBMaxWidth" runat="server" Columns="4" Text="0" />
    <asp:RequiredFieldValidator id="rfTBMaxWidth" runat="server" ControlToValidate="tbTBMaxWidth" ErrorMessage="Podaj liczbę." />
    <asp:RangeValidator id="rvTBMaxWidth" runat="server" ControlToValidate="tbTBMaxWidth" Type="Integer" MinimumValue="0" MaximumValue="4000" ErrorMessage="Od 0 do 4000." /></td></tr>
  <tr><td>Typ wartości:</td><td><asp:RadioButtonList id="rblTBDataTyp" runat="server" RepeatDirection="Horizontal">
    <asp:ListItem Value="text" Selected="True">tekst</asp:ListItem><asp:ListItem Value="number">liczba</asp:ListItem>
    <asp:ListItem Value="date">data</asp:ListItem><asp:ListItem Value="email">e-mail</asp:ListItem></asp:RadioButtonList></td></tr>
  <tr><td>Wzorzec (wyrażenie regularne):</td><td><asp:TextBox id="tbTBRegexp" runat="server" MaxLength="50" /></td></tr>
  <tr><td>Sprawdzać wzorzec:</td><td><asp:RadioButtonList id="rblTBValidate" runat="server" RepeatDirection="Horizontal">
    <asp:ListItem Value="1">tak</asp:ListItem><asp:ListItem Value="0" Selected="True">nie</asp:ListItem></asp:RadioButtonList></td></tr>
  <tr><td>Wymagane:</td><td><asp:RadioButtonList id="rblTBReq" runat="server" RepeatDirection="Horizontal">
    <asp:ListItem Value="1" Selected="True">tak</asp:ListItem><asp:ListItem Value="0">nie</asp:ListItem></asp:RadioButtonList></td></tr>
  <tr><td colspan="2"><asp:ImageButton id="ibAddTextBox" runat="server" ImageUrl="img/button.png" AlternateText="Zapisz" />
    <asp:ImageButton id="ibDelTextBox" runat="server" ImageUrl="img/button.png" AlternateText="Usuń" CausesValidation="False" /></td></tr>
</table></td></tr>
<tr id="trDropRadioChk" runat="server"><td><table cellpadding="2">
  <tr><td>Nazwa:</td><td><asp:TextBox id="tbDropRadioChkFName" runat="server" MaxLength="50" />
    <asp:RequiredFieldValidator id="rfDropName" runat="server" ControlToValidate="tbDropRadioChkFName" ErrorMessage="Podaj nazwę." /></td></tr>
  <tr><td>Etykieta:</td><td><asp:TextBox id="tbDropRadioChkLabel" runat="server" Columns="40" MaxLength="4000" />
    <asp:RequiredFieldValidator id="rfDropLabel" runat="server" ControlToValidate="tbDropRadioChkLabel" ErrorMessage="Podaj etykietę." /></td></tr>
  <tr><td>Wymagane:</td><td><asp:RadioButtonList id="rblDropRadioChkReq" runat="server" RepeatDirection="Horizontal">
    <asp:ListItem Value="1" Selected="True">tak</asp:ListItem><asp:ListItem Value="0">nie</asp:ListItem></asp:RadioButtonList></td></tr>
  <tr><td colspan="2"><asp:ImageButton id="ibAddDropRadioChk" runat="server" ImageUrl="img/button.png" AlternateText="Zapisz" />
    <asp:ImageButton id="ibDelDropRadioChk" runat="server" ImageUrl="img/button.png" AlternateText="Usuń" CausesValidation="False" /></td></tr>
</table></td></tr>
<tr id="trAddErr" runat="server"><td><asp:Label id="lblErr" runat="server" ForeColor="Red" /></td></tr>
</table>
