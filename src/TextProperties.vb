' Holds a caption's text, font, color and alignment as one value. TextPropertiesConverter shows it
' expanded in a property grid, writes it as text and emits it as a four-argument constructor call.
' Each setter stores its value and raises PropertyChanged with no arguments, so listeners must
' reread every property. The constructor fills the fields without raising the event.
Imports System.ComponentModel, System.Drawing

<TypeConverter(GetType(TextPropertiesConverter))> _
Public Class TextProperties
    Event PropertyChanged()
    Private __Text As String
    Private __TextFont As Font
    Private __TextColor As Color
    Private __TextAlignment As ContentAlignment

    ''' <summary>
    ''' These constants feed the DefaultValue attributes below. They tell the designer when a value
    ''' can be skipped or reset, but they do not initialize the fields, whose first values come from
    ''' the constructor arguments.
    ''' </summary>
    Private Const DEFAULT__TEXT As String = ""
    Private Const DEFAULT__TEXT_ALIGNMENT As ContentAlignment = ContentAlignment.TopCenter

    'property declaration

    <DefaultValue(DEFAULT__TEXT), Browsable(True), NotifyParentProperty(True), _
        Description("Set the text")> _
    Public Property Text() As String
        Get
            Return __Text
        End Get
        Set(ByVal value As String)
            __Text = value
            RaiseEvent PropertyChanged()
        End Set
    End Property

    <Browsable(True), NotifyParentProperty(True), _
        Description("Set the text font")> _
    Public Property TextFont() As Font
        Get
            Return __TextFont
        End Get
        Set(ByVal value As Font)
            ' The Font reference is stored as passed, so the caller and this instance hold the
            ' same Font object.
            __TextFont = value
            RaiseEvent PropertyChanged()
        End Set
    End Property

    <Browsable(True), NotifyParentProperty(True), _
        Description("Set the text color")> _
    Public Property TextColor() As Color
        Get
            Return __TextColor
        End Get
        Set(ByVal value As Color)
            __TextColor = value
            RaiseEvent PropertyChanged()
        End Set
    End Property

    <Browsable(True), NotifyParentProperty(True), _
        DefaultValue(DEFAULT__TEXT_ALIGNMENT), _
        Description("Set the text alignment")> _
    Public Property TextAlignment() As ContentAlignment
        Get
            Return __TextAlignment
        End Get
        Set(ByVal value As ContentAlignment)
            __TextAlignment = value
            RaiseEvent PropertyChanged()
        End Set
    End Property

    'constructor
    Public Sub New(ByVal Text As String, ByVal TextFont As Font, ByVal TextColor As Color, _
                    ByVal TextAlignment As ContentAlignment)
        Try
            __Text = Text

            __TextFont = TextFont

            __TextColor = TextColor

            __TextAlignment = TextAlignment

        Catch ex As Exception
            Throw New ArgumentException()
        End Try

    End Sub
End Class
