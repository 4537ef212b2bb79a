''' <summary>
''' The designer's part: a property grid on a new WYSIWYGEditor, from which ButtonFeatures and
''' ToolbarTabs open their editors. On closing, the edited values go to standard output.
''' </summary>
Module Program
    Sub Main()
        Dim editor As New BravoFen.WYSIWYGEditor()
        Dim grid As New PropertyGrid()
        grid.Dock = DockStyle.Fill
        grid.SelectedObject = editor
        Dim window As New Form()
        window.Text = "WYSIWYGEditor properties"
        window.ClientSize = New System.Drawing.Size(460, 900)
        window.Controls.Add(grid)
        Application.Run(window)

        Console.WriteLine("ButtonFeatures: " & If(editor.ButtonFeatures Is Nothing, "", String.Join(",", editor.ButtonFeatures)))
        For Each t As BravoFen.ISTab In editor.ToolbarTabs
            Console.WriteLine("Tab " & t.Id & " """ & t.Text & """")
            For Each g As BravoFen.ISGroup In t.Groups
                Console.WriteLine("  Group " & g.Id & " """ & g.Text & """: " & String.Join(",", g.Buttons))
            Next
        Next
    End Sub
End Module
