''' <summary>
''' Builds a full-window DarkTreeView with checkboxes, one nested child node, one checked node and
''' one selected node, then runs its form as the application.
''' </summary>
Module Program

    Sub Main()
        Dim tree = New DarkTreeView With {.Dock = DockStyle.Fill, .CheckBoxes = True}
        tree.Nodes.Add("Documents").Nodes.Add("Report")
        tree.Nodes.Add("Music").Checked = True
        tree.SelectedNode = tree.Nodes.Add("Pictures")
        tree.Nodes.Add("Videos")
        Dim form = New Form With {.Text = "DarkTreeView example"}
        form.Controls.Add(tree)
        Application.Run(form)
    End Sub

End Module
