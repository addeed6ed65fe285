''' <summary>
''' Selects which values of a bevel gear go into a drawing note. Each selected line is a label and the
''' name of the custom property ProcessCustomProperty writes, in quotes.
''' </summary>
<Serializable>
Public Class AnnotationBevel
    ''' <summary>
    ''' Every selector starts True, so a new instance puts every row in the note; one selector may
    ''' gate several rows, as Cone_Angles gates the pitch, face and root angle lines and Depths the
    ''' addendum, dedendum and whole depth lines.
    ''' </summary>
    <Category("Annotation Selector")> Public Property Number_of_Teeth As Boolean = True
    <Category("Annotation Selector")> Public Property Mate_Number_of_Teeth As Boolean = True
    <Category("Annotation Selector")> Public Property Diametral_Pitch As Boolean = True
    <Category("Annotation Selector")> Public Property Module_ As Boolean = True
    <Category("Annotation Selector")> Public Property Bevel_Type As Boolean = True
    <Category("Annotation Selector")> Public Property Pressure_Angle As Boolean = True
    ''' <summary>
    ''' Spiral_Angle gates two rows: the spiral angle and the pinion's hand of spiral.
    ''' </summary>
    <Category("Annotation Selector")> Public Property Spiral_Angle As Boolean = True
    <Category("Annotation Selector")> Public Property Pitch_Diameter As Boolean = True
    <Category("Annotation Selector")> Public Property Shaft_Angle As Boolean = True
    <Category("Annotation Selector")> Public Property Cone_Angles As Boolean = True
    <Category("Annotation Selector")> Public Property Outer_Cone_Distance As Boolean = True
    <Category("Annotation Selector")> Public Property Face_Width As Boolean = True
    <Category("Annotation Selector")> Public Property Depths As Boolean = True
    <Category("Annotation Selector")> Public Property Tooth_Thickness As Boolean = True
    <Category("Annotation Selector")> Public Property Backlash As Boolean = True
    ''' <summary>
    ''' Mounting_Distance gates both the mounting distance row and the pitch apex to crown row.
    ''' </summary>
    <Category("Annotation Selector")> Public Property Mounting_Distance As Boolean = True
    <Category("Annotation Selector")> Public Property AGMA_Class As Boolean = True
    <Category("Annotation Selector")> Public Property Material As Boolean = True

    ''' <summary>
    ''' Rows go out in the order of the items table, not the order of the selectors, and strHeader
    ''' sits between the padded label and the quoted property name on every line.
    ''' </summary>
    Public Function CreateAnnotationString(ByVal strHeader As String) As String
        ' Each row is selector, label, property name. The 16-character label Number of Teeth: gets
        ' 4 spaces of padding, while the 20-character Outer Cone Distance: and Pitch Apex to
        ' Crown: get none.
        Dim items(,) As Object = {{Number_of_Teeth, "Number of Teeth:", "Number of Teeth"},
            {Mate_Number_of_Teeth, "Mating Gear Teeth:", "mgNumber of Teeth"},
            {Diametral_Pitch, "Diametral Pitch:", "Diametral Pitch"}, {Module_, "Module:", "Module"},
            {Bevel_Type, "Bevel Type:", "Bevel Type"}, {Pressure_Angle, "Pressure Angle:", "Pressure Angle"},
            {Spiral_Angle, "Spiral Angle:", "Spiral Angle"}, {Spiral_Angle, "Hand of Spiral:", "Hand of Spiral, Pinion"},
            {Pitch_Diameter, "Pitch Diameter:", "Pitch Diameter"}, {Shaft_Angle, "Shaft Angle:", "Shaft Angle"},
            {Cone_Angles, "Pitch Angle:", "Pitch Angle"}, {Cone_Angles, "Face Angle:", "Face Angle"},
            {Cone_Angles, "Root Angle:", "Root Angle"}, {Outer_Cone_Distance, "Outer Cone Distance:", "Outer Cone Distance"},
            {Face_Width, "Face Width:", "Face Width"}, {Depths, "Addendum:", "Addendum"}, {Depths, "Dedendum:", "Dedendum"},
            {Depths, "Whole Depth:", "Whole Depth"}, {Tooth_Thickness, "Tooth Thickness:", "Tooth Thickness"},
            {Backlash, "Backlash:", "Backlash"}, {Mounting_Distance, "Mounting Distance:", "Mounting Distance"},
            {Mounting_Distance, "Pitch Apex to Crown:", "Pitch Apex to Crown"},
            {AGMA_Class, "AGMA Quality Class:", "AGMA Quality Class"}, {Material, "Material:", "Material"}}
        ' The shared builder starts from an empty string and appends only selected rows, so with
        ' every selector False the result is an empty string.
        Return AnnotationElliptical.AnnotationLines(items, strHeader)
    End Function
End Class
