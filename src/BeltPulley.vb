''' <summary>
''' A V-belt sheave. Classical sections A to D (ANSI/RMA IP-20): the pitch diameter is the datum
''' diameter, where the groove is bd wide; the outside diameter is the pitch diameter + 2a. Narrow
''' sections 3V, 5V, 8V (RMA IP-22): the groove is bg wide at the effective (outside) diameter, which is
''' the pitch diameter + 2a; a deep groove rises 2he above it. The groove angle follows the datum or the
''' effective diameter; face width S·(grooves − 1) + 2·Se.
''' </summary>
<Serializable>
Public Class BeltPulley
    Inherits HubBore

    ''' <summary>Classical sections below 10, narrow sections from 10 up (10 + their top width in eighths).</summary>
    Public Enum BeltSection
        A = 1
        B = 2
        C = 3
        D = 4
        Narrow_3V = 13
        Narrow_5V = 15
        Narrow_8V = 18
    End Enum

    ' Inches, in the order of BeltSection: reference width (bd at the datum, bg at the effective
    ' diameter), groove depth, deep groove depth, outside diameter over the reference diameter
    ' (standard, deep), reference diameter over the pitch diameter, S, deep S, Se, deep Se.
    Private Shared ReadOnly m_Groove(,) As Double = {
        {0.418, 0.46, 0.615, 0.25, 0.56, 0, 0.625, 0.75, 0.375, 0.438},
        {0.53, 0.55, 0.73, 0.35, 0.71, 0, 0.75, 0.875, 0.5, 0.562},
        {0.757, 0.75, 1.055, 0.4, 1.01, 0, 1.0, 1.25, 0.688, 0.812},
        {1.076, 1.02, 1.435, 0.6, 1.43, 0, 1.438, 1.75, 0.875, 1.062},
        {0.35, 0.34, 0.449, 0, 0.218, 0.05, 0.406, 0.5, 0.344, 0.375},
        {0.6, 0.59, 0.75, 0, 0.32, 0.1, 0.688, 0.812, 0.5, 0.562},
        {1.0, 0.99, 1.262, 0, 0.524, 0.2, 1.125, 1.312, 0.75, 0.844}}
    ' Groove angle, then the reference diameter up to which it holds, and so on; the last angle holds above.
    Private Shared ReadOnly m_Angle()() As Double = {
        New Double() {34, 5.4, 38}, New Double() {34, 7.0, 38}, New Double() {34, 7.99, 36, 12.0, 38},
        New Double() {34, 12.99, 36, 17.0, 38}, New Double() {36, 3.49, 38, 6.0, 40, 12.0, 42},
        New Double() {38, 9.99, 40, 16.0, 42}, New Double() {38, 15.99, 40, 22.4, 42}}

    Private m_intGrooves As Integer = 2

    Public Property strName As String = "Belt Pulley"
    Public Overrides Property Units As ciUnits = ciUnits.Inches
    Public ReadOnly Property Annotation As New AnnotationBeltPulley
    Public Property Belt_Section As BeltSection = BeltSection.B
    Public Property Deep_Groove As Boolean
    Public Property dblPitchDiameter As Double = 5

    Public Sub New()
        dblBore(Me) = 1
    End Sub

    ' A value of the groove table (column i, deep groove column i + 1 where blnDeep), in part units.
    Private Function G(ByVal i As Integer, Optional ByVal blnDeep As Boolean = False) As Double
        Dim r As Integer = Array.IndexOf([Enum].GetValues(GetType(BeltSection)), Belt_Section)
        Return m_Groove(r, i + If(blnDeep And Deep_Groove, 1, 0)) * UnitsPerInch
    End Function

    Public Property intNumberOfGrooves As Integer
        Get
            Return m_intGrooves
        End Get
        Set(ByVal value As Integer)
            m_intGrooves = Math.Max(1, value)
        End Set
    End Property
    Public ReadOnly Property Diameter_Pitch As Double
        Get
            Return dblPitchDiameter
        End Get
    End Property
    ' The datum (classical) or effective (narrow) diameter.
    Private ReadOnly Property ReferenceDiameter As Double
        Get
            Return dblPitchDiameter + G(5)
        End Get
    End Property
    Public ReadOnly Property Pulley_OD As Double
        Get
            Return ReferenceDiameter + G(3, True)
        End Get
    End Property
    Private ReadOnly Property GrooveAngle As Double
        Get
            Dim a() As Double = m_Angle(Array.IndexOf([Enum].GetValues(GetType(BeltSection)), Belt_Section))
            Dim i As Integer = 0
            Do While i + 1 < a.Length AndAlso ReferenceDiameter / UnitsPerInch > a(i + 1)
                i += 2
            Loop
            Return a(i)
        End Get
    End Property
    Private ReadOnly Property FaceWidth As Double
        Get
            Return G(6, True) * (m_intGrooves - 1) + 2 * G(8, True)
        End Get
    End Property

    ''' <summary>The grooved body revolved on the Top plane (x radial, y along the axis), then hubs and bore.</summary>
    Public Function PartCAD(ByVal myAP As AssyPosition, Optional ByVal blnFlag As Boolean = False) As PartFeaturesALL
        Dim sk As New PartFeaturesALL
        Dim W As Double = FaceWidth, Ro As Double = Pulley_OD / 2, hg As Double = G(1, True)
        Dim tn As Double = Math.Tan(GrooveAngle / 2 * Deg2Rad)
        Dim wt As Double = G(0) + (Pulley_OD - ReferenceDiameter) * tn, wb As Double = Math.Max(0, wt - 2 * hg * tn)
        sk.PartName = strName
        Dim pts As New Collection
        pts.Add(New Double() {0, -W / 2})
        pts.Add(New Double() {Ro, -W / 2})
        For k As Integer = 0 To m_intGrooves - 1
            Dim yk As Double = -W / 2 + G(8, True) + k * G(6, True)
            pts.Add(New Double() {Ro, yk - wt / 2})
            pts.Add(New Double() {Ro - hg, yk - wb / 2})
            pts.Add(New Double() {Ro - hg, yk + wb / 2})
            pts.Add(New Double() {Ro, yk + wt / 2})
        Next
        pts.Add(New Double() {Ro, W / 2})
        pts.Add(New Double() {0, W / 2})
        With sk.SketchRevolveBase
            .Name = "Sheave"
            .SketchCI.SketchName = "SketchRevolve" & strName
            .SketchCI.Plane = PartFeaturesALL.PlanesCI.Top
            For i As Integer = 1 To pts.Count
                Dim p1() As Double = pts(i), p2() As Double = pts(i Mod pts.Count + 1)
                .SketchCI.Add(New LineCI(p1(0), p1(1), p2(0), p2(1)))
            Next
        End With
        AddHubBore(sk, W)
        Return sk
    End Function
End Class
