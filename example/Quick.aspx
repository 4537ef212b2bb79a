<%@ Page ValidateRequest="false" %>
<%@ Register TagPrefix="bf" Namespace="BravoFen" Assembly="BravoFen" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <title>BravoFen quick editor</title>
</head>
<body>
    <form id="Form1" runat="server">
        <h2>Quick editor, text from data</h2>
        <bf:WYSIWYGEditor ID="Quick" runat="server" EditorType="Quick" Height="150px" DataSourceID="Notes" DataTextField="text" />
        <asp:XmlDataSource ID="Notes" runat="server" DataFile="~/notes.xml" />

        <p><input type="submit" value="Save" /></p>
    </form>
</body>
</html>
