''' <summary>
''' Lets the designer read and write GradiantProperties as one line of text, and emit it as a call
''' to its three-argument constructor. The text is "start,end,style": colors go through
''' ColorTranslator's HTML form and the style through the enum, so Red, Blue and Vertical give
''' "Red,Blue,Vertical". The members of value are read late-bound by name, so value must expose
''' StartColor, EndColor and GradiantStyle.
''' </summary>
Friend Class GradiantPropertiesConverter
    Inherits System.ComponentModel.ExpandableObjectConverter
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
        Dim str As String = CStr(value)

        If Not IsDBNull(str) Then
            Dim arValue() As String = str.Split(","c)
            ' Fewer than three comma parts throws IndexOutOfRangeException. Enum.Parse accepts
            ' either a member name or its number, so "Vertical" and "1" both read back.
            Return New GradiantProperties(ColorTranslator.FromHtml(arValue(0)), ColorTranslator.FromHtml(arValue(1)), CType([Enum].Parse(GetType(Drawing2D.LinearGradientMode), arValue(2)), Drawing2D.LinearGradientMode))
        End If

        Return MyBase.ConvertFrom(context, culture, value)
    End Function
    Public Overloads Overrides Function ConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object, ByVal destinationType As System.Type) As Object
        Dim ct As System.Type
        Dim ar() As System.Type
        Dim args() As Object

        If destinationType Is GetType(System.ComponentModel.Design.Serialization.InstanceDescriptor) Then

            ct = GetType(GradiantProperties)
            ar = New System.Type() {GetType(System.Drawing.Color), GetType(System.Drawing.Color), GetType(System.Drawing.Drawing2D.LinearGradientMode)}
            Dim ci As System.Reflection.ConstructorInfo = ct.GetConstructor(ar)
            ' The order must match the constructor looked up above, because the InstanceDescriptor
            ' becomes a call with these values in this order.
            args = New Object() {value.startcolor, value.endcolor, value.gradiantstyle}

            Return New System.ComponentModel.Design.Serialization.InstanceDescriptor(ci, args)

        ElseIf destinationType Is GetType(String) Then

            ' Named colors are written by name and others as #RRGGBB from red, green and blue
            ' only. The boxed style formats as its member name, which Enum.Parse in ConvertFrom
            ' reads back.
            Return String.Format("{0},{1},{2}", ColorTranslator.ToHtml(value.startcolor), _
                ColorTranslator.ToHtml(value.endcolor), value.gradiantstyle)
        End If

        Return MyBase.ConvertTo(context, culture, value, destinationType)
    End Function
End Class
