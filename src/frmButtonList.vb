''' <summary>
''' Lets a user build an ordered list of toolbar button names by moving names between an available
''' list box and a selected list box, and by inserting separator and break markers anywhere in the
''' selected list. The pool of available names is the fixed standard names plus AdditionalButtons,
''' and DiffAvailableButtons can narrow it. The Load handler fills lsAvailable from that pool and
''' leaves out names already in lsSelected. Callers therefore set AdditionalButtons and call
''' DiffAvailableButtons and SetSelectectButtons before showing the form, because Load reads these
''' when the form is shown. After OK, GetSelectedButtons returns the selected order with the markers
''' written as "|" and "BRK", the same codes SetSelectectButtons turns back into markers.
''' </summary>
Public Class FrmButtonList

    ' constants for separators and breaks
    Private Const SEPARATOR As String = "-----Separator-----"
    ''' <summary>
    ''' Both markers are display labels only. GetSelectedButtons writes them out as "|" and "BRK",
    ''' and unlike button names they stay in lsAvailable after being added, so they can be added
    ''' many times.
    ''' </summary>
    Private Const BREAK As String = "-------BREAK-------"

    Public Sub New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' stdButtonsCol below is built from this array, and VB runs field initializers in declaration
    ''' order, so this array must stay declared before it.
    ''' </summary>
    Private stdButtons As String() = { _
                                     "Save", _
                                     "FullScreen", _
                                     "Preview", _
                                     "Print", _
                                     "Search", _
                                     "SpellCheck", _
                                     "StyleAndFormatting", _
                                     "TextFormatting", _
                                     "ParagraphFormatting", _
                                     "ListFormatting", _
                                     "BoxFormatting", _
                                     "CssText", _
                                     "Cut", _
                                     "Copy", _
                                     "Paste", _
                                     "PasteWord", _
                                     "PasteText", _
                                     "Undo", _
                                     "Redo", _
                                     "ForeColor", _
                                     "BackColor", _
                                     "Bookmark", _
                                     "Hyperlink", _
                                     "CustomTag", _
                                     "Image", _
                                     "Flash", _
                                     "Media", _
                                     "InternalLink", _
                                     "CustomObject", _
                                     "Table", _
                                     "Guidelines", _
                                     "Absolute", _
                                     "Characters", _
                                     "Line", _
                                     "Form", _
                                     "RemoveFormat", _
                                     "XHTMLFullSource", _
                                     "XHTMLSource", _
                                     "ClearAll", _
                                     "Styles", _
                                     "Paragraph", _
                                     "FontName", _
                                     "FontSize", _
                                     "Bold", _
                                     "Italic", "Underline", "Strikethrough", "Superscript", "Subscript", _
                                     "JustifyLeft", "JustifyCenter", "JustifyRight", "JustifyFull", "Numbering", _
                                     "Bullets", "Indent", "Outdent", "LTR", "RTL"}
    ' the items one can select from
    ' don't change the strings in this array, as they are critical
    Private stdButtonsCol As ArrayList = New ArrayList(stdButtons)

    ''' <summary>
    ''' AvailableButtons enumerates this with For Each, so it needs to be an array rather than
    ''' Nothing; it starts empty so the pool is just the standard names.
    ''' </summary>
    Private addtnlButtons As String() = {}

    ''' <summary>
    ''' Load reads this only when useDefaultButtons is False, which DiffAvailableButtons sets;
    ''' otherwise Load overwrites it with AvailableButtons.
    ''' </summary>
    Private avButtons As String() = {}

    Private useDefaultButtons As Boolean = True

    ''' <summary>
    ''' The array is stored as given, and its names are appended after the standard names in
    ''' AvailableButtons.
    ''' </summary>
    Public Property AdditionalButtons() As String()
        Get
            Return addtnlButtons
        End Get
        Set(ByVal value As String())
            addtnlButtons = value
        End Set
    End Property

    ''' <summary>
    ''' A new list is built on every call, standard names first, then additional ones, with
    ''' duplicates kept as they are.
    ''' </summary>
    Public ReadOnly Property AvailableButtons() As String()
        Get
            Dim av As New ArrayList(stdButtonsCol)
            For Each ab As String In addtnlButtons
                av.Add(ab)
            Next
            Return av.ToArray(GetType(String))
        End Get
    End Property

    ''' <summary>
    ''' The order of lsSelected is kept. For example, Save, the separator label, Bold and the break
    ''' label give {"Save", "|", "Bold", "BRK"}.
    ''' </summary>
    Public Function GetSelectedButtons() As String()
        Dim btns As New ArrayList
        For Each s As String In lsSelected.Items
            Select Case s
                Case BREAK
                    s = "BRK"
                Case SEPARATOR
                    s = "|"
            End Select
            btns.Add(s)
        Next
        Return btns.ToArray(GetType(String))
    End Function

    ''' <summary>
    ''' Runs when the form is shown, so the pool and lsSelected must already be set by then.
    ''' </summary>
    Private Sub FrmButtonList_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If useDefaultButtons Then
            avButtons = AvailableButtons
        End If
        lsAvailable.Items.Clear()
        For Each btn As String In avButtons
            Select Case btn
                Case BREAK, SEPARATOR
                    'always add these
                    lsAvailable.Items.Add(btn)
                Case Else
                    ' Names already in lsSelected, for example from SetSelectectButtons, are
                    ' skipped so that no name shows in both lists.
                    If lsSelected.Items.Contains(btn) = False Then lsAvailable.Items.Add(btn)
            End Select
        Next

        ' Sorting is turned on after filling the list and also orders items added later, such as
        ' names that btnRemove_Click puts back.
        Me.lsAvailable.Sorted = True
        Me.lsAvailable.SelectionMode = SelectionMode.MultiExtended
        Me.lsSelected.SelectionMode = SelectionMode.MultiExtended

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' The caller of ShowDialog uses this result to decide whether to read GetSelectedButtons.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        'every selected item in available should be added to selected
        Dim selItems As ListBox.SelectedObjectCollection = Me.lsAvailable.SelectedItems
        ' New items go just after the currently selected row of lsSelected, or at the end if no
        ' row is selected.
        Dim indx As Integer = Me.lsSelected.SelectedIndex
        Dim added As New ArrayList

        Dim st As String

        lsSelected.BeginUpdate()
        lsSelected.ClearSelected()
        For Each o As Object In selItems
            st = CType(o, String)
            If indx > -1 Then
                lsSelected.Items.Insert(indx + 1, st)
                lsSelected.SetSelected(indx + 1, True)
                ' Moving the index forward keeps several added items in their order. With row 2
                ' selected, adding Cut and Copy puts Cut at 3 and Copy at 4, and both end up
                ' selected.
                indx += 1
            Else 'add to end
                lsSelected.Items.Add(st)
                lsSelected.SetSelected(lsSelected.Items.IndexOf(st), True)
            End If
            ' Names are collected here and removed from lsAvailable only after the loop, because
            ' selItems is a view of lsAvailable's selection and would change under the loop;
            ' markers are never collected, so they stay available.
            If st <> BREAK And st <> SEPARATOR Then added.Add(st)
        Next
        Me.lsSelected.EndUpdate()

        Me.lsAvailable.BeginUpdate()
        For Each s As String In added
            Me.lsAvailable.Items.Remove(s)
        Next
        Me.lsAvailable.EndUpdate()
    End Sub

    Private Sub btnRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemove.Click
        Dim selItems As ListBox.SelectedObjectCollection = Me.lsSelected.SelectedItems
        Dim removed As New ArrayList(Me.lsSelected.SelectedIndices)
        Dim st As String

        lsSelected.BeginUpdate()
        For Each o As Object In selItems
            st = CType(o, String)
            ' Only names go back to lsAvailable, where sorting places them; markers are simply
            ' dropped.
            If st <> BREAK And st <> SEPARATOR Then lsAvailable.Items.Add(st)
        Next
        Me.lsSelected.EndUpdate()

        Me.lsAvailable.BeginUpdate()
        ' Removal waits until after the loop because selItems enumerates lsSelected's own
        ' selection. It goes by index, from the last, as a marker may be in the list more than once.
        For i As Integer = removed.Count - 1 To 0 Step -1
            Me.lsSelected.Items.RemoveAt(removed(i))
        Next
        Me.lsAvailable.EndUpdate()
    End Sub

    Private Sub lsAvailable_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lsAvailable.DoubleClick
        ' A double-click adds the current selection exactly as the Add button does.
        btnAdd_Click(sender, e)
    End Sub

    Private Sub btnUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUp.Click
        ' Moving works only on a single selected item. With none selected, SelectedIndex is -1,
        ' which the next check also rejects.
        If Me.lsSelected.SelectedIndices.Count > 1 Then Exit Sub
        Dim indx As Integer = Me.lsSelected.SelectedIndex
        If indx <= 0 Then Exit Sub

        Me.lsSelected.BeginUpdate()
        Dim itm As String = Me.lsSelected.SelectedItem
        Me.lsSelected.Items.RemoveAt(indx)
        ' Removing and then reinserting one row up, then reselecting it, lets repeated clicks keep
        ' moving the same item; for example, row 3 goes to row 2.
        Me.lsSelected.Items.Insert(indx - 1, itm)
        Me.lsSelected.ClearSelected()
        Me.lsSelected.SetSelected(indx - 1, True)
        Me.lsSelected.EndUpdate()
    End Sub

    Private Sub btnDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDown.Click
        If Me.lsSelected.SelectedIndices.Count > 1 Then Exit Sub
        Dim indx As Integer = Me.lsSelected.SelectedIndex
        ' The last row cannot move down, and -1 means nothing is selected.
        If indx < 0 Or indx = Me.lsSelected.Items.Count - 1 Then Exit Sub

        Me.lsSelected.BeginUpdate()
        Dim itm As String = Me.lsSelected.SelectedItem
        Me.lsSelected.Items.RemoveAt(indx)
        Me.lsSelected.Items.Insert(indx + 1, itm)
        Me.lsSelected.ClearSelected()
        Me.lsSelected.SetSelected(indx + 1, True)
        Me.lsSelected.EndUpdate()
    End Sub

    Private Sub btnAddSeparator_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddSeparator.Click
        AddButton(SEPARATOR)
    End Sub

    ''' <summary>
    ''' The marker goes after the selected row, or at the end, and is then selected. Each further
    ''' click therefore chains after it: with row 1 selected, clicks insert at 2, then at 3.
    ''' </summary>
    Private Sub AddButton(ByVal btn As String)
        Dim indx As Integer = Me.lsSelected.SelectedIndex
        Me.lsSelected.BeginUpdate()
        lsSelected.ClearSelected()
        If indx > -1 Then
            lsSelected.Items.Insert(indx + 1, btn)
            lsSelected.SetSelected(indx + 1, True)
        Else 'add to end
            lsSelected.Items.Add(btn)
            lsSelected.SetSelected(lsSelected.Items.Count - 1, True)
        End If
        Me.lsSelected.EndUpdate()
    End Sub

    Private Sub btnAddBreak_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddBreak.Click
        AddButton(BREAK)
    End Sub

    Public Sub SetSelectectButtons(ByVal selButtons As String())
        Me.lsSelected.Items.Clear()
        Dim av As New ArrayList(AvailableButtons)
        Me.lsSelected.BeginUpdate()
        If selButtons Is Nothing = False Then
            For Each s In selButtons
                If av.IndexOf(selButtons) <> -1 Then
                    'standard button
                Else
                    ' These cases turn the output codes of GetSelectedButtons back into marker
                    ' labels, so a saved list loads back with the same markers.
                    Select Case s
                        Case "BRK"
                            s = BREAK
                        Case "|"
                            s = SEPARATOR
                    End Select
                    Me.lsSelected.Items.Add(s)
                End If
            Next
        End If
        Me.lsSelected.EndUpdate()
    End Sub

    ''' <summary>
    ''' Takes every name in diff out of the pool, ignoring names the pool lacks. For example, pool
    ''' {Save, Print, Cut} and diff {Print, X} leave {Save, Cut}.
    ''' </summary>
    Public Sub DiffAvailableButtons(ByVal diff As String())
        Dim av As String() = AvailableButtons
        Dim al As New ArrayList(av)

        For Each s As String In diff
            If System.Array.IndexOf(av, s) <> -1 Then
                ' ArrayList.Remove takes out only the first match, so a name that appears twice in
                ' the pool keeps one copy.
                al.Remove(s)
            End If
        Next
        ' The result is a snapshot of the pool taken now, so later changes to AdditionalButtons do
        ' not reach Load after this call.
        Me.avButtons = al.ToArray(GetType(String))
        useDefaultButtons = False
    End Sub


End Class
