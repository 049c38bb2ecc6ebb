''' <summary>
''' The jobs of ShapeEx, drawn with DrawToBitmap at 100 x 80 and read pixel by pixel.
''' </summary>
Public Class ShapeExTests
    Private Shared ReadOnly DrawnShapes() As Shapes = {Shapes.Rectangle, Shapes.Circle, Shapes.Hexagon, Shapes.Triangle}

    Private Shared Function NewShape(ByVal Kind As Shapes) As ShapeEx
        Dim Control As New ShapeEx()
        Control.Size = New Size(100, 80)
        Control.Shape = Kind
        Control.FillColor = Color.Red
        Return Control
    End Function

    Private Shared Function Render(ByVal Control As ShapeEx) As Bitmap
        Dim Picture As New Bitmap(Control.Width, Control.Height)
        Control.DrawToBitmap(Picture, New Rectangle(0, 0, Control.Width, Control.Height))
        Return Picture
    End Function

    Private Shared Function Argb(ByVal Picture As Bitmap, ByVal X As Integer, ByVal Y As Integer) As Integer
        Return Picture.GetPixel(X, Y).ToArgb()
    End Function

    <Test> Public Sub EachShapeHasItsOutlineAndFillOverATransparentControl()
        For Each Kind As Shapes In DrawnShapes
            Dim Control As ShapeEx = NewShape(Kind)
            Dim Picture As Bitmap = Render(Control)
            Assert.AreEqual(Color.Red.ToArgb(), Argb(Picture, 50, 40), Kind.ToString())
            ' The outline runs along the bottom edge of every shape, and along all four edges of a
            ' rectangle; the corners of the other shapes stay transparent.
            Assert.AreEqual(Color.Black.ToArgb(), Argb(Picture, 50, 79), Kind.ToString())
            If Kind = Shapes.Rectangle Then
                For Each Edge As Point In {New Point(0, 40), New Point(99, 40), New Point(50, 0)}
                    Assert.AreEqual(Color.Black.ToArgb(), Argb(Picture, Edge.X, Edge.Y), Edge.ToString())
                Next
            Else
                Assert.AreEqual(0, Picture.GetPixel(2, 2).A, Kind.ToString())
            End If
            Control.FillColor = Color.Empty
            Assert.AreEqual(0, Render(Control).GetPixel(50, 40).A, Kind.ToString())
        Next
    End Sub

    <Test> Public Sub TheShadowLiesUnderTheShapeOnTheNamedSide()
        For Each Kind As Shapes In DrawnShapes
            For Each Position As Shadowpositions In [Enum].GetValues(GetType(Shadowpositions))
                Dim Control As ShapeEx = NewShape(Kind)
                Control.DrawShadow = True
                Control.ShadowOptions = New ShadowProperties(Color.Blue, Position, 10)
                Dim Picture As Bitmap = Render(Control)
                Dim Right As Boolean = Position.ToString().EndsWith("Right")
                Dim Bottom As Boolean = Position.ToString().StartsWith("Bottom")
                Dim X As Integer = If(Right, 54, 44), Y As Integer = If(Bottom, 74, 5)
                Dim Where As String = Kind.ToString() & " " & Position.ToString()
                Assert.AreEqual(Color.Blue.ToArgb(), Argb(Picture, X, Y), Where)
                Assert.AreNotEqual(Color.Blue.ToArgb(), Argb(Picture, 99 - X, 79 - Y), Where)
                Assert.AreEqual(Color.Red.ToArgb(), Argb(Picture, If(Right, 44, 54), If(Bottom, 34, 44)), Where)
            Next
        Next
    End Sub
End Class
