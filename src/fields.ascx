<%@ Control Language="vb" Inherits="forms_control_details_fields" %>
<h3>Pola</h3>
<asp:DataList id="repFields" runat="server" CellPadding="3">
  <ItemTemplate>
    <b><%# Eval("f_name") %></b> <%# Eval("f_label") %> (<%# Eval("f_type") %>)
    <asp:HyperLink id="ibShowEdit" runat="server" NavigateUrl="#" Text="edytuj" />
    <asp:HyperLink id="ibShowSubAdd" runat="server" NavigateUrl="#" Text="dodaj wartość" />
    <asp:Repeater id="repValues" runat="server" OnItemDataBound="repValues_ItemDataBound">
      <HeaderTemplate><ul></HeaderTemplate>
      <ItemTemplate><li><asp:HyperLink id="hlRepVal" runat="server" NavigateUrl="#" Text='<%# Eval("f_label") %>' /></li></ItemTemplate>
      <FooterTemplate></ul></FooterTemplate>
    </asp:Repeater>
  </ItemTemplate>
</asp:DataList>
<p>Dodaj pole:</p>
<asp:DataList id="dlLinks" runat="server" RepeatDirection="Horizontal" CellPadding="3">
  <ItemTemplate><%# Container.DataItem %></ItemTemplate>
</asp:DataList>
