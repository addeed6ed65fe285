''' <summary>
''' Selects which values of a spur, helical, internal or rack gear go into a drawing note, keeping
''' one Boolean per selector in a 15-slot array that each public property reads and writes at a
''' fixed index. CreateAnnotationString walks a shared table of 28 rows, each giving a selector
''' slot, a condition on the gear's kind and a property name template. A row is kept only when its
''' slot is set, its condition holds and the legacy rule lets it through. The placeholders in the
''' names are filled in for the gear's kind before the rows go to
''' AnnotationElliptical.AnnotationLines.
''' </summary>
<System.Serializable()> _
Public Class AnnotationSpur

    ''' <summary>
    ''' One selector per item, in the order the items are written; a new instance annotates all of them.
    ''' </summary>
    Private m_bln() As Boolean = Enumerable.Repeat(True, 15).ToArray

    ' Each line: the selector, the condition (0 always, 1 helical, 2 not a rack, 3 pins, 4 external, 5 internal) and
    ' the custom property name ProcessCustomProperty writes; "#" stands for Pins or Balls and "@" for Over or Between.
    Private Shared ReadOnly m_Items(,) As String = {
        {"0", "0", "Number of Teeth"}, {"1", "0", "Diametral Pitch"}, {"1", "1", "Normal Diametral Pitch"},
        {"2", "0", "Module"}, {"2", "1", "Normal Module"}, {"3", "0", "Pressure Angle"}, {"3", "1", "Normal Pressure Angle"},
        {"4", "1", "Helix Angle"}, {"4", "1", "Helix Direction"}, {"4", "1", "Lead"},
        {"5", "2", "Pitch Diameter"}, {"6", "2", "Base Diameter"}, {"7", "2", "Major Diameter"}, {"7", "2", "Minor Diameter"},
        {"7", "5", "BlankOD"}, {"8", "2", "Form Diameter"}, {"9", "0", "Addendum"}, {"9", "0", "Whole Depth"},
        {"10", "0", "Tooth Thickness"}, {"10", "1", "Tooth Thickness Normal"}, {"11", "0", "Backlash"},
        {"12", "3", "Measurement @ # - Max"}, {"12", "3", "Measurement @ # - Min"}, {"12", "3", "# Diameter"},
        {"13", "4", "Span Measurement"}, {"13", "4", "Span Measurement Minimum"}, {"13", "4", "Span Measurement Teeth to Gage Over"},
        {"14", "0", "AGMA Quality Class"}}

    ''' <summary>
    ''' Properties map to slots by position, from 0 here to 14 for AGMA_Quality_Class; the first
    ''' column of m_Items uses these same indices, so reordering either one breaks the mapping.
    ''' </summary>
    <System.ComponentModel.CategoryAttribute("Annotation Selector")> _
    Public Property Number_of_Teeth() As Boolean
        Get
            Return m_bln(0)
        End Get
        Set(ByVal value As Boolean)
            m_bln(0) = value
        End Set
    End Property
    <System.ComponentModel.CategoryAttribute("Annotation Selector")> _
    Public Property Diametral_Pitch() As Boolean
        Get
            Return m_bln(1)
        End Get
        Set(ByVal value As Boolean)
            m_bln(1) = value
        End Set
    End Property
    <System.ComponentModel.CategoryAttribute("Annotation Selector")> _
    Public Property [Module]() As Boolean
        Get
            Return m_bln(2)
        End Get
        Set(ByVal value As Boolean)
            m_bln(2) = value
        End Set
    End Property
    <System.ComponentModel.CategoryAttribute("Annotation Selector")> _
    Public Property Pressure_Angle() As Boolean
        Get
            Return m_bln(3)
        End Get
        Set(ByVal value As Boolean)
            m_bln(3) = value
        End Set
    End Property
    ''' <summary>
    ''' Slot 4 gates helix angle, helix direction and lead, all under condition 1, so they appear
    ''' only for helical gears.
    ''' </summary>
    <System.ComponentModel.CategoryAttribute("Annotation Selector")> _
    Public Property Helix() As Boolean
        Get
            Return m_bln(4)
        End Get
        Set(ByVal value As Boolean)
            m_bln(4) = value
        End Set
    End Property
    <System.ComponentModel.CategoryAttribute("Annotation Selector")> _
    Public Property Pitch_Diameter() As Boolean
        Get
            Return m_bln(5)
        End Get
        Set(ByVal value As Boolean)
            m_bln(5) = value
        End Set
    End Property
    <System.ComponentModel.CategoryAttribute("Annotation Selector")> _
    Public Property Base_Diameter() As Boolean
        Get
            Return m_bln(6)
        End Get
        Set(ByVal value As Boolean)
            m_bln(6) = value
        End Set
    End Property
    ''' <summary>
    ''' Slot 7 gates the major and minor diameters for any gear but a rack, and BlankOD for internal
    ''' gears only.
    ''' </summary>
    <System.ComponentModel.CategoryAttribute("Annotation Selector")> _
    Public Property Major_and_Minor_Diameter() As Boolean
        Get
            Return m_bln(7)
        End Get
        Set(ByVal value As Boolean)
            m_bln(7) = value
        End Set
    End Property
    <System.ComponentModel.CategoryAttribute("Annotation Selector")> _
    Public Property Form_Diameter() As Boolean
        Get
            Return m_bln(8)
        End Get
        Set(ByVal value As Boolean)
            m_bln(8) = value
        End Set
    End Property
    <System.ComponentModel.CategoryAttribute("Annotation Selector")> _
    Public Property Addendum_and_Whole_Depth() As Boolean
        Get
            Return m_bln(9)
        End Get
        Set(ByVal value As Boolean)
            m_bln(9) = value
        End Set
    End Property
    <System.ComponentModel.CategoryAttribute("Annotation Selector")> _
    Public Property Tooth_Thickness() As Boolean
        Get
            Return m_bln(10)
        End Get
        Set(ByVal value As Boolean)
            m_bln(10) = value
        End Set
    End Property
    <System.ComponentModel.CategoryAttribute("Annotation Selector")> _
    Public Property Backlash() As Boolean
        Get
            Return m_bln(11)
        End Get
        Set(ByVal value As Boolean)
            m_bln(11) = value
        End Set
    End Property
    ''' <summary>
    ''' Slot 12 gates the two measurement limits and the pin or ball diameter; their condition 3
    ''' holds for every kind but a rack.
    ''' </summary>
    <System.ComponentModel.CategoryAttribute("Annotation Selector")> _
    Public Property Measurement_over_Pins() As Boolean
        Get
            Return m_bln(12)
        End Get
        Set(ByVal value As Boolean)
            m_bln(12) = value
        End Set
    End Property
    ''' <summary>
    ''' Slot 13's three span rows carry condition 4, so only external gears show them.
    ''' </summary>
    <System.ComponentModel.CategoryAttribute("Annotation Selector")> _
    Public Property Span_Measurement() As Boolean
        Get
            Return m_bln(13)
        End Get
        Set(ByVal value As Boolean)
            m_bln(13) = value
        End Set
    End Property
    <System.ComponentModel.CategoryAttribute("Annotation Selector")> _
    Public Property AGMA_Quality_Class() As Boolean
        Get
            Return m_bln(14)
        End Get
        Set(ByVal value As Boolean)
            m_bln(14) = value
        End Set
    End Property

    ''' <summary>
    ''' One line per selected item that applies to the kind: the label padded to 20 characters, then strHeader and
    ''' the custom property name in double quotes. Helical gears add their normal values and helix, and are measured
    ''' over balls; internal gears between pins or balls; racks have no diameters, pins or span. The legacy note is
    ''' the older, shorter one: teeth, pitch, pressure angle, helix, pitch diameter and tooth thickness only.
    ''' </summary>
    Public Function CreateAnnotationString(ByVal strHeader As String, ByVal blnHelical As Boolean, ByVal enmType As Spur.ExternalInternalRack, ByVal blnLegacy As Boolean) As String
        ' Slots 2 and 3 hold the same test, so the pin rows, like the diameters, are kept for
        ' external and internal gears and dropped for racks.
        Dim blnOK() As Boolean = {True, blnHelical, enmType <> Spur.ExternalInternalRack.Rack, enmType <> Spur.ExternalInternalRack.Rack,
            enmType = Spur.ExternalInternalRack.External, enmType = Spur.ExternalInternalRack.Internal}
        ' One output row per table row; a row that fails its tests stays in with a False selector,
        ' and the builder skips it.
        Dim items(m_Items.GetUpperBound(0), 2) As Object
        For i As Integer = 0 To m_Items.GetUpperBound(0)
            Dim intSel As Integer = CInt(m_Items(i, 0))
            ' For an internal helical gear, Measurement @ # - Max becomes Measurement Between
            ' Balls - Max, and # Diameter becomes Balls Diameter, then Ball Diameter; an external
            ' spur gear gets Measurement Over Pins - Max and Pin Diameter.
            Dim strName As String = m_Items(i, 2).Replace("@", If(enmType = Spur.ExternalInternalRack.Internal, "Between", "Over")) _
                .Replace("#", If(blnHelical, "Balls", "Pins")).Replace("Balls Diameter", "Ball Diameter").Replace("Pins Diameter", "Pin Diameter")
            ' A legacy note keeps only slots 0 to 5 and 10. An external spur gear with every
            ' selector set then gives six lines: teeth, diametral pitch, module, pressure angle,
            ' pitch diameter and tooth thickness; a rack loses the pitch diameter and gives five.
            items(i, 0) = m_bln(intSel) AndAlso blnOK(CInt(m_Items(i, 1))) AndAlso Not (blnLegacy AndAlso intSel > 5 AndAlso intSel <> 10)
            ' The label is the resolved property name plus a colon, so names of 19 characters or
            ' more, such as Tooth Thickness Normal, get no padding before strHeader.
            items(i, 1) = strName & ":"
            items(i, 2) = strName
        Next
        Return AnnotationElliptical.AnnotationLines(items, strHeader)
    End Function
End Class
