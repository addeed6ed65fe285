''' <summary>
''' Holds per-item Boolean switches that decide which belt pulley values go into a CAD annotation,
''' and turns the enabled ones into a block of text. Five of the flags are exposed as properties
''' that a property grid can edit, and CreateAnnotationString reads those five properties to build
''' one line per enabled item. The class is marked serializable, so the chosen switches can be
''' stored with its fields and restored later.
''' </summary>
<System.Serializable()> _
Public Class AnnotationBeltPulley

    ''' <summary>
    ''' Every flag starts True, so a new instance annotates all items until a caller turns some off.
    ''' </summary>
    Private m_blnPitchDiameter As Boolean = True
    Private m_blnPulleyOD As Boolean = True
    Private m_blnNumberofGrooves As Boolean = True
    Private m_blnBeltSection As Boolean = True
    Private m_blnDeepGroove As Boolean = True
    Private m_blnAlpha As Boolean = True
    Private m_blnBeta As Boolean = True
    Private m_blnGamma As Boolean = True
    Private m_blnDelta As Boolean = True
    Private m_blnEpsilon As Boolean = True
    Private m_blnZeta As Boolean = True
    Private m_blnEta As Boolean = True
    Private m_blnTheta As Boolean = True

    ''' <summary>
    ''' These attributes group the switches under one heading with a shared description in a
    ''' property grid; each property just reads or writes its backing field, with no checks.
    ''' </summary>
    <System.ComponentModel.CategoryAttribute("Annotation Selector")> _
    <System.ComponentModel.DescriptionAttribute("Sets which items will be used during annotating a CAD document.")> _
    Public Property Number_of_Grooves() As Boolean
        Get
            Return m_blnNumberofGrooves
        End Get
        Set(ByVal value As Boolean)
            m_blnNumberofGrooves = value
        End Set
    End Property

    <System.ComponentModel.CategoryAttribute("Annotation Selector")> _
    <System.ComponentModel.DescriptionAttribute("Sets which items will be used during annotating a CAD document.")> _
    Public Property Belt_Section() As Boolean
        Get
            Return m_blnBeltSection
        End Get
        Set(ByVal value As Boolean)
            m_blnBeltSection = value
        End Set
    End Property

    <System.ComponentModel.CategoryAttribute("Annotation Selector")> _
    <System.ComponentModel.DescriptionAttribute("Sets which items will be used during annotating a CAD document.")> _
    Public Property Deep_Groove() As Boolean
        Get
            Return m_blnDeepGroove
        End Get
        Set(ByVal value As Boolean)
            m_blnDeepGroove = value
        End Set
    End Property

    <System.ComponentModel.CategoryAttribute("Annotation Selector")> _
    <System.ComponentModel.DescriptionAttribute("Sets which items will be used during annotating a CAD document.")> _
    Public Property Pitch_Diameter() As Boolean
        Get
            Return m_blnPitchDiameter
        End Get
        Set(ByVal value As Boolean)
            m_blnPitchDiameter = value
        End Set
    End Property

    <System.ComponentModel.CategoryAttribute("Annotation Selector")> _
    <System.ComponentModel.DescriptionAttribute("Sets which items will be used during annotating a CAD document.")> _
    Public Property Pulley_OD() As Boolean
        Get
            Return m_blnPulleyOD
        End Get
        Set(ByVal value As Boolean)
            m_blnPulleyOD = value
        End Set
    End Property

    ''' <summary>
    ''' Appends one line per enabled item in a fixed order: label, then strHeader, then the item
    ''' name in literal double quotes, then a newline.
    ''' </summary>
    Public Function CreateAnnotationString(ByVal strHeader As String) As String
        Dim strText As String = ""
        ' Labels are left-aligned to 20 characters: "Pulley OD:" (10 characters) gets 10 trailing
        ' spaces, and "Number of Grooves:" (18 characters) gets 2. A label of 20 or more
        ' characters would be left unpadded.
        Dim intPad As Short = 20

        ' The padding is applied before CadCase, so CadCase receives the padded label.
        If Pitch_Diameter = True Then
            strText = strText & CadCase("Pitch Diameter:".PadRight(intPad)) & strHeader & """Pitch Diameter""" & vbNewLine
        End If
        If Pulley_OD = True Then
            strText = strText & CadCase("Pulley OD:".PadRight(intPad)) & strHeader & """Pulley OD""" & vbNewLine
        End If
        If Number_of_Grooves = True Then
            strText = strText & CadCase("Number of Grooves:".PadRight(intPad)) & strHeader & """Number of Grooves""" & vbNewLine
        End If
        If Belt_Section = True Then
            strText = strText & CadCase("Belt Section:".PadRight(intPad)) & strHeader & """Belt Section""" & vbNewLine
        End If
        If Deep_Groove = True Then
            strText = strText & CadCase("Deep Groove:".PadRight(intPad)) & strHeader & """Deep Groove""" & vbNewLine
        End If

        ' If every flag is False, this returns an empty string, not Nothing.
        Return strText
    End Function
End Class
