' Converts TextProperties to and from "text,font,color,alignment" text, and into the
' InstanceDescriptor the designer uses to write a call to its four-argument constructor. The font
' part is produced and read by the Font type converter, the color by ColorTranslator's HTML form,
' and the alignment by CStr and CType as the ContentAlignment number, so ConvertTo and ConvertFrom
' use matching forms. Any failure in either direction becomes an ArgumentException.
Imports System.ComponentModel, System.Drawing
Imports System.ComponentModel.Design.Serialization

Public Class TextPropertiesConverter
    Inherits ExpandableObjectConverter

    Public Overloads Overrides Function CanConvertFrom(ByVal context As ITypeDescriptorContext, _
                    ByVal sourceType As Type) As Boolean
        'check if a conversion is possible
        If sourceType Is GetType(String) Then

            Return True

        End If

        Return MyBase.CanConvertFrom(context, sourceType)

    End Function

    Public Overloads Overrides Function CanConvertTo(ByVal context As ITypeDescriptorContext, _
                    ByVal destinationType As Type) As Boolean
        If destinationType Is GetType(InstanceDescriptor) Or destinationType Is GetType(String) Then

            Return True

        End If

        Return MyBase.CanConvertTo(context, destinationType)

    End Function

    ''' <summary>
    ''' Parses "text,font,color,alignment". The text is the first part as is, so it must not contain
    ''' a comma; the font is all between it and the last two parts, as the font's own text holds
    ''' commas. Failures are rethrown as ArgumentException with the input.
    ''' </summary>
    Public Overloads Overrides Function ConvertFrom(ByVal context As ITypeDescriptorContext, _
                    ByVal culture As Globalization.CultureInfo, ByVal value As Object) As Object

        Dim s As String

        Try
            ' A value that is not a string fails this cast and ends as ArgumentException. A
            ' Nothing value skips the parsing, so the function returns Nothing.
            s = CType(value, String)

            If Not s Is Nothing Then

                s = s.Trim()

                ' Whitespace-only input goes to the base ConvertFrom, which throws
                ' NotSupportedException; that is rewrapped below as ArgumentException.
                If s.Length Then

                    If culture Is Nothing Then culture = Globalization.CultureInfo.CurrentCulture

                    'Parse string into souce array
                    Dim arvalue() As String = s.Split(","c)
                    ' Example: "Hi,Arial, 8.25pt,Red,32" splits into five parts, and the join
                    ' takes 5 - 3 = 2 parts from index 1, giving "Arial, 8.25pt", then "Red" and
                    ' "32". Input with fewer than four parts is left as it is and fails on the
                    ' indexing below.
                    If arvalue.Length > 4 Then arvalue = New String() {arvalue(0), _
                        String.Join(",", arvalue, 1, arvalue.Length - 3), arvalue(arvalue.Length - 2), arvalue(arvalue.Length - 1)}
                    Dim _Text As String = arvalue(0)
                    Dim _TextFont As Font
                    Dim _TextColor As Color
                    Dim _TextAlignment As ContentAlignment

                    'get the text font
                    If IsNothing(arvalue(1)) OrElse arvalue(1) = "" Then

                        ' An empty font part gives the Windows Forms default font.
                        _TextFont = Control.DefaultFont

                    Else

                        ' A font part that FontConverter cannot read throws here and ends as
                        ' ArgumentException with the input.
                        _TextFont = CType(New System.Drawing.FontConverter().ConvertFromString(arvalue(1)), System.Drawing.Font)

                    End If

                    'get the text color
                    If IsNothing(arvalue(2)) OrElse arvalue(2) = "" Then

                        ' ConvertTo writes Color.Empty as an empty part, so this branch lets that
                        ' value round-trip.
                        _TextColor = Color.Empty

                    Else

                        _TextColor = ColorTranslator.FromHtml(arvalue(2))


                    End If


                    'get the text alignment
                    If IsNothing(arvalue(3)) OrElse arvalue(3) = "" Then

                        ' The TopCenter default declared on TextProperties.
                        _TextAlignment = ContentAlignment.TopCenter

                    Else


                        ' CType parses the part as a number, so "32" gives MiddleCenter. A name
                        ' such as "MiddleCenter" fails and ends as ArgumentException.
                        _TextAlignment = CType(arvalue(3), ContentAlignment)


                    End If

                    Return New TextProperties(_Text, _TextFont, _TextColor, _TextAlignment)

                Else


                    Return MyBase.ConvertFrom(context, culture, value)

                End If

            End If

        Catch ex As Exception

            ' If the initial cast failed, s is still Nothing, and the message then shows only the
            ' prefix.
            Throw New ArgumentException("Invalid string for conversion - " & s)

        End Try

    End Function

    Public Overloads Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, _
                        ByVal culture As Globalization.CultureInfo, ByVal value As Object, _
                        ByVal destinationType As System.Type) As Object
        Dim props As TextProperties
        Dim ct As Type
        Dim ar() As Type
        Dim args() As Object
        Dim ci As System.Reflection.ConstructorInfo

        Try

            ' A value that is not TextProperties fails here and is rethrown as an
            ' ArgumentException with no message.
            props = CType(value, TextProperties)

            If destinationType Is GetType(InstanceDescriptor) Then

                ct = GetType(TextProperties)
                ar = New Type() {GetType(String), GetType(Font), GetType(Color), GetType(ContentAlignment)}
                ci = ct.GetConstructor(ar)
                ' The arguments follow the constructor's parameter order: text, font, color,
                ' alignment.
                args = New Object() {props.Text, props.TextFont, props.TextColor, props.TextAlignment}

                Return New InstanceDescriptor(ci, args)


            ElseIf destinationType Is GetType(String) Then

                If culture Is Nothing Then culture = Globalization.CultureInfo.CurrentCulture

                Dim sarvalue(3) As String

                sarvalue(0) = props.Text
                ' The Font type converter gives the same layout that ConvertFrom's FontConverter
                ' reads back, for example "Arial, 8.25pt", whose own comma is why ConvertFrom
                ' rejoins the middle parts.
                sarvalue(1) = System.ComponentModel.TypeDescriptor.GetConverter( _
                     GetType(System.Drawing.Font)).ConvertToString(props.TextFont)
                sarvalue(2) = ColorTranslator.ToHtml(props.TextColor)
                ' CStr gives the alignment's number, so TopCenter becomes "2", matching the CType
                ' parse in ConvertFrom.
                sarvalue(3) = CStr(props.TextAlignment)


                Return Join(sarvalue, ",")

            End If

            Return MyBase.ConvertTo(context, culture, value, destinationType)

        Catch ex As Exception

            Throw New ArgumentException()

        End Try

    End Function
End Class
