Imports System.ComponentModel

''' <summary>
''' Holds the border's width, colour, dash style and 3D style, and the colours and style of its
''' gradient, used while BorderGradiant is True. Every setter raises PropertyChanged; ShapeEx
''' handles it and repaints.
''' </summary>
<TypeConverter(GetType(BorderPropertiesConverter))> _
Public Class BorderProperties
    ''' <summary>
    ''' Carries no arguments, so a handler learns that some border value changed but not which one;
    ''' each setter raises it after storing, even when the new value equals the old.
    ''' </summary>
    Event PropertyChanged()

    Private __BorderWidth As Integer
    Private __BorderColor As Color
    Private __BorderGradiant As Boolean
    Private __BorderDashStyle As Drawing2D.DashStyle
    Private __BorderStyle As Border3DStyle
    Private __StartColor As Color
    Private __EndColor As Color
    Private __GradiantStyle As Drawing2D.LinearGradientMode

    ''' <summary>
    ''' NotifyParentProperty(True) makes the property grid refresh the parent BorderOptions entry
    ''' when this sub-property is edited; Description is the help text the grid shows beneath it.
    ''' </summary>
    <Browsable(True), NotifyParentProperty(True), Description("Set the border width")> _
    Public Property BorderWidth() As Integer
        Get
            Return __BorderWidth
        End Get
        Set(ByVal value As Integer)
            ' No range check: zero or a negative width is stored as given.
            __BorderWidth = value
            RaiseEvent PropertyChanged()
        End Set
    End Property
    <Browsable(True), NotifyParentProperty(True), Description("Select the border color")> _
    Public Property BorderColor() As Color
        Get
            Return __BorderColor
        End Get
        Set(ByVal value As Color)
            __BorderColor = value
            RaiseEvent PropertyChanged()
        End Set
    End Property
    ''' <summary>
    ''' The tests expect True with a Horizontal GradiantStyle to colour the border from StartColor
    ''' at its left edge to EndColor at its right.
    ''' </summary>
    <Browsable(True), NotifyParentProperty(True), Description("Set True to draw the border with a gradiant")> _
    Public Property BorderGradiant() As Boolean
        Get
            Return __BorderGradiant
        End Get
        Set(ByVal value As Boolean)
            __BorderGradiant = value
            RaiseEvent PropertyChanged()
        End Set
    End Property
    ''' <summary>
    ''' Any DashStyle value is stored; the tests expect Dash to let the fill show through between
    ''' dashes along the top edge.
    ''' </summary>
    <Browsable(True), NotifyParentProperty(True), Description("Select the border dash style")> _
    Public Property BorderDashStyle() As Drawing2D.DashStyle
        Get
            Return __BorderDashStyle
        End Get
        Set(ByVal value As Drawing2D.DashStyle)
            __BorderDashStyle = value
            RaiseEvent PropertyChanged()
        End Set
    End Property
    ''' <summary>
    ''' A Windows Forms Border3DStyle, independent of the dash pattern in BorderDashStyle; the tests
    ''' expect Raised to change the outermost pixel column compared with Flat.
    ''' </summary>
    <Browsable(True), NotifyParentProperty(True), Description("Select the 3D border style")> _
    Public Property BorderStyle() As Border3DStyle
        Get
            Return __BorderStyle
        End Get
        Set(ByVal value As Border3DStyle)
            __BorderStyle = value
            RaiseEvent PropertyChanged()
        End Set
    End Property
    ''' <summary>
    ''' StartColor, EndColor and GradiantStyle are kept while BorderGradiant is False, so turning
    ''' the gradient on again brings back the last colours.
    ''' </summary>
    <Browsable(True), NotifyParentProperty(True), Description("Select the starting color for gradiant")> _
    Public Property StartColor() As Color
        Get
            Return __StartColor
        End Get
        Set(ByVal value As Color)
            __StartColor = value
            RaiseEvent PropertyChanged()
        End Set
    End Property
    <Browsable(True), NotifyParentProperty(True), Description("Select the end color for gradiant")> _
    Public Property EndColor() As Color
        Get
            Return __EndColor
        End Get
        Set(ByVal value As Color)
            __EndColor = value
            RaiseEvent PropertyChanged()
        End Set
    End Property
    <Browsable(True), NotifyParentProperty(True), Description("Select the gradiant style")> _
    Public Property GradiantStyle() As Drawing2D.LinearGradientMode
        Get
            Return __GradiantStyle
        End Get
        Set(ByVal value As Drawing2D.LinearGradientMode)
            __GradiantStyle = value
            RaiseEvent PropertyChanged()
        End Set
    End Property
    'constructor
    Public Sub New(ByVal BorderWidth As Integer, ByVal BorderColor As Color, ByVal BorderGradiant As Boolean, _
                    ByVal BorderDashStyle As Drawing2D.DashStyle, ByVal BorderStyle As Border3DStyle, _
                    ByVal StartColor As Color, ByVal EndColor As Color, ByVal GradiantStyle As Drawing2D.LinearGradientMode)
        ' Argument order must match the type array in BorderPropertiesConverter.ConvertTo.
        __BorderWidth = BorderWidth
        ' Fields are assigned directly rather than through the properties, so constructing an
        ' instance raises no PropertyChanged.
        __BorderColor = BorderColor
        __BorderGradiant = BorderGradiant
        __BorderDashStyle = BorderDashStyle
        __BorderStyle = BorderStyle
        __StartColor = StartColor
        __EndColor = EndColor
        __GradiantStyle = GradiantStyle
    End Sub
End Class
