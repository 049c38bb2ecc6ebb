Imports System.ComponentModel
Imports System.ComponentModel.Design.Serialization

''' <summary>
''' The options objects' type converters, as the property grid and the designer call them.
''' </summary>
Public Class ConverterTests
    ''' <summary>
    ''' Each public property's name and value, to compare two options objects.
    ''' </summary>
    Private Shared Function Describe(ByVal Options As Object) As String
        ' Joins Name=Value; for every public property, with values turned to text by
        ' Convert.ToString, so Colors and Fonts are compared by their ToString text rather than by
        ' reference; two objects describe alike when each property's text matches.
        Dim Text As String = ""
        For Each Member As Reflection.PropertyInfo In Options.GetType().GetProperties()
            Text &= Member.Name & "=" & Convert.ToString(Member.GetValue(Options, Nothing)) & ";"
        Next
        Return Text
    End Function

    <Test> Public Sub EachTextFormIsWrittenAndReadBack()
        ' The hatch style and text alignment are written as enum numbers (HatchStyle.Cross is 4,
        ' ContentAlignment.MiddleCenter 32), the gradient mode by name, and the shadow position as
        ' 2 for BottomLeft, its place in Shadowpositions.
        Dim Expected As New Dictionary(Of Object, String) From {
            {New GradiantProperties(Color.Red, Color.Blue, Drawing2D.LinearGradientMode.Vertical), "Red,Blue,Vertical"},
            {New HatchProperties(Color.Red, Color.Blue, Drawing2D.HatchStyle.Cross), "Red,Blue,4"},
            {New ShadowProperties(Color.Red, Shadowpositions.BottomLeft, 6), "Red,2,6"},
            {New TextProperties("Hi", New Font("DejaVu Sans", 12, FontStyle.Bold), Color.Red, ContentAlignment.MiddleCenter), Nothing}}
        For Each Pair As KeyValuePair(Of Object, String) In Expected
            Dim Converter As TypeConverter = TypeDescriptor.GetConverter(Pair.Key)
            Dim Text As String = Converter.ConvertToString(Pair.Key)
            ' Nothing marks the TextProperties entry: its middle part is the font's text, which
            ' itself holds commas, so only the text at each end is checked.
            If Pair.Value Is Nothing Then
                Assert.That(Text.StartsWith("Hi,") AndAlso Text.EndsWith(",Red,32"), Text)
            Else
                Assert.AreEqual(Pair.Value, Text)
            End If
            ' Reading the written text back must give an object whose every property matches the
            ' original.
            Assert.AreEqual(Describe(Pair.Key), Describe(Converter.ConvertFromString(Text)), Text)
        Next
    End Sub

    <Test> Public Sub EmptyTextPartsGiveTheDeclaredDefaults()
        ' The empty second and fourth parts stand for the font and the alignment; ",," leaves all
        ' three hatch parts empty.
        Dim Text As TextProperties = CType(TypeDescriptor.GetConverter(GetType(TextProperties)).ConvertFromString("Hi,,Red,"), TextProperties)
        Assert.AreEqual(ContentAlignment.TopCenter, Text.TextAlignment)
        Assert.AreEqual(Control.DefaultFont, Text.TextFont)
        Dim Hatch As HatchProperties = CType(TypeDescriptor.GetConverter(GetType(HatchProperties)).ConvertFromString(",,"), HatchProperties)
        Assert.AreEqual(Describe(New HatchProperties(Color.Black, Color.Transparent, Drawing2D.HatchStyle.Horizontal)), Describe(Hatch))
    End Sub

    <Test> Public Sub UnreadableTextGivesAnErrorAndNoObject()
        ' Each text fails in one way: too few parts, an enum or colour name that does not parse, a
        ' number that does not parse, or a shadow width of 99999.
        Dim Unreadable As New Dictionary(Of String, Type) From {
            {"Red,Blue", GetType(GradiantProperties)}, {"Red,Blue,Sideways", GetType(GradiantProperties)},
            {"Red,nocolour,Vertical", GetType(GradiantProperties)},
            {"Red,Yellow", GetType(HatchProperties)}, {"Red,Yellow,x", GetType(HatchProperties)},
            {"Red,2", GetType(ShadowProperties)}, {"Red,2,99999", GetType(ShadowProperties)}, {"nocolour,2,6", GetType(ShadowProperties)},
            {"Hi,Red,2", GetType(TextProperties)}, {"Hi,DejaVu Sans, 12pt,Red,x", GetType(TextProperties)}}
        For Each Pair As KeyValuePair(Of String, Type) In Unreadable
            Dim Converter As TypeConverter = TypeDescriptor.GetConverter(Pair.Value)
            ' Catch(Of Exception) accepts any exception type, so the test does not fix which one
            ' the converter throws; the message names the type and the text.
            Assert.Catch(Of Exception)(Sub() Converter.ConvertFromString(Pair.Key), Pair.Value.Name & " " & Pair.Key)
        Next
    End Sub

    <Test> Public Sub EachDesignerDescriptorRebuildsAnEqualObject()
        ' BorderProperties is listed here but not in the text tests.
        Dim Options() As Object = {
            New GradiantProperties(Color.Red, Color.Blue, Drawing2D.LinearGradientMode.Vertical),
            New HatchProperties(Color.Red, Color.Blue, Drawing2D.HatchStyle.Cross),
            New ShadowProperties(Color.Red, Shadowpositions.BottomLeft, 6),
            New TextProperties("Hi", New Font("DejaVu Sans", 12), Color.Red, ContentAlignment.MiddleCenter),
            New BorderProperties(3, Color.Red, True, Drawing2D.DashStyle.Dot, Border3DStyle.Raised, Color.Green, Color.Blue, Drawing2D.LinearGradientMode.Vertical)}
        For Each Original As Object In Options
            Dim Converter As TypeConverter = TypeDescriptor.GetConverter(Original)
            Assert.That(Converter.CanConvertTo(GetType(InstanceDescriptor)), Original.GetType().Name)
            Dim Descriptor As InstanceDescriptor = CType(Converter.ConvertTo(Original, GetType(InstanceDescriptor)), InstanceDescriptor)
            ' Invoke calls the constructor that the descriptor names, with its argument array.
            Assert.AreEqual(Describe(Original), Describe(Descriptor.Invoke()))
        Next
    End Sub

    <Test> Public Sub FillColorIsWrittenOnlyWhenItDiffersFromItsDefault()
        Dim Shape As New ShapeEx()
        ' The designer does not write a new control's FillColor, but it does once Black is set.
        Assert.IsFalse(Shape.ShouldSerializeFillColor())
        Shape.FillColor = Color.Black
        Assert.IsTrue(Shape.ShouldSerializeFillColor())
    End Sub
End Class
