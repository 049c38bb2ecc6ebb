Imports System.ComponentModel
Imports System.ComponentModel.Design.Serialization

''' <summary>
''' Lets the property grid expand BorderProperties, and the designer write it as a call of its
''' eight-argument constructor. It has no text form.
''' </summary>
Friend Class BorderPropertiesConverter
    Inherits ExpandableObjectConverter

    ''' <summary>
    ''' The designer's code serializer asks for an InstanceDescriptor; any other destination falls
    ''' back to ExpandableObjectConverter, which also supplies the grid's expandable sub-properties.
    ''' </summary>
    Public Overloads Overrides Function CanConvertTo(ByVal context As ITypeDescriptorContext, ByVal destinationType As Type) As Boolean
        If destinationType Is GetType(InstanceDescriptor) Then
            Return True
        End If

        Return MyBase.CanConvertTo(context, destinationType)
    End Function

    Public Overloads Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As Globalization.CultureInfo, ByVal value As Object, ByVal destinationType As Type) As Object
        If destinationType Is GetType(InstanceDescriptor) Then
            ' CType throws InvalidCastException when value is not a BorderProperties.
            Dim props As BorderProperties = CType(value, BorderProperties)
            ' Must equal the BorderProperties constructor signature.
            Dim ar() As Type = New Type() {GetType(Integer), GetType(Color), GetType(Boolean), GetType(Drawing2D.DashStyle), _
                GetType(Border3DStyle), GetType(Color), GetType(Color), GetType(Drawing2D.LinearGradientMode)}
            ' Each argument sits at the same index as its type in ar, so Invoke on the descriptor
            ' passes BorderWidth first and GradiantStyle last.
            Dim args() As Object = New Object() {props.BorderWidth, props.BorderColor, props.BorderGradiant, props.BorderDashStyle, _
                props.BorderStyle, props.StartColor, props.EndColor, props.GradiantStyle}
            ' GetConstructor looks up the public constructor whose parameter types match ar
            ' exactly and in order.
            Return New InstanceDescriptor(GetType(BorderProperties).GetConstructor(ar), args)
        End If

        ' This includes String, which the base converter handles.
        Return MyBase.ConvertTo(context, culture, value, destinationType)
    End Function
End Class
