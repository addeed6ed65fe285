Imports System.Math

''' <summary>
''' One gear of a bevel pair: straight, spiral or Zerol, proportioned by the Gleason system that
''' AGMA 2005 gives. Pitch angle tan γ = sin Σ / (Nmate/N + cos Σ); outer cone distance A0 = D / (2 sin γ);
''' working depth hk = 2·ha*/P, whole depth hk + c*/P (+ 0.002 in for straight and Zerol); gear
''' addendum hk·(0.27 + 0.23/m90²) with the equivalent 90° ratio m90 = √(Ng cos γp / (Np cos γg));
''' face angle γ + the mate's dedendum angle (uniform clearance), root angle γ − own dedendum angle;
''' gear circular thickness p/2 − (aP − aG)·tan φ / cos ψ − K/P, the pinion's p minus that.
''' The mate of objBevel01 is objBevel02 and back; any other bevel (a copy) keeps the mate's tooth
''' count it last saw, and one that never saw a mate pairs with its own copy. Pair inputs set through
''' the grid go to both gears. A zero in dblFaceWidth, dblToothThickness, dblFilletRadius,
''' dblBackAngle or dblWeb means the standard value.
''' </summary>
<Serializable>
Public Class Bevel
    Inherits HubBore

    Public Enum BevelType
        Straight = 0
        Spiral = 1
        Zerol = 2
    End Enum
    ''' <summary>How the addenda of the pair are split: by the ratio (AGMA 2005) or by the coefficient x.</summary>
    Public Enum ManufacturingMethod
        Generated_AGMA_2005 = 0
        Generated_Profile_Shift = 1
    End Enum
    Public Enum SpiralHand
        Left_Hand = 1
        Right_Hand = 2
    End Enum
    Public Enum LeadCrowning
        None = 0
        Circular_Arc = 1
    End Enum
    Public Enum GearMaterial
        Steel_AISI_1045 = 0
        Steel_AISI_4140 = 1
        Cast_Iron_Class_30 = 2
        Bronze_C90700 = 3
        Acetal = 4
        Nylon_66 = 5
    End Enum
    ' Handbook values per material: ultimate tensile psi, compressive yield psi, modulus of
    ' elasticity ksi, Poisson's ratio, mould shrinkage in/in.
    Private Shared ReadOnly MaterialData(,) As Double = {{91000, 77000, 29700, 0.29, 0}, {95000, 60200, 29700, 0.29, 0},
        {30000, 109000, 14500, 0.26, 0}, {44000, 22000, 15000, 0.34, 0}, {10000, 18000, 450, 0.35, 0.02}, {12000, 12500, 420, 0.39, 0.015}}

    Public intNumberOfTeeth As Integer = 18
    ''' <summary>Outer transverse diametral pitch, teeth per inch (module = 25.4 / P).</summary>
    Public dblDiametralPitch As Double = 10
    Public dblPressureAngle As Double = 20
    ''' <summary>Mean spiral angle in degrees, used when Bevel_Type is Spiral.</summary>
    Public dblSpiralAngle As Double = 35
    Public dblFaceWidth As Double
    ''' <summary>Circular backlash of the pair at the outer end; each gear is thinned by half.</summary>
    Public dblBacklash As Double
    ''' <summary>ha*: the working depth is 2·ha*/P.</summary>
    Public dblAddendumCoef As Double = 1
    Public dblClearanceCoef As Double = 0.188
    ''' <summary>Addendum modification coefficient x, used by Generated_Profile_Shift (the mate takes −x).</summary>
    Public dblAddModCoef As Double
    ''' <summary>Gleason's circular thickness factor K.</summary>
    Public dblKFactor As Double
    Public dblFilletCoef As Double
    Public dblFilletRadius As Double
    Public dblToothThickness As Double
    ''' <summary>Angle between the back cone and a plane of rotation, degrees; 0 gives the pitch angle.</summary>
    Public dblBackAngle As Double
    ''' <summary>Axial thickness of the blank at the bore; 0 puts the front face at the toe of the rim.</summary>
    Public dblWeb As Double
    Public sngX, sngY, sngZ As Single

    Private m_Type As BevelType = BevelType.Straight
    Private m_Method As ManufacturingMethod = ManufacturingMethod.Generated_AGMA_2005
    Private m_Hand As SpiralHand = SpiralHand.Left_Hand
    Private m_Crowning As LeadCrowning = LeadCrowning.None
    Private m_dblCrowningDrop As Double
    Private m_dblShaftAngle As Double = 90
    Private m_intMateTeeth As Integer
    Private m_blnFirst As Boolean = True
    Private m_blnRecalculate As Boolean

    Public Property strName As String = "Bevel"
    Public Overrides Property Units As ciUnits = ciUnits.Inches
    Public Property Annotation As New AnnotationBevel
    Public Property Material As GearMaterial = GearMaterial.Steel_AISI_4140
    ''' <summary>AGMA 2000 quality number Q.</summary>
    Public Property AGMA_Class As Integer = 10

    Public Sub New()
        ' The largest tool edge radius the clearance holds on a straight-sided generating tooth.
        dblFilletCoef = dblClearanceCoef / (1 - Sin(dblPressureAngle * Deg2Rad))
        dblBore(Me) = 0.5
    End Sub

    Private Function Mate() As Bevel
        If Me Is objBevel01 Then Return objBevel02
        If Me Is objBevel02 Then Return objBevel01
        Return Nothing
    End Function
    Private Function Pair() As Bevel()
        Dim m As Bevel = Mate()
        Return If(m Is Nothing, New Bevel() {Me}, New Bevel() {Me, m})
    End Function
    Private Function MateTeeth() As Integer
        Dim m As Bevel = Mate()
        If m IsNot Nothing Then
            m_intMateTeeth = m.intNumberOfTeeth
            m_blnFirst = Me Is objBevel01
        End If
        Return If(m_intMateTeeth > 0, m_intMateTeeth, intNumberOfTeeth)
    End Function

    ''' <summary>Setting True refreshes what this gear keeps of its mate.</summary>
    <Browsable(False)>
    Public Property Recalculate As Boolean
        Get
            Return m_blnRecalculate
        End Get
        Set(ByVal value As Boolean)
            m_blnRecalculate = value
            If value Then MateTeeth()
        End Set
    End Property


    Public Property Number_of_Teeth As Integer
        Get
            Return intNumberOfTeeth
        End Get
        Set(ByVal value As Integer)
            intNumberOfTeeth = Max(1, value)
        End Set
    End Property
    Public Property Bevel_Type As BevelType
        Get
            Return m_Type
        End Get
        Set(ByVal value As BevelType)
            ' The Gleason depths of the type: 2.000/P working depth for straight and Zerol, 1.700/P for spiral.
            For Each g As Bevel In Pair()
                g.m_Type = value
                g.dblAddendumCoef = If(value = BevelType.Spiral, 0.85, 1)
                g.dblClearanceCoef = 0.188
            Next
        End Set
    End Property
    Public Property Manufacturing_Method As ManufacturingMethod
        Get
            Return m_Method
        End Get
        Set(ByVal value As ManufacturingMethod)
            For Each g As Bevel In Pair()
                g.m_Method = value
            Next
        End Set
    End Property
    Public Property Diametral_Pitch As Double
        Get
            Return dblDiametralPitch
        End Get
        Set(ByVal value As Double)
            If value > 0 Then
                For Each g As Bevel In Pair()
                    g.dblDiametralPitch = value
                Next
            End If
        End Set
    End Property
    Public Property Modular As Double
        Get
            Return 25.4 / dblDiametralPitch
        End Get
        Set(ByVal value As Double)
            If value > 0 Then Diametral_Pitch = 25.4 / value
        End Set
    End Property
    Public Property Pressure_Angle As Double
        Get
            Return dblPressureAngle
        End Get
        Set(ByVal value As Double)
            For Each g As Bevel In Pair()
                g.dblPressureAngle = value
            Next
        End Set
    End Property
    ''' <summary>The mean spiral angle; 0 for straight and Zerol teeth.</summary>
    Public Property Spiral_Angle As Double
        Get
            Return If(m_Type = BevelType.Spiral, dblSpiralAngle, 0)
        End Get
        Set(ByVal value As Double)
            For Each g As Bevel In Pair()
                g.dblSpiralAngle = value
            Next
        End Set
    End Property
    ''' <summary>The hand of this gear; its mate has the other hand.</summary>
    Public Property Spiral_Direction As SpiralHand
        Get
            MateTeeth()
            Return If(m_blnFirst, m_Hand, CType(3 - m_Hand, SpiralHand))
        End Get
        Set(ByVal value As SpiralHand)
            MateTeeth()
            For Each g As Bevel In Pair()
                g.m_Hand = If(m_blnFirst, value, CType(3 - value, SpiralHand))
            Next
        End Set
    End Property
    ''' <summary>The shaft angle Σ, which the two pitch angles add up to.</summary>
    Public Property Angles_Sum_of_Pitch As Double
        Get
            Return m_dblShaftAngle
        End Get
        Set(ByVal value As Double)
            If value > 0 And value < 180 Then
                For Each g As Bevel In Pair()
                    g.m_dblShaftAngle = value
                Next
            End If
        End Set
    End Property
    Public Property Face_Width As Double
        Get
            Return Geo.F
        End Get
        Set(ByVal value As Double)
            For Each g As Bevel In Pair()
                g.dblFaceWidth = value
            Next
        End Set
    End Property
    Public Property Backlash As Double
        Get
            Return dblBacklash
        End Get
        Set(ByVal value As Double)
            For Each g As Bevel In Pair()
                g.dblBacklash = value
            Next
        End Set
    End Property
    Public Property K_Factor As Double
        Get
            Return dblKFactor
        End Get
        Set(ByVal value As Double)
            For Each g As Bevel In Pair()
                g.dblKFactor = value
            Next
        End Set
    End Property
    Public Property Web_Thickness As Double
        Get
            Return Geo.L
        End Get
        Set(ByVal value As Double)
            dblWeb = value
        End Set
    End Property
    Public Property Lead_Crowning_Type As LeadCrowning
        Get
            Return m_Crowning
        End Get
        Set(ByVal value As LeadCrowning)
            m_Crowning = value
        End Set
    End Property
    ''' <summary>Stock taken off each flank at the ends of the face, by a circular arc along the tooth.</summary>
    Public Property Lead_Crowning_Drop As Double
        Get
            Return If(m_Crowning = LeadCrowning.None, 0, m_dblCrowningDrop)
        End Get
        Set(ByVal value As Double)
            m_dblCrowningDrop = Max(0, value)
        End Set
    End Property
    ''' <summary>The arc through both ends and the middle of the face: R = ((F/2)² + δ²) / (2δ).</summary>
    Public ReadOnly Property Lead_Crowning_Radius As Double
        Get
            Dim d As Double = Lead_Crowning_Drop
            Return If(d > 0, ((Face_Width / 2) ^ 2 + d * d) / (2 * d), 0)
        End Get
    End Property

    ' The module in the part's units.
    Private ReadOnly Property mU As Double
        Get
            Return UnitsPerInch / dblDiametralPitch
        End Get
    End Property

    ''' <summary>Every derived size of the gear, lengths in its units, angles in radians.</summary>
    Private Structure BevelGeo
        Public gam, gamM, phi, psi, beta, fa, ra As Double
        Public hk, ht, a, b, bm, p, t, D, A0, F, cta, ctb, zE, L As Double
        Public pinion As Boolean
    End Structure

    Private Function Geo() As BevelGeo
        Dim q As New BevelGeo
        Dim N As Double = Max(1, intNumberOfTeeth), Nm As Double = MateTeeth(), S As Double = m_dblShaftAngle * Deg2Rad
        q.pinion = N < Nm OrElse (N = Nm AndAlso m_blnFirst)
        q.gam = Atan2(Sin(S), Nm / N + Cos(S))
        q.gamM = S - q.gam
        q.phi = dblPressureAngle * Deg2Rad
        q.psi = Spiral_Angle * Deg2Rad
        q.hk = 2 * dblAddendumCoef * mU
        q.ht = q.hk + dblClearanceCoef * mU + If(m_Type = BevelType.Spiral, 0, 0.002 * UnitsPerInch)
        If m_Method = ManufacturingMethod.Generated_Profile_Shift Then
            q.a = q.hk / 2 + dblAddModCoef * mU
        Else
            Dim gP As Double = If(q.pinion, q.gam, q.gamM), gG As Double = S - gP
            Dim Np As Double = Min(N, Nm), Ng As Double = Max(N, Nm)
            Dim m90 As Double = If(Cos(gG) > 0.000001, Sqrt(Ng * Cos(gP) / (Np * Cos(gG))), 1000000.0)
            Dim aG As Double = If(m_Type = BevelType.Spiral, (0.46 + 0.39 / m90 ^ 2) * mU, q.hk * (0.27 + 0.23 / m90 ^ 2))
            q.a = If(q.pinion, q.hk - aG, aG)
        End If
        Dim am As Double = q.hk - q.a
        q.b = q.ht - q.a
        q.bm = q.ht - am
        q.D = N * mU
        q.A0 = q.D / (2 * Max(Sin(q.gam), 0.000001))
        q.fa = q.gam + Atan(q.bm / q.A0)
        q.ra = q.gam - Atan(q.b / q.A0)
        Dim k As Double = If(m_Type = BevelType.Straight, 1 / 3, If(m_Type = BevelType.Spiral, 0.3, 0.25))
        q.F = If(dblFaceWidth > 0, dblFaceWidth, Min(k * q.A0, 10 * mU))
        q.p = PI * mU
        Dim aP As Double = If(q.pinion, q.a, am), aGr As Double = If(q.pinion, am, q.a)
        Dim tG As Double = q.p / 2 - (aP - aGr) * Tan(q.phi) / Cos(q.psi) - dblKFactor * mU
        q.t = If(dblToothThickness > 0, dblToothThickness, If(q.pinion, q.p - tG, tG)) - dblBacklash / 2
        q.beta = If(dblBackAngle > 0, dblBackAngle * Deg2Rad, q.gam)
        q.cta = q.A0 * Cos(q.gam) - q.a * Sin(q.gam)
        ' The back cone runs from the crown twice the whole depth inward (a rim as deep as the teeth),
        ' but not past the axis.
        Dim sB As Double = Min(2 * q.ht, 0.95 * (q.D / 2 + q.a * Cos(q.gam)) / Max(Cos(q.beta), 0.000001))
        q.ctb = sB * Sin(q.beta)
        Dim si As Double = (q.A0 - q.F) / q.A0
        q.zE = (q.A0 - q.F) * Cos(q.gam) + (q.b + q.ht) * si * Sin(q.gam)
        q.L = If(dblWeb > 0, dblWeb, q.cta + q.ctb - q.zE)
        Return q
    End Function

    Public ReadOnly Property Diameter_Pitch As Double
        Get
            Return Geo.D
        End Get
    End Property
    Public ReadOnly Property Circular_Pitch As Double
        Get
            Return PI * mU
        End Get
    End Property
    Public ReadOnly Property Angle_Pitch As Double
        Get
            Return Geo.gam / Deg2Rad
        End Get
    End Property
    Public ReadOnly Property Angle_Face As Double
        Get
            Return Geo.fa / Deg2Rad
        End Get
    End Property
    Public ReadOnly Property Angle_Root As Double
        Get
            Return Geo.ra / Deg2Rad
        End Get
    End Property
    Public ReadOnly Property Outer_Cone_Distance As Double
        Get
            Return Geo.A0
        End Get
    End Property
    Public ReadOnly Property Addendum As Double
        Get
            Return Geo.a
        End Get
    End Property
    Public ReadOnly Property Dedendum As Double
        Get
            Return Geo.b
        End Get
    End Property
    Public ReadOnly Property Whole_Depth As Double
        Get
            Return Geo.ht
        End Get
    End Property
    ''' <summary>Outer transverse circular thickness at the pitch circle, less half the backlash.</summary>
    Public ReadOnly Property Tooth_Thickness As Double
        Get
            Return Geo.t
        End Get
    End Property
    Public ReadOnly Property Fillet_Radius As Double
        Get
            Return If(dblFilletRadius > 0, dblFilletRadius, dblFilletCoef * mU)
        End Get
    End Property
    ''' <summary>The addendum less half the working depth.</summary>
    Public ReadOnly Property Addendum_Modification As Double
        Get
            Dim q As BevelGeo = Geo()
            Return q.a - q.hk / 2
        End Get
    End Property
    ''' <summary>x = addendum modification / module. Setting it selects Generated_Profile_Shift; the mate gets −x.</summary>
    Public Property Coefficient_Addendum_Modification As Double
        Get
            Return Addendum_Modification / mU
        End Get
        Set(ByVal value As Double)
            For Each g As Bevel In Pair()
                g.m_Method = ManufacturingMethod.Generated_Profile_Shift
                g.dblAddModCoef = If(g Is Me, value, -value)
            Next
        End Set
    End Property
    ''' <summary>Pitch apex to crown along the axis: A0 cos γ − a sin γ.</summary>
    Public ReadOnly Property Crown_To_Apex As Double
        Get
            Return Geo.cta
        End Get
    End Property
    Public ReadOnly Property Crown_To_Back As Double
        Get
            Return Geo.ctb
        End Get
    End Property
    ''' <summary>Pitch apex to the back (locating) face.</summary>
    Public ReadOnly Property Mounting_Distance As Double
        Get
            Dim q As BevelGeo = Geo()
            Return q.cta + q.ctb
        End Get
    End Property

    Public ReadOnly Property Tensile_Strength_Ultimate_PSI As Double
        Get
            Return MaterialData(Material, 0)
        End Get
    End Property
    Public ReadOnly Property Compressive_Yield_Strength_PSI As Double
        Get
            Return MaterialData(Material, 1)
        End Get
    End Property
    Public ReadOnly Property Modulus_of_Elasticity_KSI As Double
        Get
            Return MaterialData(Material, 2)
        End Get
    End Property
    Public ReadOnly Property Poissons_Ratio As Double
        Get
            Return MaterialData(Material, 3)
        End Get
    End Property
    Public ReadOnly Property Shrinkage_Rate As Double
        Get
            Return MaterialData(Material, 4)
        End Get
    End Property
    ''' <summary>The Lewis safe static stress, a third of the ultimate strength.</summary>
    Public ReadOnly Property Safe_Bending_Strength_PSI As Double
        Get
            Return Tensile_Strength_Ultimate_PSI / 3
        End Get
    End Property

    ''' <summary>Sine of the spiral angle at cone distance A of a tooth cut on an arc of radius Am through the mean point.</summary>
    Private Function SinPsi(ByVal A As Double, ByVal Am As Double) As Double
        If m_Type = BevelType.Straight Then Return 0
        Return Max(-0.99, Min(0.99, (A * A - Am * Am) / (2 * A * Am) + Am * Sin(Spiral_Angle * Deg2Rad) / A))
    End Function

    ''' <summary>Turn of the tooth in the crown gear plane from the mean point to cone distance A: ∫ tan ψ / A dA.</summary>
    Private Function Theta(ByVal A As Double, ByVal Am As Double) As Double
        If m_Type = BevelType.Straight Then Return 0
        Dim s As Double, h As Double = (A - Am) / 16
        For i As Integer = 0 To 16
            Dim x As Double = Am + i * h, sp As Double = SinPsi(x, Am)
            s += If(i = 0 Or i = 16, 1, If(i Mod 2 = 1, 4, 2)) * sp / Sqrt(1 - sp * sp) / x
        Next
        Return If(Spiral_Direction = SpiralHand.Left_Hand, 1, -1) * s * h / 3
    End Function

    ''' <summary>
    ''' The blank is revolved from a profile on the Top plane (x radial, y along the axis, the back face
    ''' at y = −L/2 and the front face at +L/2, the pitch apex ahead of it): back face, back cone, face
    ''' cone, front cone to the rim's toe, front face. Each tooth space section is the space of the
    ''' back-cone (Tredgold) spur gear, radius A·tan γ, on the plane normal to the pitch cone at cone
    ''' distance A, turned about the axis by the spiral. The cut is a loft through these sections, 2 for
    ''' straight teeth and 5 for curved or crowned ones. The points are (x, y, z), right-handed, z the
    ''' Top sketch's y, as CreatePlaneBy3Points reads them (CAD x, −CAD z, CAD y). The sections are carried
    ''' along the rays from the apex onto planes parallel to Front (SketchLoftTooth): Front's normal
    ''' points to −z, so dblXc = −z of the plane, and Front's sketch (x, y) is (x, −y). When the top of the
    ''' cut leans within 5° of the plane of rotation they stay on the normal planes (Sweep), each given by
    ''' three points: the pitch point, one along the pitch circle (the sketch's x) and one outward along
    ''' the back cone (the sketch's y); Sweep(0..2) then hold the space's centre line on the pitch cone,
    ''' at the root and at the top of the cut, 8 points each. The cut is patterned around the axis, then
    ''' hubs and bore follow.
    ''' </summary>
    Public Function PartCAD(ByVal myAP As AssyPosition, Optional ByVal blnFlag As Boolean = False) As PartFeaturesALL
        Dim sk As New PartFeaturesALL, q As BevelGeo = Geo()
        Dim sg As Double = Sin(q.gam), cg As Double = Cos(q.gam), Ai As Double = q.A0 - q.F, si As Double = Ai / q.A0
        sk.PartName = strName
        ' The profile as (r, z), z from the pitch apex toward the back.
        Dim hi As Double = q.a - q.F * Tan(q.fa - q.gam)
        Dim zB As Double = q.cta + q.ctb, rC As Double = q.D / 2 + q.a * cg
        Dim rE As Double = Ai * sg - (q.b + q.ht) * si * cg
        Dim rz(,) As Double = {{0, zB}, {rC - q.ctb / Tan(q.beta), zB}, {rC, q.cta}, {Ai * sg + hi * cg, Ai * cg - hi * sg},
            {rE, q.zE}, {rE, zB - q.L}, {0, zB - q.L}}
        Dim Y0 As Double = zB - q.L / 2
        With sk.SketchRevolveBase
            .Name = "BevelBlank"
            .SketchCI.SketchName = "SketchRevolve" & strName
            .SketchCI.Plane = PartFeaturesALL.PlanesCI.Top
            For i As Integer = 0 To 6
                Dim j As Integer = (i + 1) Mod 7
                If Abs(rz(i, 0) - rz(j, 0)) + Abs(rz(i, 1) - rz(j, 1)) > 0.000000001 Then .SketchCI.Add(New LineCI(rz(i, 0), Y0 - rz(i, 1), rz(j, 0), Y0 - rz(j, 1)))
            Next
        End With

        Dim n As Integer = If(m_Type = BevelType.Straight AndAlso Lead_Crowning_Drop = 0, 2, 5)
        Dim np As Integer = If(objOptions Is Nothing, 10, CInt(objOptions.Involute_Precision))
        Dim e As Double = 0.05 * q.F, Am As Double = q.A0 - q.F / 2, Rk As Double = Lead_Crowning_Radius
        Dim yTop As Double = q.a + q.ht / 2
        Dim blnLoft As Boolean = q.gam + Atan(yTop / q.A0) < 85 * Deg2Rad
        ' The loft planes span the teeth along the axis (crown, heel root, toe tip, toe root) and a little more.
        Dim zT() As Double = {q.cta, q.A0 * cg + q.b * sg, Ai * cg - hi * sg, Ai * cg + q.b * si * sg}
        Dim dz As Double = 0.05 * (zT.Max - zT.Min), z0 As Double = zT.Min - dz, z1 As Double = zT.Max + dz
        For k As Integer = 0 To n - 1
            Dim zk As Double = z0 + (z1 - z0) * k / (n - 1)
            Dim A As Double = If(blnLoft, zk / cg, Ai - e + (q.F + 2 * e) * k / (n - 1)), s As Double = A / q.A0
            Dim sp As Double = SinPsi(A, Am), phiT As Double = Atan(Tan(q.phi) / Sqrt(1 - sp * sp))
            Dim Rv As Double = A * sg / Max(cg, 0.001), rb As Double = Rv * Cos(phiT)
            Dim u As Double = Max(-q.F / 2, Min(q.F / 2, A - Am)), dw As Double = If(Rk > 0, Rk - Sqrt(Rk * Rk - u * u), 0)
            Dim eta As Double = ((q.p - q.t) * s / 2 + dw) / Rv - Inv(phiT)
            Dim rf As Double = Rv - q.b * s, rt As Double = Rv + yTop * s
            ' The closed space: right flank up, top, left flank down, root.
            Dim X(2 * np + 1) As Double, Y(2 * np + 1) As Double
            For j As Integer = 0 To np
                Dim r As Double = rf + (rt - rf) * j / np, et As Double = eta + Inv(Acos(Min(1, rb / r)))
                X(j) = r * Sin(et) : Y(j) = r * Cos(et) - Rv
                X(2 * np + 1 - j) = -X(j) : Y(2 * np + 1 - j) = Y(j)
            Next
            Dim f(,) As Double = Frame(A, Theta(A, Am) / sg, q.gam, Y0)
            If blnLoft Then
                For j As Integer = 0 To 2 * np + 1
                    Dim V(2) As Double
                    For c As Integer = 0 To 2
                        V(c) = f(0, c) + X(j) * f(1, c) + Y(j) * f(2, c)
                    Next
                    X(j) = V(0) * zk / (Y0 - V(2)) : Y(j) = -V(1) * zk / (Y0 - V(2))
                Next
            End If
            Dim sc As New SketchCI
            sc.SketchName = "ToothSketch" & (k + 1).ToString
            For j As Integer = 0 To 2 * np + 1
                Dim i As Integer = (j + 1) Mod (2 * np + 2)
                sc.Add(New LineCI(X(j), Y(j), X(i), Y(i)))
            Next
            If blnLoft Then
                sk.SketchLoftTooth.Sketch(k) = sc
                sk.SketchLoftTooth.dblXc(k) = zk - Y0
                sk.SketchLoftTooth.blnPlaneDirection(k) = zk > Y0
            Else
                For i As Integer = 0 To 2
                    For c As Integer = 0 To 2
                        sc.dblPlanePoints(i, c) = f(0, c) + If(i = 0, 0, mU * f(i, c))
                    Next
                Next
                sk.Sweep.SketchesCI(k) = sc
            End If
        Next
        If blnLoft Then
            sk.SketchLoftTooth.Name = "ToothCut"
            sk.SketchLoftTooth.intSketches = n
        Else
            sk.Sweep.Name = "ToothCut"
            sk.Sweep.intSketches = n
            For i As Integer = 0 To 2
                Dim pts(7, 2) As Double, h As Double = If(i = 0, 0, If(i = 1, -q.b, yTop))
                For j As Integer = 0 To 7
                    Dim A As Double = Ai - e + (q.F + 2 * e) * j / 7
                    Dim f(,) As Double = Frame(A, Theta(A, Am) / sg, q.gam, Y0)
                    For c As Integer = 0 To 2
                        pts(j, c) = f(0, c) + h * A / q.A0 * f(2, c)
                    Next
                Next
                sk.Sweep.SweepPoints(i) = pts
            Next
        End If

        sk.Pattern.SetCircular("Pattern" & strName, intNumberOfTeeth, q.D / 2)
        AddHubBore(sk, q.L)
        Return sk
    End Function

    ''' <summary>
    ''' Row 0: the pitch point at cone distance A and angle w about the axis (axial y = Y0 − A cos γ);
    ''' row 1: the unit vector along the pitch circle; row 2: the unit vector outward along the back cone.
    ''' </summary>
    Private Shared Function Frame(ByVal A As Double, ByVal w As Double, ByVal gam As Double, ByVal Y0 As Double) As Double(,)
        Dim sg As Double = Sin(gam), cg As Double = Cos(gam)
        Return New Double(,) {{A * sg * Cos(w), A * sg * Sin(w), Y0 - A * cg}, {-Sin(w), Cos(w), 0}, {cg * Cos(w), cg * Sin(w), sg}}
    End Function
End Class
