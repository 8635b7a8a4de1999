<%@ Page Language="vb" Inherits="TELRIVEL.BasePage" %>
<%@ Register TagPrefix="forms" TagName="search" Src="search.ascx" %>
<html>
<head><title>Szukaj formularzy</title><script type="text/javascript" src="forms.js"></script></head>
<body>
<form runat="server"><forms:search runat="server" /></form>
</body>
</html>
