<%@ Page %>
<html>
<head runat="server"><title>Quick</title></head>
<body><form id="Form1" runat="server"><bf:WYSIWYGEditor ID="Editor1" runat="server" EditorType="Quick" Text="<b>q</b>"
    DocType='<!DOCTYPE HTML PUBLIC "-//W3C//DTD HTML 4.01//EN">' /></form></body>
</html>
