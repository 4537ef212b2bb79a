<%@ Page %>
<html>
<head><title>No server head</title></head>
<body><form id="Form1" runat="server"><bf:WYSIWYGEditor ID="Editor1" runat="server" /></form></body>
</html>
