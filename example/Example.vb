''' <summary>
''' The example: four ShapeEx that between them turn every layer on once, and a PropertyGrid that
''' stands in for the Windows Forms designer and edits the shape last clicked.
''' </summary>
Module Example
    ''' <summary>
    ''' Shared by Main and by every Click handler that AddShape attaches, so one grid always edits
    ''' whichever shape was clicked last.
    ''' </summary>
    Private ReadOnly Grid As New PropertyGrid()

    <STAThread()> Sub Main()
        Dim Window As New Form With {.Text = "ShapeEx example", .ClientSize = New Size(640, 370)}
        ' An 8 x 8 gold tile with orange-red 4 x 4 squares in its top-left and bottom-right
        ' quarters, so tiled copies form a checkerboard.
        Dim Texture As New Bitmap(8, 8)
        Using G As Graphics = Graphics.FromImage(Texture)
            G.Clear(Color.Gold)
            G.FillRectangle(Brushes.OrangeRed, 0, 0, 4, 4)
            G.FillRectangle(Brushes.OrangeRed, 4, 4, 4, 4)
        End Using

        Dim Rectangle As ShapeEx = AddShape(Window, Shapes.Rectangle, 10, 10)
        Rectangle.DrawShadow = True
        ' Changes one property of the BorderOptions object the rectangle already holds, instead of
        ' replacing the whole object as the circle's line does.
        Rectangle.BorderOptions.BorderStyle = Border3DStyle.Raised
        Rectangle.DrawText = True
        Rectangle.TextOptions = New TextProperties("Rectangle", New Font("DejaVu Sans", 12), Color.Navy, ContentAlignment.MiddleCenter)

        Dim Circle As ShapeEx = AddShape(Window, Shapes.Circle, 190, 10)
        Circle.DrawGradiant = True
        Circle.GradiantOptions = New GradiantProperties(Color.LightBlue, Color.Navy, LinearGradientMode.Vertical)
        Circle.BorderOptions = New BorderProperties(4, Color.Black, True, DashStyle.Solid, Border3DStyle.Flat, Color.Red, Color.Yellow, LinearGradientMode.Horizontal)

        Dim Hexagon As ShapeEx = AddShape(Window, Shapes.Hexagon, 10, 190)
        Hexagon.DrawTexture = True
        Hexagon.BackgroundTexture = Texture
        Hexagon.SmoothMode = SmoothingMode.AntiAlias

        Dim Triangle As ShapeEx = AddShape(Window, Shapes.Triangle, 190, 190)
        Triangle.DrawHatch = True
        Triangle.HatchOptions = New HatchProperties(Color.DarkGreen, Color.LightGreen, HatchStyle.DiagonalCross)
        Triangle.BorderOptions.BorderDashStyle = DashStyle.Dash

        ' The shapes reach x = 360 (190 + 170), so the grid starts at 370 and ends at 630, inside
        ' the 640-wide client area.
        Grid.SetBounds(370, 10, 260, 350)
        Grid.SelectedObject = Rectangle
        Window.Controls.Add(Grid)
        Application.Run(Window)
    End Sub

    Private Function AddShape(ByVal Window As Form, ByVal Kind As Shapes, ByVal X As Integer, ByVal Y As Integer) As ShapeEx
        Dim Shape As New ShapeEx With {.Shape = Kind, .FillColor = Color.SkyBlue}
        Shape.SetBounds(X, Y, 170, 170)
        ' Sender is the clicked ShapeEx, and the grid shows it in place of the previous selection.
        AddHandler Shape.Click, Sub(Sender As Object, E As EventArgs) Grid.SelectedObject = Sender
        Window.Controls.Add(Shape)
        Return Shape
    End Function
End Module
