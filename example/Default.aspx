<%@ Page Inherits="Example.DefaultPage" ValidateRequest="false" %>
<%@ Register TagPrefix="bf" Namespace="BravoFen" Assembly="BravoFen" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <title>BravoFen editors</title>
</head>
<body>
    <form id="Form1" runat="server">
        <h2>Advanced editor</h2>
        <bf:WYSIWYGEditor ID="Advanced" runat="server" Text="<p>Edit me, then press Save.</p>" OnTextChanged="Advanced_TextChanged">
            <ToolbarTabs>
                <bf:ISTab Id="tabHome" Text="Home">
                    <Groups>
                        <bf:ISGroup Id="grpFont" Text="Font" Buttons="Bold,Italic,Underline,|,ForeColor" />
                        <bf:ISGroup Id="grpInsert" Text="Insert" Buttons="Hyperlink,Image,Snippets" />
                    </Groups>
                </bf:ISTab>
            </ToolbarTabs>
            <ToolbarCustomButtons>
                <bf:CustomButton Name="Snippets" ToolTips="Snippets" Icon="btnSnippets.gif" IconWidth="23">
                    <DropDownItems>
                        <bf:CustomDropDownItem Name="Signature" Action="alert('signature')" Text="Signature" />
                    </DropDownItems>
                </bf:CustomButton>
            </ToolbarCustomButtons>
            <EditingStyles>
                <bf:EditingStyle Rule=".note" Caption="Note" CssText="color:#a00" ShowInSelector="true" />
            </EditingStyles>
            <CustomTags>
                <bf:Param Name="Full Name" Value="{%full_name%}" />
            </CustomTags>
        </bf:WYSIWYGEditor>
        <p>Changed text: <asp:Label ID="Result" runat="server" EnableViewState="false" /></p>

        <p><input type="submit" value="Save" /></p>
    </form>
</body>
</html>
