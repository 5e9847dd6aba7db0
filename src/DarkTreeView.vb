''' <summary>
''' Gives a tree view dark colors by painting both its background and every node itself. The
''' constructor turns on user painting and full owner drawing, so OnDrawNode paints each node and
''' OnPaintBackground paints the control surface. OnDrawNode reduces a node's state flags to one of
''' three cases, then fills the node bounds and draws its text in that case's colors.
''' OnPaintBackground builds the background in an off-screen bitmap the size of the control, then
''' copies it onto the paint surface.
''' </summary>
Friend Class DarkTreeView
    Inherits TreeView

    ''' <summary>
    ''' Set anew on each OnDrawNode call and read only there, holding Selected, Checked or Default.
    ''' </summary>
    Private NodeState As TreeNodeStates
    Private BackgroundColor As Color = Color.FromArgb(45, 47, 49)
    Private LinesColor As Color = Color.FromArgb(25, 27, 29)
    Private NearSF As New StringFormat With {.Alignment = StringAlignment.Near, .LineAlignment = StringAlignment.Near}
    Private bmp As Bitmap
    Private g As Graphics

    Sub New()

        MyBase.New

        ' UserPaint routes WM_PAINT to OnPaint, and AllPaintingInWmPaint skips the separate
        ' background erase.
        SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.UserPaint, True)
        DoubleBuffered = True
        BackColor = BackgroundColor
        ForeColor = Color.White
        LineColor = LinesColor
        ' OwnerDrawAll raises OnDrawNode for every visible node, and the control draws no node
        ' content itself.
        DrawMode = TreeViewDrawMode.OwnerDrawAll

    End Sub

    Protected Overrides Sub OnDrawNode(e As System.Windows.Forms.DrawTreeNodeEventArgs)

        Try

            Dim rect = New Rectangle(e.Bounds.Location.X, e.Bounds.Location.Y, e.Bounds.Width, e.Bounds.Height)

            ' Selected wins over Checked: Selected with Checked gives Selected, Checked alone
            ' gives Checked, and any other mix, such as Hot alone, gives Default.
            NodeState = If(e.State.HasFlag(TreeNodeStates.Selected), TreeNodeStates.Selected, If(e.State.HasFlag(TreeNodeStates.Checked), TreeNodeStates.Checked, TreeNodeStates.Default))
            Select Case NodeState
                Case TreeNodeStates.Selected
                    e.Graphics.FillRectangle(Brushes.Green, rect)
                    ' Text starts 2 pixels right of and below the node's top-left corner, so a
                    ' node at (0, 16) gets text at (2, 18).
                    e.Graphics.DrawString(e.Node.Text, New Font("Segoe UI", 8), Brushes.Black, New Rectangle(New Point((rect.X + 2), (rect.Y + 2)), New Size(rect.Width, rect.Height)), NearSF)
                    Invalidate()
                Case TreeNodeStates.Checked
                    e.Graphics.FillRectangle(Brushes.Green, rect)
                    e.Graphics.DrawString(e.Node.Text, New Font("Segoe UI", 8), Brushes.Black, New Rectangle(New Point((rect.X + 2), (rect.Y + 2)), New Size(rect.Width, rect.Height)), NearSF)
                    Invalidate()
                Case TreeNodeStates.Default
                    e.Graphics.FillRectangle(Brushes.Red, rect)
                    e.Graphics.DrawString(e.Node.Text, New Font("Segoe UI", 8), Brushes.LimeGreen, New Rectangle(New Point((rect.X + 2), (rect.Y + 2)), New Size(rect.Width, rect.Height)), NearSF)
                    Invalidate()

            End Select

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

        ' The base call raises the DrawNode event after this drawing, so any handlers draw on top
        ' of it.
        MyBase.OnDrawNode(e)

    End Sub

    Protected Overrides Sub OnPaintBackground(e As PaintEventArgs)

        ' The bitmap matches the control size, and a zero Width or Height makes the Bitmap
        ' constructor throw.
        If Width = 0 OrElse Height = 0 Then Exit Sub
        ' A new bitmap is made on each background paint and disposed at the end of this method.
        bmp = New Bitmap(Width, Height)
        g = Graphics.FromImage(bmp)

        Dim rect = New Rectangle(0, 0, Width, Height)

        With g

            .SmoothingMode = Drawing2D.SmoothingMode.HighQuality
            .PixelOffsetMode = Drawing2D.PixelOffsetMode.HighQuality
            .TextRenderingHint = Drawing.Text.TextRenderingHint.ClearTypeGridFit
            .Clear(BackColor)
            .FillRectangle(New SolidBrush(BackgroundColor), rect)
            .DrawString(Text, New Font("Segoe UI", 8), Brushes.Black, New Rectangle(New Point(Bounds.X + 2, Bounds.Y + 2), New Size(Bounds.Width, Bounds.Height)), NearSF)

        End With

        ' The base background paint runs before the bitmap is copied, so the bitmap covers what it
        ' draws.
        MyBase.OnPaintBackground(e)
        g.Dispose()
        e.Graphics.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
        e.Graphics.DrawImageUnscaled(bmp, 0, 0)
        bmp.Dispose()

    End Sub

End Class
