Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Windows.Forms.Design
Imports BravoFen

''' <summary>
''' The UITypeEditors as a property grid calls them: through the property's Editor attribute, with a
''' context that answers as the grid's entry does.
''' </summary>
Public Class DesignEditorTests
    ''' <summary>
    ''' Serves both as the grid entry's context and as its service provider, returning itself for
    ''' IWindowsFormsEditorService, so an editor's ShowDialog opens the real form modally and a
    ''' WhenShown timer can answer it.
    ''' </summary>
    Private Class GridEntry
        Implements ITypeDescriptorContext, IWindowsFormsEditorService
        Public ReadOnly Property Instance As Object Implements ITypeDescriptorContext.Instance
        ''' <summary>
        ''' Counts OnComponentChanged calls, so a test can tell whether an edit was reported as a
        ''' change.
        ''' </summary>
        Public Changed As Integer

        Public Sub New(ByVal instance As Object)
            Me.Instance = instance
        End Sub
        Public ReadOnly Property Container As IContainer Implements ITypeDescriptorContext.Container
        Public ReadOnly Property PropertyDescriptor As PropertyDescriptor Implements ITypeDescriptorContext.PropertyDescriptor
        ''' <summary>
        ''' Always allows the change, as a grid would with nothing to veto it.
        ''' </summary>
        Public Function OnComponentChanging() As Boolean Implements ITypeDescriptorContext.OnComponentChanging
            Return True
        End Function
        Public Sub OnComponentChanged() Implements ITypeDescriptorContext.OnComponentChanged
            Changed += 1
        End Sub
        Public Function GetService(ByVal serviceType As Type) As Object Implements IServiceProvider.GetService
            Return If(serviceType Is GetType(IWindowsFormsEditorService), Me, Nothing)
        End Function
        Public Sub CloseDropDown() Implements IWindowsFormsEditorService.CloseDropDown
        End Sub
        Public Sub DropDownControl(ByVal control As Control) Implements IWindowsFormsEditorService.DropDownControl
        End Sub
        Public Function ShowDialog(ByVal dialog As Form) As DialogResult Implements IWindowsFormsEditorService.ShowDialog
            ' Blocks until the form closes; the form is closed by the WhenShown action registered
            ' beforehand.
            Return dialog.ShowDialog()
        End Function
    End Class

    Private Shared Function EditorOf(ByVal instance As Object, ByVal name As String) As UITypeEditor
        ' Looks the editor up through the property's Editor attribute, as the grid does; a wrong
        ' property name gives Nothing from the collection and the call fails.
        Return CType(TypeDescriptor.GetProperties(instance)(name).GetEditor(GetType(UITypeEditor)), UITypeEditor)
    End Function

    <Fact>
    Public Sub ButtonsListEditorOffersCustomButtonsAndKeepsTheValueOnCancel()
        Dim editor As New WYSIWYGEditor()
        ' A custom button added to the control is expected among the dialog's available buttons.
        editor.ToolbarCustomButtons.Add(New CustomButton("Snippets", "", "", ""))
        Dim entry As New GridEntry(editor)
        Dim offered As String() = Nothing
        ' The answer is registered before EditValue, since EditValue doesn't return until the
        ' modal dialog closes.
        WhenShown(Function(f) TypeOf f Is FrmButtonList, Sub(f)
                                                               offered = Items(f, "lsAvailable")
                                                               SelectOnly(f, "lsAvailable", "Snippets")
                                                               Click(f, "btnAdd")
                                                               Click(f, "btnOK")
                                                           End Sub)
        ' The value passed in holds Bold, so Bold starts out selected and the result appends
        ' Snippets after it.
        Assert.Equal({"Bold", "Snippets"}, EditorOf(editor, "ButtonFeatures").EditValue(entry, entry, New String() {"Bold"}))
        Assert.Contains("Snippets", offered)

        Dim value As String() = {"Bold"}
        WhenShown(Function(f) TypeOf f Is FrmButtonList, Sub(f) Click(f, "btnCancel"))
        ' On Cancel the very array passed in comes back, not a copy.
        Assert.Same(value, EditorOf(editor, "ButtonFeatures").EditValue(entry, entry, value))
    End Sub

    <Fact>
    Public Sub ButtonsListEditorOpensOnAGroup()
        Dim group As New ISGroup("grpEdit", "Edit", {"Bold"})
        Dim entry As New GridEntry(group)
        WhenShown(Function(f) TypeOf f Is FrmButtonList, Sub(f)
                                                               SelectOnly(f, "lsAvailable", "Italic")
                                                               Click(f, "btnAdd")
                                                               Click(f, "btnOK")
                                                           End Sub)
        ' The same editor works with a group as the entry's instance, seeding the selection from
        ' its Buttons.
        Assert.Equal({"Bold", "Italic"}, EditorOf(group, "Buttons").EditValue(entry, entry, group.Buttons))
    End Sub

    <Fact>
    Public Sub TabToolbarEditorReturnsEditedTabsOnOkOnly()
        Dim editor As New WYSIWYGEditor()
        Dim tabEditor As UITypeEditor = EditorOf(editor, "ToolbarTabs")
        Dim entry As New GridEntry(editor)
        WhenShown(Function(f) TypeOf f Is FrmTabBuilder, Sub(f)
                                                               ' The control starts with no tabs, so one added tab
                                                               ' leaves exactly one, with Id NewTab.
                                                               Tool(f, "BtnAddTab")
                                                               Click(f, "BtnOK")
                                                           End Sub)
        Dim edited As List(Of ISTab) = tabEditor.EditValue(entry, entry, editor.ToolbarTabs)
        Assert.Equal("NewTab", edited.Single().Id)
        ' OK reports exactly one change to the context; Cancel below leaves the count unchanged.
        Assert.Equal(1, entry.Changed)

        WhenShown(Function(f) TypeOf f Is FrmTabBuilder, Sub(f) Click(f, "BtnCancel"))
        tabEditor.EditValue(entry, entry, editor.ToolbarTabs)
        Assert.Equal(1, entry.Changed)

        ' Without a context nothing opens and the value comes back as it was.
        Assert.Same(editor.ToolbarTabs, tabEditor.EditValue(Nothing, entry, editor.ToolbarTabs))
        ' Modal is given only when the context has an instance; an empty context or none gives
        ' None.
        Assert.Equal(UITypeEditorEditStyle.Modal, tabEditor.GetEditStyle(entry))
        Assert.Equal(UITypeEditorEditStyle.None, tabEditor.GetEditStyle(New GridEntry(Nothing)))
        Assert.Equal(UITypeEditorEditStyle.None, tabEditor.GetEditStyle(Nothing))
    End Sub

    <Fact>
    Public Sub UseDefaultBuildsTheTwoDefaultTabs()
        Dim tabs As New List(Of ISTab) From {New ISTab("old", "Old")}
        Using f As New FrmTabBuilder(New WYSIWYGEditor(), tabs)
            f.Show()
            ' The confirmation is a message box; answer Yes.
            WhenShown(Function(d) d IsNot f, Sub(d) d.Controls.OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = "Yes").PerformClick())
            Click(f, "BtnUseDefault")
            ' The tab that was in the list is replaced by the two default tabs, and the tree shows
            ' just those two.
            Assert.Equal({"Home", "Objects & Styles"}, tabs.Select(Function(t) t.Text))
            Assert.Equal({"grpEdit", "grpFont", "grpPara", "grpPage"}, tabs(0).Groups.Select(Function(g) g.Id))
            Assert.Equal({"grpObjects", "grpLinks", "grpTables", "grpStyles"}, tabs(1).Groups.Select(Function(g) g.Id))
            Assert.Equal({"Table", "BRK", "Guidelines"}, tabs(1).Groups(2).Buttons)
            Assert.Equal(2, Tree(f).Nodes.Count)
        End Using
    End Sub
End Class
