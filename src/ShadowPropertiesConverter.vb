''' <summary>
''' Reads and writes ShadowProperties as "color,position,width" text and describes it as a call to a
''' constructor taking a Color, a Shadowpositions and a Short. Position and width are written as
''' numbers by CStr and read back through CType, so "Gray,2,5" is the kind of text that round-trips.
''' The two capability checks show any exception in a message box and then return False. Failures in
''' the conversions themselves are rethrown as ArgumentException.
''' </summary>
Friend Class ShadowPropertiesConverter
    Inherits System.ComponentModel.ExpandableObjectConverter

    Public Overloads Overrides Function CanConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal sourceType As System.Type) As Boolean
        Try
            If sourceType Is GetType(String) Then
                Return True
            End If

            Return MyBase.CanConvertFrom(context, sourceType)
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try

    End Function

    Public Overloads Overrides Function CanConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal destinationType As System.Type) As Boolean
        Try
            If destinationType Is GetType(System.ComponentModel.Design.Serialization.InstanceDescriptor) Or _
                                                    destinationType Is GetType(String) Then
                Return True
            End If

            Return MyBase.CanConvertTo(context, destinationType)
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try

    End Function
    Public Overloads Overrides Function ConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object) As Object
        Dim s As String
        Try
            ' A value that is not a string fails this cast and ends as ArgumentException. A
            ' Nothing value skips the parsing, and the function then returns Nothing.
            s = CType(value, String)

            If Not s Is Nothing Then
                s = s.Trim()

                ' An empty or whitespace-only string goes to the base ConvertFrom, whose
                ' NotSupportedException is rethrown as ArgumentException below.
                If s.Length Then
                    If culture Is Nothing Then
                        culture = System.Globalization.CultureInfo.CurrentCulture
                    End If

                    ' No part has a default. Fewer than three parts throws on indexing, and an
                    ' empty position or width part fails its CType conversion.
                    Dim values() As String = s.Split(","c)
                    ' An empty first part gives Color.Empty rather than an error.
                    Dim shadowcolor As Drawing.Color = ColorTranslator.FromHtml(values(0))
                    ' CType parses the part as a number, so a member name in this place fails.
                    Dim position As Shadowpositions = CType(values(1), Shadowpositions)
                    ' The width must parse as a number within Short's range of -32768 to 32767.
                    ' For example, "40000" overflows and ends as ArgumentException.
                    Dim width As Short = CType(values(2), Short)
                    Return New ShadowProperties(shadowcolor, position, width)
                Else
                    Return MyBase.ConvertFrom(context, culture, value)
                End If
            End If
        Catch ex As Exception
            Throw New ArgumentException("Invalid string for conversion - " & s)
        End Try

    End Function

    Public Overloads Overrides Function ConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object, ByVal destinationType As System.Type) As Object
        Dim props As ShadowProperties
        Dim ci As Reflection.ConstructorInfo
        Dim ct As Type
        Dim ar() As Type
        Dim args() As Object
        Try
            props = CType(value, ShadowProperties)

            If destinationType Is GetType(System.ComponentModel.Design.Serialization.InstanceDescriptor) Then
                ct = GetType(ShadowProperties)
                ' These types must match the constructor's parameters exactly, because
                ' GetConstructor does not widen. If nothing matches, ci is Nothing.
                ar = New Type() {GetType(System.Drawing.Color), GetType(Shadowpositions), GetType(Short)}
                ci = ct.GetConstructor(ar)
                args = New Object() {props.ShadowColor, props.ShadowPostion, props.ShadowWidth}
                Return New System.ComponentModel.Design.Serialization.InstanceDescriptor(ci, args)

            ElseIf destinationType Is GetType(String) Then

                If culture Is Nothing Then
                    culture = System.Globalization.CultureInfo.CurrentCulture
                End If

                Dim sarValue(2) As String
                sarValue(0) = System.Drawing.ColorTranslator.ToHtml(props.ShadowColor)
                ' CStr writes the enum's number, which is what the CType in ConvertFrom expects; a
                ' width of 5 is written as "5".
                sarValue(1) = CStr(props.ShadowPostion)
                sarValue(2) = CStr(props.ShadowWidth)
                Return Join(sarValue, ",")
            End If

            Return MyBase.ConvertTo(context, culture, value, destinationType)

        Catch ex As Exception
            ' Any failure, including a wrong value type or the base converter's
            ' NotSupportedException, becomes an ArgumentException with no message.
            Throw New ArgumentException()
        End Try

    End Function

End Class
