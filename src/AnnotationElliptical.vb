''' <summary>
''' Selects which values of an elliptical gear go into a drawing note. Each selected line is a label
''' and the name of the custom property ProcessCustomProperty writes, in quotes.
''' </summary>
<Serializable>
Public Class AnnotationElliptical
    <Category("Annotation Selector")> Public Property Number_of_Teeth As Boolean = True
    <Category("Annotation Selector")> Public Property Diametral_Pitch As Boolean = True
    <Category("Annotation Selector")> Public Property Module_ As Boolean = True
    <Category("Annotation Selector")> Public Property Circular_Pitch As Boolean = True
    <Category("Annotation Selector")> Public Property Pressure_Angle As Boolean = True
    <Category("Annotation Selector")> Public Property Pitch_Radii As Boolean = True
    <Category("Annotation Selector")> Public Property Outside_Radii As Boolean = True
    <Category("Annotation Selector")> Public Property Pitch_Curve_Length As Boolean = True
    <Category("Annotation Selector")> Public Property Backlash As Boolean = True

    Public Function CreateAnnotationString(ByVal strHeader As String) As String
        Dim items(,) As Object = {{Number_of_Teeth, "Teeth:", "Number of Teeth"},
            {Diametral_Pitch, "Diametral Pitch:", "Diametral Pitch"}, {Module_, "Module:", "Module"},
            {Circular_Pitch, "Circular Pitch:", "Circular Pitch"}, {Pressure_Angle, "Pressure Angle:", "Pressure Angle"},
            {Pitch_Radii, "Major Pitch Radius:", "Major Pitch Radius"}, {Pitch_Radii, "Minor Pitch Radius:", "Minor Pitch Radius"},
            {Outside_Radii, "Major OD Radius:", "Major Outside Radius"}, {Outside_Radii, "Minor OD Radius:", "Minor Outside Radius"},
            {Pitch_Curve_Length, "Pitch Curve Length:", "Pitch Curve Length"}, {Backlash, "Backlash:", "Backlash"}}
        Return AnnotationLines(items, strHeader)
    End Function

    ''' <summary>The note builder of the annotation classes: one line per selected row of items (selector, label, property name), labels padded to 20.</summary>
    Friend Shared Function AnnotationLines(ByVal items(,) As Object, ByVal strHeader As String) As String
        Dim strText As String = ""
        For i As Integer = 0 To items.GetUpperBound(0)
            If CBool(items(i, 0)) Then strText &= CadCase(CStr(items(i, 1)).PadRight(20)) & strHeader & """" & CStr(items(i, 2)) & """" & vbNewLine
        Next
        Return strText
    End Function
End Class
