<%@ Page Language="vb" Inherits="forms_form_value" %>
<html>
<head><title>Wartość pola</title></head>
<body>
<form runat="server"><asp:PlaceHolder id="mainHolder" runat="server" /></form>
</body>
</html>
