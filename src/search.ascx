<%@ Control Language="vb" Inherits="forms_control_search" %>
<table cellpadding="6"><tr>
  <td id="tdSearch" runat="server"><a href="search.aspx">Szukaj formularzy</a></td>
  <td id="tdCreate" runat="server"><a href="details.aspx">Nowy formularz</a></td>
  <td id="tdReports" runat="server">Raporty</td>
</tr></table>
<p>Nazwa (* zastępuje dowolny ciąg znaków):
  <asp:TextBox id="tbSrchNaz" runat="server" Columns="40" />
  <asp:ImageButton id="ibSearch" runat="server" ImageUrl="img/button.png" AlternateText="Szukaj" /></p>
<asp:DataGrid id="gridFORMS" runat="server" AutoGenerateColumns="False" CellPadding="4">
  <Columns>
    <asp:HyperLinkColumn HeaderText="Nazwa" DataTextField="nazwa" DataNavigateUrlField="ID_form" DataNavigateUrlFormatString="details.aspx?ID={0}" />
    <asp:BoundColumn HeaderText="Od" DataField="date_start" DataFormatString="{0:yyyy-MM-dd}" />
    <asp:BoundColumn HeaderText="Do" DataField="date_stop" DataFormatString="{0:yyyy-MM-dd}" />
  </Columns>
</asp:DataGrid>
