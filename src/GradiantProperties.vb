' Holds the start color, end color and direction of a linear gradient as one value that a property
' grid shows expanded; GradiantPropertiesConverter turns it to and from text and into constructor
' code. Each property setter stores its value and then raises PropertyChanged, so a listener can
' redraw after any single change. The constructor fills the fields directly and raises nothing.
Option Strict On
Option Explicit On

Imports System.ComponentModel, System.Drawing

<TypeConverter(GetType(GradiantPropertiesConverter))> _
Public Class GradiantProperties

    ''' <summary>
    ''' The event carries no arguments, so a handler learns only that something changed and must
    ''' read back all three properties.
    ''' </summary>
    Event PropertyChanged()

    Private __StartColor As Drawing.Color
    Private __EndColor As Drawing.Color
    Private __GradiantStyle As System.Drawing.Drawing2D.LinearGradientMode

    'property declaration
    <Browsable(True), NotifyParentProperty(True), Description("Select the starting color for gradiant")> _
    Public Property StartColor() As Drawing.Color
        Get
            Return __StartColor
        End Get
        Set(ByVal value As Drawing.Color)
            __StartColor = value
            RaiseEvent PropertyChanged()
        End Set
    End Property
    <Browsable(True), NotifyParentProperty(True), Description("Select the end color for gradiant")> _
    Public Property EndColor() As Drawing.Color
        Get
            Return __EndColor
        End Get
        Set(ByVal value As Drawing.Color)
            __EndColor = value
            RaiseEvent PropertyChanged()
        End Set
    End Property
    ''' <summary>
    ''' DefaultValue only tells the designer when it can bold, reset or skip the value; it does not
    ''' set the field, whose first value comes from the constructor argument.
    ''' </summary>
    <Browsable(True), NotifyParentProperty(True), DefaultValue(Drawing2D.LinearGradientMode.Horizontal), Description("Select the gradiant style")> _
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
    Public Sub New(ByVal Start_Color As Drawing.Color, ByVal End_Color As Drawing.Color, ByVal Options As Drawing2D.LinearGradientMode)
        __StartColor = Start_Color
        __EndColor = End_Color
        __GradiantStyle = Options

    End Sub

End Class
