''' <summary>
''' Bundles the pen color, background color and hatch pattern of a hatched fill into one value that
''' HatchPropertiesConverter turns to and from text and constructor code. Each property setter
''' raises the argument-free PropertyChanged after storing its value. The constructor sets all three
''' fields without raising it. None of the properties carries designer attributes.
''' </summary>
<ComponentModel.TypeConverter(GetType(HatchPropertiesConverter))> _
Public Class HatchProperties
    Event PropertyChanged()
    'property members
    Private __PenColor As Drawing.Color
    Private __BackColor As Drawing.Color
    Private __HatchStyle As Drawing2D.HatchStyle
    'property declarations
    Public Property PenColor() As Drawing.Color
        Get
            Return __PenColor
        End Get
        Set(ByVal value As Drawing.Color)
            __PenColor = value
            RaiseEvent PropertyChanged()
        End Set
    End Property
    Public Property BackColor() As Drawing.Color

        Get
            Return __BackColor
        End Get
        Set(ByVal value As Drawing.Color)
            __BackColor = value
            RaiseEvent PropertyChanged()
        End Set
    End Property
    Public Property HatchStyle() As Drawing2D.HatchStyle
        Get
            Return __HatchStyle
        End Get
        Set(ByVal value As Drawing2D.HatchStyle)
            __HatchStyle = value
            RaiseEvent PropertyChanged()
        End Set
    End Property
    'constructor
    Public Sub New(ByVal penColor As Drawing.Color, ByVal BackColor As Drawing.Color, ByVal HatchStyle As Drawing2D.HatchStyle)
        __PenColor = penColor
        __BackColor = BackColor
        __HatchStyle = HatchStyle
    End Sub
End Class
