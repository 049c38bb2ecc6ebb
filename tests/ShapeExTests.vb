''' <summary>
''' The jobs of ShapeEx, drawn with DrawToBitmap at 100 x 80 and read pixel by pixel.
''' </summary>
Public Class ShapeExTests
    ''' <summary>
    ''' The four shapes the rendering tests loop over; the other Shapes values appear only in the
    ''' refused-shape test.
    ''' </summary>
    Private Shared ReadOnly DrawnShapes() As Shapes = {Shapes.Rectangle, Shapes.Circle, Shapes.Hexagon, Shapes.Triangle}

    ''' <summary>
    ''' 100 x 80 with a red fill, so (50, 40) is the centre, and columns 0 and 99 and rows 0 and 79
    ''' are the edges the tests read.
    ''' </summary>
    Private Shared Function NewShape(ByVal Kind As Shapes) As ShapeEx
        Dim Control As New ShapeEx()
        Control.Size = New Size(100, 80)
        Control.Shape = Kind
        Control.FillColor = Color.Red
        Return Control
    End Function

    Private Shared Function Render(ByVal Control As ShapeEx) As Bitmap
        ' A new Bitmap starts with every pixel at ARGB 0, so anything the control leaves unpainted
        ' reads as alpha 0.
        Dim Picture As New Bitmap(Control.Width, Control.Height)
        Control.DrawToBitmap(Picture, New Rectangle(0, 0, Control.Width, Control.Height))
        Return Picture
    End Function

    Private Shared Function Argb(ByVal Picture As Bitmap, ByVal X As Integer, ByVal Y As Integer) As Integer
        ' Packed ARGB integers compare by channel values alone; comparing Color structures would
        ' also compare how they were named, so Color.Red would differ from an equal pixel.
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
                ' These are the middles of the left, right and top edges; the bottom middle was
                ' checked above.
                For Each Edge As Point In {New Point(0, 40), New Point(99, 40), New Point(50, 0)}
                    Assert.AreEqual(Color.Black.ToArgb(), Argb(Picture, Edge.X, Edge.Y), Edge.ToString())
                Next
            Else
                ' (2, 2) lies outside the circle, hexagon and triangle, so no layer may paint it.
                Assert.AreEqual(0, Picture.GetPixel(2, 2).A, Kind.ToString())
            End If
            ' Color.Empty has ARGB 0, so with no fill the centre must stay transparent.
            Control.FillColor = Color.Empty
            Assert.AreEqual(0, Render(Control).GetPixel(50, 40).A, Kind.ToString())
        Next
    End Sub

    <Test> Public Sub TheShadowLiesUnderTheShapeOnTheNamedSide()
        For Each Kind As Shapes In DrawnShapes
            ' [Enum].GetValues visits all four positions, so each shape is rendered once per
            ' position: sixteen renders in all.
            For Each Position As Shadowpositions In [Enum].GetValues(GetType(Shadowpositions))
                Dim Control As ShapeEx = NewShape(Kind)
                Control.DrawShadow = True
                Control.ShadowOptions = New ShadowProperties(Color.Blue, Position, 10)
                Dim Picture As Bitmap = Render(Control)
                Dim Right As Boolean = Position.ToString().EndsWith("Right")
                Dim Bottom As Boolean = Position.ToString().StartsWith("Bottom")
                ' For BottomRight, X = 54 and Y = 74: blue is required at (54, 74) and forbidden
                ' at the mirrored (45, 5), and red is required at (44, 34), up and left of the
                ' centre, away from the shadow.
                Dim X As Integer = If(Right, 54, 44), Y As Integer = If(Bottom, 74, 5)
                Dim Where As String = Kind.ToString() & " " & Position.ToString()
                Assert.AreEqual(Color.Blue.ToArgb(), Argb(Picture, X, Y), Where)
                Assert.AreNotEqual(Color.Blue.ToArgb(), Argb(Picture, 99 - X, 79 - Y), Where)
                Assert.AreEqual(Color.Red.ToArgb(), Argb(Picture, If(Right, 44, 54), If(Bottom, 34, 44)), Where)
            Next
        Next
    End Sub

    ''' <summary>
    ''' The bounds of the pixels whose colour is near Blue.
    ''' </summary>
    Private Shared Function BlueBounds(ByVal Picture As Bitmap) As Rectangle
        ' Left and Top start past the picture and Right and Bottom at -1, so any qualifying pixel
        ' replaces them; with none, the result runs from (Width, Height) back to (-1, -1).
        Dim Left As Integer = Picture.Width, Top As Integer = Picture.Height, Right As Integer = -1, Bottom As Integer = -1
        For X As Integer = 0 To Picture.Width - 1
            For Y As Integer = 0 To Picture.Height - 1
                Dim Pixel As Color = Picture.GetPixel(X, Y)
                ' This accepts the blue text and its partly blended edges; white fails on red and
                ' green, and black fails on blue.
                If Pixel.B > 150 AndAlso Pixel.R < 100 AndAlso Pixel.G < 100 Then
                    Left = Math.Min(Left, X) : Right = Math.Max(Right, X)
                    Top = Math.Min(Top, Y) : Bottom = Math.Max(Bottom, Y)
                End If
            Next
        Next
        ' Right and Bottom are the last qualifying column and row, so Width is one less than the
        ' number of columns spanned.
        Return Rectangle.FromLTRB(Left, Top, Right, Bottom)
    End Function

    <Test> Public Sub TextStandsInsideTheControlAtEachAlignment()
        Dim Control As ShapeEx = NewShape(Shapes.Rectangle)
        Control.Size = New Size(200, 120)
        Control.FillColor = Color.White
        Control.DrawText = True
        Control.TextOptions = New TextProperties("Hi", New Font("DejaVu Sans", 20), Color.Blue, ContentAlignment.TopLeft)
        Dim LeftColumn As Integer = -1
        ' GetValues returns the nine alignments in numeric order, so TopLeft (1) comes first and
        ' sets LeftColumn.
        For Each Alignment As ContentAlignment In [Enum].GetValues(GetType(ContentAlignment))
            Control.TextOptions.TextAlignment = Alignment
            Dim Text As Rectangle = BlueBounds(Render(Control))
            Dim Name As String = Alignment.ToString()
            ' Left, top and bottom must keep 4 pixels clear of the edges; the right side is tested
            ' only for Right alignments.
            Assert.That(Text.Left >= 4 AndAlso Text.Top >= 4 AndAlso Text.Bottom <= 116, Name & " " & Text.ToString())
            If Name.StartsWith("Top") Then Assert.That(Text.Top < 20, Name)
            ' Top + Bottom - 120 is twice the offset of the text's middle from row 60, so 12
            ' allows 6 pixels; for example, Top 50 and Bottom 76 give 6 and pass.
            If Name.StartsWith("Middle") Then Assert.That(Math.Abs(Text.Top + Text.Bottom - 120) <= 12, Name & " " & Text.ToString())
            If Name.StartsWith("Bottom") Then Assert.That(Text.Bottom > 100, Name)
            ' The first Left alignment records its column, and every later Left alignment must
            ' start in that same column.
            If Name.EndsWith("Left") AndAlso LeftColumn < 0 Then LeftColumn = Text.Left
            If Name.EndsWith("Left") Then Assert.AreEqual(LeftColumn, Text.Left, Name)
            ' The midpoint of the text's columns must lie within 3 pixels of column 100.
            If Name.EndsWith("Center") Then Assert.That(Math.Abs(Text.Left + Text.Right - 200) <= 6, Name & " " & Text.ToString())
            If Name.EndsWith("Right") Then Assert.That(Text.Right > 180, Name)
        Next
    End Sub

    <Test> Public Sub TheFillIsPaintedAtTheAlphaBlendOpacity()
        Dim Control As ShapeEx = NewShape(Shapes.Rectangle)
        Control.AlphaBlend = 100
        Dim Pixel As Color = Render(Control).GetPixel(50, 40)
        ' Alpha must come out near 100 while red stays near 255: the opacity is expected in the
        ' alpha channel, not as a darker red.
        Assert.AreEqual(100, Pixel.A, 2)
        Assert.AreEqual(255, Pixel.R, 2)
    End Sub

    ''' <summary>
    ''' How often Change makes the shown control invalidate itself.
    ''' </summary>
    Private Shared Function Repaints(ByVal Control As ShapeEx, ByVal Change As Action) As Integer
        Dim Count As Integer = 0
        ' Count is captured by the lambda, so each Invalidated event the control raises adds one.
        Dim Counter As InvalidateEventHandler = Sub() Count += 1
        ' Creating the control gives it a handle; without one, Invalidate does nothing and no
        ' Invalidated event would be counted.
        Control.CreateControl()
        AddHandler Control.Invalidated, Counter
        Change()
        RemoveHandler Control.Invalidated, Counter
        Return Count
    End Function

    <Test> Public Sub EverySetterRepaints()
        Dim Control As ShapeEx = NewShape(Shapes.Rectangle)
        ' The list holds each property setter plus one property of each options object; the Draw
        ' flags are set True before those sub-properties change, so every layer is on when its
        ' options are edited, which the last test shows matters.
        Dim Setters() As Action = {
            Sub() Control.Shape = Shapes.Circle, Sub() Control.FillColor = Color.Green, Sub() Control.AlphaBlend = 10,
            Sub() Control.SmoothMode = Drawing2D.SmoothingMode.AntiAlias, Sub() Control.DrawShadow = True,
            Sub() Control.DrawGradiant = True, Sub() Control.DrawTexture = True, Sub() Control.DrawHatch = True,
            Sub() Control.DrawText = True, Sub() Control.BackgroundTexture = New Bitmap(4, 4),
            Sub() Control.ShadowOptions = New ShadowProperties(Color.Blue, Shadowpositions.TopLeft, 3),
            Sub() Control.GradiantOptions = New GradiantProperties(Color.Red, Color.Blue, Drawing2D.LinearGradientMode.Vertical),
            Sub() Control.HatchOptions = New HatchProperties(Color.Red, Color.Blue, Drawing2D.HatchStyle.Cross),
            Sub() Control.TextOptions = New TextProperties("Hi", Control.Font, Color.Blue, ContentAlignment.MiddleCenter),
            Sub() Control.BorderOptions = New BorderProperties(3, Color.Blue, False, Drawing2D.DashStyle.Dash, Border3DStyle.Flat, Color.Empty, Color.Empty, Drawing2D.LinearGradientMode.Horizontal),
            Sub() Control.ShadowOptions.ShadowWidth = 8, Sub() Control.GradiantOptions.EndColor = Color.Green,
            Sub() Control.HatchOptions.PenColor = Color.Green, Sub() Control.TextOptions.Text = "Ho",
            Sub() Control.BorderOptions.BorderWidth = 5}
        For I As Integer = 0 To Setters.Length - 1
            Assert.Greater(Repaints(Control, Setters(I)), 0, "setter " & I)
        Next
    End Sub

    ''' <summary>
    ''' Runs Change and closes the message box that it shows, returning the box's message: a
    ''' MsgBox is modal, so a timer ticking inside its loop reads and closes it.
    ''' </summary>
    Private Shared Function ShownMessage(ByVal Change As Action) As String
        Dim Message As String = Nothing
        Dim Closer As New Timer With {.Interval = 100}
        AddHandler Closer.Tick, Sub()
                                    For Each Box As Form In Application.OpenForms
                                        ' Each private instance field of the open form is checked
                                        ' for a string that starts like the refusal message.
                                        For Each Field As Reflection.FieldInfo In Box.GetType().GetFields(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
                                            Dim Value As Object = Field.GetValue(Box)
                                            If TypeOf Value Is String AndAlso CStr(Value).StartsWith("Selected shape") Then Message = CStr(Value)
                                        Next
                                        ' Only the first open form is read and closed on each
                                        ' tick.
                                        Box.Close()
                                        Exit For
                                    Next
                                End Sub
        Closer.Start()
        Change()
        ' Disposing stops the timer, so it cannot close forms after the test moves on; if no box
        ' appeared, Message is still Nothing.
        Closer.Dispose()
        Return Message
    End Function

    <Test> Public Sub ARefusedShapeShowsItsMessageAndKeepsThePreviousShape()
        Dim Control As ShapeEx = NewShape(Shapes.Circle)
        For Each Kind As Shapes In {Shapes.Octagon, Shapes.RoundedRectangle, Shapes.Pentagon}
            Dim Message As String = ShownMessage(Sub() Control.Shape = Kind)
            ' The number is the enum's value, 4 for Octagon, 5 for RoundedRectangle and 6 for
            ' Pentagon, as in "Selected shape 4 is not implemented in this version".
            Assert.AreEqual("Selected shape " & CInt(Kind) & " is not implemented in this version", Message)
            Assert.AreEqual(Shapes.Circle, Control.Shape)
        Next
    End Sub

    <Test> Public Sub TheGradientRunsFromStartToEndColorInItsStyle()
        Dim Control As ShapeEx = NewShape(Shapes.Rectangle)
        Control.DrawGradiant = True
        Control.GradiantOptions = New GradiantProperties(Color.Red, Color.Blue, Drawing2D.LinearGradientMode.Vertical)
        Dim Picture As Bitmap = Render(Control)
        ' Row 4 must be mostly red and row 75 mostly blue, with a margin of 55 for the blend near
        ' the ends.
        Dim Top As Color = Picture.GetPixel(50, 4), Bottom As Color = Picture.GetPixel(50, 75)
        Assert.That(Top.R > 200 AndAlso Top.B < 55 AndAlso Bottom.B > 200 AndAlso Bottom.R < 55, Top.ToString() & " " & Bottom.ToString())
        ' A Vertical gradient is constant along a row, so columns 10 and 90 of row 40 must match.
        Assert.AreEqual(Argb(Picture, 10, 40), Argb(Picture, 90, 40))
    End Sub

    <Test> Public Sub TheTextureIsTiledInsideTheShapeOnlyWithABitmap()
        Dim Control As ShapeEx = NewShape(Shapes.Circle)
        Control.DrawTexture = True
        ' With DrawTexture on but no bitmap, the centre must still show the red fill.
        Assert.AreEqual(Color.Red.ToArgb(), Argb(Render(Control), 50, 40))
        Dim Tile As New Bitmap(4, 4)
        For X As Integer = 0 To 3
            For Y As Integer = 0 To 3
                ' Columns 0-1 are green and 2-3 yellow; tiled from the control's origin, column 50
                ' (50 mod 4 = 2) is yellow and column 52 (mod 4 = 0) is green.
                Tile.SetPixel(X, Y, If(X < 2, Color.Green, Color.Yellow))
            Next
        Next
        Control.BackgroundTexture = Tile
        Dim Picture As Bitmap = Render(Control)
        Assert.AreEqual(Color.Yellow.ToArgb(), Argb(Picture, 50, 40))
        Assert.AreEqual(Color.Green.ToArgb(), Argb(Picture, 52, 40))
        ' The texture is clipped to the circle, so its corner stays transparent.
        Assert.AreEqual(0, Picture.GetPixel(2, 2).A)

        ' Each paint's copy of the bitmap is released: twenty paints of a 4 MB texture keep
        ' nothing like twenty copies.
        Control.BackgroundTexture = New Bitmap(1000, 1000)
        ' One render happens before measuring, so one-time allocations fall outside the measured
        ' difference.
        Render(Control)
        Dim Current As Process = Process.GetCurrentProcess()
        Dim Before As Long = Current.PrivateMemorySize64
        For Paint As Integer = 1 To 20
            Render(Control)
        Next
        ' Process caches its values; without Refresh the second read would return the figure taken
        ' before the loop.
        Current.Refresh()
        ' 40 MB is half of twenty 4 MB copies (1000 x 1000 x 4 bytes each).
        Assert.Less(Current.PrivateMemorySize64 - Before, 40000000)
    End Sub

    <Test> Public Sub TheHatchUsesItsColorsAndStyle()
        Dim Control As ShapeEx = NewShape(Shapes.Rectangle)
        Control.DrawHatch = True
        Control.HatchOptions = New HatchProperties(Color.Blue, Color.Yellow, Drawing2D.HatchStyle.Vertical)
        Dim Picture As Bitmap = Render(Control)
        ' Vertical lines in the pen colour, a few pixels apart, over the back colour.
        Dim Lines As Integer = 0
        ' Vertical lines make rows 40 and 41 identical in each column; every pixel must be pure
        ' blue or pure yellow, with no blended shades, and some but fewer than half of the 80
        ' columns may be lines.
        For X As Integer = 10 To 89
            Assert.AreEqual(Argb(Picture, X, 40), Argb(Picture, X, 41), "column " & X)
            If Argb(Picture, X, 40) = Color.Blue.ToArgb() Then Lines += 1 Else Assert.AreEqual(Color.Yellow.ToArgb(), Argb(Picture, X, 40))
        Next
        Assert.That(Lines > 0 AndAlso Lines < 40, "lines " & Lines)
    End Sub

    <Test> Public Sub TheBorderTakesItsColorOrGradientWidthDashAnd3DStyle()
        Dim Control As ShapeEx = NewShape(Shapes.Rectangle)
        Control.BorderOptions = New BorderProperties(6, Color.Blue, False, Drawing2D.DashStyle.Solid, Border3DStyle.Flat, Color.Green, Color.Yellow, Drawing2D.LinearGradientMode.Horizontal)
        Dim Picture As Bitmap = Render(Control)
        ' With a 6-pixel border, column 2 lies on the border and column 8 lies inside it, on the
        ' fill.
        Assert.AreEqual(Color.Blue.ToArgb(), Argb(Picture, 2, 40))
        Assert.AreEqual(Color.Red.ToArgb(), Argb(Picture, 8, 40))
        For X As Integer = 0 To 99
            Assert.AreEqual(Color.Blue.ToArgb(), Argb(Picture, X, 2), "solid at " & X)
        Next

        Control.BorderOptions.BorderDashStyle = Drawing2D.DashStyle.Dash
        Picture = Render(Control)
        Dim Gaps As Integer = 0
        For X As Integer = 10 To 89
            ' Red on the border row means the fill shows through a gap between dashes; between 11
            ' and 69 of the 80 columns must be gaps.
            If Argb(Picture, X, 2) = Color.Red.ToArgb() Then Gaps += 1
        Next
        Assert.That(Gaps > 10 AndAlso Gaps < 70, "gaps " & Gaps)

        Control.BorderOptions.BorderDashStyle = Drawing2D.DashStyle.Solid
        Control.BorderOptions.BorderGradiant = True
        Picture = Render(Control)
        Dim Left As Color = Picture.GetPixel(2, 40), Right As Color = Picture.GetPixel(97, 40)
        ' Green (0, 128, 0) must be at the left and Yellow (255, 255, 0) at the right, each with a
        ' margin.
        Assert.That(Left.G > 100 AndAlso Left.R < 50 AndAlso Right.R > 200 AndAlso Right.G > 200, Left.ToString() & " " & Right.ToString())

        Control.BorderOptions.BorderStyle = Border3DStyle.Raised
        ' Picture still holds the Flat render, so the outermost column of row 40 must differ once
        ' Raised is drawn.
        Assert.AreNotEqual(Argb(Picture, 0, 40), Argb(Render(Control), 0, 40))
    End Sub

    <Test> Public Sub TheOutlineAndHatchFollowTheSmoothingMode()
        Dim Control As ShapeEx = NewShape(Shapes.Circle)
        ' With no fill, only the outline can paint pixels, and in the second pass, with the border
        ' made transparent, only the hatch can.
        Control.FillColor = Color.Empty
        For Each Layer As String In {"outline", "hatch"}
            If Layer = "hatch" Then
                Control.DrawHatch = True
                Control.HatchOptions = New HatchProperties(Color.Blue, Color.Yellow, Drawing2D.HatchStyle.Cross)
                Control.BorderOptions.BorderColor = Color.Transparent
            End If
            For Each Mode As Drawing2D.SmoothingMode In {Drawing2D.SmoothingMode.None, Drawing2D.SmoothingMode.AntiAlias}
                Control.SmoothMode = Mode
                Dim Picture As Bitmap = Render(Control), Blended As Integer = 0
                For X As Integer = 0 To 99
                    For Y As Integer = 0 To 79
                        ' This counts pixels that are only partly opaque, as anti-aliased edges
                        ' over the transparent background are.
                        If Picture.GetPixel(X, Y).A > 0 AndAlso Picture.GetPixel(X, Y).A < 255 Then Blended += 1
                    Next
                Next
                Assert.AreEqual(Mode = Drawing2D.SmoothingMode.AntiAlias, Blended > 0, Layer & " " & Mode.ToString())
            Next
        Next
    End Sub

    <Test> Public Sub LoadDefaultsResetsFillShapeOpacityAndLayers()
        Dim Control As ShapeEx = NewShape(Shapes.Circle)
        Control.AlphaBlend = 10
        Control.DrawShadow = True : Control.DrawGradiant = True : Control.DrawTexture = True : Control.DrawHatch = True
        Control.LoadDefaults()
        Assert.AreEqual(SystemColors.Control, Control.FillColor)
        Assert.AreEqual(Shapes.Rectangle, Control.Shape)
        Assert.AreEqual(255, Control.AlphaBlend)
        Assert.IsFalse(Control.DrawShadow Or Control.DrawGradiant Or Control.DrawTexture Or Control.DrawHatch)
    End Sub

    <Test> Public Sub AnOptionsChangeRepaintsOnlyWhileItsLayerIsOnAndABorderChangeAlways()
        Dim Control As ShapeEx = NewShape(Shapes.Rectangle)
        ' No Draw flag is set on this control, so, unlike in EverySetterRepaints, these four
        ' option changes must cause no invalidation, while one border change must cause exactly
        ' one.
        Assert.AreEqual(0, Repaints(Control, Sub()
                                                 Control.ShadowOptions.ShadowWidth = 8
                                                 Control.GradiantOptions.EndColor = Color.Green
                                                 Control.HatchOptions.PenColor = Color.Green
                                                 Control.TextOptions.Text = "Ho"
                                             End Sub))
        Assert.AreEqual(1, Repaints(Control, Sub() Control.BorderOptions.BorderWidth = 5))
    End Sub
End Class
