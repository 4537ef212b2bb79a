<%@ Page %>
<html>
<head runat="server"><title>Panel</title></head>
<body>
<form id="Form1" runat="server">
<asp:ScriptManager ID="Scripts" runat="server" />
<asp:UpdatePanel ID="Panel" runat="server"><ContentTemplate>
<bf:WYSIWYGEditor ID="Editor1" runat="server" UpdatePanelOption="1" />
</ContentTemplate></asp:UpdatePanel>
</form>
</body>
</html>
