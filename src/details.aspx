<%@ Page Language="vb" Inherits="forms_form_details" %>
<html>
<head><title>Formularz</title><script type="text/javascript" src="forms.js"></script></head>
<body>
<p><a href="./">Start</a> | <a href="search.aspx">Szukaj formularzy</a></p>
<form runat="server"><asp:PlaceHolder id="mainHolder" runat="server" /></form>
</body>
</html>
