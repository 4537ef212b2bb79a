Imports BravoFen

Public Class TabBuilderTests
    ''' <summary>
    ''' Two tabs: Home with an Edit group of three buttons and a Links group of one, and an empty
    ''' More tab.
    ''' </summary>
    Private Shared Function Layout() As List(Of ISTab)
        Dim home As New ISTab("tabHome", "Home")
        home.Groups.Add(New ISGroup("grpEdit", "Edit", {"Bold", "Italic", "Underline"}))
        home.Groups.Add(New ISGroup("grpLinks", "Links", {"Hyperlink"}))
        Return New List(Of ISTab) From {home, New ISTab("tabMore", "More")}
    End Function

    <Fact>
    Public Sub TreeShowsTabsGroupsAndButtons()
        Using f As New FrmTabBuilder(New WYSIWYGEditor(), Layout())
            f.Show()
            Dim home As TreeNode = Tree(f).Nodes(0)
            Assert.Equal({"Home", "More"}, Tree(f).Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
            Assert.Equal({"Edit", "Links"}, home.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
            Assert.Equal({"Bold", "Italic", "Underline"}, home.Nodes(0).Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
            ' After Show the first tab's node is selected.
            Assert.Same(home, Tree(f).SelectedNode)
        End Using
    End Sub

    <Fact>
    Public Sub ToolbarChangesTreeAndTheCallersList()
        Dim tabs As List(Of ISTab) = Layout()
        Using f As New FrmTabBuilder(New WYSIWYGEditor(), tabs)
            f.Show()
            Tool(f, "BtnAddTab")
            ' The toolbar changes the very list passed to the constructor, which the test checks
            ' directly.
            Assert.Equal({"tabHome", "tabMore", "NewTab"}, tabs.Select(Function(t) t.Id))
            Assert.Equal("New Tab", Tree(f).Nodes(2).Text)
            ' After a tab is added its node is selected, so the group goes into the new tab and
            ' its node is selected in turn.
            Tool(f, "BtnAddGroup")
            Assert.Equal("NewGroup", tabs(2).Groups.Single().Id)
            Assert.Equal("New Group", Tree(f).SelectedNode.Text)

            Tree(f).SelectedNode = Tree(f).Nodes(2)
            Tool(f, "BtnMoveUp")
            Assert.Equal({"tabHome", "NewTab", "tabMore"}, tabs.Select(Function(t) t.Id))
            Assert.Equal("New Tab", Tree(f).Nodes(1).Text)

            Dim edit As TreeNode = Tree(f).Nodes(0).Nodes(0)
            Tree(f).SelectedNode = edit
            Tool(f, "BtnMoveDown")
            Assert.Equal({"grpLinks", "grpEdit"}, tabs(0).Groups.Select(Function(g) g.Id))
            ' The node that was moved keeps its identity and now has index 1.
            Assert.Equal(1, edit.Index)

            ' A button moves within its group's Buttons.
            Tree(f).SelectedNode = edit.Nodes(0)
            ' Bold, at index 0 of Edit, swaps with Italic; deleting it then removes the name and
            ' its node.
            Tool(f, "BtnMoveDown")
            Assert.Equal({"Italic", "Bold", "Underline"}, tabs(0).Groups(1).Buttons)
            Tool(f, "BtnDelete")
            Assert.Equal({"Italic", "Underline"}, tabs(0).Groups(1).Buttons)
            Assert.Equal(2, edit.Nodes.Count)

            Tree(f).SelectedNode = edit
            Tool(f, "BtnDelete")
            Assert.Equal({"grpLinks"}, tabs(0).Groups.Select(Function(g) g.Id))
            Tree(f).SelectedNode = Tree(f).Nodes(2)
            ' Deleting the last tab's node removes both that tab and its node.
            Tool(f, "BtnDelete")
            Assert.Equal({"tabHome", "NewTab"}, tabs.Select(Function(t) t.Id))
            Assert.Equal(2, Tree(f).Nodes.Count)
        End Using
    End Sub

    <Fact>
    Public Sub OkReturnsTheSameListThroughTabs()
        Dim tabs As List(Of ISTab) = Layout()
        Using f As New FrmTabBuilder(New WYSIWYGEditor(), tabs)
            WhenShown(Function(d) d Is f, Sub(d) Click(d, "BtnOK"))
            Assert.Equal(DialogResult.OK, f.ShowDialog())
            ' OK leaves Tabs as the same list instance the caller passed in.
            Assert.Same(tabs, f.Tabs)
        End Using
    End Sub
End Class
