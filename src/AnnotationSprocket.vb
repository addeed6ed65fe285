''' <summary>
''' Selects which values of a sprocket go into a drawing note. Each selected line is a label and the
''' name of the custom property ProcessCustomProperty writes, in quotes.
''' </summary>
<Serializable>
Public Class AnnotationSprocket
    ''' <summary>
    ''' Every selector starts True and gates exactly one row, so a new instance lists all ten rows.
    ''' </summary>
    <Category("Annotation Selector")> Public Property Number_of_Teeth As Boolean = True
    <Category("Annotation Selector")> Public Property Chain_Number As Boolean = True
    <Category("Annotation Selector")> Public Property Chain_Pitch As Boolean = True
    <Category("Annotation Selector")> Public Property Pitch_Diameter As Boolean = True
    <Category("Annotation Selector")> Public Property Roller_Diameter As Boolean = True
    <Category("Annotation Selector")> Public Property Sprocket_Width As Boolean = True
    <Category("Annotation Selector")> Public Property Number_of_Strands As Boolean = True
    <Category("Annotation Selector")> Public Property Series As Boolean = True
    <Category("Annotation Selector")> Public Property Pointed_Tooth As Boolean = True
    <Category("Annotation Selector")> Public Property Double_Pitch_Single_Duty As Boolean = True

    ''' <summary>
    ''' Passes an inline table straight to the shared builder; rows come out in table order, with
    ''' strHeader between each padded label and its quoted property name.
    ''' </summary>
    Public Function CreateAnnotationString(ByVal strHeader As String) As String
        ' Some labels differ from their property names: Roller Diameter: writes Diameter Roller,
        ' and Strands: and Double Pitch: write the longer names Number of Strands and Double Pitch
        ' Single Duty.
        Return AnnotationElliptical.AnnotationLines({{Number_of_Teeth, "Number of Teeth:", "Number of Teeth"}, {Chain_Number, "Chain Number:", "Chain Number"},
            {Chain_Pitch, "Chain Pitch:", "Chain Pitch"}, {Pitch_Diameter, "Pitch Diameter:", "Pitch Diameter"},
            {Roller_Diameter, "Roller Diameter:", "Diameter Roller"}, {Sprocket_Width, "Sprocket Width:", "Sprocket Width"},
            {Number_of_Strands, "Strands:", "Number of Strands"}, {Series, "Series:", "Series"},
            {Pointed_Tooth, "Pointed Tooth:", "Pointed Tooth"}, {Double_Pitch_Single_Duty, "Double Pitch:", "Double Pitch Single Duty"}}, strHeader)
    End Function
End Class
