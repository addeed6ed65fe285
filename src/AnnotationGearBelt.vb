''' <summary>
''' Selects which values of a synchronous belt pulley go into a drawing note, in the manner of
''' AnnotationSprocket.
''' </summary>
<Serializable>
Public Class AnnotationGearBelt
    <Category("Annotation Selector")> Public Property Number_of_Teeth As Boolean = True
    <Category("Annotation Selector")> Public Property Belt_Pitch As Boolean = True
    <Category("Annotation Selector")> Public Property Belt_Width As Boolean = True
    <Category("Annotation Selector")> Public Property Pitch_Diameter As Boolean = True
    <Category("Annotation Selector")> Public Property Flanged As Boolean = True

    Public Function CreateAnnotationString(ByVal strHeader As String) As String
        Return AnnotationElliptical.AnnotationLines({{Number_of_Teeth, "Number of Teeth:", "Number of Teeth"}, {Belt_Pitch, "Belt Pitch:", "Belt Pitch"},
            {Belt_Width, "Belt Width:", "Belt Width"}, {Pitch_Diameter, "Pitch Diameter:", "Pitch Diameter"},
            {Flanged, "Flanged:", "Flanged"}}, strHeader)
    End Function
End Class
