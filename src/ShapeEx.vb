' Draws a Windows Forms control as a rectangle, circle, hexagon or triangle, built up in layers:
' an optional offset shadow, a solid fill, optional gradient, texture and hatch fills, a border
' and optional text. Each paint goes through ReDrawControl. It first calls CreateRegion to rebuild
' the outline points from the current size and shadow settings, then runs the Draw_ routines in a
' fixed back-to-front order on one Graphics. Simple properties store a backing field and call
' Invalidate. The grouped option objects are WithEvents fields, and their PropertyChanged handlers
' repaint only when the matching Draw flag is on.
Imports System.text
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
<DefaultProperty("Shape"), _
    ToolboxItem(True), _
    ToolboxBitmap(GetType(ShapeEx), "ShapeEx.bmp")> _
Public Class ShapeEx
    ''' <summary>
    ''' Private event wired to OnPropertyChange in the constructor; it is not one of the option
    ''' objects' PropertyChanged events handled at the end of the class.
    ''' </summary>
    Private Event PorpertyChanged()
    ''' <summary>
    ''' Outlines in control coordinates, rewritten by CreateRegion on every paint. The bounds 2 and
    ''' 5 give three triangle vertices and six hexagon vertices.
    ''' </summary>
    Private Tri_Points(2) As Point, Hex_Points(5) As Point, Rect_Points As Rectangle
    ''' <summary>
    ''' Same outlines for the shadow. They are drawn only when DrawShadow is on and are offset by
    ''' the shadow width.
    ''' </summary>
    Private Tri_Shadow_Points(2) As Point, Hex_Shadow_Points(5) As Point, Rect_Shadow_Points As Rectangle
    Private Fill_Region As Region, Shadow_Region As Region


    Public Sub New()
        MyBase.New()
        InitializeComponent()

        ' DoubleBuffer paints off-screen to reduce flicker, and ResizeRedraw repaints the whole
        ' control when its size changes.
        Me.SetStyle(ControlStyles.DoubleBuffer, True)
        Me.SetStyle(ControlStyles.ResizeRedraw, True)
        ' This style must be set before BackColor becomes Color.Transparent on the next line,
        ' because a control without it rejects a transparent back colour.
        Me.SetStyle(ControlStyles.SupportsTransparentBackColor, True)

        Me.BackColor = Color.Transparent

        AddHandler Me.PorpertyChanged, AddressOf Me.OnPropertyChange

        ' Sets the default backing values without going through the property setters, so nothing
        ' is invalidated during construction.
        Me.LoadDefaults()
    End Sub

    Private __AlphaBlend As Byte
    Private __Shape As Shapes
    Private __FillColor As Color

    Private __BackgroundTexture As Bitmap

    ''' <summary>
    ''' WithEvents lets the Handles subs at the end of the class react to changes made inside these
    ''' option objects. The shadow starts as DarkGray, BottomRight and 6.
    ''' </summary>
    Private WithEvents __ShadowOptions As New ShadowProperties(Color.DarkGray, Shadowpositions.BottomRight, 6)
    Private WithEvents __GradiantOptions As New GradiantProperties(Color.Empty, Color.Empty, LinearGradientMode.Horizontal)
    Private WithEvents __HatchOptions As New HatchProperties(Color.Empty, Color.Transparent, HatchStyle.Horizontal)
    ''' <summary>
    ''' Me.Font is read while the object is being constructed, so the text font starts as the
    ''' control's font at that moment.
    ''' </summary>
    Private WithEvents __TextOptions As New TextProperties("", Me.Font, Color.Black, ContentAlignment.TopCenter)
    Private WithEvents __BorderOptions As New BorderProperties(2, Color.Black, False, DashStyle.Solid, Border3DStyle.Flat, Color.Empty, Color.Empty, LinearGradientMode.Horizontal)

    Private __DrawShadow As Boolean
    Private __DrawGradiant As Boolean
    Private __DrawTexture As Boolean
    Private __DrawHatch As Boolean
    Private __DrawText As Boolean
    Private __SmoothMode As Drawing2D.SmoothingMode

    Private __Rect, __ShadowRect As Rectangle

    <Browsable(True), _
        Category("Design"), _
        DefaultValue(Drawing2D.SmoothingMode.Default), _
        Description("Set True if you want to draw gradiant background")> _
        Public Property SmoothMode() As Drawing2D.SmoothingMode
        Get
            Return Me.__SmoothMode
        End Get
        Set(ByVal Value As Drawing2D.SmoothingMode)
            Me.__SmoothMode = Value
            ' SmoothMode takes effect in Draw_Border, Draw_Hatch and Draw_Text, because those are
            ' where it is assigned to the Graphics.
            Me.Invalidate()
        End Set
    End Property

    <Browsable(True), _
    Category("Design"), _
    DefaultValue(False), _
    Description("Set True if you want to draw gradiant background")> _
    Public Property DrawGradiant() As Boolean
        Get
            Return Me.__DrawGradiant
        End Get
        Set(ByVal Value As Boolean)
            Me.__DrawGradiant = Value
            Me.Invalidate()
        End Set
    End Property

    <Browsable(True), _
    Category("Design"), _
    DefaultValue(False), _
    Description("Set True if you want to draw text")> _
    Public Property DrawText() As Boolean
        Get
            Return Me.__DrawText
        End Get
        Set(ByVal Value As Boolean)
            Me.__DrawText = Value
            Me.Invalidate()
        End Set
    End Property

    <Browsable(True), _
    Category("Design"), _
    DefaultValue(False), _
    Description("Set True if you want to draw texture")> _
    Public Property DrawTexture() As Boolean
        Get
            Return Me.__DrawTexture
        End Get
        Set(ByVal Value As Boolean)
            Me.__DrawTexture = Value
            Me.Invalidate()
        End Set
    End Property

    <Browsable(True), _
    Category("Design"), _
    DefaultValue(False), _
    Description("Set True if you want to draw hatch background")> _
    Public Property DrawHatch() As Boolean
        Get
            Return Me.__DrawHatch
        End Get
        Set(ByVal Value As Boolean)
            Me.__DrawHatch = Value
            Me.Invalidate()
        End Set
    End Property

    <Browsable(True), _
        Category("Design"), _
        DefaultValue(False), _
        Description("Set True if you want to draw shadow")> _
        Public Property DrawShadow() As Boolean
        Get
            Return Me.__DrawShadow
        End Get
        Set(ByVal Value As Boolean)
            Me.__DrawShadow = Value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Assigning a WithEvents field moves the Handles subscriptions to the new object. The
    ''' assignment repaints, like every setter, and so do later changes on the new object.
    ''' </summary>
    <Browsable(True), _
    Category("Values"), _
        Description("Set the properties for border"), _
        RefreshProperties(RefreshProperties.Repaint)> _
        Public Property BorderOptions() As BorderProperties
        Get
            Return Me.__BorderOptions
        End Get
        Set(ByVal Value As BorderProperties)
            Me.__BorderOptions = Value
            Me.Invalidate()
        End Set
    End Property

    <Browsable(True), _
    Category("Values"), _
    Description("Set the properties for text"), _
    RefreshProperties(RefreshProperties.Repaint)> _
    Public Property TextOptions() As TextProperties
        Get
            Return Me.__TextOptions
        End Get
        Set(ByVal Value As TextProperties)
            Me.__TextOptions = Value
            Me.Invalidate()
        End Set
    End Property

    <Browsable(True), _
        Category("Values"), _
        Description("Set the properties for gradiant"), _
        RefreshProperties(RefreshProperties.Repaint)> _
        Public Property GradiantOptions() As GradiantProperties
        Get
            Return Me.__GradiantOptions
        End Get
        Set(ByVal Value As GradiantProperties)
            Me.__GradiantOptions = Value
            Me.Invalidate()
        End Set
    End Property

    <Browsable(True), _
        Category("Values"), _
        Description("Set the properties for background texture"), _
        RefreshProperties(RefreshProperties.Repaint)> _
        Public Property BackgroundTexture() As Bitmap
        Get
            Return Me.__BackgroundTexture
        End Get
        Set(ByVal Value As Bitmap)
            Me.__BackgroundTexture = Value
            ' A new bitmap causes a repaint only if texture drawing is on; otherwise it is picked
            ' up by the next repaint for another reason.
            If Me.__DrawTexture Then Me.Invalidate()
        End Set
    End Property

    <Browsable(True), _
    Category("Values"), _
    Description("Set the properties for shadow"), _
    RefreshProperties(RefreshProperties.Repaint)> _
    Public Property ShadowOptions() As ShadowProperties
        Get
            Return Me.__ShadowOptions
        End Get
        Set(ByVal Value As ShadowProperties)
            Me.__ShadowOptions = Value
            Me.Invalidate()
        End Set
    End Property

    <Browsable(True), _
    Category("Values"), _
    Description("Set the properties for hatch desing"), _
    RefreshProperties(RefreshProperties.Repaint)> _
    Public Property HatchOptions() As HatchProperties
        Get
            Return Me.__HatchOptions
        End Get
        Set(ByVal Value As HatchProperties)
            Me.__HatchOptions = Value
            Me.Invalidate()
        End Set
    End Property

    <Browsable(True), _
        Category("Design"), _
        DefaultValue(Shapes.Rectangle), _
        Description("Set the shape")> _
        Public Property Shape() As Shapes
        Get
            Return Me.__Shape
        End Get
        Set(ByVal Value As Shapes)
            ' Octagon, RoundedRectangle and Pentagon are refused. A message box shows the enum's
            ' integer value and the stored shape stays as it was, so the drawing routines only
            ' ever see the four shapes they handle.
            If Value = Shapes.Octagon Or Value = Shapes.RoundedRectangle Or Value = Shapes.Pentagon Then

                MsgBox("Selected shape " & CInt(Value) & " is not implemented in this version")

            Else
                Me.__Shape = Value
                Me.Invalidate()
            End If
        End Set
    End Property

    <Browsable(True), _
        Category("Design"), _
        Description("Set the shape fill color")> _
             Public Property FillColor() As Color
        Get
            Return Me.__FillColor
        End Get
        Set(ByVal Value As Color)
            Me.__FillColor = Value
            Me.Invalidate()
        End Set
    End Property

    <Browsable(True), _
    Category("Design"), _
    Description("Set the alpha blend for the shape"), _
    DefaultValue(CByte(255))> _
    Public Property AlphaBlend() As Byte
        Get
            ' Applies only to the solid fill in Draw_Fill; shadow, gradient, texture, hatch,
            ' border and text keep their own colours' alpha.
            Return Me.__AlphaBlend
        End Get
        Set(ByVal Value As Byte)
            Me.__AlphaBlend = Value
            Me.Invalidate()
        End Set
    End Property

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        ' The control's drawing is done before MyBase.OnPaint, so any Paint event handlers draw on
        ' top of it.
        Me.ReDrawControl(e.Graphics)
        MyBase.OnPaint(e)
    End Sub
    Private Sub ShapeEx_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Together with the ResizeRedraw style, any size change leads to a full repaint, which
        ' rebuilds the outline points in CreateRegion.
        Me.Invalidate()
    End Sub
    Public Sub LoadDefaults()
        With Me
            ' Matches the value that ShouldSerializeFillColor treats as the default.
            .__FillColor = SystemColors.Control
            ' Text and border defaults are not reset here; they come from the option objects'
            ' field initialisers.
            Me.ForeColor = Color.Black
            .__Shape = Shapes.Rectangle
            .__AlphaBlend = 255
            .__DrawShadow = False
            .__DrawGradiant = False
            .__DrawTexture = False
            .__DrawHatch = False
        End With
    End Sub
    ''' <summary>
    ''' Designer serialisation hook: FillColor is written to designer code only when it differs
    ''' from its default, SystemColors.Control (LoadDefaults). Comparing ARGB values makes a named
    ''' colour and an unnamed one of the same value count as equal.
    ''' </summary>
    Function ShouldSerializeFillColor() As Boolean
        Return (Me.__FillColor.ToArgb <> SystemColors.Control.ToArgb)
    End Function
    Private Sub ReDrawControl(ByRef g As Graphics)
        ' Must run first because every Draw_ routine reads the point fields, and those depend on
        ' the current Width, Height and shadow settings.
        Me.CreateRegion()
        ' The shadow is painted first so the shape, drawn afterwards, covers the overlapping part
        ' and only the offset strip stays visible.
        If Me.__DrawShadow Then Me.Draw_Shadow(g)
        ' A FillColor of Color.Empty skips the solid base, so the later layers sit directly on the
        ' transparent background.
        If Not Me.__FillColor.IsEmpty Then Me.Draw_Fill(g)
        If Me.__DrawGradiant Then Me.Draw_Gradient(g)
        If Me.__DrawTexture Then Me.Draw_Texture(g)
        If Me.__DrawHatch Then Me.Draw_Hatch(g)
        ' The border comes after all fills so no fill covers it, and text comes last so it stays
        ' on top.
        Me.Draw_Border(g)
        Me.Draw_Border3D(g)
        If Me.__DrawText Then Me.Draw_Text(g)
    End Sub
    ''' <summary>
    ''' Sets the point sets of the shape and of its shadow from the current size. The shape takes
    ''' the whole control, its right and bottom edges one pixel in; with DrawShadow it is
    ''' ShadowWidth smaller, and the shadow, of the same size, lies ShadowWidth further toward
    ''' ShadowPostion.
    ''' </summary>
    Private Sub CreateRegion()
        Dim Offset As Integer = 0
        If Me.__DrawShadow Then Offset = Me.__ShadowOptions.ShadowWidth
        Dim Position As Shadowpositions = Me.__ShadowOptions.ShadowPostion
        Dim Right As Boolean = (Position = Shadowpositions.TopRight Or Position = Shadowpositions.BottomRight)
        Dim Bottom As Boolean = (Position = Shadowpositions.BottomLeft Or Position = Shadowpositions.BottomRight)
        ' Example: Width 100, Height 60, DrawShadow on, ShadowWidth 6 and BottomRight give a shape
        ' of (0, 0, 93, 53) and a shadow of (6, 6, 93, 53). TopLeft swaps them, giving a shape of
        ' (6, 6, 93, 53) and a shadow of (0, 0, 93, 53).
        Me.__Rect = New Rectangle(If(Right, 0, Offset), If(Bottom, 0, Offset), Me.Width - 1 - Offset, Me.Height - 1 - Offset)
        Me.__ShadowRect = New Rectangle(If(Right, Offset, 0), If(Bottom, Offset, 0), Me.__Rect.Width, Me.__Rect.Height)
        Me.Rect_Points = Me.__Rect
        Me.Rect_Shadow_Points = Me.__ShadowRect
        ' The arrays are reference types, so SetPoints writes straight into these fields' arrays.
        SetPoints(Me.__Rect, Me.Tri_Points, Me.Hex_Points)
        SetPoints(Me.__ShadowRect, Me.Tri_Shadow_Points, Me.Hex_Shadow_Points)
    End Sub
    ''' <summary>
    ''' Triangle: apex in the middle of the top edge, base along the bottom edge. Hexagon: a quarter
    ''' of the width in from each side at the top and bottom, points at the middle of each side.
    ''' </summary>
    Private Shared Sub SetPoints(ByVal R As Rectangle, ByVal Tri() As Point, ByVal Hex() As Point)
        ' In VB, * binds tighter than \, so 3 * R.Width \ 4 is (3 * Width) \ 4. For R = (0, 0, 93,
        ' 53), the apex is (46, 0), the hexagon top runs from (23, 0) to (69, 0), and the side
        ' points are at y = 26.
        Tri(0) = New Point(R.Left + R.Width \ 2, R.Top)
        Tri(1) = New Point(R.Right, R.Bottom)
        Tri(2) = New Point(R.Left, R.Bottom)
        Hex(0) = New Point(R.Left + R.Width \ 4, R.Top)
        Hex(1) = New Point(R.Left + 3 * R.Width \ 4, R.Top)
        Hex(2) = New Point(R.Right, R.Top + R.Height \ 2)
        Hex(3) = New Point(R.Left + 3 * R.Width \ 4, R.Bottom)
        Hex(4) = New Point(R.Left + R.Width \ 4, R.Bottom)
        Hex(5) = New Point(R.Left, R.Top + R.Height \ 2)
    End Sub
    Private Sub Draw_Border(ByRef g As Graphics)
        ' In the solid-colour case the brush is never assigned and stays Nothing, which is why the
        ' Finally block checks it before disposing.
        Dim _BorderBrush As LinearGradientBrush
        Dim _BorderPen As Pen
        Try
            If Me.__BorderOptions.BorderGradiant Then
                ' The gradient spans the whole control rather than the shape's rectangle, so its
                ' colour positions are fixed to the control's edges.
                Dim R As New Rectangle(0, 0, Me.Width, Me.Height)
                _BorderBrush = New LinearGradientBrush(R, Me.__BorderOptions.StartColor, Me.__BorderOptions.EndColor, Me.__BorderOptions.GradiantStyle)
                _BorderPen = New Pen(_BorderBrush, Me.__BorderOptions.BorderWidth)
            Else
                _BorderPen = New Pen(Me.__BorderOptions.BorderColor, Me.__BorderOptions.BorderWidth)
            End If

            ' Inset keeps the stroke inside the outline, so a wide border does not run past the
            ' one-pixel margin that CreateRegion leaves at the right and bottom.
            _BorderPen.Alignment = Drawing2D.PenAlignment.Inset
            _BorderPen.DashStyle = Me.__BorderOptions.BorderDashStyle

            ' Shadow, fill, gradient and texture are painted before any SmoothingMode is assigned
            ' to g, so they use whatever mode the Graphics had when it arrived.
            g.SmoothingMode = Me.SmoothMode
            ' Only the four shapes the Shape setter accepts have a case here; any other value
            ' draws no border.
            Select Case Me.Shape
                Case Shapes.Hexagon
                    g.DrawPolygon(_BorderPen, Me.Hex_Points)
                Case Shapes.Rectangle
                    g.DrawRectangle(_BorderPen, Me.Rect_Points)
                Case Shapes.Circle
                    g.DrawEllipse(_BorderPen, Me.Rect_Points)
                Case Shapes.Triangle
                    g.DrawPolygon(_BorderPen, Me.Tri_Points)
            End Select
            Return
        Catch ex As Exception
            Throw ex
        Finally
            If Not IsNothing(_BorderPen) Then
                _BorderPen.Dispose()
            End If

            If Not IsNothing(_BorderBrush) Then
                _BorderBrush.Dispose()
            End If
        End Try
    End Sub
    Private Sub Draw_Text(ByRef g As Graphics)
        Try
            ' The brush is created before the position is worked out; alignment only changes where
            ' the string's top-left corner goes.
            Dim _TextBrush As New SolidBrush(Me.__TextOptions.TextColor)
            Dim _StringSize As SizeF = g.MeasureString(Me.__TextOptions.Text, _
                Me.__TextOptions.TextFont)
            Dim StringX, StringY As Integer
            g.SmoothingMode = Me.SmoothMode
            ' Centred X uses the measured text width, e.g. Width 200 and text 50 wide gives (200 -
            ' 50) / 2 = 75. Bottom and middle rows use the measured text height. Right-aligned X
            ' goes negative when the text is wider than the control.
            Select Case Me.__TextOptions.TextAlignment
                Case ContentAlignment.BottomCenter
                    StringX = CInt((Me.Width - _StringSize.Width) / 2)
                    StringY = CInt(Me.Height - _StringSize.Height)
                Case ContentAlignment.BottomLeft
                    ' Left and top alignments use a fixed 5-pixel margin, while right and bottom
                    ' ones place the text against the edge without a margin.
                    StringX = 5
                    StringY = CInt(Me.Height - _StringSize.Height)
                Case ContentAlignment.BottomRight
                    StringX = CInt((Me.Width - _StringSize.Width))
                    StringY = CInt(Me.Height - _StringSize.Height)
                Case ContentAlignment.MiddleCenter
                    StringX = CInt((Me.Width - _StringSize.Width) / 2)
                    StringY = CInt((Me.Height - _StringSize.Height) / 2)
                Case ContentAlignment.MiddleLeft
                    StringX = 5
                    StringY = CInt((Me.Height - _StringSize.Height) / 2)
                Case ContentAlignment.MiddleRight
                    StringX = (Me.Width - _StringSize.Width)
                    StringY = CInt((Me.Height - _StringSize.Height) / 2)
                Case ContentAlignment.TopCenter
                    StringX = CInt((Me.Width - _StringSize.Width) / 2)
                    StringY = 5
                Case ContentAlignment.TopLeft
                    StringX = 5
                    StringY = 5
                Case ContentAlignment.TopRight
                    StringX = (Me.Width - _StringSize.Width)
                    StringY = 5
            End Select
            g.DrawString(Me.__TextOptions.Text, Me.__TextOptions.TextFont, _
                    _TextBrush, StringX, StringY)
            _TextBrush.Dispose()
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Private Sub Draw_Fill(ByRef g As Graphics)
        Dim _FillBrush As SolidBrush
        Try
            ' FromArgb(alpha, colour) keeps the RGB of FillColor and replaces its alpha. For
            ' example, AlphaBlend 128 on red gives half-transparent red.
            _FillBrush = New SolidBrush(Color.FromArgb(Me.AlphaBlend, Me.FillColor))
            Select Case Me.__Shape
                Case Shapes.Circle : g.FillEllipse(_FillBrush, Me.Rect_Points)
                Case Shapes.Rectangle : g.FillRectangle(_FillBrush, Me.Rect_Points)
                Case Shapes.Hexagon : g.FillPolygon(_FillBrush, Me.Hex_Points)
                Case Shapes.Triangle : g.FillPolygon(_FillBrush, Me.Tri_Points)
                Case Shapes.RoundedRectangle
            End Select
        Catch ex As Exception
            Throw ex
        Finally
            _FillBrush.Dispose()

        End Try
    End Sub
    Private Sub Draw_Gradient(ByRef g As Graphics)
        Dim _GradiantBrush As LinearGradientBrush, _GradiantRect As Rectangle
        Try
            ' Like the border gradient, the gradient spans the full control, so a shadow offset
            ' shifts the shape but not the colour ramp.
            _GradiantRect = New Rectangle(0, 0, Me.Width, Me.Height)
            _GradiantBrush = New LinearGradientBrush(_GradiantRect, Me.__GradiantOptions.StartColor, _
                Me.__GradiantOptions.EndColor, Me.__GradiantOptions.GradiantStyle)
            Select Case Me.__Shape
                Case Shapes.Circle : g.FillEllipse(_GradiantBrush, Me.Rect_Points)
                Case Shapes.Rectangle : g.FillRectangle(_GradiantBrush, Me.Rect_Points)
                Case Shapes.Hexagon : g.FillPolygon(_GradiantBrush, Me.Hex_Points)
                Case Shapes.Triangle : g.FillPolygon(_GradiantBrush, Me.Tri_Points)
                Case Shapes.RoundedRectangle
            End Select
        Catch ex As Exception
            Throw ex
        Finally
            _GradiantBrush.Dispose()
        End Try
    End Sub
    Private Sub Draw_Texture(ByRef g As Graphics)
        Dim _TextureImage As Image, _TextureBrush As TextureBrush
        If Not IsNothing(Me.__BackgroundTexture) Then
            Try
                ' Painting uses a copy of the bitmap, so disposing it in Finally leaves the
                ' BackgroundTexture object usable.
                _TextureImage = New Bitmap(Me.__BackgroundTexture)
                ' TextureBrush tiles the image from the Graphics origin, so the pattern stays
                ' aligned to the control and not to the shape's corner.
                _TextureBrush = New TextureBrush(_TextureImage)
                Select Case Me.__Shape
                    Case Shapes.Circle : g.FillEllipse(_TextureBrush, Me.Rect_Points)
                    Case Shapes.Rectangle : g.FillRectangle(_TextureBrush, Me.Rect_Points)
                    Case Shapes.Hexagon : g.FillPolygon(_TextureBrush, Me.Hex_Points)
                    Case Shapes.Triangle : g.FillPolygon(_TextureBrush, Me.Tri_Points)
                    Case Shapes.RoundedRectangle
                End Select
            Catch ex As Exception
                Throw ex
            Finally
                _TextureBrush.Dispose()
                _TextureImage.Dispose()
            End Try
        End If
    End Sub
    Private Sub Draw_Hatch(ByRef g As Graphics)
        Dim _HatchBrush As HatchBrush
        Try
            ' The hatch is drawn over the fill, gradient and texture layers. A transparent hatch
            ' background, as in the default options, lets those layers show between the lines.
            _HatchBrush = New HatchBrush(Me.__HatchOptions.HatchStyle, Me.__HatchOptions.PenColor, Me.__HatchOptions.BackColor)

            g.SmoothingMode = Me.SmoothMode
            Select Case Me.__Shape
                Case Shapes.Circle : g.FillEllipse(_HatchBrush, Me.Rect_Points)
                Case Shapes.Rectangle : g.FillRectangle(_HatchBrush, Me.Rect_Points)
                Case Shapes.Hexagon : g.FillPolygon(_HatchBrush, Me.Hex_Points)
                Case Shapes.Triangle : g.FillPolygon(_HatchBrush, Me.Tri_Points)
                Case Shapes.RoundedRectangle
            End Select
        Catch ex As Exception
            Throw ex
        Finally
            _HatchBrush.Dispose()
        End Try
    End Sub
    Private Sub Draw_Border3D(ByRef g As Graphics)
        ' A Flat style skips this routine. Otherwise only the Rectangle case draws a 3D frame
        ' along Rect_Points; the other shapes get no 3D border.
        If Me.__BorderOptions.BorderStyle <> Border3DStyle.Flat Then
            Try
                Select Case Me.Shape
                    Case Shapes.Rectangle
                        ControlPaint.DrawBorder3D(g, Me.Rect_Points, Me.__BorderOptions.BorderStyle)
                    Case Shapes.Circle
                    Case Shapes.Hexagon, Shapes.Triangle
                End Select
            Catch ex As Exception
                Throw ex
            End Try
        End If
    End Sub
    Private Sub Draw_Shadow(ByVal G As Graphics)
        Dim _ShadowBrush As SolidBrush
        Try
            ' A solid brush of ShadowColor; AlphaBlend is not applied, so the shadow's opacity
            ' comes only from ShadowColor's own alpha.
            _ShadowBrush = New SolidBrush(Me.ShadowOptions.ShadowColor)

            Select Case Me.__Shape
                ' Uses the shadow point sets filled in by CreateRegion, which lie ShadowWidth away
                ' from the shape's own points.
                Case Shapes.Circle : G.FillEllipse(_ShadowBrush, Me.Rect_Shadow_Points)
                Case Shapes.Hexagon : G.FillPolygon(_ShadowBrush, Me.Hex_Shadow_Points)
                Case Shapes.Rectangle : G.FillRectangle(_ShadowBrush, Me.Rect_Shadow_Points)
                Case Shapes.RoundedRectangle
                Case Shapes.Triangle : G.FillPolygon(_ShadowBrush, Me.Tri_Shadow_Points)
            End Select
        Catch ex As Exception
            Throw ex
        Finally
            _ShadowBrush.Dispose()
        End Try
    End Sub

    Function DrawRoundRect(ByVal g As Graphics)
    End Function
    Private Sub OnPropertyChange()
        ' Draws straight onto a Graphics from CreateGraphics, outside the paint cycle, instead of
        ' scheduling a repaint the way the setters do with Invalidate.
        Me.ReDrawControl(Me.CreateGraphics)
    End Sub
    Private Sub __ShadowOptions_PropertyChanged() Handles __ShadowOptions.PropertyChanged
        ' Each option handler repaints only when its layer is drawn, so a change to an unused
        ' option costs no repaint.
        If Me.__DrawShadow Then Me.Invalidate()
    End Sub
    Private Sub __GradiantOptions_PropertyChanged() Handles __GradiantOptions.PropertyChanged
        If Me.__DrawGradiant Then Me.Invalidate()
    End Sub
    Private Sub __HatchOptions_PropertyChanged() Handles __HatchOptions.PropertyChanged
        If Me.__DrawHatch Then Me.Invalidate()
    End Sub
    Private Sub __TextOptions_PropertyChanged() Handles __TextOptions.PropertyChanged
        If Me.__DrawText Then Me.Invalidate()
    End Sub
    Private Sub __BorderOptions_PropertyChanged() Handles __BorderOptions.PropertyChanged
        ' The border is drawn on every paint, so border changes always repaint.
        Me.Invalidate()
    End Sub
End Class
