Imports BravoFen

''' <summary>
''' Each test builds the dialog itself and drives it through the Dialogs helpers, which find the
''' list boxes and buttons by control name, so a renamed control breaks these tests rather than the
''' dialog.
''' </summary>
Public Class ButtonListTests
    ''' <summary>
    ''' The list boxes show these texts for the "|" and "BRK" codes, while GetSelectedButtons gives
    ''' the codes back, as the first test checks both ways.
    ''' </summary>
    Private Const SEPARATOR As String = "-----Separator-----"
    Private Const BREAK As String = "-------BREAK-------"

    <Fact>
    Public Sub OffersStandardAndAdditionalButtonsAndMapsMarkers()
        Using f As New FrmButtonList()
            ' With one added name the list grows to 60 entries, "Save" first and the added name
            ' last, so the standard list holds 59.
            f.AdditionalButtons = {"Snippets"}
            Assert.Equal("Save", f.AvailableButtons(0))
            Assert.Equal("Snippets", f.AvailableButtons.Last())
            Assert.Equal(60, f.AvailableButtons.Length)

            ' The selection is set before Show, and the list boxes are only read once the form is
            ' shown.
            f.SetSelectectButtons({"Bold", "BRK", "|"})
            f.Show()
            Assert.Equal({"Bold", BREAK, SEPARATOR}, Items(f, "lsSelected"))
            Assert.Equal({"Bold", "BRK", "|"}, f.GetSelectedButtons())
            ' A selected button leaves the available list.
            Assert.DoesNotContain("Bold", Items(f, "lsAvailable"))
            Assert.Contains("Snippets", Items(f, "lsAvailable"))
        End Using
    End Sub

    <Fact>
    Public Sub DiffAvailableButtonsHidesNamesBeforeLoad()
        Using f As New FrmButtonList()
            ' A name that isn't among the buttons is passed along with a real one; the test
            ' expects no error and only the real one hidden.
            f.DiffAvailableButtons({"Italic", "NoSuchButton"})
            f.Show()
            Assert.DoesNotContain("Italic", Items(f, "lsAvailable"))
            Assert.Contains("Bold", Items(f, "lsAvailable"))
        End Using
    End Sub

    <Fact>
    Public Sub HandlersMoveItemsBetweenAndWithinTheLists()
        Using f As New FrmButtonList()
            f.Show()
            SelectOnly(f, "lsAvailable", "Bold", "Italic")
            ' Both selected items move over, in their list order.
            Click(f, "btnAdd")
            Assert.Equal({"Bold", "Italic"}, Items(f, "lsSelected"))
            Assert.DoesNotContain("Italic", Items(f, "lsAvailable"))

            ' Markers go right after the selected item.
            SelectOnly(f, "lsSelected", "Bold")
            ' Each marker is inserted right after the selected item, so Bold is followed by "|"
            ' then "BRK", and Italic moves to the end.
            Click(f, "btnAddSeparator")
            Click(f, "btnAddBreak")
            Assert.Equal({"Bold", "|", "BRK", "Italic"}, f.GetSelectedButtons())

            SelectOnly(f, "lsSelected", "Italic")
            ' Italic starts at index 3; two moves up take it to 1, giving Bold, Italic, |, BRK,
            ' and one move down then puts it at 2.
            Click(f, "btnUp")
            Click(f, "btnUp")
            Assert.Equal({"Bold", "Italic", "|", "BRK"}, f.GetSelectedButtons())
            Click(f, "btnDown")
            Assert.Equal({"Bold", "|", "Italic", "BRK"}, f.GetSelectedButtons())
            ' The first item can't move up, the last can't move down, and several don't move.
            SelectOnly(f, "lsSelected", "Bold")
            Click(f, "btnUp")
            SelectOnly(f, "lsSelected", BREAK)
            Click(f, "btnDown")
            SelectOnly(f, "lsSelected", "Bold", "Italic")
            Click(f, "btnDown")
            Assert.Equal({"Bold", "|", "Italic", "BRK"}, f.GetSelectedButtons())

            ' Removed buttons return to the available list, removed markers don't.
            SelectOnly(f, "lsSelected", "Italic", SEPARATOR)
            ' Two items are removed at once: the button goes back to the available list and the
            ' separator is dropped.
            Click(f, "btnRemove")
            Assert.Equal({"Bold", "BRK"}, f.GetSelectedButtons())
            Assert.Contains("Italic", Items(f, "lsAvailable"))
            Assert.DoesNotContain(SEPARATOR, Items(f, "lsAvailable"))

            ' Of two separators, the selected one goes.
            SelectOnly(f, "lsSelected", "Bold")
            Click(f, "btnAddSeparator")
            SelectOnly(f, "lsSelected", BREAK)
            Click(f, "btnAddSeparator")
            ' The list is Bold, |, BRK, | with the new separator selected; only that one goes,
            ' which shows removal follows the selection and not the first item with the same text.
            Click(f, "btnRemove")
            Assert.Equal({"Bold", "|", "BRK"}, f.GetSelectedButtons())
        End Using
    End Sub
End Class
