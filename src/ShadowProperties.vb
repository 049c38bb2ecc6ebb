Imports System.ComponentModel
''' <summary>
''' Holds the shadow colour, position and width. Every setter raises PropertyChanged whether or not
''' the value changed. ShapeEx handles that event and repaints only while DrawShadow is on.
''' </summary>
<TypeConverter(GetType(ShadowPropertiesConverter))> _
    Public Class ShadowProperties
    ''' <summary>
    ''' Assigns the backing fields directly rather than through the properties, so building an
    ''' instance never raises PropertyChanged.
    ''' </summary>
    Public Sub New(ByVal ShadowColor As Color, ByVal ShadowPosition As Shadowpositions, ByVal ShadowWidth As Short)
        With Me
            .__ShadowColor = ShadowColor
            .__ShadowPostion = ShadowPosition
            .__ShadowWidth = ShadowWidth
        End With
    End Sub
    ''' <summary>
    ''' Stored exactly as given; neither the constructor nor the setter checks the range, so zero or
    ''' negative widths are kept as they are.
    ''' </summary>
    Private __ShadowWidth As Short
    Private __ShadowColor As Color
    Private __ShadowPostion As Shadowpositions

    ''' <summary>
    ''' Has no arguments, so a handler cannot tell which of the three properties changed and must
    ''' re-read all of them.
    ''' </summary>
    Event PropertyChanged()

    ''' <summary>
    ''' The 5S literal is typed Short to match the property, so the designer can compare it to the
    ''' current value when deciding whether to serialize it.
    ''' </summary>
    <Browsable(True), _
    DefaultValue(5S), _
    Description("Set the border width for shadow"), _
    NotifyParentProperty(True)> _
    Public Property ShadowWidth() As Short
        Get
            Return Me.__ShadowWidth
        End Get
        Set(ByVal Value As Short)
            Me.__ShadowWidth = Value
            RaiseEvent PropertyChanged()
        End Set
    End Property

    <Browsable(True), _
    Description("Select the shadow color"), _
        NotifyParentProperty(True)> _
    Public Property ShadowColor() As Color
        Get
            Return Me.__ShadowColor
        End Get
        Set(ByVal Value As Color)
            Me.__ShadowColor = Value
            RaiseEvent PropertyChanged()
        End Set
    End Property

    ''' <summary>
    ''' NotifyParentProperty lets edits in the expanded grid row refresh the owning property's
    ''' entry.
    ''' </summary>
    <Browsable(True), _
    Description("Select the shadow position"), _
    DefaultValue(Shadowpositions.TopLeft), _
    NotifyParentProperty(True)> _
    Public Property ShadowPostion() As Shadowpositions
        Get
            Return __ShadowPostion
        End Get
        Set(ByVal Value As Shadowpositions)
            Me.__ShadowPostion = Value
            RaiseEvent PropertyChanged()
        End Set
    End Property
End Class
