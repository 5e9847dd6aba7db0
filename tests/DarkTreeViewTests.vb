''' <summary>
''' Renders a DarkTreeView to a bitmap and samples pixels to check the colours of node rows, the
''' empty background, and drawing added by a Paint handler.
''' </summary>
Public Class DarkTreeViewTests

    <Fact>
    Public Sub PaintsNodeRowsOverBackgroundAndPaintHandlersOnTop()
        Dim tree = New DarkTreeView With {.Size = New Size(200, 150), .CheckBoxes = True}
        tree.Nodes.Add("plain")
        tree.Nodes.Add("checked").Checked = True
        tree.SelectedNode = tree.Nodes.Add("selected")
        AddHandler tree.Paint, Sub(sender, e) e.Graphics.FillRectangle(Brushes.Blue, 150, 120, 10, 10)
        tree.CreateControl()
        Dim bmp = New Bitmap(200, 150)
        tree.DrawToBitmap(bmp, New Rectangle(0, 0, 200, 150))
        ' Samples three pixels in from each row's right end, expecting red for the plain row and
        ' green for the checked and selected rows.
        Dim x = tree.Nodes(0).Bounds.Right - 3
        Assert.Equal(Color.Red.ToArgb(), bmp.GetPixel(x, tree.Nodes(0).Bounds.Top + 1).ToArgb())
        Assert.Equal(Color.Green.ToArgb(), bmp.GetPixel(x, tree.Nodes(1).Bounds.Top + 1).ToArgb())
        Assert.Equal(Color.Green.ToArgb(), bmp.GetPixel(x, tree.Nodes(2).Bounds.Top + 1).ToArgb())
        Assert.Equal(Color.FromArgb(45, 47, 49).ToArgb(), bmp.GetPixel(100, 100).ToArgb())
        ' The point (155, 125) lies inside the handler's 10x10 blue square, so the handler's
        ' drawing must appear over the tree's own.
        Assert.Equal(Color.Blue.ToArgb(), bmp.GetPixel(155, 125).ToArgb())
    End Sub

End Class
