<%@ Page Language="vb" Inherits="TELRIVEL.BasePage" %>
<%@ Register TagPrefix="forms" TagName="start" Src="default.ascx" %>
<html>
<head><title>Formularze</title></head>
<body>
<forms:start runat="server" />
</body>
</html>
