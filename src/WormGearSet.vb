''' <summary>
''' A cylindrical worm and its wheel, crossed at 90°. Pitch and module are given in the plane Gear_System
''' names (axial: the wheel's transverse plane; normal: normal to the thread), the pressure angle in the
''' normal plane. Lead angle: tan λ = z1·mx / d1 (axial), sin λ = z1·mn / d1 (normal). Tooth depths follow
''' AGMA 6022 (a = 0.3183 px, ht = 0.6866 px, or 0.7003 px + 0.002 in below px = 0.16 in) or DIN 3975
''' with the hob reference profile of DIN 3972. Centre distance a = (d1 + d2)/2 + (x1 + x2)·m.
''' Length inputs are in the component's units; dblWormLength, dblGearFaceWidth and dblFilletRadius at 0
''' take their recommended values.
''' </summary>
<Serializable>
Public Class WormGearSet
    Inherits HubBore

    Public Enum Direction
        Right_Hand = 0
        Left_Hand = 1
    End Enum
    Public Enum CreateWormWheel
        Both_models_and_assembly = 0
        Both_models_only = 1
        Wheel_only = 2
        Worm_only = 3
    End Enum
    ''' <summary>Loft: the tooth is lofted (or, non-enveloping, cut by a helix). Cavity: cut by the hob in an assembly.</summary>
    Public Enum CutMethod
        Loft = 0
        Cavity = 1
    End Enum
    Public Enum GearStandard
        AGMA_6022 = 0
        DIN_3975 = 1
    End Enum
    Public Enum PitchSystem
        Axial_Pitch = 0
        Normal_Pitch = 1
    End Enum
    ''' <summary>Single: the wheel is throated around the worm. Non: a cylindrical (helical) wheel. Double: the worm is throated around the wheel too.</summary>
    Public Enum EnvelopingSystem
        Single_Enveloping = 0
        Non_Enveloping = 1
        Double_Enveloping = 2
    End Enum
    ''' <summary>DIN 3972 tool reference profiles: tool addendum 1.167m, 1.25m, 1.25m + 0.25∛m, 1.25m + 0.6∛m.</summary>
    Public Enum DINProfile
        Profile_I = 1
        Profile_II = 2
        Profile_III = 3
        Profile_IV = 4
    End Enum
    Public Enum Materials
        Cast_Steel = 0
        Gray_Cast_Iron = 1
        Phosphor_Bronze = 2
    End Enum
    Public Enum PartColor
        Gray = 0
        Silver = 1
        Bronze = 2
        Gold = 3
    End Enum

    ' Material rows: ultimate tensile, compressive yield, Lewis safe static bending (psi), E (ksi),
    ' Poisson's ratio, pattern shrinkage (in/in): cast steel ASTM A27 65-35, gray iron ASTM 30, cast tin
    ' (phosphor) gear bronze.
    Private Shared ReadOnly MaterialTable(,) As Double = {
        {65000, 35000, 20000, 30000, 0.292, 0.0208},
        {31000, 109000, 8000, 14500, 0.211, 0.0104},
        {40000, 25000, 12000, 16100, 0.349, 0.0156}}

    Private m_Units As ciUnits = ciUnits.Inches
    Private m_dblWormLength As Double
    Private m_dblFaceWidth As Double = 0.625
    Private m_dblPin As Double
    Private m_dblITR(1) As Double

    Public Property strName As String = "Worm Set"
    Public Property Annotation As New AnnotationWorm
    Public Property Gear_Standard As GearStandard = GearStandard.AGMA_6022
    Public Property Gear_System As PitchSystem = PitchSystem.Axial_Pitch
    Public Property Enveloping_System As EnvelopingSystem = EnvelopingSystem.Single_Enveloping
    Public Property DIN_3972_Profile As DINProfile = DINProfile.Profile_II
    Public Property intThreads As Integer = 1
    Public Property intNumberOfTeeth As Integer = 40
    ''' <summary>Diametral pitch (1/in) in the plane Gear_System names.</summary>
    Public Property dblDiametralPitch As Double = 10
    ''' <summary>Normal pressure angle, degrees.</summary>
    Public Property dblPressureAngle As Double = 14.5
    Public Property dblWormPitchDiameter As Double = 1.25
    Public Property dblFilletRadius As Double
    Public Property Addendum_Modification_Coefficient_Worm As Double
    Public Property Addendum_Modification_Coefficient_Wheel As Double
    ''' <summary>Thinning of the worm thread (axial) for backlash.</summary>
    Public Property Backlash_Worm As Double
    ''' <summary>Thinning of the wheel tooth (transverse) for backlash.</summary>
    Public Property Backlash_Gear As Double
    Public Property Direction_Gear As Direction = Direction.Right_Hand
    Public Property Create_Worm_and_or_Wheel As CreateWormWheel = CreateWormWheel.Both_models_and_assembly
    Public Property Wheel_Cut_Method As CutMethod = CutMethod.Loft
    Public Property Material As Materials = Materials.Phosphor_Bronze
    Public Property Part_Color As PartColor = PartColor.Bronze
    Public Property dblWormBore As Double = 0.5
    Public Property dblWormBoreChamfer As Double = 0.02
    Public Property Keyway_Worm As Boolean
    ''' <summary>The cavity cut's myTweek: the hob's turn before the first cut, degrees.</summary>
    Public Property dblAdvancedTweek As Double
    ''' <summary>True: Pin_Diameter is the best wire for the thread.</summary>
    Public Property blnUseAutoPin As Boolean = True

    Public Sub New()
        dblBore(Me) = 1
        dblBoreChamfer = 0.03
        dblHubDiameterSide(1) = 2
        dblHubProjectionSide(1) = 0.5
    End Sub

    ''' <summary>Changing the units converts every length input, so the set keeps its size.</summary>
    Public Overrides Property Units As ciUnits
        Get
            Return m_Units
        End Get
        Set(ByVal value As ciUnits)
            If value = m_Units Then Exit Property
            Dim f As Double = If(value = ciUnits.Inches, 1 / 25.4, 25.4)
            dblWormPitchDiameter *= f : m_dblWormLength *= f : m_dblFaceWidth *= f : dblFilletRadius *= f
            Backlash_Worm *= f : Backlash_Gear *= f : m_dblPin *= f : dblWormBore *= f : dblWormBoreChamfer *= f
            m_dblITR(0) *= f : m_dblITR(1) *= f : dblBore(Me) *= f : dblBoreChamfer *= f
            For i As Integer = 1 To 2
                dblHubDiameterSide(i) *= f : dblHubFilletSide(i) *= f : dblHubProjectionSide(i) *= f
            Next
            m_Units = value
        End Set
    End Property

#Region "Geometry"
    ' The module of the Gear_System plane, in the component's units; depths and shifts are multiples of it.
    Private ReadOnly Property mS As Double
        Get
            Return UnitsPerInch / dblDiametralPitch
        End Get
    End Property
    Private ReadOnly Property Lambda As Double
        Get
            Dim q As Double = intThreads * mS / dblWormPitchDiameter
            Return If(Gear_System = PitchSystem.Normal_Pitch, Math.Asin(Math.Min(q, 1)), Math.Atan(q))
        End Get
    End Property
    Private ReadOnly Property mx As Double
        Get
            Return If(Gear_System = PitchSystem.Normal_Pitch, mS / Math.Cos(Lambda), mS)
        End Get
    End Property
    Private ReadOnly Property px As Double
        Get
            Return Math.PI * mx
        End Get
    End Property
    Private ReadOnly Property AlphaN As Double
        Get
            Return dblPressureAngle * Deg2Rad
        End Get
    End Property
    Private ReadOnly Property AlphaX As Double
        Get
            Return Math.Atan(Math.Tan(AlphaN) / Math.Cos(Lambda))
        End Get
    End Property
    ' Dedendum of the unmodified tooth.
    Private ReadOnly Property hf0 As Double
        Get
            If Gear_Standard = GearStandard.AGMA_6022 Then
                Dim p As Double = Math.PI * mS
                Return If(p < 0.16 * UnitsPerInch, 0.7003 * p + 0.002 * UnitsPerInch, 0.6866 * p) - mS
            End If
            Dim q As Double = Math.Pow(mS * 25.4 / UnitsPerInch, 1 / 3) * UnitsPerInch / 25.4
            Select Case DIN_3972_Profile
                Case DINProfile.Profile_I : Return 1.167 * mS
                Case DINProfile.Profile_III : Return 1.25 * mS + 0.25 * q
                Case DINProfile.Profile_IV : Return 1.25 * mS + 0.6 * q
            End Select
            Return 1.25 * mS
        End Get
    End Property
    ' Radius of the wheel's throat arc, about the worm axis.
    Private ReadOnly Property ThroatRadius As Double
        Get
            Return dblCenterDistance - dblPitchDiameter / 2 - Addendum_Gear
        End Get
    End Property
    Private ReadOnly Property Places As Integer
        Get
            Return strDecimals.Length - 2
        End Get
    End Property

    ''' <summary>The worm's lead angle at its pitch diameter, degrees.</summary>
    Public ReadOnly Property dblWormHelixAngle As Double
        Get
            Return Lambda / Deg2Rad
        End Get
    End Property
    Public ReadOnly Property Lead_Worm_Angle As Double
        Get
            Return dblWormHelixAngle
        End Get
    End Property
    ''' <summary>Axial (wheel transverse) diametral pitch; set, it keeps Gear_System's plane.</summary>
    Public Property Diametral_Pitch As Double
        Get
            Return UnitsPerInch / mx
        End Get
        Set(ByVal value As Double)
            dblDiametralPitch = If(Gear_System = PitchSystem.Normal_Pitch, Math.Sqrt(value ^ 2 + (intThreads * UnitsPerInch / dblWormPitchDiameter) ^ 2), value)
        End Set
    End Property
    Public ReadOnly Property Diametral_Pitch_Normal As Double
        Get
            Return Diametral_Pitch / Math.Cos(Lambda)
        End Get
    End Property
    ''' <summary>Axial module, mm.</summary>
    Public Property Modular As Double
        Get
            Return 25.4 / Diametral_Pitch
        End Get
        Set(ByVal value As Double)
            Diametral_Pitch = 25.4 / value
        End Set
    End Property
    Public ReadOnly Property Module_Normal As Double
        Get
            Return 25.4 / Diametral_Pitch_Normal
        End Get
    End Property
    Public ReadOnly Property Pressure_Angle As Double
        Get
            Return AlphaX / Deg2Rad
        End Get
    End Property
    Public ReadOnly Property Pressure_Angle_Normal As Double
        Get
            Return dblPressureAngle
        End Get
    End Property
    ''' <summary>The wheel's pitch diameter, z2·mx.</summary>
    Public ReadOnly Property dblPitchDiameter As Double
        Get
            Return intNumberOfTeeth * mx
        End Get
    End Property
    Public ReadOnly Property Diameter_Pitch_Gear As Double
        Get
            Return dblPitchDiameter
        End Get
    End Property
    Public ReadOnly Property Diameter_Pitch_Worm As Double
        Get
            Return dblWormPitchDiameter
        End Get
    End Property
    Public ReadOnly Property dblCenterDistance As Double
        Get
            Return (dblWormPitchDiameter + dblPitchDiameter) / 2 + (Addendum_Modification_Coefficient_Worm + Addendum_Modification_Coefficient_Wheel) * mS
        End Get
    End Property
    Public ReadOnly Property Center_Distance As Double
        Get
            Return dblCenterDistance
        End Get
    End Property
    ''' <summary>The wheel's circular pitch, equal to the worm's axial pitch; set, it sets the pitch.</summary>
    Public Property dblGearLead As Double
        Get
            Return px
        End Get
        Set(ByVal value As Double)
            Diametral_Pitch = Math.PI * UnitsPerInch / value
        End Set
    End Property
    Public ReadOnly Property Lead_Gear As Double
        Get
            Return px
        End Get
    End Property
    Public ReadOnly Property dblWormLead As Double
        Get
            Return intThreads * px
        End Get
    End Property
    Public ReadOnly Property Lead_Worm As Double
        Get
            Return dblWormLead
        End Get
    End Property
    Public ReadOnly Property Addendum_Worm As Double
        Get
            Return (1 + Addendum_Modification_Coefficient_Worm) * mS
        End Get
    End Property
    Public ReadOnly Property Dedendum_Worm As Double
        Get
            Return hf0 - Addendum_Modification_Coefficient_Worm * mS
        End Get
    End Property
    Public ReadOnly Property Addendum_Gear As Double
        Get
            Return (1 + Addendum_Modification_Coefficient_Wheel) * mS
        End Get
    End Property
    Public ReadOnly Property Dedendum_Gear As Double
        Get
            Return hf0 - Addendum_Modification_Coefficient_Wheel * mS
        End Get
    End Property
    Public ReadOnly Property Whole_Depth As Double
        Get
            Return mS + hf0
        End Get
    End Property
    Public ReadOnly Property dblWormOD As Double
        Get
            Return dblWormPitchDiameter + 2 * Addendum_Worm
        End Get
    End Property
    ''' <summary>
    ''' Throat diameter d2 + 2·ha2, plus the rim: AGMA (Machinery's Handbook) 0.4775·px for 1–2 threads,
    ''' 0.3183·px for more; DIN 3975 2m, 1.5m (2–3 threads), m. A non-enveloping wheel has none.
    ''' </summary>
    Public ReadOnly Property Gear_Outside_Diameter As Double
        Get
            Dim dt As Double = dblPitchDiameter + 2 * Addendum_Gear
            If Enveloping_System = EnvelopingSystem.Non_Enveloping Then Return dt
            If Gear_Standard = GearStandard.AGMA_6022 Then Return dt + If(intThreads <= 2, 0.4775, 0.3183) * px
            Return dt + If(intThreads = 1, 2, If(intThreads <= 3, 1.5, 1)) * mS
        End Get
    End Property
    ''' <summary>Worm face length; 0 gives 2·√(rt² − (a − ra1)²), rt the wheel's throat radius (AGMA 6022).</summary>
    Public Property dblWormLength As Double
        Get
            If m_dblWormLength > 0 Then Return m_dblWormLength
            Return 2 * Math.Sqrt(Math.Max(0, (dblPitchDiameter / 2 + Addendum_Gear) ^ 2 - (dblCenterDistance - dblWormOD / 2) ^ 2))
        End Get
        Set(ByVal value As Double)
            m_dblWormLength = value
        End Set
    End Property
    Public ReadOnly Property Length_Worm As Double
        Get
            Return dblWormLength
        End Get
    End Property
    ''' <summary>Wheel face width; 0 gives 2/3·d1 but no more than the worm tip chord 2·√(ra1² − (a − ra2)²).</summary>
    Public Property dblGearFaceWidth As Double
        Get
            If m_dblFaceWidth > 0 Then Return m_dblFaceWidth
            Return Math.Min(2 / 3 * dblWormPitchDiameter, 2 * Math.Sqrt(Math.Max(0, (dblWormOD / 2) ^ 2 - ThroatRadius ^ 2)))
        End Get
        Set(ByVal value As Double)
            m_dblFaceWidth = value
        End Set
    End Property
    Public ReadOnly Property Face_Width As Double
        Get
            Return dblGearFaceWidth
        End Get
    End Property
    ''' <summary>Root fillet; 0 gives the largest the clearance holds, c / (1 − sin αn) (basic rack).</summary>
    Public ReadOnly Property Fillet_Radius As Double
        Get
            If dblFilletRadius > 0 Then Return dblFilletRadius
            Return (hf0 - mS) / (1 - Math.Sin(AlphaN))
        End Get
    End Property
    ''' <summary>Axial thread thickness at d1.</summary>
    Public ReadOnly Property Tooth_Thickness_Worm As Double
        Get
            Return px / 2 + 2 * Addendum_Modification_Coefficient_Worm * mS * Math.Tan(AlphaX) - Backlash_Worm
        End Get
    End Property
    ''' <summary>Transverse tooth thickness at d2.</summary>
    Public ReadOnly Property Tooth_Thickness_Gear As Double
        Get
            Return px / 2 + 2 * Addendum_Modification_Coefficient_Wheel * mS * Math.Tan(AlphaX) - Backlash_Gear
        End Get
    End Property
    ''' <summary>How far the throated rim rises from the throat to the faces: rt − √(rt² − (b/2)²), up to the OD.</summary>
    Public ReadOnly Property Crowning_Drop As Double
        Get
            If Enveloping_System = EnvelopingSystem.Non_Enveloping Then Return 0
            Dim rt As Double = ThroatRadius
            Return Math.Min(rt - Math.Sqrt(Math.Max(0, rt ^ 2 - (dblGearFaceWidth / 2) ^ 2)), Gear_Outside_Diameter / 2 - dblPitchDiameter / 2 - Addendum_Gear)
        End Get
    End Property
    ''' <summary>Axial-section (rack and wheel) contact ratio: [√(ra2² − rb2²) − r2·sin αx + h/sin αx] / (px·cos αx).</summary>
    Public ReadOnly Property Contact_Ratio As Double
        Get
            Dim r2 As Double = dblPitchDiameter / 2, ra2 As Double = r2 + Addendum_Gear, ax As Double = AlphaX
            Dim h As Double = r2 - dblCenterDistance + dblWormOD / 2
            Return (Math.Sqrt(ra2 ^ 2 - (r2 * Math.Cos(ax)) ^ 2) - r2 * Math.Sin(ax) + h / Math.Sin(ax)) / (px * Math.Cos(ax))
        End Get
    End Property
    ''' <summary>(0) the worm's, (1) the wheel's radius where the flank meets the fillet; set, a fixed value.</summary>
    Public Property dblInvoluteTrochoidRadius(ByVal i As Integer) As Double
        Get
            If m_dblITR(i) > 0 Then Return m_dblITR(i)
            If i = 0 Then Return dblWormPitchDiameter / 2 - Dedendum_Worm + Fillet_Radius * (1 - Math.Sin(AlphaX))
            Return Math.Max(dblPitchDiameter / 2 * Math.Cos(AlphaX), dblPitchDiameter / 2 - Dedendum_Gear)
        End Get
        Set(ByVal value As Double)
            m_dblITR(i) = value
        End Set
    End Property
#End Region

#Region "Material"
    Public ReadOnly Property Tensile_Strength_Ultimate_PSI As Double
        Get
            Return MaterialTable(Material, 0)
        End Get
    End Property
    Public ReadOnly Property Compressive_Yield_Strength_PSI As Double
        Get
            Return MaterialTable(Material, 1)
        End Get
    End Property
    Public ReadOnly Property Safe_Bending_Strength_PSI As Double
        Get
            Return MaterialTable(Material, 2)
        End Get
    End Property
    Public ReadOnly Property Modulus_of_Elasticity_KSI As Double
        Get
            Return MaterialTable(Material, 3)
        End Get
    End Property
    Public ReadOnly Property Poissons_Ratio As Double
        Get
            Return MaterialTable(Material, 4)
        End Get
    End Property
    Public ReadOnly Property Shrinkage_Rate As Double
        Get
            Return MaterialTable(Material, 5)
        End Get
    End Property
#End Region

#Region "Inspection"
    ''' <summary>
    ''' The pin for the three-wire check. Automatic: the best wire of the thread in its normal section,
    ''' W = pn / (2·cos αn), pn = px·cos λ, to the display decimals. Setting a value keeps it and clears
    ''' blnUseAutoPin.
    ''' </summary>
    Public Property Pin_Diameter As Double
        Get
            If blnUseAutoPin Then Return Math.Round(px * Math.Cos(Lambda) / (2 * Math.Cos(AlphaN)), Places)
            Return m_dblPin
        End Get
        Set(ByVal value As Double)
            m_dblPin = value
            blnUseAutoPin = False
        End Set
    End Property
    ''' <summary>
    ''' Over three pins W on the worm, in the normal section: M = d1 + W·(1 + 1/sin αn) − en·cot αn, en the
    ''' normal space width at d1, (px − thread thickness)·cos λ.
    ''' </summary>
    Public ReadOnly Property Worm_Measurement_Over_3_Pins As Double
        Get
            Dim w As Double = Pin_Diameter, en As Double = (px - Tooth_Thickness_Worm) * Math.Cos(Lambda)
            Return Math.Round(dblWormPitchDiameter + w * (1 + 1 / Math.Sin(AlphaN)) - en / Math.Tan(AlphaN), Places)
        End Get
    End Property
#End Region

#Region "CAD"
    ''' <summary>The wheel with its tooth space as a straight cut of the mid-plane sketch (tooth sketch and DXF).</summary>
    Public Function PartCAD(ByVal myAP As AssyPosition, Optional ByVal blnFlag As Boolean = False) As PartFeaturesALL
        Return Wheel(False)
    End Function
    ''' <summary>
    ''' The wheel: a revolved blank, throated about the worm axis unless non-enveloping; the tooth space
    ''' lofted through sections in planes turned about the worm axis, each moved along it by the worm's
    ''' lead (non-enveloping: cut along the wheel's helix); the tooth pattern; hubs and bore.
    ''' </summary>
    Public Function PartCADGear(Optional ByVal myAP As AssyPosition = Nothing) As PartFeaturesALL
        Return Wheel(True)
    End Function
    ''' <summary>The worm: a revolved body with the thread space cut along its helix (double enveloping: swept along guide curves).</summary>
    Public Function PartCADworm() As PartFeaturesALL
        Return Threaded(False)
    End Function
    ''' <summary>The hob for the cavity cut: the worm grown by the clearance, its thread the wheel's space.</summary>
    Public Function PartCADhobb() As PartFeaturesALL
        Return Threaded(True)
    End Function

    Private Function Wheel(ByVal bln3D As Boolean) As PartFeaturesALL
        Dim sk As New PartFeaturesALL With {.PartName = strName & "_wheel"}
        Dim a As Double = dblCenterDistance, h As Double = dblGearFaceWidth / 2, ro As Double = Gear_Outside_Diameter / 2
        Dim rt As Double = ThroatRadius, r2 As Double = dblPitchDiameter / 2
        With sk.SketchRevolveBase
            .Name = "WheelBlank"
            .SketchCI.SketchName = "WheelBlankSketch"
            .SketchCI.Plane = PartFeaturesALL.PlanesCI.Top
            Dim xe As Double = a - Math.Sqrt(Math.Max(0, rt ^ 2 - h ^ 2))
            If Enveloping_System = EnvelopingSystem.Non_Enveloping Then
                Poly(.SketchCI, {0, -h, ro, -h, ro, h, 0, h})
            ElseIf xe <= ro Then
                .SketchCI.Add(New LineCI(0, -h, xe, -h))
                .SketchCI.Add(New ArcByCSECI(a, 0, xe, h, xe, -h, 1))
                .SketchCI.Add(New LineCI(xe, h, 0, h))
                .SketchCI.Add(New LineCI(0, h, 0, -h))
            Else
                Dim yc As Double = Math.Sqrt(rt ^ 2 - (a - ro) ^ 2)
                Poly(.SketchCI, {0, h, 0, -h, ro, -h, ro, -yc}, False)
                .SketchCI.Add(New ArcByCSECI(a, 0, ro, yc, ro, -yc, 1))
                Poly(.SketchCI, {ro, yc, ro, h, 0, h}, False)
            End If
        End With
        If Not bln3D Then
            With sk.SketchExtrudeTooth
                .SketchCI = ToothSpace(0)
                .Name = "ToothCut"
                .IsCut = True
                .Depth1 = h + mx
                .Depth2 = h + mx
                .intSideSE = 2
            End With
        ElseIf Enveloping_System = EnvelopingSystem.Non_Enveloping Then
            If Wheel_Cut_Method = CutMethod.Loft Then
                With sk.WormGearHelix
                    .SketchCI = ToothSpace(0)
                    .SketchName = "ToothSketch" : .CutName = "ToothHelixCut" : .HelixName = "ToothHelix"
                    .HelixPlaneName = "ToothHelixPlane" : .ToothPlaneName = "ToothPlane"
                    .dblHelixDiameter = 2 * r2
                    .dblWormLead = 2 * Math.PI * r2 / Math.Tan(Lambda)
                    .dblHelixAngle = dblWormHelixAngle
                    .dblPlaneOffset = h + mx
                    .dblYc = -(h + mx)
                    .Clockwise = Direction_Gear = Direction.Right_Hand
                End With
            End If
        Else
            With sk.SketchLoftTooth
                .Name = "ToothLoftCut"
                .dblWormAxisDist = a
                .intSketches = 7
                ' The sections span the face at the wheel's root, seen from the worm axis.
                Dim tm As Double = Math.Asin(Math.Min(0.95, (h + mx) / (a - r2 + Dedendum_Gear)))
                Dim s As Double = If(Direction_Gear = Direction.Right_Hand, 1, -1)
                For j As Integer = 0 To .intSketches - 1
                    Dim t As Double = tm * (2 * j / (.intSketches - 1) - 1)
                    .Sketch(j) = ToothSpace(s * dblWormLead * t / (2 * Math.PI))
                    .Sketch(j).Plane = PartFeaturesALL.PlanesCI.WormGearToothByWormAxis
                    .Sketch(j).dblPlaneAngle = t / Deg2Rad
                    .Sketch(j).SketchName = "ToothSection" & j
                Next
            End With
        End If
        If Wheel_Cut_Method = CutMethod.Cavity Then sk.WormWheelCutMethod = PartFeaturesALL.WormWheelCutType.Cavity
        sk.Pattern.SetCircular("ToothPattern", intNumberOfTeeth, r2)
        AddHubBore(sk, 2 * h)
        Return sk
    End Function

    ''' <summary>
    ''' The wheel's tooth space in its mid plane (worm axis along x at y = a), centred on +y and moved dx
    ''' along x: involutes generated by the worm's axial rack (runs of short lines, which the DXF export
    ''' reads), radial below the form radius, the root arc, closed above the rim.
    ''' </summary>
    Private Function ToothSpace(ByVal dx As Double) As SketchCI
        Dim s As New SketchCI With {.SketchName = "ToothSketch"}
        Dim r2 As Double = dblPitchDiameter / 2, ax As Double = AlphaX, rb As Double = r2 * Math.Cos(ax)
        Dim rf As Double = r2 - Dedendum_Gear, ro As Double = Gear_Outside_Diameter / 2 + mx
        Dim rs As Double = Math.Max(rf, dblInvoluteTrochoidRadius(1))
        Dim n As Integer = If(objOptions Is Nothing, 10, Math.Max(3, CInt(objOptions.Involute_Precision)))
        Dim pR(n - 1, 1) As Double, pL(n - 1, 1) As Double
        For i As Integer = 0 To n - 1
            Dim r As Double = rs + (ro - rs) * i / (n - 1)
            Dim eta As Double = Math.PI / intNumberOfTeeth - Tooth_Thickness_Gear / (2 * r2) - Inv(ax) + Inv(Math.Acos(Math.Min(1, rb / r)))
            pR(n - 1 - i, 0) = dx + r * Math.Sin(eta) : pR(n - 1 - i, 1) = r * Math.Cos(eta)
            pL(i, 0) = dx - r * Math.Sin(eta) : pL(i, 1) = r * Math.Cos(eta)
        Next
        Dim e0 As Double = Math.Asin((pR(n - 1, 0) - dx) / rs)
        Dim xr As Double = dx + rf * Math.Sin(e0), yr As Double = rf * Math.Cos(e0)
        s.Add(New ArcByCSECI(dx, 0, xr, yr, 2 * dx - xr, yr, 1))
        If rs > rf Then s.Add(New LineCI(2 * dx - xr, yr, pL(0, 0), pL(0, 1)))
        For i As Integer = 0 To n - 2
            s.Add(New LineCI(pL(i, 0), pL(i, 1), pL(i + 1, 0), pL(i + 1, 1)))
        Next
        s.Add(New LineCI(pL(n - 1, 0), pL(n - 1, 1), pR(0, 0), pR(0, 1)))
        For i As Integer = 0 To n - 2
            s.Add(New LineCI(pR(i, 0), pR(i, 1), pR(i + 1, 0), pR(i + 1, 1)))
        Next
        If rs > rf Then s.Add(New LineCI(pR(n - 1, 0), pR(n - 1, 1), xr, yr))
        Return s
    End Function

    Private Function Threaded(ByVal blnHob As Boolean) As PartFeaturesALL
        Dim sk As New PartFeaturesALL With {.PartName = strName & If(blnHob, "_cutter", "_worm")}
        Dim L As Double = dblWormLength
        ' The hob's tips reach the wheel's root; its thread fills the wheel's space.
        Dim rTip As Double = If(blnHob, dblCenterDistance - dblPitchDiameter / 2 + Dedendum_Gear, dblWormOD / 2)
        Dim t As Double = If(blnHob, Tooth_Thickness_Worm + Backlash_Worm + Backlash_Gear, Tooth_Thickness_Worm)
        With sk.SketchRevolveBase
            .Name = If(blnHob, "CutterBody", "WormBody")
            .SketchCI.SketchName = .Name & "Sketch"
            .SketchCI.Plane = PartFeaturesALL.PlanesCI.Top
            If Enveloping_System = EnvelopingSystem.Double_Enveloping Then
                ' An hourglass: the tips follow a circle about the wheel's centre, split at the throat.
                Dim a As Double = dblCenterDistance, xe As Double = a - Math.Sqrt(Math.Max(0, (a - rTip) ^ 2 - (L / 2) ^ 2))
                .SketchCI.Add(New LineCI(0, -L / 2, xe, -L / 2))
                .SketchCI.Add(New ArcByCSECI(a, 0, rTip, 0, xe, -L / 2, 1))
                .SketchCI.Add(New ArcByCSECI(a, 0, xe, L / 2, rTip, 0, 1))
                Poly(.SketchCI, {xe, L / 2, 0, L / 2, 0, -L / 2}, False)
            Else
                Poly(.SketchCI, {0, -L / 2, rTip, -L / 2, rTip, L / 2, 0, L / 2})
            End If
        End With
        With sk.WormHelix
            .SketchCI = Groove(t, rTip, If(blnHob, 0, Fillet_Radius))
            .SketchName = "ThreadSketch" : .CutName = "ThreadCut" : .HelixName = "ThreadHelix"
            .HelixPlaneName = "ThreadHelixPlane" : .HelixPlane = PartFeaturesALL.PlanesCI.Right
            .dblHelixDiameter = dblWormPitchDiameter
            .dblWormLead = dblWormLead
            .intWormThreads = intThreads
            .dblHelixAngle = dblWormHelixAngle
            .dblPlaneOffset = L / 2 + px
            .Clockwise = Direction_Gear = Direction.Right_Hand
        End With
        If Enveloping_System = EnvelopingSystem.Double_Enveloping Then
            ' No helix: the thread is swept along its guide curves instead.
            sk.WormHelix = New HelixCI
            GuideCurves(sk, t, rTip, L)
        End If
        ' The worm's own bore, chamfer and keyway, and no hubs.
        Dim b As Double = dblBore(Me), c As Double = dblBoreChamfer, kw As Boolean = Keyway
        Dim p1 As Double = dblHubProjectionSide(1), p2 As Double = dblHubProjectionSide(2)
        dblBore(Me) = dblWormBore : dblBoreChamfer = dblWormBoreChamfer : Keyway = Keyway_Worm
        dblHubProjectionSide(1) = 0 : dblHubProjectionSide(2) = 0
        Try
            AddHubBore(sk, L)
        Finally
            dblBore(Me) = b : dblBoreChamfer = c : Keyway = kw
            dblHubProjectionSide(1) = p1 : dblHubProjectionSide(2) = p2
        End Try
        Return sk
    End Function

    ''' <summary>
    ''' The double-enveloping thread: the four corners of the thread space in the axial section (root and
    ''' past the tip, each flank as in Groove) carried round the wheel's pitch circle. At a wheel turn tau
    ''' the worm has turned tau·z2/z1, so in the worm each corner runs along the thread that wraps the
    ''' wheel, from end to end of the worm. Points are (x, y) radial and z axial, twelve to a worm turn;
    ''' the threads are patterned about the axis.
    ''' </summary>
    Private Sub GuideCurves(ByVal sk As PartFeaturesALL, ByVal t As Double, ByVal rTip As Double, ByVal L As Double)
        Dim a As Double = dblCenterDistance, r1 As Double = dblWormPitchDiameter / 2
        Dim hw As Func(Of Double, Double) = Function(x) (px - t) / 2 + (x - r1) * Math.Tan(AlphaX)
        Dim xr() As Double = {r1 - Dedendum_Worm, rTip + mx}
        Dim tmax As Double = Math.Asin(Math.Min(1, L / 2 / (a - xr(1)))) + hw(xr(1)) / (a - xr(1))
        Dim n As Integer = CInt(tmax * intNumberOfTeeth / intThreads / Math.PI * 12) + 2
        ' Turning back about the axis as it advances makes the thread right hand in the part (y and z swap).
        Dim s As Integer = If(Direction_Gear = Direction.Right_Hand, -1, 1)
        sk.GuideCurveSet.Name = "ThreadGuideCurves"
        Dim col() As Collection = {sk.GuideCurveSet.GuideCurve1, sk.GuideCurveSet.GuideCurve2, sk.GuideCurveSet.GuideCurve3, sk.GuideCurveSet.GuideCurve4}
        For c As Integer = 0 To 3
            Dim rho As Double = a - xr(c \ 2), d As Double = If(c Mod 2 = 0, -1, 1) * hw(xr(c \ 2)) / rho
            For i As Integer = 0 To n - 1
                Dim tau As Double = tmax * (2 * i / (n - 1) - 1), phi As Double = s * tau * intNumberOfTeeth / intThreads
                Dim x As Double = a - rho * Math.Cos(tau + d)
                col(c).Add(New Double() {x * Math.Cos(phi), x * Math.Sin(phi), rho * Math.Sin(tau + d)})
            Next
        Next
        sk.Pattern.SetCircular("ThreadPattern", intThreads, r1)
    End Sub

    ''' <summary>
    ''' The thread space in the axial section (Top plane, x radial, y axial), centred on y = 0: straight
    ''' flanks at αx, half width (px − t)/2 at d1, fillets of radius rho to the root, closed above rTip.
    ''' </summary>
    Private Function Groove(ByVal t As Double, ByVal rTip As Double, ByVal rho As Double) As SketchCI
        Dim s As New SketchCI With {.SketchName = "ThreadSketch", .Plane = PartFeaturesALL.PlanesCI.Top}
        Dim r1 As Double = dblWormPitchDiameter / 2, ax As Double = AlphaX, rf As Double = r1 - Dedendum_Worm
        Dim xo As Double = rTip + mx
        Dim hw As Func(Of Double, Double) = Function(x) (px - t) / 2 + (x - r1) * Math.Tan(ax)
        rho = Math.Min(rho, 0.999 * hw(rf) * Math.Cos(ax) / (1 - Math.Sin(ax)))
        If rho > 0 Then
            Dim xc As Double = rf + rho, yc As Double = hw(rf + rho) - rho / Math.Cos(ax)
            Dim xT As Double = xc - rho * Math.Sin(ax), yT As Double = yc + rho * Math.Cos(ax)
            s.Add(New LineCI(rf, -yc, rf, yc))
            s.Add(New ArcByCSECI(xc, yc, xT, yT, rf, yc, 1))
            Poly(s, {xT, yT, xo, hw(xo), xo, -hw(xo), xT, -yT}, False)
            s.Add(New ArcByCSECI(xc, -yc, rf, -yc, xT, -yT, 1))
        Else
            Poly(s, {rf, -hw(rf), rf, hw(rf), xo, hw(xo), xo, -hw(xo)})
        End If
        Return s
    End Function

    ' Lines through the points (x, y pairs), closed back to the first unless blnClose is False.
    Private Shared Sub Poly(ByVal s As SketchCI, ByVal xy() As Double, Optional ByVal blnClose As Boolean = True)
        Dim n As Integer = xy.Length \ 2
        For i As Integer = 0 To If(blnClose, n - 1, n - 2)
            Dim j As Integer = (i + 1) Mod n
            s.Add(New LineCI(xy(2 * i), xy(2 * i + 1), xy(2 * j), xy(2 * j + 1)))
        Next
    End Sub
#End Region
End Class
