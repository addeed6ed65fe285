''' <summary>Which worm set values a drawing note lists; each line reads the custom property of that name.</summary>
<Serializable>
Public Class AnnotationWorm
    ''' <summary>
    ''' Every selector defaults to True, so a new instance lists all thirteen items until some are
    ''' switched off; the Category and Description attributes group these flags in a property grid.
    ''' </summary>
    <Category("Annotation Selector"), Description("Sets which items will be used during annotating a CAD document.")>
    Public Property Number_of_Teeth As Boolean = True
    <Category("Annotation Selector"), Description("Sets which items will be used during annotating a CAD document.")>
    Public Property Number_of_Threads As Boolean = True
    <Category("Annotation Selector"), Description("Sets which items will be used during annotating a CAD document.")>
    Public Property Diametral_Pitch As Boolean = True
    <Category("Annotation Selector"), Description("Sets which items will be used during annotating a CAD document.")>
    Public Property Module_ As Boolean = True
    <Category("Annotation Selector"), Description("Sets which items will be used during annotating a CAD document.")>
    Public Property Pressure_Angle As Boolean = True
    <Category("Annotation Selector"), Description("Sets which items will be used during annotating a CAD document.")>
    Public Property Pitch_Diameter_Gear As Boolean = True
    <Category("Annotation Selector"), Description("Sets which items will be used during annotating a CAD document.")>
    Public Property Pitch_Diameter_Worm As Boolean = True
    <Category("Annotation Selector"), Description("Sets which items will be used during annotating a CAD document.")>
    Public Property Lead_Worm As Boolean = True
    <Category("Annotation Selector"), Description("Sets which items will be used during annotating a CAD document.")>
    Public Property Lead_Angle As Boolean = True
    <Category("Annotation Selector"), Description("Sets which items will be used during annotating a CAD document.")>
    Public Property Hand As Boolean = True
    <Category("Annotation Selector"), Description("Sets which items will be used during annotating a CAD document.")>
    Public Property Center_Distance As Boolean = True
    <Category("Annotation Selector"), Description("Sets which items will be used during annotating a CAD document.")>
    Public Property Pin_Diameter As Boolean = True
    <Category("Annotation Selector"), Description("Sets which items will be used during annotating a CAD document.")>
    Public Property Over_3_Pins As Boolean = True

    ''' <summary>One line per selected item, in this fixed order: label padded to 20, strHeader, the property name quoted.</summary>
    Public Function CreateAnnotationString(ByVal strHeader As String) As String
        ' Each row holds the include flag, the label and the name of the custom property to read,
        ' and the row order sets the line order. The flags are boxed into the array when the call
        ' runs, so later changes to the properties do not affect a string already built. Some
        ' labels differ from the property they read: "Pressure Angle:" reads "Pressure Angle
        ' Normal", "Lead Angle:" reads "Lead Worm Angle", and "Hand:" reads "Direction Gear".
        Dim items(,) As Object = {{Number_of_Teeth, "Teeth:", "Number of Teeth"}, {Number_of_Threads, "Threads:", "Number of Threads"},
            {Diametral_Pitch, "Diametral Pitch:", "Diametral Pitch"}, {Module_, "Module:", "Module"},
            {Pressure_Angle, "Pressure Angle:", "Pressure Angle Normal"}, {Pitch_Diameter_Gear, "Gear Pitch Dia:", "Pitch Diameter Gear"},
            {Pitch_Diameter_Worm, "Worm Pitch Dia:", "Pitch Diameter Worm"}, {Lead_Worm, "Lead:", "Lead Worm"},
            {Lead_Angle, "Lead Angle:", "Lead Worm Angle"}, {Hand, "Hand:", "Direction Gear"},
            {Center_Distance, "Center Distance:", "Center Distance"}, {Pin_Diameter, "Pin Diameter:", "Pin Diameter"},
            {Over_3_Pins, "Over 3 Pins:", "Over 3 Pins"}}
        ' The shared helper builds the lines from this table, so rows added here must keep the
        ' same three-column layout.
        Return AnnotationElliptical.AnnotationLines(items, strHeader)
    End Function
End Class
