<%@ Page %>
<html>
<head runat="server"><title>Advanced</title></head>
<body>
<form id="Form1" runat="server">
<bf:WYSIWYGEditor ID="Editor1" runat="server" Text="a < b & c" btnYoutubeVideo="false" btnBold="false">
    <ToolbarTabs>
        <bf:ISTab Id="tabHome" Text="Home">
            <Groups><bf:ISGroup Id="grpEdit" Text="Edit" Buttons="Bold,Italic" /></Groups>
        </bf:ISTab>
    </ToolbarTabs>
    <ToolbarCustomButtons>
        <bf:CustomButton Name="Snippets" Action="act()" ToolTips="Tip" Icon="s.gif">
            <DropDownItems><bf:CustomDropDownItem Name="Sign" Action="sign()" Text="Signature" /></DropDownItems>
        </bf:CustomButton>
    </ToolbarCustomButtons>
    <EditingStyles><bf:EditingStyle Rule=".note" ShowInSelector="false" Caption="Note" CssText="color:red" />
        <bf:EditingStyle Rule=".plain" Caption="Plain" /></EditingStyles>
    <CustomTags><bf:Param Name="Name" Value="{%name%}" /></CustomTags>
    <CustomDialogs><bf:Param Name="Gallery" Value="gallery.aspx" /></CustomDialogs>
</bf:WYSIWYGEditor>
</form>
</body>
</html>
