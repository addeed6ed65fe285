''' <summary>
''' Selects which values of an Acme screw and nut go into a drawing note. Each selected line is a
''' label and the name of the custom property ProcessCustomProperty writes, in quotes.
''' </summary>
<Serializable>
Public Class AnnotationACME
    <Category("Annotation Selector")> Public Property ACME_Class As Boolean = True
    <Category("Annotation Selector")> Public Property Pitch As Boolean = True
    <Category("Annotation Selector")> Public Property Number_of_Starts As Boolean = True
    <Category("Annotation Selector")> Public Property Hand_Direction As Boolean = True
    <Category("Annotation Selector")> Public Property Pitch_Diameter As Boolean = True
    <Category("Annotation Selector")> Public Property Screw_Limits As Boolean = True
    <Category("Annotation Selector")> Public Property Nut_Limits As Boolean = True

    Public Function CreateAnnotationString(ByVal strHeader As String) As String
        Dim items(,) As Object = {{ACME_Class, "Class:", "ACME Class"}, {Pitch, "Threads per Inch:", "Pitch"},
            {Number_of_Starts, "Starts:", "Number of Starts"}, {Hand_Direction, "Hand:", "Hand Direction"},
            {Pitch_Diameter, "Pitch Diameter:", "Pitch Diameter"},
            {Screw_Limits, "Major Dia Max Ext:", "Major Diameter Max Ext"}, {Screw_Limits, "Major Dia Min Ext:", "Major Diameter Min Ext"},
            {Screw_Limits, "Pitch Dia Max Ext:", "Pitch Diameter Max Ext"}, {Screw_Limits, "Pitch Dia Min Ext:", "Pitch Diameter Min Ext"},
            {Screw_Limits, "Minor Dia Max Ext:", "Minor Diameter Max Ext"}, {Screw_Limits, "Minor Dia Min Ext:", "Minor Diameter Min Ext"},
            {Nut_Limits, "Major Dia Min Int:", "Major Diameter Min Int"}, {Nut_Limits, "Major Dia Max Int:", "Major Diameter Max Int"},
            {Nut_Limits, "Pitch Dia Min Int:", "Pitch Diameter Min Int"}, {Nut_Limits, "Pitch Dia Max Int:", "Pitch Diameter Max Int"},
            {Nut_Limits, "Minor Dia Min Int:", "Minor Diameter Min Int"}, {Nut_Limits, "Minor Dia Max Int:", "Minor Diameter Max Int"}}
        Return AnnotationElliptical.AnnotationLines(items, strHeader)
    End Function
End Class
