''' <summary>
''' Selects which values of an external spline go into a drawing note. Each selected line is a label
''' and, in quotes, the custom property name ProcessCustomProperty writes. A legacy note keeps to the
''' inch drawing data (no DIN, JIS or gage values).
''' </summary>
<Serializable>
Public Class AnnotationSplineExternal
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
    <Category("Annotation Selector")> Public Property Tooth_Thickness As Boolean = True
    ''' <summary>
    ''' Pin_Measurement gates four rows: the pin diameter, the actual maximum and minimum over pins,
    ''' and the effective maximum over pins.
    ''' </summary>
    <Category("Annotation Selector")> Public Property Pin_Measurement As Boolean = True
    <Category("Annotation Selector")> Public Property Chordal_Measurement As Boolean = True
    <Category("Annotation Selector")> Public Property Fillet_and_Chamfer As Boolean = True
    ''' <summary>
    ''' Classes gates the tolerance class in every note, but the fit class and both JIS classes only
    ''' when the note is not legacy.
    ''' </summary>
    <Category("Annotation Selector")> Public Property Classes As Boolean = True
    <Category("Annotation Selector")> Public Property Clearances As Boolean = True
    <Category("Annotation Selector")> Public Property Designation As Boolean = True
    ''' <summary>
    ''' DIN_Tolerances and GoNoGo_Gage print nothing in a legacy note, because every row they gate
    ''' is also ANDed with blnNotLegacy.
    ''' </summary>
    <Category("Annotation Selector")> Public Property DIN_Tolerances As Boolean = True
    <Category("Annotation Selector")> Public Property GoNoGo_Gage As Boolean = True

    ''' <summary>
    ''' Builds the row table from the current selectors and hands it to
    ''' AnnotationElliptical.AnnotationLines, which writes each row whose first column is True, in
    ''' table order.
    ''' </summary>
    Public Function CreateAnnotationStringEXT(ByVal strHeader As String, ByVal blnLegacyGearTrax As Boolean) As String
        ' Worked out once, so a gated row is selector And blnNotLegacy, which is True only for a
        ' selected row in a note that is not legacy.
        Dim blnNotLegacy As Boolean = Not blnLegacyGearTrax
        ' With every selector True the table gives 41 lines, and 28 in a legacy note, where 13
        ' rows drop out: module, fit class, the seven DIN values, the two JIS classes and the two
        ' gage values. The four tooth thickness rows run max effective, min actual, max actual,
        ' min effective, and several labels differ from their property names, as Form Diameter:
        ' writes Diameter True Involute Form.
        Dim items(,) As Object = {{Designation, "Designation:", "Designation"}, {Number_of_Teeth, "Teeth:", "Number of Teeth"},
            {Spline_Pitch, "Spline Pitch:", "Spline Pitch"}, {Module_ And blnNotLegacy, "Module:", "Module"},
            {Pressure_Angle, "Pressure Angle:", "Pressure Angle"}, {Standard, "Standard:", "Standard"}, {Standard, "Root and Fit:", "Root and Fit"},
            {Pitch_Diameter, "Pitch Diameter:", "Pitch Diameter"}, {Base_Diameter, "Base Diameter:", "Base Diameter"},
            {Major_Diameter, "Major Dia Max:", "Diameter Major Maximum"}, {Major_Diameter, "Major Dia Min:", "Diameter Major Minimum"},
            {Form_Diameter, "Form Diameter:", "Diameter True Involute Form"},
            {Minor_Diameter, "Minor Dia Max:", "Diameter Minor Maximum"}, {Minor_Diameter, "Minor Dia Min:", "Diameter Minor Minimum"},
            {Tooth_Thickness, "Max Effective:", "Tooth Thickness Effective Maximum"}, {Tooth_Thickness, "Min Actual:", "Tooth Thickness Actual Minimum"},
            {Tooth_Thickness, "Max Actual:", "Tooth Thickness Actual Maximum"}, {Tooth_Thickness, "Min Effective:", "Tooth Thickness Effective Minimum"},
            {Pin_Measurement, "Pin Diameter:", "Pin Diameter"}, {Pin_Measurement, "Over Pins Max:", "Measurement Over Pins Act Max"},
            {Pin_Measurement, "Over Pins Min:", "Measurement Over Pins Act Min"}, {Pin_Measurement, "Over Pins Eff Max:", "Measurement Over Pins Eff Max"},
            {Chordal_Measurement, "Span Max/Min:", "Chordal Measurement"}, {Chordal_Measurement, "Span Teeth:", "Chordal Measurement Teeth to Gage Over"},
            {Fillet_and_Chamfer, "Fillet Radius Min:", "Fillet Radius Minimum"}, {Fillet_and_Chamfer, "Chamfer Height:", "Chamfer Height"},
            {Classes, "Tolerance Class:", "Tolerance Class"}, {Classes And blnNotLegacy, "Fit Class:", "Spline Fit Class"},
            {Clearances, "Form Clearance:", "Form Clearance"}, {Clearances, "Eff Clearance Min:", "Clearance Effective Minimum"},
            {DIN_Tolerances And blnNotLegacy, "Tolerance Grade:", "Tolerance Grade"}, {DIN_Tolerances And blnNotLegacy, "Deviation:", "Deviation"},
            {DIN_Tolerances And blnNotLegacy, "Making (DIN):", "Manufacturing Method DIN"}, {DIN_Tolerances And blnNotLegacy, "As:", "As"},
            {DIN_Tolerances And blnNotLegacy, "Tact:", "Tact"}, {DIN_Tolerances And blnNotLegacy, "Teff:", "Teff"}, {DIN_Tolerances And blnNotLegacy, "TG:", "TG"},
            {Classes And blnNotLegacy, "Tol Class JIS:", "Tolerance Class JIS"}, {Classes And blnNotLegacy, "Fit Class JIS:", "Spline Fit Class JIS"},
            {GoNoGo_Gage And blnNotLegacy, "Gage Pin Diameter:", "Pin Diameter GoNoGo"}, {GoNoGo_Gage And blnNotLegacy, "Gage Over Pins:", "Measurement Over Pins GoNoGo"}}
        ' Every label in this table is shorter than 20 characters, so each one gets padding before
        ' strHeader.
        Return AnnotationElliptical.AnnotationLines(items, strHeader)
    End Function
End Class
