''' <summary>
''' Lets the user edit a list of ISTab objects through a three-level tree and a property grid; each
''' tab holds ISGroup objects, and each group holds button names. The constructor keeps the caller's
''' list and mirrors it into TVTabs. Tab and group nodes carry their object in Tag, while button
''' nodes carry only their name as text. Every add, delete and move handler changes the model and
''' the tree together so both keep the same order, and TVTabs_AfterSelect decides which commands fit
''' the chosen level. Edits go straight into the shared list, so BtnOK_Click and BtnCancel_Click
''' only set the dialog result.
''' </summary>
Public Class FrmTabBuilder

    ''' <summary>
    ''' Editor whose ToolbarCustomButtons supply the extra button names offered when a group's
    ''' buttons are picked.
    ''' </summary>
    Private component As BravoFen.WYSIWYGEditor
    ''' <summary>
    ''' Holds the caller's list object itself, not a copy, so every change made here is visible to
    ''' the caller.
    ''' </summary>
    Private tbTabs As List(Of ISTab)

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Both arguments are needed by the handlers: comp for the button picker, and tabs to fill the
    ''' tree before the form loads.
    ''' </summary>
    Public Sub New(ByVal comp As BravoFen.WYSIWYGEditor, ByVal tabs As List(Of ISTab))

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        component = comp
        tbTabs = tabs
        InitializeTabsStructure()
    End Sub

    ''' <summary>
    ''' Returns the same list the constructor received, including every edit made in the form.
    ''' </summary>
    Public ReadOnly Property Tabs() As List(Of ISTab)
        Get
            Return tbTabs
        End Get
    End Property

    ''' <summary>
    ''' Appends one node per tab, group and button name without clearing first, so calling it on a
    ''' filled tree would duplicate nodes. Tab and group nodes keep their object in Tag so handlers
    ''' can tell the level by type check; button nodes leave Tag as Nothing.
    ''' </summary>
    Private Sub InitializeTabsStructure()
        Dim tn As TreeNode
        Dim btnName As String
        For Each t As ISTab In tbTabs
            Dim tnTab As New TreeNode(t.Text)
            tnTab.Tag = t
            TVTabs.Nodes.Add(tnTab)
            For Each g As ISGroup In t.Groups
                Dim tnGroup As New TreeNode(g.Text)
                tnGroup.Tag = g
                tnTab.Nodes.Add(tnGroup)
                For Each btnName In g.Buttons
                    tn = New TreeNode(btnName)
                    tnGroup.Nodes.Add(tn)
                Next
            Next

        Next

        ' Selecting the first tab lets Load fill the grid and commands; an empty list leaves
        ' nothing selected.
        If TVTabs.Nodes.Count > 0 Then
            TVTabs.SelectedNode = TVTabs.Nodes(0)
        End If

    End Sub

    ''' <summary>
    ''' Disables every command that needs a selected node, used when the tree has no selection.
    ''' </summary>
    Private Sub InitializeMainButtons()
        BtnAddGroup.Enabled = False
        BtnAddButtons.Enabled = False
        BtnMoveDown.Enabled = False
        BtnMoveUp.Enabled = False
        BtnDelete.Enabled = False
    End Sub

    ''' <summary>
    ''' Flattens the names of every group in every tab, in tab then group order, keeping duplicates;
    ''' groups {Undo, Redo} and {Bold} give {Undo, Redo, Bold}.
    ''' </summary>
    Private Function GetSelectedButtons() As String()
        Dim al As ArrayList = New ArrayList

        For Each t As ISTab In tbTabs
            For Each g As ISGroup In t.Groups
                al.AddRange(g.Buttons)
            Next
        Next

        Return CType(al.ToArray(GetType(String)), String())
    End Function

    Private Sub BtnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOK.Click

        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub BtnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCancel.Click

        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub BtnAddTab_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnAddTab.Click

        ' Every added tab gets the same Id and Text until they are changed in the grid.
        Dim tab As New ISTab()
        tab.Id = "NewTab"
        tab.Text = "New Tab"
        tbTabs.Add(tab)

        Dim tn As New TreeNode(tab.Text)
        tn.Tag = tab
        TVTabs.Nodes.Add(tn)

        TVTabs.SelectedNode = tn
    End Sub

    Private Sub BtnAddGroup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnAddGroup.Click
        Dim tn As TreeNode = TVTabs.SelectedNode
        ' Only a tab node can receive a group, matching the enabling rule in TVTabs_AfterSelect.
        If TypeOf (tn.Tag) Is ISTab Then
            Dim tab As ISTab = CType(tn.Tag, ISTab)
            Dim group As New ISGroup()
            group.Id = "NewGroup"
            group.Text = "New Group"
            tab.Groups.Add(group)
            Dim tnG As New TreeNode(group.Text)
            tnG.Tag = group
            tn.Nodes.Add(tnG)
            TVTabs.SelectedNode = tnG
        End If
    End Sub

    Private Sub BtnAddButtons_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnAddButtons.Click
        Dim tn As TreeNode = TVTabs.SelectedNode
        ' Button lists belong to groups, so any other selected level is ignored.
        If Not (TypeOf (tn.Tag) Is ISGroup) Then Return

        Dim group As ISGroup = CType(tn.Tag, ISGroup)

        Dim al As ArrayList = New ArrayList()
        ' Names of the editor's custom toolbar buttons are offered to the picker in addition to
        ' its own list.
        For Each btn As CustomButton In component.ToolbarCustomButtons
            al.Add(btn.Name)
        Next

        Dim frm As FrmButtonList = New FrmButtonList()
        frm.AdditionalButtons = CType(al.ToArray(GetType(String)), String())

        ' The picker gets every name already placed in any group, this group's included, then this
        ' group's names as the starting selection.
        frm.DiffAvailableButtons(GetSelectedButtons())
        frm.SetSelectectButtons(group.Buttons)

        If frm.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            Dim btns As String() = frm.GetSelectedButtons()

            TVTabs.BeginUpdate()

            ' Child nodes are rebuilt and the group's array replaced, so the picker's order
            ' becomes both the tree order and the model order.
            tn.Nodes.Clear()
            Dim btnName As String
            For Each btnName In btns
                tn.Nodes.Add(New TreeNode(btnName))
            Next
            group.Buttons = btns
            tn.Expand()
            TVTabs.EndUpdate()

            TVTabs.SelectedNode = tn
        End If
    End Sub

    Private Sub BtnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDelete.Click
        Dim nd As TreeNode = TVTabs.SelectedNode
        ' The Tag type gives the level: a tab, a group, or, with no tag, a button whose parent is
        ' a group.
        If TypeOf (nd.Tag) Is ISTab Then
            Tabs.Remove(CType(nd.Tag, ISTab))
            TVTabs.Nodes.Remove(nd)
        ElseIf TypeOf (nd.Tag) Is ISGroup Then
            Dim t As TreeNode = nd.Parent
            Dim tab As ISTab = CType(t.Tag, ISTab)
            tab.Groups.Remove(CType(nd.Tag, ISGroup))
            t.Nodes.Remove(nd)
        Else
            Dim t As TreeNode = nd.Parent
            Dim group As ISGroup = CType(t.Tag, ISGroup)
            Dim btns As List(Of String) = New List(Of String)(group.Buttons)
            ' List.Remove drops only the first entry equal to the node's text, which matters when
            ' a group holds the same name more than once.
            btns.Remove(nd.Text)
            group.Buttons = btns.ToArray
            t.Nodes.Remove(nd)
        End If

        ' Whichever node the tree now reports as selected drives the grid; with none left, the
        ' grid is cleared and the commands disabled.
        nd = TVTabs.SelectedNode
        If Not (nd Is Nothing) Then
            PropGrid.SelectedObject = nd.Tag
        Else
            PropGrid.SelectedObject = Nothing
            InitializeMainButtons()
        End If
    End Sub

    ''' <summary>
    ''' All commands start enabled, and then some are disabled by level: a tab cannot take buttons,
    ''' a group cannot take groups, and a button node can take neither.
    ''' </summary>
    Private Sub TVTabs_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TVTabs.AfterSelect
        Dim tn As TreeNode = TVTabs.SelectedNode
        PropGrid.SelectedObject = tn.Tag
        BtnAddGroup.Enabled = True
        BtnAddButtons.Enabled = True
        BtnMoveDown.Enabled = True
        BtnMoveUp.Enabled = True
        BtnDelete.Enabled = True
        If TypeOf (tn.Tag) Is ISTab Then
            BtnAddButtons.Enabled = False
        ElseIf TypeOf (tn.Tag) Is ISGroup Then
            BtnAddGroup.Enabled = False
        Else
            BtnAddGroup.Enabled = False
            BtnAddButtons.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Each level moves the node before its previous sibling and puts the model item at the same
    ''' index, keeping model order equal to tree order. Index 0 returns unchanged; tabs A,B,C with C
    ''' selected give index 1, removal leaves A,B, and the insert gives A,C,B.
    ''' </summary>
    Private Sub BtnMoveUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnMoveUp.Click
        Dim tn As TreeNode = TVTabs.SelectedNode
        Dim ind As Integer
        If TypeOf (tn.Tag) Is ISTab Then
            ind = tn.Index
            If ind = 0 Then Return
            ind -= 1
            Dim tab As ISTab = CType(tn.Tag, ISTab)
            Tabs.Remove(tab)
            Tabs.Insert(ind, tab)
            TVTabs.Nodes.Remove(tn)
            TVTabs.Nodes.Insert(ind, tn)
            ' Reselecting the moved node keeps the grid and commands on it.
            TVTabs.SelectedNode = tn
        ElseIf TypeOf (tn.Tag) Is ISGroup Then
            ind = tn.Index
            If ind = 0 Then Return
            ind -= 1
            Dim tabNode As TreeNode = tn.Parent
            Dim tab As ISTab = CType(tabNode.Tag, ISTab)
            Dim gr As ISGroup = CType(tn.Tag, ISGroup)
            tab.Groups.Remove(gr)
            tab.Groups.Insert(ind, gr)
            tabNode.Nodes.Remove(tn)
            tabNode.Nodes.Insert(ind, tn)
            TVTabs.SelectedNode = tn
        Else
            ind = tn.Index
            If ind = 0 Then Return
            ind -= 1
            Dim gn As TreeNode = tn.Parent
            Dim gp As ISGroup = CType(gn.Tag, ISGroup)
            gn.Nodes.Remove(tn)
            gn.Nodes.Insert(ind, tn)
            ' Button names have no Tag object, so the group's array is rewritten in place from the
            ' node texts in their new order; this needs one array entry per child node.
            For i As Integer = 0 To gn.Nodes.Count - 1
                Dim bn As TreeNode = gn.Nodes(i)
                gp.Buttons(i) = bn.Text
            Next
            TVTabs.SelectedNode = tn
        End If
    End Sub

    ''' <summary>
    ''' Works like BtnMoveUp_Click in the other direction, and the shared NextNode check stops the
    ''' last sibling at every level. Groups X,Y,Z with X selected give index 1, removal leaves Y,Z,
    ''' and the insert gives Y,X,Z.
    ''' </summary>
    Private Sub BtnMoveDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnMoveDown.Click
        Dim tn As TreeNode = TVTabs.SelectedNode
        Dim ind As Integer
        If tn.NextNode Is Nothing Then Return
        If TypeOf (tn.Tag) Is ISTab Then
            ind = tn.Index
            ind += 1
            Dim tab As ISTab = CType(tn.Tag, ISTab)
            Tabs.Remove(tab)
            Tabs.Insert(ind, tab)
            TVTabs.Nodes.Remove(tn)
            TVTabs.Nodes.Insert(ind, tn)
            TVTabs.SelectedNode = tn
        ElseIf TypeOf (tn.Tag) Is ISGroup Then
            ind = tn.Index
            ind += 1
            Dim tabNode As TreeNode = tn.Parent
            Dim tab As ISTab = CType(tabNode.Tag, ISTab)
            Dim gr As ISGroup = CType(tn.Tag, ISGroup)
            tab.Groups.Remove(gr)
            tab.Groups.Insert(ind, gr)
            tabNode.Nodes.Remove(tn)
            tabNode.Nodes.Insert(ind, tn)
            TVTabs.SelectedNode = tn
        Else
            ' Button nodes move in the tree first, then the group's array is copied back from the
            ' node texts as in BtnMoveUp_Click.
            ind = tn.Index
            ind += 1
            Dim gn As TreeNode = tn.Parent
            Dim gp As ISGroup = CType(gn.Tag, ISGroup)
            gn.Nodes.Remove(tn)
            gn.Nodes.Insert(ind, tn)
            For i As Integer = 0 To gn.Nodes.Count - 1
                Dim bn As TreeNode = gn.Nodes(i)
                gp.Buttons(i) = bn.Text
            Next
            TVTabs.SelectedNode = tn
        End If
    End Sub

    ''' <summary>
    ''' Only a change to Text renames the selected node, which is the node whose Tag the grid shows
    ''' because TVTabs_AfterSelect sets both; other properties change only the object.
    ''' </summary>
    Private Sub PropGrid_PropertyValueChanged(ByVal s As Object, ByVal e As System.Windows.Forms.PropertyValueChangedEventArgs) Handles PropGrid.PropertyValueChanged
        Dim gi As GridItem = e.ChangedItem
        Dim o As Object = PropGrid.SelectedObject
        If TypeOf (o) Is ISTab Then
            If gi.Label = "Text" Then
                TVTabs.SelectedNode.Text = CStr(gi.Value)
            End If
        ElseIf TypeOf (o) Is ISGroup Then
            If gi.Label = "Text" Then
                TVTabs.SelectedNode.Text = CStr(gi.Value)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Matches the grid and commands to the node selected during construction, or disables the
    ''' commands when the tree is empty.
    ''' </summary>
    Private Sub FrmTabBuilder_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If TVTabs.SelectedNode Is Nothing Then
            InitializeMainButtons()
        Else
            TVTabs_AfterSelect(Nothing, New TreeViewEventArgs(TVTabs.SelectedNode))
        End If
    End Sub

    Private Sub BtnUseDefault_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnUseDefault.Click

        ' Answering No returns before anything is changed.
        If MsgBox("Are you sure to use default tabs configuration, all previous changes will be discarded.", MsgBoxStyle.YesNo) = MsgBoxResult.No Then Return

        ' Clears the caller's list itself, then builds two fixed tabs of four groups each.
        Tabs.Clear()

        Dim tab As ISTab
        Dim grp As ISGroup

        '<ISTab id="tabHome" text="Home">
        tab = New ISTab("tabHome", "Home")
        '        <ISGroup id="grpEdit" text="Edit">
        grp = New ISGroup("grpEdit", "Edit")
        grp.Buttons = New String() {"Undo", "Redo", "Search", "SpellCheck", "ClearAll", "BRK", "Cut", "Copy", "Paste", "PasteWord", "PasteText", "RemoveFormat"}
        tab.Groups.Add(grp)
        '        </ISGroup>
        '        <ISGroup id="grpFont" text="Font">
        grp = New ISGroup("grpFont", "Font")
        grp.Buttons = New String() {"FontName", "FontSize", "BRK", "Bold", "Italic", "Underline", "Strikethrough", "Superscript", "Subscript", "ForeColor", "BackColor"}
        tab.Groups.Add(grp)
        '        </ISGroup>
        '        <ISGroup id="grpPara" text="Paragraph">
        grp = New ISGroup("grpPara", "Paragraph")
        grp.Buttons = New String() {"Paragraph", "Indent", "Outdent", "LTR", "RTL", "BRK", "JustifyLeft", "JustifyCenter", "JustifyRight", "JustifyFull", "Numbering", "Bullets"}
        tab.Groups.Add(grp)
        '        </ISGroup>
        '        <ISGroup id="grpPage" text="Page &amp; View">
        grp = New ISGroup("grpPage", "Page & View")
        grp.Buttons = New String() {"Save", "Print", "Preview", "BRK", "FullScreen", "XHTMLSource"}
        tab.Groups.Add(grp)
        '        </ISGroup>
        '    </ISTab>
        Tabs.Add(tab)
        '    <ISTab id="tabStyle" text="Objects &amp; Styles">
        tab = New ISTab("tabStyle", "Objects & Styles")
        '        <ISGroup id="grpObjects" text="Objects">
        grp = New ISGroup("grpObjects", "Objects")
        grp.Buttons = New String() {"Image", "Flash", "Media", "CustomObject", "BRK", "Characters", "Line"}
        tab.Groups.Add(grp)
        '        </ISGroup>
        '        <ISGroup id="grpLinks" text="Links">
        grp = New ISGroup("grpLinks", "Links")
        grp.Buttons = New String() {"Hyperlink", "InternalLink", "BRK", "Bookmark"}
        tab.Groups.Add(grp)
        '        </ISGroup>
        '        <ISGroup id="grpTables" text="Tables">
        grp = New ISGroup("grpTables", "Tables")
        grp.Buttons = New String() {"Table", "BRK", "Guidelines"}
        tab.Groups.Add(grp)
        '        </ISGroup>
        '        <ISGroup id="grpStyles" text="Styles">
        grp = New ISGroup("grpStyles", "Styles")
        grp.Buttons = New String() {"StyleAndFormatting", "Styles", "BRK", "Absolute"}
        tab.Groups.Add(grp)
        '        </ISGroup>
        '    </ISTab>
        Tabs.Add(tab)

        ' The old nodes must be cleared because InitializeTabsStructure only appends; BeginUpdate
        ' and EndUpdate hold off redrawing until the rebuild ends with the first tab selected.
        TVTabs.BeginUpdate()
        TVTabs.Nodes.Clear()
        InitializeTabsStructure()
        TVTabs.EndUpdate()


    End Sub
End Class
