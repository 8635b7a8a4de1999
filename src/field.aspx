<%@ Page Language="vb" Inherits="forms_form_field" %>
<html>
<head><title>Pole formularza</title></head>
<body>
<form runat="server"><asp:PlaceHolder id="mainHolder" runat="server" /></form>
</body>
</html>
