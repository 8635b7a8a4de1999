<%@ Control Language="vb" Inherits="forms_control_default" %>
<table cellpadding="6"><tr>
  <td id="tdSearch" runat="server"><a href="search.aspx">Szukaj formularzy</a></td>
  <td id="tdCreate" runat="server"><a href="details.aspx">Nowy formularz</a></td>
  <td id="tdReports" runat="server">Raporty</td>
</tr></table>
