<%@ Page %>
<html>
<head runat="server"><title>Bound</title></head>
<body>
<form id="Form1" runat="server">
<asp:XmlDataSource ID="Rows" runat="server"><Data><rows><row text="first" /><row text="last" /></rows></Data></asp:XmlDataSource>
<bf:WYSIWYGEditor ID="Bound" runat="server" DataSourceID="Rows" DataTextField="text" />
<bf:WYSIWYGEditor ID="Kept" runat="server" DataSourceID="Rows" Text="kept" />
</form>
</body>
</html>
