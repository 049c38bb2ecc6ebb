''' <summary>
''' Reads and writes HatchProperties as "pen,back,style" text and describes it as a call to its
''' three-argument constructor for designer code. Colors use ColorTranslator's HTML form. The style
''' is written and read as the enum's number, so Black, Transparent and Vertical give
''' "Black,Transparent,1". Any failure in either conversion is rethrown as ArgumentException, which
''' carries the input string only when reading.
''' </summary>
Friend Class HatchPropertiesConverter
    Inherits ComponentModel.ExpandableObjectConverter
    Public Overloads Overrides Function CanConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal sourceType As System.Type) As Boolean
        If sourceType Is GetType(String) Then
            Return True
        End If

        Return MyBase.CanConvertFrom(context, sourceType)
    End Function
    Public Overloads Overrides Function CanConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal destinationType As System.Type) As Boolean
        If destinationType Is GetType(System.ComponentModel.Design.Serialization.InstanceDescriptor) Or destinationType Is GetType(String) Then
            Return True
        End If

        Return MyBase.CanConvertTo(context, destinationType)
    End Function
    Public Overloads Overrides Function ConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object) As Object
        Dim s As String
        Try
            ' A value that is not a string fails this cast and ends as ArgumentException. A
            ' Nothing value skips the parsing, and the function then returns Nothing.
            s = CType(value, String)

            If Not s Is Nothing Then
                s = s.Trim()

                ' Whitespace-only input trims to length zero and goes to the base ConvertFrom.
                ' That throws NotSupportedException, so it too ends as ArgumentException below.
                If s.Length Then
                    If culture Is Nothing Then
                        culture = System.Globalization.CultureInfo.CurrentCulture
                    End If
                    'parse string into source array
                    Dim arValue() As String = s.Split(","c)
                    Dim backcolor, pencolor As Color
                    Dim hatchstyle As System.Drawing.Drawing2D.HatchStyle
                    'pen color
                    If IsNothing(arValue(0)) OrElse arValue(0) = "" Then
                        ' An empty first part, as in ",White,1", gives a black pen. Fewer than
                        ' three parts makes the indexing throw, and the Catch turns that into
                        ' ArgumentException.
                        pencolor = Color.Black
                    Else
                        pencolor = ColorTranslator.FromHtml(arValue(0))
                    End If
                    'parse background color
                    If IsNothing(arValue(1)) OrElse arValue(1) = "" Then
                        ' An empty second part leaves the background transparent.
                        backcolor = Color.Transparent
                    Else
                        backcolor = ColorTranslator.FromHtml(arValue(1))
                    End If
                    'parse hatchstyle 
                    If IsNothing(arValue(2)) OrElse arValue(2) = "" Then
                        ' An empty third part falls back to Horizontal.
                        hatchstyle = Drawing2D.HatchStyle.Horizontal
                    Else
                        ' CType from String to the enum parses a number, so "1" gives Vertical. A
                        ' name such as "Vertical" throws and ends as ArgumentException.
                        hatchstyle = CType(arValue(2), System.Drawing.Drawing2D.HatchStyle)
                    End If

                    'return object
                    Return New HatchProperties(pencolor, backcolor, hatchstyle)
                Else
                    Return MyBase.ConvertFrom(context, culture, value)
                End If

            End If

        Catch ex As Exception
            ' If the first cast failed, s is still Nothing, so the message shows only the prefix.
            Throw New ArgumentException("Invalid string for conversion - " & s)
        End Try

    End Function
    Public Overloads Overrides Function ConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object, ByVal destinationType As System.Type) As Object
        Dim props As HatchProperties
        Dim ci As Reflection.ConstructorInfo
        Dim ct As Type
        Dim ar() As Type
        Dim args() As Object

        Try
            ' A value of another type fails this cast and surfaces as an ArgumentException with no
            ' message. So does a NotSupportedException from the base converter for other target
            ' types.
            props = CType(value, HatchProperties)

            If destinationType Is GetType(System.ComponentModel.Design.Serialization.InstanceDescriptor) Then
                ct = GetType(HatchProperties)
                ar = New Type() {GetType(System.Drawing.Color), GetType(System.Drawing.Color), GetType(System.Drawing.Drawing2D.HatchStyle)}
                ci = ct.GetConstructor(ar)
                ' The order must match the (Color, Color, HatchStyle) constructor found above.
                args = New Object() {props.PenColor, props.BackColor, props.HatchStyle}
                Return New System.ComponentModel.Design.Serialization.InstanceDescriptor(ci, args)

            ElseIf destinationType Is GetType(String) Then

                If culture Is Nothing Then
                    culture = System.Globalization.CultureInfo.CurrentCulture
                End If

                Dim sarValue(2) As String
                sarValue(0) = System.Drawing.ColorTranslator.ToHtml(props.PenColor)
                sarValue(1) = System.Drawing.ColorTranslator.ToHtml(props.BackColor)
                ' CStr on the enum gives its number, not its name, which is the form that
                ' ConvertFrom's CType parses back.
                sarValue(2) = CStr(props.HatchStyle)
                Return Join(sarValue, ",")
            End If

            Return MyBase.ConvertTo(context, culture, value, destinationType)

        Catch ex As Exception
            Throw New ArgumentException()
        End Try

    End Function

End Class
