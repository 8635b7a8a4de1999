<%@ Control Language="vb" Inherits="forms_control_details_view" %>
<h3>Podgląd</h3>
<table cellpadding="3">
<asp:Repeater id="repFields" runat="server">
  <ItemTemplate>
  <tr><td id="td1" runat="server"><asp:Literal id="litLabel" runat="server" /></td>
    <td id="td2" runat="server"><asp:PlaceHolder id="plh1" runat="server" /></td></tr>
  </ItemTemplate>
</asp:Repeater>
</table>
