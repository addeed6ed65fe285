''' <summary>
''' A sprocket for ANSI B29.1 roller chain. The value of Chain_Number is the ANSI number, whose left
''' digits are the pitch in eighths of an inch. Pitch diameter P / sin(180°/N); outside diameter
''' P·(0.6 + cot(180°/N)), or the pointed-tooth diameter P·cot(180°/N) + cos(180°/N)·(Ds − Dr) + 2H
''' where that is smaller or Pointed_Tooth is set. Tooth width 0.93·W − 0.006 in for one strand,
''' 0.90·W − 0.006 for two and three, 0.88·W − 0.006 for four and more (W the roller width).
''' A double-pitch chain on single-duty teeth (B29.3) engages every tooth at twice the pitch.
''' </summary>
<Serializable>
Public Class Sprocket
    Inherits HubBore

    Public Enum ChainNumber
        ANSI_25 = 25
        ANSI_35 = 35
        ANSI_40 = 40
        ANSI_50 = 50
        ANSI_60 = 60
        ANSI_80 = 80
        ANSI_100 = 100
        ANSI_120 = 120
        ANSI_140 = 140
        ANSI_160 = 160
        ANSI_180 = 180
        ANSI_200 = 200
        ANSI_240 = 240
    End Enum
    Public Enum ChainSeries
        Standard = 0
        Heavy = 1
    End Enum

    ' ANSI B29.1, inches, in the order of ChainNumber: roller diameter, roller width, transverse
    ' pitch of the standard and of the heavy series (0: no heavy series).
    Private Shared ReadOnly m_Dr() As Double = {0.13, 0.2, 0.312, 0.4, 0.469, 0.625, 0.75, 0.875, 1.0, 1.125, 1.406, 1.562, 1.875}
    Private Shared ReadOnly m_W() As Double = {0.125, 0.188, 0.312, 0.375, 0.5, 0.625, 0.75, 1.0, 1.0, 1.25, 1.406, 1.5, 1.875}
    Private Shared ReadOnly m_Pt() As Double = {0.252, 0.399, 0.566, 0.713, 0.897, 1.153, 1.409, 1.789, 1.924, 2.305, 2.592, 2.817, 3.458}
    Private Shared ReadOnly m_PtH() As Double = {0, 0, 0, 0, 1.028, 1.283, 1.539, 1.924, 2.055, 2.437, 2.723, 3.083, 3.985}

    Private m_Chain As ChainNumber = ChainNumber.ANSI_40
    Private m_intTeeth As Integer = 20
    Private m_intStrands As Integer = 1
    ' 0 takes the ANSI value of the chain.
    Private m_dblRoller As Double
    Private m_dblThickness As Double

    Public Property strName As String = "Sprocket"
    Public Overrides Property Units As ciUnits = ciUnits.Inches
    Public ReadOnly Property Annotation As New AnnotationSprocket
    ''' <summary>The value of Chain_Series.</summary>
    <Browsable(False)> Public Property intSeries As Integer
    ''' <summary>Cuts the teeth to a point: the topping curves meet on the tooth centre line.</summary>
    Public Property Pointed_Tooth As Boolean
    Public Property Double_Pitch_Single_Duty As Boolean

    Public Sub New()
        dblBore(Me) = 0.75
        dblHubDiameterSide(1) = 2
        dblHubProjectionSide(1) = 0.75
    End Sub

    Private ReadOnly Property Row As Integer
        Get
            Return Array.IndexOf([Enum].GetValues(GetType(ChainNumber)), m_Chain)
        End Get
    End Property

    Public Property Chain_Number As ChainNumber
        Get
            Return m_Chain
        End Get
        Set(ByVal value As ChainNumber)
            If value <> m_Chain Then m_dblRoller = 0 : m_dblThickness = 0
            m_Chain = value
        End Set
    End Property
    Public Property Chain_Series As ChainSeries
        Get
            Return CType(intSeries, ChainSeries)
        End Get
        Set(ByVal value As ChainSeries)
            intSeries = value
        End Set
    End Property
    ''' <summary>The pitch the teeth take: the chain's, or twice it for a double-pitch chain. Setting a pitch picks its chain.</summary>
    Public Property Chain_Pitch As Double
        Get
            Return (m_Chain \ 10) / 8 * UnitsPerInch * If(Double_Pitch_Single_Duty, 2, 1)
        End Get
        Set(ByVal value As Double)
            Dim p As Double = (m_Chain \ 10) / 8 * UnitsPerInch
            If Math.Abs(value - p) < 0.000001 Or Math.Abs(value - 2 * p) < 0.000001 Then Exit Property
            For Each c As ChainNumber In [Enum].GetValues(GetType(ChainNumber))
                If Math.Abs((c \ 10) / 8 * UnitsPerInch - value) < 0.000001 Then Chain_Number = c
            Next
        End Set
    End Property
    Public Property intNumberOfTeeth As Integer
        Get
            Return m_intTeeth
        End Get
        Set(ByVal value As Integer)
            m_intTeeth = Math.Max(5, value)
        End Set
    End Property
    Public Property intNumberOfStrands As Integer
        Get
            Return m_intStrands
        End Get
        Set(ByVal value As Integer)
            m_intStrands = Math.Max(1, value)
        End Set
    End Property
    Public Property dblRollerDiameter As Double
        Get
            Return If(m_dblRoller > 0, m_dblRoller, m_Dr(Row) * UnitsPerInch)
        End Get
        Set(ByVal value As Double)
            m_dblRoller = value
        End Set
    End Property
    Public ReadOnly Property Roller_Diameter As Double
        Get
            Return dblRollerDiameter
        End Get
    End Property
    ''' <summary>The width of one strand's teeth.</summary>
    Public Property dblSprocketThickness As Double
        Get
            If m_dblThickness > 0 Then Return m_dblThickness
            Dim k As Double = If(m_intStrands = 1, 0.93, If(m_intStrands <= 3, 0.9, 0.88))
            Return (k * m_W(Row) - 0.006) * UnitsPerInch
        End Get
        Set(ByVal value As Double)
            m_dblThickness = value
        End Set
    End Property
    Private ReadOnly Property TransversePitch As Double
        Get
            Return If(Chain_Series = ChainSeries.Heavy And m_PtH(Row) > 0, m_PtH(Row), m_Pt(Row)) * UnitsPerInch
        End Get
    End Property
    ''' <summary>The width over all strands' teeth.</summary>
    Public ReadOnly Property Sprocket_Width As Double
        Get
            Return (m_intStrands - 1) * TransversePitch + dblSprocketThickness
        End Get
    End Property
    Public ReadOnly Property Diameter_Pitch As Double
        Get
            Return Chain_Pitch / Math.Sin(Math.PI / m_intTeeth)
        End Get
    End Property

    ' The ANSI tooth form of one space, its seat centre a = (0, ya) on the +y axis: working curve
    ' centre c, topping curve centre b, the points x (seat to working curve), y and z (the straight
    ' line), radii R, E, F, and the outside diameter OD.
    Private Sub ToothForm(ByRef ya As Double, ByRef R As Double, ByRef E As Double, ByRef F As Double, ByRef OD As Double,
                          ByRef c() As Double, ByRef b() As Double, ByRef x() As Double, ByRef y() As Double, ByRef z() As Double, ByRef blnPointed As Boolean)
        Dim N As Integer = m_intTeeth, P As Double = Chain_Pitch, Dr As Double = dblRollerDiameter, t As Double = Math.PI / N
        Dim Ds As Double = 1.005 * Dr + 0.003 * UnitsPerInch
        Dim angA As Double = (35 + 60 / N) * Deg2Rad, angB As Double = (18 - 56 / N) * Deg2Rad
        R = Ds / 2
        E = 1.3025 * Dr + 0.0015 * UnitsPerInch
        F = Dr * (0.8 * Math.Cos(angB) + 1.4 * Math.Cos((17 - 64 / N) * Deg2Rad) - 1.3025) - 0.0015 * UnitsPerInch
        ya = Diameter_Pitch / 2 + (Ds - Dr) / 2
        c = {-0.8 * Dr * Math.Cos(angA), ya + 0.8 * Dr * Math.Sin(angA)}
        b = {1.4 * Dr * Math.Cos(t), ya - 1.4 * Dr * Math.Sin(t)}
        x = {R * Math.Cos(angA), ya - R * Math.Sin(angA)}
        Dim nx As Double = Math.Cos(angA - angB), ny As Double = -Math.Sin(angA - angB)
        y = {c(0) + E * nx, c(1) + E * ny}
        z = {b(0) - F * nx, b(1) - F * ny}
        Dim H As Double = Math.Sqrt(Math.Max(0, F * F - (1.4 * Dr - P / 2) ^ 2))
        Dim ODp As Double = P / Math.Tan(t) + Math.Cos(t) * (Ds - Dr) + 2 * H
        OD = P * (0.6 + 1 / Math.Tan(t))
        blnPointed = Pointed_Tooth Or ODp <= OD
        If blnPointed Then OD = ODp
    End Sub

    ''' <summary>
    ''' The blank revolved on the Top plane (x radial, y along the axis): each strand's tooth section
    ''' with its side chamfers (0.125·P wide, 0.5·P deep), the rim between strands turned down to the
    ''' maximum hub diameter P·(cot(180°/N) − 1) − 0.030 in. Then one tooth space on the Front plane cut
    ''' through all strands, patterned N times, then hubs and bore.
    ''' </summary>
    Public Function PartCAD(ByVal myAP As AssyPosition, Optional ByVal blnFlag As Boolean = False) As PartFeaturesALL
        Dim sk As New PartFeaturesALL
        Dim ya, R, E, F, OD As Double, c(1), b(1), x(1), y(1), z(1) As Double, blnPointed As Boolean
        ToothForm(ya, R, E, F, OD, c, b, x, y, z, blnPointed)
        Dim N As Integer = m_intTeeth, P0 As Double = (m_Chain \ 10) / 8 * UnitsPerInch, t As Double = Math.PI / N
        Dim Ro As Double = OD / 2, W As Double = Sprocket_Width, tw As Double = dblSprocketThickness
        Dim Rc As Double = Ro - 0.5 * P0, Ch As Double = 0.125 * P0
        Dim Rg As Double = Math.Min((Chain_Pitch * (1 / Math.Tan(t) - 1) - 0.03 * UnitsPerInch) / 2, Rc - 0.05 * P0)
        sk.PartName = strName

        Dim pts As New Collection
        pts.Add(New Double() {0, -W / 2})
        For k As Integer = 0 To m_intStrands - 1
            Dim yk As Double = -W / 2 + tw / 2 + k * TransversePitch
            If k > 0 Then pts.Add(New Double() {Rg, yk - TransversePitch + tw / 2}) : pts.Add(New Double() {Rg, yk - tw / 2})
            pts.Add(New Double() {Rc, yk - tw / 2})
            pts.Add(New Double() {Ro, yk - tw / 2 + Ch})
            pts.Add(New Double() {Ro, yk + tw / 2 - Ch})
            pts.Add(New Double() {Rc, yk + tw / 2})
        Next
        pts.Add(New Double() {0, W / 2})
        With sk.SketchRevolveBase
            .Name = "Blank"
            .SketchCI.SketchName = "SketchRevolve" & strName
            .SketchCI.Plane = PartFeaturesALL.PlanesCI.Top
            For i As Integer = 1 To pts.Count
                Dim p1() As Double = pts(i), p2() As Double = pts(i Mod pts.Count + 1)
                .SketchCI.Add(New LineCI(p1(0), p1(1), p2(0), p2(1)))
            Next
        End With

        ' The topping curve ends on the outside circle, or on the tooth centre line when pointed.
        Dim pEnd(1) As Double
        If blnPointed Then
            Dim dx As Double = Math.Sin(t), dy As Double = Math.Cos(t), db As Double = dx * b(0) + dy * b(1)
            Dim s As Double = db + Math.Sqrt(Math.Max(0, db * db - b(0) ^ 2 - b(1) ^ 2 + F * F))
            pEnd = {s * dx, s * dy}
        Else
            Dim D As Double = Math.Sqrt(b(0) ^ 2 + b(1) ^ 2), ux As Double = b(0) / D, uy As Double = b(1) / D
            Dim l As Double = (Ro * Ro - F * F + D * D) / (2 * D), h As Double = Math.Sqrt(Math.Max(0, Ro * Ro - l * l))
            pEnd = {l * ux - h * uy, l * uy + h * ux}
        End If
        Dim q As Double = (Math.Sqrt(pEnd(0) ^ 2 + pEnd(1) ^ 2) + 0.25 * P0) / Math.Sqrt(pEnd(0) ^ 2 + pEnd(1) ^ 2)
        With sk.SketchExtrudeTooth
            .Name = "ToothCut"
            .IsCut = True
            .SketchCI.SketchName = "SketchTooth" & strName
            .Depth1 = W / 2
            .Depth2 = W / 2
            .intSideSE = 2
            With .SketchCI
                .Add(New ArcByCSECI(0, ya, -x(0), x(1), x(0), x(1), 1))
                .Add(New ArcByCSECI(c(0), c(1), x(0), x(1), y(0), y(1), 1))
                .Add(New LineCI(y(0), y(1), z(0), z(1)))
                .Add(New ArcByCSECI(b(0), b(1), pEnd(0), pEnd(1), z(0), z(1), 1))
                .Add(New LineCI(pEnd(0), pEnd(1), q * pEnd(0), q * pEnd(1)))
                .Add(New LineCI(q * pEnd(0), q * pEnd(1), -q * pEnd(0), q * pEnd(1)))
                .Add(New LineCI(-q * pEnd(0), q * pEnd(1), -pEnd(0), pEnd(1)))
                .Add(New ArcByCSECI(-b(0), b(1), -z(0), z(1), -pEnd(0), pEnd(1), 1))
                .Add(New LineCI(-z(0), z(1), -y(0), y(1)))
                .Add(New ArcByCSECI(-c(0), c(1), -y(0), y(1), -x(0), x(1), 1))
            End With
        End With
        sk.Pattern.SetCircular("Pattern" & strName, N, Diameter_Pitch / 2)
        AddHubBore(sk, W)
        Return sk
    End Function
End Class
