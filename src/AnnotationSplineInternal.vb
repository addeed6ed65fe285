''' <summary>
''' Selects which values of an internal spline go into a drawing note. Each selected line is a label
''' and, in quotes, the custom property name ProcessCustomProperty writes. A legacy note keeps to the
''' inch drawing data (no DIN, JIS or gage values).
''' </summary>
<Serializable>
Public Class AnnotationSplineInternal
    ''' <summary>
    ''' Every selector starts True, but in a legacy note the rows gated by blnNotLegacy add nothing
    ''' even when their selector is set.
    ''' </summary>
    <Category("Annotation Selector")> Public Property Number_of_Teeth As Boolean = True
    <Category("Annotation Selector")> Public Property Spline_Pitch As Boolean = True
    <Category("Annotation Selector")> Public Property Module_ As Boolean = True
    <Category("Annotation Selector")> Public Property Pressure_Angle As Boolean = True
    <Category("Annotation Selector")> Public Property Standard As Boolean = True
    <Category("Annotation Selector")> Public Property Pitch_Diameter As Boolean = True
    <Category("Annotation Selector")> Public Property Base_Diameter As Boolean = True
    <Category("Annotation Selector")> Public Property Major_Diameter As Boolean = True
    <Category("Annotation Selector")> Public Property Form_Diameter As Boolean = True
    <Category("Annotation Selector")> Public Property Minor_Diameter As Boolean = True
    ''' <summary>
    ''' Space_Width has the place the tooth thickness selector has in the external note, and gates
    ''' four rows: actual maximum, effective minimum, actual minimum and effective maximum space
    ''' width.
    ''' </summary>
    <Category("Annotation Selector")> Public Property Space_Width As Boolean = True
    ''' <summary>
    ''' The measurement rows here are between pins; the gage row still writes the over-pins property
    ''' name Measurement Over Pins GoNoGo.
    ''' </summary>
    <Category("Annotation Selector")> Public Property Pin_Measurement As Boolean = True
    <Category("Annotation Selector")> Public Property Chordal_Measurement As Boolean = True
    ''' <summary>
    ''' Fillet_and_Corner gates the minimum fillet radius and the corner clearance.
    ''' </summary>
    <Category("Annotation Selector")> Public Property Fillet_and_Corner As Boolean = True
    <Category("Annotation Selector")> Public Property Classes As Boolean = True
    ''' <summary>
    ''' Clearances gates the form clearance in every note, but the blank diameter only when the note
    ''' is not legacy.
    ''' </summary>
    <Category("Annotation Selector")> Public Property Clearances As Boolean = True
    <Category("Annotation Selector")> Public Property Designation As Boolean = True
    <Category("Annotation Selector")> Public Property DIN_Tolerances As Boolean = True
    <Category("Annotation Selector")> Public Property GoNoGo_Gage As Boolean = True

    ''' <summary>
    ''' Builds the row table from the current selectors and hands it to
    ''' AnnotationElliptical.AnnotationLines, which writes each row whose first column is True, in
    ''' table order.
    ''' </summary>
    Public Function CreateAnnotationStringINT(ByVal strHeader As String, ByVal blnLegacyGearTrax As Boolean) As String
        ' Worked out once, so a gated row is selector And blnNotLegacy, which is True only for a
        ' selected row in a note that is not legacy.
        Dim blnNotLegacy As Boolean = Not blnLegacyGearTrax
        ' With every selector True the table gives 41 lines, and 27 in a legacy note, where 14
        ' rows drop out: module, fit class, blank diameter, the seven DIN values, the two JIS
        ' classes and the two gage values. The label Ae: writes the property named As, and Between
        ' Pins Eff: writes Measurement Between Pins Eff Max.
        Dim items(,) As Object = {{Designation, "Designation:", "Designation"}, {Number_of_Teeth, "Teeth:", "Number of Teeth"},
            {Spline_Pitch, "Spline Pitch:", "Spline Pitch"}, {Module_ And blnNotLegacy, "Module:", "Module"},
            {Pressure_Angle, "Pressure Angle:", "Pressure Angle"}, {Standard, "Standard:", "Standard"}, {Standard, "Root and Fit:", "Root and Fit"},
            {Pitch_Diameter, "Pitch Diameter:", "Pitch Diameter"}, {Base_Diameter, "Base Diameter:", "Base Diameter"},
            {Major_Diameter, "Major Dia Max:", "Diameter Major Maximum"}, {Major_Diameter, "Major Dia Min:", "Diameter Major Minimum"},
            {Form_Diameter, "Form Diameter:", "Diameter True Involute Form"},
            {Minor_Diameter, "Minor Dia Max:", "Diameter Minor Maximum"}, {Minor_Diameter, "Minor Dia Min:", "Diameter Minor Minimum"},
            {Space_Width, "Max Actual:", "Space Width Actual Maximum"}, {Space_Width, "Min Effective:", "Space Width Effective Minimum"},
            {Space_Width, "Min Actual:", "Space Width Actual Minimum"}, {Space_Width, "Max Effective:", "Space Width Effective Maximum"},
            {Pin_Measurement, "Pin Diameter:", "Pin Diameter"}, {Pin_Measurement, "Between Pins Max:", "Measurement Between Pins Act Max"},
            {Pin_Measurement, "Between Pins Min:", "Measurement Between Pins Act Min"}, {Pin_Measurement, "Between Pins Eff:", "Measurement Between Pins Eff Max"},
            {Chordal_Measurement, "Span Max/Min:", "Chordal Measurement"}, {Chordal_Measurement, "Span Spaces:", "Chordal Measurement Teeth to Gage Over"},
            {Fillet_and_Corner, "Fillet Radius Min:", "Fillet Radius Minimum"}, {Fillet_and_Corner, "Corner Clearance:", "Corner Clearance"},
            {Classes, "Tolerance Class:", "Tolerance Class"}, {Classes And blnNotLegacy, "Fit Class:", "Spline Fit Class"},
            {Clearances, "Form Clearance:", "Form Clearance"}, {Clearances And blnNotLegacy, "Blank Diameter:", "Blank Diameter"},
            {DIN_Tolerances And blnNotLegacy, "Tolerance Grade:", "Tolerance Grade"}, {DIN_Tolerances And blnNotLegacy, "Deviation:", "Deviation"},
            {DIN_Tolerances And blnNotLegacy, "Making (DIN):", "Manufacturing Method DIN"}, {DIN_Tolerances And blnNotLegacy, "Ae:", "As"},
            {DIN_Tolerances And blnNotLegacy, "Tact:", "Tact"}, {DIN_Tolerances And blnNotLegacy, "Teff:", "Teff"}, {DIN_Tolerances And blnNotLegacy, "TG:", "TG"},
            {Classes And blnNotLegacy, "Tol Class JIS:", "Tolerance Class JIS"}, {Classes And blnNotLegacy, "Fit Class JIS:", "Spline Fit Class JIS"},
            {GoNoGo_Gage And blnNotLegacy, "Gage Pin Diameter:", "Pin Diameter GoNoGo"}, {GoNoGo_Gage And blnNotLegacy, "Gage Over Pins:", "Measurement Over Pins GoNoGo"}}
        ' Every label here is shorter than 20 characters, so each one is padded before strHeader;
        ' with nothing selected the note is empty.
        Return AnnotationElliptical.AnnotationLines(items, strHeader)
    End Function
End Class
