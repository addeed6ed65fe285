''' <summary>The lead crowning of a spur or helical tooth across the face width.</summary>
Public Enum CrowningType
    None = 0
    Circular_Arc = 1
End Enum

''' <summary>
''' A spur or helical gear, external, internal or a rack, by the involute relations of AGMA 2002 and ISO 21771.
''' Inputs: teeth, normal diametral pitch (dblNormalPitch, per inch; Normal_Module sets it in millimetres), the
''' basic rack of Gear_Standard (its pressure angle, addendum, dedendum and tool tip radius; Custom_Coefficients
''' and Free_Form take the normal pressure angle from dblNormalPressureAngle), helix angle and hand, face width,
''' addendum modification coefficient, backlash (the normal circular thinning of this gear's teeth), topping
''' (an addendum reduction) and extra clearance. Lengths are in Units. An internal gear's addendum runs inward
''' and a positive modification widens its spaces. Tolerances: ANSI/AGMA 2015-1-A01 for the A classes (its
''' equations are those of ISO 1328-1:2013); the Q classes of AGMA 2000-A88 through the correlation A = 17 - Q
''' of ANSI/AGMA 2015-1-A01 annex A, their composite values by the radial composite equations of ISO 1328-2;
''' DIN 3967 tooth thickness allowances and tolerances.
''' </summary>
<Serializable>
Public Class Spur
    Inherits HubBore

    ''' <summary>The quality classes; the values equal those of frmToleranceANSI.AGMA.</summary>
    Public Enum AGMA As Integer
        none = 0
        AGMA_Q3 = 3
        AGMA_Q4 = 4
        AGMA_Q5 = 5
        AGMA_Q6 = 6
        AGMA_Q7 = 7
        AGMA_Q8 = 8
        AGMA_Q9 = 9
        AGMA_Q10 = 10
        AGMA_Q11 = 11
        AGMA_Q12 = 12
        AGMA_Q13 = 13
        AGMA_2015_A2 = 102
        AGMA_2015_A3 = 103
        AGMA_2015_A4 = 104
        AGMA_2015_A5 = 105
        AGMA_2015_A6 = 106
        AGMA_2015_A7 = 107
        AGMA_2015_A8 = 108
        AGMA_2015_A9 = 109
        AGMA_2015_A10 = 110
        AGMA_2015_A11 = 111
    End Enum
    Public Enum GearType
        Driver = 0
        Follower = 1
    End Enum
    Public Enum ExternalInternalRack
        External = 0
        Internal = 1
        Rack = 2
    End Enum
    ''' <summary>AGMA 201.02 full depth and stub, ISO 53 profiles A to D, DIN 867, JIS B 1701, or the user's own.</summary>
    Public Enum Standards
        AGMA_20_Full_Depth = 0
        AGMA_25_Full_Depth = 1
        AGMA_14_5_Full_Depth = 2
        AGMA_20_Stub = 3
        ISO_53_Profile_A = 4
        ISO_53_Profile_B = 5
        ISO_53_Profile_C = 6
        ISO_53_Profile_D = 7
        DIN_867 = 8
        JIS_B_1701 = 9
        Custom_Coefficients = 10
        Free_Form = 11
    End Enum
    Public Enum ToothThicknessCode
        A = 0
        B = 1
        C = 2
        D = 3
    End Enum
    ''' <summary>Generated gives the tool tip radius of the standard; Full_Fillet_Radius the largest that fits the space.</summary>
    Public Enum ManufacturingMethod
        Generated = 0
        Full_Fillet_Radius = 1
        Protuberance_Hob = 2
    End Enum
    Public Enum GearMaterial
        Steel_1020 = 0
        Steel_4140 = 1
        Cast_Iron_Class_30 = 2
        Bronze = 3
        Aluminum_6061_T6 = 4
        Nylon_6_6 = 5
        Acetal = 6
    End Enum
    Public Enum ProfileModification
        None = 0
        Linear = 1
        Parabolic = 2
    End Enum
    ''' <summary>DIN 3967 upper tooth thickness allowance series.</summary>
    Public Enum DIN3967Allowance
        a
        ab
        b
        bc
        c
        cd
        d
        e
        f
        g
        h
    End Enum
    ''' <summary>DIN 3967 tooth thickness tolerance series.</summary>
    Public Enum DIN3967Tolerance
        Series_21 = 21
        Series_22 = 22
        Series_23 = 23
        Series_24 = 24
        Series_25 = 25
        Series_26 = 26
        Series_27 = 27
        Series_28 = 28
        Series_29 = 29
        Series_30 = 30
    End Enum

    ' Per standard: addendum, dedendum and tool tip radius over the normal module, and the pressure angle.
    Private Shared ReadOnly m_Rack(,) As Double = {{1, 1.25, 0.3, 20}, {1, 1.25, 0.27, 25}, {1, 1.157, 0.209, 14.5}, {0.8, 1, 0.304, 20},
        {1, 1.25, 0.38, 20}, {1, 1.25, 0.3, 20}, {1, 1.25, 0.25, 20}, {1, 1.4, 0.39, 20}, {1, 1.25, 0.38, 20}, {1, 1.25, 0.38, 20}}
    ' Per material: ultimate tensile and compressive yield strength (psi), modulus (ksi), Poisson's ratio, moulding shrinkage.
    Private Shared ReadOnly m_Mat(,) As Double = {{55000, 30000, 29700, 0.29, 0}, {95000, 60500, 29700, 0.29, 0}, {31000, 109000, 14500, 0.26, 0},
        {35000, 20000, 14500, 0.34, 0}, {45000, 40000, 10000, 0.33, 0}, {12000, 12500, 420, 0.39, 0.015}, {10000, 15000, 450, 0.35, 0.02}}
    ' DIN 3967 in micrometres, columns for reference diameters up to 10, 50, 125, 280, 560 and 1000 mm (the last also above).
    Private Shared ReadOnly m_DinDia() As Double = {10, 50, 125, 280, 560}
    Private Shared ReadOnly m_Asne(,) As Double = {{-100, -135, -180, -250, -330, -450}, {-85, -110, -140, -200, -280, -380},
        {-70, -95, -120, -170, -230, -320}, {-58, -75, -100, -140, -190, -260}, {-48, -65, -85, -115, -155, -215},
        {-38, -50, -65, -90, -120, -165}, {-30, -40, -50, -70, -95, -130}, {-20, -26, -35, -45, -60, -85},
        {-14, -18, -24, -30, -40, -55}, {-8, -10, -13, -16, -22, -30}, {0, 0, 0, 0, 0, 0}}
    Private Shared ReadOnly m_Tsn(,) As Double = {{3, 5, 6, 8, 10, 12}, {5, 8, 10, 12, 16, 20}, {8, 12, 16, 20, 25, 30},
        {12, 20, 25, 30, 40, 50}, {20, 30, 40, 50, 60, 80}, {30, 50, 60, 80, 100, 120}, {50, 80, 100, 120, 160, 200},
        {80, 120, 160, 200, 250, 300}, {120, 200, 250, 300, 400, 500}, {200, 300, 400, 500, 600, 800}}

    Private m_Units As ciUnits = ciUnits.Inches
    Private m_Standard As Standards = Standards.AGMA_20_Full_Depth
    Private m_Material As GearMaterial = GearMaterial.Steel_1020
    ' Free_Form addendum, dedendum, normal tooth thickness and fillet radius.
    Private m_dblFree() As Double = {0.1, 0.125, Math.PI / 20, 0.03}
    Private m_dblITR(1) As Double
    Private m_dblMod(5) As Double

    <Category("Input"), DisplayName("Name")>
    Public Property strName As String = "Spur Gear"
    <Category("Annotation"), TypeConverter(GetType(ExpandableObjectConverter))>
    Public Property Annotation As New AnnotationSpur
    Public dblNormalPitch As Double = 10
    Public dblNormalPressureAngle As Double = 20
    Public dblHelicalAngle As Double
    Public dblFaceWidth As Double = 1
    Public dblAddendumCoef As Double = 1
    Public dblClearanceCoef As Double = 0.25
    Public dblFilletCoef As Double = 0.3
    Public dblAddModCoef, dblBacklash, dblToppingAdjustment, dblPinDiameter, dblClearanceAdditional, dblPitchDepthRack As Double
    Private dblTipRadius, dblHobProtuberance, dblCrowningDrop As Double
    Public sngShrinkageRate As Single
    Public intNumOfSketches As Integer = 5
    Public intDINGearToothQuality As Integer = 8

    Public Sub New()
        dblBore(Me) = 0.5
    End Sub

#Region "Inputs"
    ''' <summary>Changing the units converts the length inputs.</summary>
    <Category("Input")>
    Public Overrides Property Units As ciUnits
        Get
            Return m_Units
        End Get
        Set(ByVal value As ciUnits)
            If value = m_Units Then Return
            Dim f As Double = If(value = ciUnits.Millimeters, 25.4, 1 / 25.4)
            m_Units = value
            dblFaceWidth *= f : dblBacklash *= f : dblToppingAdjustment *= f : dblPinDiameter *= f : dblClearanceAdditional *= f
            dblPitchDepthRack *= f : dblTipRadius *= f : dblHobProtuberance *= f : dblCrowningDrop *= f : dblBore(Me) *= f : dblBoreChamfer *= f
            For i As Integer = 0 To 5
                If i < 4 Then m_dblFree(i) *= f
                If i < 2 Then m_dblITR(i) *= f
                If i Mod 3 > 0 Then m_dblMod(i) *= f
                If i = 1 Or i = 2 Then dblHubDiameterSide(i) *= f : dblHubFilletSide(i) *= f : dblHubProjectionSide(i) *= f
            Next
        End Set
    End Property
    <Category("Input"), DisplayName("Number_of_Teeth")>
    Public Property intNumberOfTeeth As Integer = 20
    <Category("Input")>
    Public Property External_Internal_Rack As ExternalInternalRack = ExternalInternalRack.External
    ''' <summary>Choosing Custom_Coefficients or Free_Form starts its inputs from the values in force.</summary>
    <Category("Input")>
    Public Property Gear_Standard As Standards
        Get
            Return m_Standard
        End Get
        Set(ByVal value As Standards)
            If value >= Standards.Custom_Coefficients AndAlso m_Standard < Standards.Custom_Coefficients Then
                dblNormalPressureAngle = An / Deg2Rad
                dblAddendumCoef = Cha : dblClearanceCoef = Chf - Cha : dblFilletCoef = Crho
            End If
            If value = Standards.Free_Form AndAlso m_Standard <> Standards.Free_Form Then
                m_dblFree = New Double() {Ha + dblToppingAdjustment, Hf, Sn0, Rho}
            End If
            m_Standard = value
        End Set
    End Property
    <Category("Input")>
    Public Property Manufacturing_Method As ManufacturingMethod
    <Category("Input")>
    Public Property Pitch_Diametral_Normal As Double
        Get
            Return Math.Round(dblNormalPitch, 4)
        End Get
        Set(ByVal value As Double)
            If value > 0 Then dblNormalPitch = value
        End Set
    End Property
    ''' <summary>The normal module in millimetres.</summary>
    <Category("Input")>
    Public Property Normal_Module As Double
        Get
            Return Math.Round(25.4 / dblNormalPitch, 4)
        End Get
        Set(ByVal value As Double)
            If value > 0 Then dblNormalPitch = 25.4 / value
        End Set
    End Property
    <Category("Input")>
    Public Property Pressure_Angle_Normal As Double
        Get
            Return Math.Round(An / Deg2Rad, 4)
        End Get
        Set(ByVal value As Double)
            dblNormalPressureAngle = value
        End Set
    End Property
    <Category("Input")>
    Public Property Helix_Angle As Double
        Get
            Return Math.Round(dblHelicalAngle, 4)
        End Get
        Set(ByVal value As Double)
            dblHelicalAngle = value
        End Set
    End Property
    <Category("Input")>
    Public Property Helix_Direction As HelixDirection = HelixDirection.Right_Hand
    <Category("Input")>
    Public Property Face_Width As Double
        Get
            Return R(dblFaceWidth)
        End Get
        Set(ByVal value As Double)
            dblFaceWidth = value
        End Set
    End Property
    <Category("Input")>
    Public Property Coefficient_Addendum As Double
        Get
            Return Math.Round(Cha, 4)
        End Get
        Set(ByVal value As Double)
            dblAddendumCoef = value
        End Set
    End Property
    <Category("Input")>
    Public Property Coefficient_Clearance As Double
        Get
            Return Math.Round(Chf - Cha, 4)
        End Get
        Set(ByVal value As Double)
            dblClearanceCoef = value
        End Set
    End Property
    <Category("Input")>
    Public Property Coefficient_Fillet As Double
        Get
            Return Math.Round(Crho, 4)
        End Get
        Set(ByVal value As Double)
            dblFilletCoef = value
        End Set
    End Property
    <Category("Input")>
    Public Property Addendum_Modification_Coefficient As Double
        Get
            Return Math.Round(Xc, 4)
        End Get
        Set(ByVal value As Double)
            dblAddModCoef = value
        End Set
    End Property
    ''' <summary>The normal circular backlash this gear's teeth are thinned by.</summary>
    <Category("Input")>
    Public Property Backlash As Double
        Get
            Return R(dblBacklash)
        End Get
        Set(ByVal value As Double)
            dblBacklash = value
        End Set
    End Property
    ''' <summary>The amount the addendum is shortened by.</summary>
    <Category("Input")>
    Public Property Topping_Adjustment As Double
        Get
            Return R(dblToppingAdjustment)
        End Get
        Set(ByVal value As Double)
            dblToppingAdjustment = value
        End Set
    End Property
    <Category("Input")>
    Public Property Clearance_Additional As Double
        Get
            Return dblClearanceAdditional
        End Get
        Set(ByVal value As Double)
            dblClearanceAdditional = value
        End Set
    End Property
    ''' <summary>Pin or ball diameter; 0 takes the standard 1.728/P (external) or 1.44/P (internal).</summary>
    <Category("Input")>
    Public Property Pin_Diameter As Double
        Get
            Return R(PinD)
        End Get
        Set(ByVal value As Double)
            dblPinDiameter = value
        End Set
    End Property
    <Category("Input")>
    Public Property Tooth_Tip_Radius As Double
        Get
            Return R(dblTipRadius)
        End Get
        Set(ByVal value As Double)
            dblTipRadius = value
        End Set
    End Property
    ''' <summary>The protuberance of a Protuberance_Hob; other methods have none.</summary>
    <Category("Input")>
    Public Property Hob_Protuberance As Double
        Get
            Return If(Manufacturing_Method = ManufacturingMethod.Protuberance_Hob, R(dblHobProtuberance), 0)
        End Get
        Set(ByVal value As Double)
            dblHobProtuberance = value
        End Set
    End Property
    ''' <summary>A rack's depth from its back to the pitch line; 0 takes the dedendum plus the whole depth.</summary>
    <Category("Input")>
    Public Property Rack_Pitch_Line_Depth As Double
        Get
            Return R(If(dblPitchDepthRack > 0, dblPitchDepthRack, 2 * Hf + Ha))
        End Get
        Set(ByVal value As Double)
            dblPitchDepthRack = value
        End Set
    End Property
    <Category("Input"), DisplayName("Number_of_Planets")>
    Public Property intPlanets As Integer
    <Category("Input")>
    Public Property AGMA_Class As AGMA = AGMA.AGMA_Q8
    <Category("Input")>
    Public Property Code_Tooth_Thickness As ToothThicknessCode
    <Category("Input")>
    Public Property Gear_Tooth_Quality As Integer
        Get
            Return intDINGearToothQuality
        End Get
        Set(ByVal value As Integer)
            intDINGearToothQuality = Math.Max(1, Math.Min(12, value))
        End Set
    End Property
    <Category("Input")>
    Public Property Series_Allowance As DIN3967Allowance = DIN3967Allowance.cd
    <Category("Input")>
    Public Property Series_Tolerance As DIN3967Tolerance = DIN3967Tolerance.Series_25
    ''' <summary>Choosing a material sets its moulding shrinkage rate.</summary>
    <Category("Material")>
    Public Property Material As GearMaterial
        Get
            Return m_Material
        End Get
        Set(ByVal value As GearMaterial)
            m_Material = value
            sngShrinkageRate = CSng(m_Mat(value, 4))
        End Set
    End Property
    <Category("Material")>
    Public Property Shrinkage_Rate As Single
        Get
            Return sngShrinkageRate
        End Get
        Set(ByVal value As Single)
            sngShrinkageRate = value
        End Set
    End Property
    <Category("Crowning")>
    Public Property Crowning_Type As CrowningType
    ''' <summary>The drop at each end of the face.</summary>
    <Category("Crowning")>
    Public Property Crowning_Drop As Double
        Get
            Return If(Crowning_Type = CrowningType.None, 0, R(dblCrowningDrop))
        End Get
        Set(ByVal value As Double)
            dblCrowningDrop = value
        End Set
    End Property
    <Category("Crowning")>
    Public Property Crowning_Sketches As Integer
        Get
            Return intNumOfSketches
        End Get
        Set(ByVal value As Integer)
            intNumOfSketches = Math.Max(1, value)
        End Set
    End Property
    <Category("Profile modification")>
    Public Property Modification_Profile_APL_Type As ProfileModification
    <Category("Profile modification")>
    Public Property Modification_Profile_BPL_Type As ProfileModification
    <Category("Profile modification")>
    Public Property Modification_Profile_APL_Amount As Double
        Get
            Return R(m_dblMod(1))
        End Get
        Set(ByVal value As Double)
            m_dblMod(1) = value
        End Set
    End Property
    ''' <summary>The roll length along the line of action over which the tip relief runs.</summary>
    <Category("Profile modification")>
    Public Property Modification_Profile_APL_Length As Double
        Get
            Return R(m_dblMod(2))
        End Get
        Set(ByVal value As Double)
            m_dblMod(2) = value
        End Set
    End Property
    <Category("Profile modification")>
    Public Property Modification_Profile_BPL_Amount As Double
        Get
            Return R(m_dblMod(4))
        End Get
        Set(ByVal value As Double)
            m_dblMod(4) = value
        End Set
    End Property
    ''' <summary>The roll length along the line of action over which the root relief runs.</summary>
    <Category("Profile modification")>
    Public Property Modification_Profile_BPL_Length As Double
        Get
            Return R(m_dblMod(5))
        End Get
        Set(ByVal value As Double)
            m_dblMod(5) = value
        End Set
    End Property
    ''' <summary>Overrides: (0) the radius where the involute meets the fillet, (1) where it meets the tip; 0 computes it.</summary>
    <Browsable(False)>
    Public Property dblInvoluteTrochoidRadius(ByVal i As Integer) As Double
        Get
            Return m_dblITR(i)
        End Get
        Set(ByVal value As Double)
            m_dblITR(i) = value
        End Set
    End Property
    ''' <summary>The Free_Form values; read, they are the values in force.</summary>
    <Category("Free form"), DisplayName("Free_Form_Addendum")>
    Public Property dblAddendum As Double
        Get
            Return Ha
        End Get
        Set(ByVal value As Double)
            m_dblFree(0) = value + dblToppingAdjustment
        End Set
    End Property
    <Category("Free form"), DisplayName("Free_Form_Dedendum")>
    Public Property dblDedendum As Double
        Get
            Return Hf
        End Get
        Set(ByVal value As Double)
            m_dblFree(1) = value
        End Set
    End Property
    <Category("Free form"), DisplayName("Free_Form_Tooth_Thickness_Normal")>
    Public Property dblToothThickness As Double
        Get
            Return Sn0
        End Get
        Set(ByVal value As Double)
            m_dblFree(2) = value
        End Set
    End Property
    <Category("Free form"), DisplayName("Free_Form_Fillet_Radius")>
    Public Property dblFilletRadius As Double
        Get
            Return Rho
        End Get
        Set(ByVal value As Double)
            m_dblFree(3) = value
        End Set
    End Property
    ''' <summary>The transverse diametral pitch; set, it keeps the helix angle.</summary>
    <Browsable(False)>
    Public Property dblDiametralPitch As Double
        Get
            Return dblNormalPitch * Math.Cos(Bt)
        End Get
        Set(ByVal value As Double)
            dblNormalPitch = value / Math.Cos(Bt)
        End Set
    End Property
    ''' <summary>The transverse module in millimetres.</summary>
    <Browsable(False)>
    Public Property dblModule As Double
        Get
            Return 25.4 / dblDiametralPitch
        End Get
        Set(ByVal value As Double)
            dblDiametralPitch = 25.4 / value
        End Set
    End Property
    ''' <summary>The transverse pressure angle in degrees; set, it sets the normal one.</summary>
    <Browsable(False)>
    Public Property dblPressureAngle As Double
        Get
            Return At / Deg2Rad
        End Get
        Set(ByVal value As Double)
            dblNormalPressureAngle = Math.Atan(Math.Tan(value * Deg2Rad) * Math.Cos(Bt)) / Deg2Rad
        End Set
    End Property
    ''' <summary>The major diameter; set, it sets the Free_Form addendum (external) or dedendum (internal).</summary>
    <Browsable(False)>
    Public Property dblMajorDiameter As Double
        Get
            Return 2 * Math.Max(Ra, Rr)
        End Get
        Set(ByVal value As Double)
            If IsInternal Then m_dblFree(1) = (value - D) / 2 Else m_dblFree(0) = (value - D) / 2 + dblToppingAdjustment
        End Set
    End Property
#End Region

#Region "Core"
    Private ReadOnly Property IsInternal As Boolean
        Get
            Return External_Internal_Rack = ExternalInternalRack.Internal
        End Get
    End Property
    Private ReadOnly Property IsRack As Boolean
        Get
            Return External_Internal_Rack = ExternalInternalRack.Rack
        End Get
    End Property
    Private ReadOnly Property Sg As Integer
        Get
            Return If(IsInternal, -1, 1)
        End Get
    End Property
    Private ReadOnly Property Fixed As Boolean
        Get
            Return m_Standard < Standards.Custom_Coefficients
        End Get
    End Property
    Private ReadOnly Property Free As Boolean
        Get
            Return m_Standard = Standards.Free_Form
        End Get
    End Property
    Private ReadOnly Property Mn As Double
        Get
            Return UnitsPerInch / dblNormalPitch
        End Get
    End Property
    Private ReadOnly Property Bt As Double
        Get
            Return dblHelicalAngle * Deg2Rad
        End Get
    End Property
    Private ReadOnly Property Mt As Double
        Get
            Return Mn / Math.Cos(Bt)
        End Get
    End Property
    Private ReadOnly Property An As Double
        Get
            Return If(Fixed, m_Rack(m_Standard, 3), dblNormalPressureAngle) * Deg2Rad
        End Get
    End Property
    Private ReadOnly Property At As Double
        Get
            Return Math.Atan(Math.Tan(An) / Math.Cos(Bt))
        End Get
    End Property
    Private ReadOnly Property D As Double
        Get
            Return If(IsRack, 0, intNumberOfTeeth * Mt)
        End Get
    End Property
    Private ReadOnly Property Db As Double
        Get
            Return D * Math.Cos(At)
        End Get
    End Property
    Private ReadOnly Property Cha As Double
        Get
            Return If(Fixed, m_Rack(m_Standard, 0), dblAddendumCoef)
        End Get
    End Property
    Private ReadOnly Property Chf As Double
        Get
            Return If(Fixed, m_Rack(m_Standard, 1), dblAddendumCoef + dblClearanceCoef)
        End Get
    End Property
    Private ReadOnly Property Crho As Double
        Get
            Return If(Fixed, m_Rack(m_Standard, 2), dblFilletCoef)
        End Get
    End Property
    Private ReadOnly Property Xc As Double
        Get
            Return If(Free, Sg * (m_dblFree(2) / Mn - Math.PI / 2) / (2 * Math.Tan(An)), dblAddModCoef)
        End Get
    End Property
    ' Normal tooth thickness at the reference circle, without and with the backlash thinning, and transverse.
    Private ReadOnly Property Sn0 As Double
        Get
            Return If(Free, m_dblFree(2), Mn * (Math.PI / 2 + 2 * Sg * Xc * Math.Tan(An)))
        End Get
    End Property
    Private ReadOnly Property Sn As Double
        Get
            Return Sn0 - dblBacklash
        End Get
    End Property
    Private ReadOnly Property St As Double
        Get
            Return Sn / Math.Cos(Bt)
        End Get
    End Property
    Private ReadOnly Property Ha As Double
        Get
            Return If(Free, m_dblFree(0), Mn * (Cha + Sg * Xc)) - dblToppingAdjustment
        End Get
    End Property
    Private ReadOnly Property Hf As Double
        Get
            Return If(Free, m_dblFree(1), Mn * (Chf - Sg * Xc) + dblClearanceAdditional)
        End Get
    End Property
    ' Tip and root radii: an internal gear's tip lies inside its reference circle.
    Private ReadOnly Property Ra As Double
        Get
            Return D / 2 + Sg * Ha
        End Get
    End Property
    Private ReadOnly Property Rr As Double
        Get
            Return D / 2 - Sg * Hf
        End Get
    End Property
    ''' <summary>The largest tool tip radius that fits: tangent to both tool flanks and its tip line (normal section).</summary>
    Private ReadOnly Property RhoFull As Double
        Get
            Dim a As Double = An
            Return Math.Max(0, (Math.PI * Mn - Sn) / 2 - Hf * Math.Tan(a)) * Math.Cos(a) / (1 - Math.Sin(a))
        End Get
    End Property
    Private ReadOnly Property Rho As Double
        Get
            If Free Then Return m_dblFree(3)
            If Manufacturing_Method = ManufacturingMethod.Full_Fillet_Radius Then Return RhoFull
            Return Math.Min(Crho * Mn, RhoFull)
        End Get
    End Property
    ''' <summary>Where the generating rack's straight flank ends: its tip rounding starts there (ISO 21771 form circle).</summary>
    Private ReadOnly Property RF As Double
        Get
            If m_dblITR(0) > 0 Then Return m_dblITR(0)
            If IsRack Then Return 0
            Dim h As Double = Hf - Rho * (1 - Math.Sin(An)), q As Double = D / 2 * Math.Sin(At) - Sg * h / Math.Sin(At)
            Return If(q > 0, Math.Sqrt((Db / 2) ^ 2 + q * q), Db / 2)
        End Get
    End Property
    Private ReadOnly Property PinD As Double
        Get
            Return If(dblPinDiameter > 0, dblPinDiameter, If(IsInternal, 1.44, 1.728) * Mn)
        End Get
    End Property
    Private Function R(ByVal v As Double) As Double
        Return Math.Round(v, strDecimals.Length - 2)
    End Function
    Private ReadOnly Property Mate As Spur
        Get
            Dim g As Spur = If(Me Is objSpurGear, objSpurPinion, objSpurGear)
            Return If(g Is Me, Nothing, g)
        End Get
    End Property
#End Region

#Region "Geometry"
    ''' <summary>Length units per inch.</summary>
    <Browsable(False)>
    Public ReadOnly Property inch As Double
        Get
            Return UnitsPerInch
        End Get
    End Property
    <Category("Geometry")>
    Public ReadOnly Property Pitch_Diametral As Double
        Get
            Return Math.Round(dblDiametralPitch, 4)
        End Get
    End Property
    <Category("Geometry")>
    Public ReadOnly Property Pressure_Angle As Double
        Get
            Return Math.Round(dblPressureAngle, 4)
        End Get
    End Property
    <Category("Geometry")>
    Public ReadOnly Property Lead As Double
        Get
            Return If(dblHelicalAngle = 0 Or IsRack, 0, R(Math.PI * D / Math.Tan(Bt)))
        End Get
    End Property
    <Browsable(False)>
    Public ReadOnly Property dblPitchDiameter As Double
        Get
            Return D
        End Get
    End Property
    <Category("Geometry")>
    Public ReadOnly Property Diameter_Pitch As Double
        Get
            Return R(D)
        End Get
    End Property
    <Category("Geometry")>
    Public ReadOnly Property Diameter_Base As Double
        Get
            Return R(Db)
        End Get
    End Property
    <Category("Geometry")>
    Public ReadOnly Property Diameter_True_Involute_Form As Double
        Get
            Return R(2 * RF)
        End Get
    End Property
    <Category("Geometry")>
    Public ReadOnly Property Diameter_Major As Double
        Get
            Return If(IsRack, 0, R(dblMajorDiameter))
        End Get
    End Property
    <Category("Geometry")>
    Public ReadOnly Property Diameter_Minor As Double
        Get
            Return If(IsRack, 0, R(2 * Math.Min(Ra, Rr)))
        End Get
    End Property
    ''' <summary>The ring of an internal gear backs its root by 1.2 whole depths (the AGMA 2001 backup ratio for a rim factor of 1).</summary>
    <Category("Geometry")>
    Public ReadOnly Property Blank_OD_of_Internal_Gear As Double
        Get
            Return If(IsInternal, R(2 * Rr + 2.4 * (Ha + Hf)), 0)
        End Get
    End Property
    <Category("Geometry")>
    Public ReadOnly Property Addendum As Double
        Get
            Return R(Ha)
        End Get
    End Property
    <Category("Geometry")>
    Public ReadOnly Property Dedendum As Double
        Get
            Return R(Hf)
        End Get
    End Property
    <Category("Geometry")>
    Public ReadOnly Property Whole_Depth As Double
        Get
            Return R(Ha + Hf)
        End Get
    End Property
    <Browsable(False)>
    Public ReadOnly Property dblCirclePitch As Double
        Get
            Return Math.PI * Mt
        End Get
    End Property
    <Category("Geometry")>
    Public ReadOnly Property Circular_Pitch As Double
        Get
            Return R(dblCirclePitch)
        End Get
    End Property
    ''' <summary>Transverse circular tooth thickness at the reference circle, backlash taken.</summary>
    <Category("Geometry")>
    Public ReadOnly Property Tooth_Thickness As Double
        Get
            Return R(St)
        End Get
    End Property
    <Category("Geometry")>
    Public ReadOnly Property Tooth_Thickness_Normal As Double
        Get
            Return R(Sn)
        End Get
    End Property
    <Category("Geometry")>
    Public ReadOnly Property Addendum_Modification As Double
        Get
            Return R(Xc * Mn)
        End Get
    End Property
    <Category("Geometry")>
    Public ReadOnly Property Fillet_Radius As Double
        Get
            Return R(Rho)
        End Get
    End Property
#End Region

#Region "Inspection"
    ' The number of teeth a span gage is placed over (ISO 21771), and the span over them for a normal thickness sn.
    Private ReadOnly Property SpanTeeth As Integer
        Get
            Dim rx As Double = D / 2 + Xc * Mn, bb As Double = Math.Atan(Math.Tan(Bt) * Math.Cos(At))
            Dim ax As Double = Math.Acos(Math.Min(1, Db / 2 / rx))
            Return Math.Max(2, CInt(Math.Round(intNumberOfTeeth / Math.PI * (Math.Tan(ax) / Math.Cos(bb) ^ 2 - 2 * Xc * Math.Tan(An) / intNumberOfTeeth - Inv(At)) + 0.5)))
        End Get
    End Property
    Private Function Span(ByVal sn As Double) As Double
        If IsInternal Or IsRack Then Return 0
        Return R(Math.Cos(An) * ((SpanTeeth - 1) * Math.PI * Mn + sn + intNumberOfTeeth * Mn * Inv(At)))
    End Function
    ''' <summary>The normal tooth thickness tolerance: the AGMA code's when a class is chosen, else DIN 3967's.</summary>
    Private ReadOnly Property ThicknessTolerance As Double
        Get
            If AGMA_Class = AGMA.none Then Return Tooth_Thickness_Tolerance
            Return ToU(Iso(8, QA) * 2 * Math.Tan(An) * 1.4 ^ Code_Tooth_Thickness)
        End Get
    End Property
    <Category("Inspection")>
    Public ReadOnly Property Span_Measurement_Teeth_to_Gage_Over As Integer
        Get
            Return If(IsInternal Or IsRack, 0, SpanTeeth)
        End Get
    End Property
    <Category("Inspection")>
    Public ReadOnly Property Span_Measurement As Double
        Get
            Return Span(Sn)
        End Get
    End Property
    <Category("Inspection")>
    Public ReadOnly Property Span_Measurement_Minimum As Double
        Get
            Return Span(Sn - ThicknessTolerance)
        End Get
    End Property
    ''' <summary>Over two pins (balls for a helical gear), or between them for an internal gear; odd counts sit a half pitch apart.</summary>
    Private Function OverPins(ByVal sn As Double) As Double
        If IsRack Then Return 0
        Dim z As Integer = intNumberOfTeeth, dp As Double = PinD
        Dim q As Double = dp / (Mn * z * Math.Cos(An)) + sn / (Mn * z) - Math.PI / z
        Dim phi As Double = InvInverse(Inv(At) + Sg * q)
        Dim c As Double = If(z Mod 2 = 0, 1, Math.Cos(Math.PI / 2 / z))
        Return R(Db * c / Math.Cos(phi) + Sg * dp)
    End Function
    ''' <summary>The largest measurement: at the thickest teeth, or the thinnest for an internal gear.</summary>
    <Category("Inspection")>
    Public ReadOnly Property Measurement_Over_Under_Pin As Double
        Get
            Return OverPins(Sn - If(IsInternal, ThicknessTolerance, 0))
        End Get
    End Property
    <Category("Inspection")>
    Public ReadOnly Property Measurement_Over_Under_Pin_Minimum As Double
        Get
            Return OverPins(Sn - If(IsInternal, 0, ThicknessTolerance))
        End Get
    End Property
    ' Chordal values on the virtual spur gear of z / cos³β teeth.
    Private ReadOnly Property ChordHalfAngle As Double
        Get
            Return If(IsRack, 0, Sn * Math.Cos(Bt) ^ 3 / (Mn * intNumberOfTeeth))
        End Get
    End Property
    <Category("Inspection")>
    Public ReadOnly Property Chordal_Tooth_Thickness As Double
        Get
            Dim h As Double = ChordHalfAngle
            Return R(If(h = 0, Sn, Sn * Math.Sin(h) / h))
        End Get
    End Property
    <Category("Inspection")>
    Public ReadOnly Property Chordal_Tooth_Height As Double
        Get
            Dim h As Double = ChordHalfAngle
            Return R(Ha + If(h = 0, 0, Sg * Sn / (2 * h) * (1 - Math.Cos(h))))
        End Get
    End Property
    <Category("Inspection")>
    Public ReadOnly Property Chordal_Tooth_Reference_Circle As Double
        Get
            Return R(D)
        End Get
    End Property
    ''' <summary>The master runs with the mate's tooth count (its own when the mate is not external), at standard thickness.</summary>
    Private ReadOnly Property MasterTeeth As Integer
        Get
            Dim g As Spur = Mate
            Return If(g IsNot Nothing AndAlso g.External_Internal_Rack = ExternalInternalRack.External, g.intNumberOfTeeth, intNumberOfTeeth)
        End Get
    End Property
    ''' <summary>The distance from the axis to the master's reference circle in tight mesh, for a normal thickness sn.</summary>
    Private Function TestRadius(ByVal sn As Double) As Double
        If IsRack Then Return 0
        Dim z As Integer = intNumberOfTeeth, zm As Integer = MasterTeeth, p As Double = Math.PI * Mt, st As Double = sn / Math.Cos(Bt)
        Dim iw As Double = Inv(At) + Sg * (st - p / 2) / (Mt * (z + Sg * zm))
        Dim a As Double = Mt * (z + Sg * zm) / 2
        Return R(a * Math.Cos(At) / Math.Cos(InvInverse(iw)) - Sg * zm * Mt / 2)
    End Function
    <Category("Inspection")>
    Public ReadOnly Property Test_Master_Gear_Pitch_Diameter As Double
        Get
            Return R(MasterTeeth * Mt)
        End Get
    End Property
    <Category("Inspection")>
    Public ReadOnly Property Test_Radius_Max As Double
        Get
            Return TestRadius(Sn)
        End Get
    End Property
    <Category("Inspection")>
    Public ReadOnly Property Test_Radius_Min As Double
        Get
            Return TestRadius(Sn - ThicknessTolerance)
        End Get
    End Property
#End Region

#Region "Tolerances"
    Private Function ToU(ByVal um As Double) As Double
        Return um / 25400 * UnitsPerInch
    End Function
    ' The grade of the A-class scale: the class itself, or 17 - Q for an AGMA 2000-A88 class.
    Private ReadOnly Property QA As Double
        Get
            Return If(AGMA_Class > 100, AGMA_Class - 100, 17 - AGMA_Class)
        End Get
    End Property
    ''' <summary>
    ''' ANSI/AGMA 2015-1-A01 (ISO 1328-1:2013) tolerance of grade A in micrometres, rounded as that standard rounds:
    ''' 0 single pitch, 1 cumulative pitch, 2 profile form, 3 profile slope, 4 profile total, 5 helix form, 6 helix slope,
    ''' 7 helix total, 8 runout (0.9 Fp), 9 and 10 radial composite total and tooth-to-tooth (ISO 1328-2), 11 single
    ''' flank tooth-to-tooth K(4.3 + fp + Fa) and 12 single flank total Fp + that (ISO 1328-1:1995).
    ''' </summary>
    Private Function Iso(ByVal i As Integer, ByVal A As Double) As Double
        Dim dm As Double = Math.Max(D, 2 * Mn) * 25.4 / UnitsPerInch, m As Double = Mn * 25.4 / UnitsPerInch, b As Double = dblFaceWidth * 25.4 / UnitsPerInch
        Dim fHa As Double = 0.4 * m + 0.001 * dm + 4, ffa As Double = 0.55 * m + 5
        Dim fHb As Double = 0.05 * Math.Sqrt(dm) + 0.35 * Math.Sqrt(b) + 4, ffb As Double = 0.07 * Math.Sqrt(dm) + 0.45 * Math.Sqrt(b) + 4
        Dim Fpc As Double = 0.002 * dm + 0.55 * Math.Sqrt(dm) + 0.7 * m + 12, fpt As Double = 0.001 * dm + 0.4 * m + 5
        Dim Fa As Double = Math.Sqrt(fHa * fHa + ffa * ffa), e As Double = ContactRatio
        Dim fis As Double = If(e < 4, 0.2 * (e + 4) / e, 0.4) * (4.3 + fpt + Fa)
        Dim v() As Double = {fpt, Fpc, ffa, fHa, Fa, ffb, fHb, Math.Sqrt(fHb * fHb + ffb * ffb), 0.9 * Fpc,
            3.2 * m + 1.01 * Math.Sqrt(dm) + 6.4, 2.96 * m + 0.01 * Math.Sqrt(dm) + 0.8, fis, Fpc + fis}
        Dim t As Double = v(i) * 2 ^ ((A - 5) / 2)
        Dim st As Double = If(t > 10, 1, If(t >= 5, 0.5, 0.1))
        Return Math.Round(t / st) * st
    End Function
    ''' <summary>The total contact ratio with the mate at the standard centre distance (transverse plus overlap).</summary>
    Private ReadOnly Property ContactRatio As Double
        Get
            Dim g As Spur = Mate, pb As Double = Math.PI * Mt * Math.Cos(At)
            Dim eb As Double = dblFaceWidth * Math.Sin(Bt) / (Math.PI * Mn)
            If g Is Nothing OrElse IsRack OrElse g.External_Internal_Rack = ExternalInternalRack.Rack Then Return 1.5 + eb
            Dim s As Integer = Sg * g.Sg, a As Double = D / 2 + s * g.D / 2
            Dim e As Double = (Math.Sqrt(Math.Max(0, Ra * Ra - (Db / 2) ^ 2)) + s * Math.Sqrt(Math.Max(0, g.Ra ^ 2 - (g.Db / 2) ^ 2)) - a * Math.Sin(At)) / pb
            Return Math.Max(1, Math.Abs(e)) + eb
        End Get
    End Property
    ' A tolerance in the length units (one more place than lengths), or "" where the class is of the other standard.
    Private Function Tol(ByVal i As Integer, ByVal blnQ As Boolean) As String
        If AGMA_Class = AGMA.none OrElse (AGMA_Class > 100) = blnQ Then Return ""
        Return Format$(ToU(Iso(i, QA)), strDecimals & "0")
    End Function
    <Category("Tolerance AGMA 2000")>
    Public ReadOnly Property Radial_Runout As String
        Get
            Return Tol(8, True)
        End Get
    End Property
    <Category("Tolerance AGMA 2000")>
    Public ReadOnly Property Pitch_Variation As String
        Get
            Return Tol(0, True)
        End Get
    End Property
    <Category("Tolerance AGMA 2000")>
    Public ReadOnly Property Profile As String
        Get
            Return Tol(4, True)
        End Get
    End Property
    <Category("Tolerance AGMA 2000")>
    Public ReadOnly Property Tooth_Alignment As String
        Get
            Return Tol(7, True)
        End Get
    End Property
    <Category("Tolerance AGMA 2000")>
    Public ReadOnly Property Total_Composite As String
        Get
            Return Tol(9, True)
        End Get
    End Property
    <Category("Tolerance AGMA 2000")>
    Public ReadOnly Property Tooth_to_Tooth_Composite As String
        Get
            Return Tol(10, True)
        End Get
    End Property
    ''' <summary>Code A covers the runout's effect on thickness (2 Fr tan an); each later letter widens it 1.4 times.</summary>
    <Category("Tolerance AGMA 2000")>
    Public ReadOnly Property Tolerance_Tooth_Thickness As String
        Get
            If AGMA_Class = AGMA.none OrElse AGMA_Class > 100 Then Return ""
            Return Format$(ThicknessTolerance, strDecimals & "0")
        End Get
    End Property
    <Category("Tolerance AGMA 2015")>
    Public ReadOnly Property Single_Pitch_Deviation_Tolerance As String
        Get
            Return Tol(0, False)
        End Get
    End Property
    <Category("Tolerance AGMA 2015")>
    Public ReadOnly Property Cumulative_Pitch_Deviation_Tolerance As String
        Get
            Return Tol(1, False)
        End Get
    End Property
    <Category("Tolerance AGMA 2015")>
    Public ReadOnly Property Profile_Form_Tolerance As String
        Get
            Return Tol(2, False)
        End Get
    End Property
    <Category("Tolerance AGMA 2015")>
    Public ReadOnly Property Profile_Slope_Tolerance As String
        Get
            Return Tol(3, False)
        End Get
    End Property
    <Category("Tolerance AGMA 2015")>
    Public ReadOnly Property Profile_Tolerance_Total As String
        Get
            Return Tol(4, False)
        End Get
    End Property
    <Category("Tolerance AGMA 2015")>
    Public ReadOnly Property Helix_Form_Tolerance As String
        Get
            Return Tol(5, False)
        End Get
    End Property
    <Category("Tolerance AGMA 2015")>
    Public ReadOnly Property Helix_Slope_Tolerance As String
        Get
            Return Tol(6, False)
        End Get
    End Property
    <Category("Tolerance AGMA 2015")>
    Public ReadOnly Property Helix_Tolerance_Total As String
        Get
            Return Tol(7, False)
        End Get
    End Property
    <Category("Tolerance AGMA 2015")>
    Public ReadOnly Property Single_Flank_Composite_Tolerance_T2T As String
        Get
            Return Tol(11, False)
        End Get
    End Property
    <Category("Tolerance AGMA 2015")>
    Public ReadOnly Property Single_Flank_Composite_Tolerance_Total As String
        Get
            Return Tol(12, False)
        End Get
    End Property
    ''' <summary>The runout tolerance 0.9 Fp: the spread allowed in the diameter measured over a ball in each space.</summary>
    <Category("Tolerance AGMA 2015")>
    Public ReadOnly Property Diameter_Tolerance As String
        Get
            Return Tol(8, False)
        End Get
    End Property
    Private ReadOnly Property DinColumn As Integer
        Get
            Dim dm As Double = D * 25.4 / UnitsPerInch
            Return m_DinDia.Count(Function(x) dm > x)
        End Get
    End Property
    <Category("Tolerance DIN 3967")>
    Public ReadOnly Property Upper_Tooth_Thickness_Allowance As Double
        Get
            Return R(ToU(m_Asne(Series_Allowance, DinColumn)))
        End Get
    End Property
    <Category("Tolerance DIN 3967")>
    Public ReadOnly Property Tooth_Thickness_Tolerance As Double
        Get
            Return R(ToU(m_Tsn(Series_Tolerance - DIN3967Tolerance.Series_21, DinColumn)))
        End Get
    End Property
#End Region

#Region "Material, modification, crowning"
    <Category("Material")>
    Public ReadOnly Property Tensile_Strength_Ultimate_PSI As Double
        Get
            Return m_Mat(m_Material, 0)
        End Get
    End Property
    <Category("Material")>
    Public ReadOnly Property Compressive_Yield_Strength_PSI As Double
        Get
            Return m_Mat(m_Material, 1)
        End Get
    End Property
    <Category("Material")>
    Public ReadOnly Property Modulus_of_Elasticity_KSI As Double
        Get
            Return m_Mat(m_Material, 2)
        End Get
    End Property
    <Category("Material")>
    Public ReadOnly Property Poissons_Ratio As Double
        Get
            Return m_Mat(m_Material, 3)
        End Get
    End Property
    ''' <summary>The Lewis safe static bending stress, a third of the ultimate strength.</summary>
    <Category("Material")>
    Public ReadOnly Property Safe_Bending_Strength_PSI As Double
        Get
            Return Math.Round(m_Mat(m_Material, 0) / 3)
        End Get
    End Property
    ''' <summary>The circular arc through the face centre and the drop at each face end.</summary>
    <Category("Crowning")>
    Public ReadOnly Property Crowning_Radius As Double
        Get
            Dim c As Double = Crowning_Drop
            Return If(c > 0, R(((dblFaceWidth / 2) ^ 2 + c * c) / (2 * c)), 0)
        End Get
    End Property
    ' The diameter where a relief of roll length L starts, from the tip (APL) or from the form circle (BPL).
    Private Function ReliefDiameter(ByVal blnTip As Boolean, ByVal L As Double) As Double
        If IsRack Then Return 0
        Dim rb As Double = Db / 2, r0 As Double = If(blnTip, If(m_dblITR(1) > 0, m_dblITR(1), Ra), RF)
        Dim q As Double = Math.Sqrt(Math.Max(0, r0 * r0 - rb * rb)) + If(blnTip, -Sg, Sg) * L
        Return R(2 * Math.Sqrt(rb * rb + q * q))
    End Function
    <Category("Profile modification")>
    Public ReadOnly Property Modification_Profile_APL_Diameter As Double
        Get
            Return If(Modification_Profile_APL_Type = ProfileModification.None, 0, ReliefDiameter(True, m_dblMod(2)))
        End Get
    End Property
    <Category("Profile modification")>
    Public ReadOnly Property Modification_Profile_BPL_Diameter As Double
        Get
            Return If(Modification_Profile_BPL_Type = ProfileModification.None, 0, ReliefDiameter(False, m_dblMod(5)))
        End Get
    End Property
#End Region

#Region "CAD"
    Private Shared Function Pt(ByVal r As Double, ByVal a As Double) As Double()
        Return New Double() {r * Math.Cos(a), r * Math.Sin(a)}
    End Function
    Private Shared Function Arc(ByVal c() As Double, ByVal s() As Double, ByVal e() As Double, ByVal k As Integer) As ArcByCSECI
        Return New ArcByCSECI(k * c(0), c(1), k * s(0), s(1), k * e(0), e(1), 1)
    End Function
    ''' <summary>The polar angle of the flank bounding the space centred on +y at radius r; radial below the base circle.</summary>
    Private Function FlankAngle(ByVal r As Double) As Double
        Dim w As Double = Inv(At) - Inv(Math.Acos(Db / 2 / Math.Max(r, Db / 2)))
        If IsInternal Then Return PiOver2 - ((Math.PI * Mt - St) / D + w)
        Return PiOver2 - Math.PI / intNumberOfTeeth + St / D + w
    End Function
    ''' <summary>One tooth space in the transverse plane: both flanks, their fillets, the root arc and a closing arc past the tips.</summary>
    Private Sub ToothSpace(ByVal sc As SketchCI)
        Dim n As Integer = If(objOptions Is Nothing, 10, CInt(objOptions.Involute_Precision))
        Dim g As Integer = Sg, rt As Double = Rr, rO As Double = Math.Max(Ra + g * Mn / 2, Mn)
        Dim rS As Double = If(m_dblITR(0) > 0, m_dblITR(0), If(IsInternal, Math.Min(RF, rt), Math.Max(Math.Max(RF, rt), Db / 2)))
        Dim p(n, 1) As Double, q(n, 1) As Double
        For i As Integer = 0 To n
            Dim r As Double = rO + (rS - rO) * i / n, xy() As Double = Pt(r, FlankAngle(r))
            p(i, 0) = xy(0) : p(i, 1) = xy(1) : q(i, 0) = -xy(0) : q(i, 1) = xy(1)
        Next
        For i As Integer = 1 To n
            sc.Add(New LineCI(p(i - 1, 0), p(i - 1, 1), p(i, 0), p(i, 1)))
            sc.Add(New LineCI(q(i - 1, 0), q(i - 1, 1), q(i, 0), q(i, 1)))
        Next
        Dim ths As Double = FlankAngle(rS), sd As Double = Math.Sin(PiOver2 - ths)
        Dim f As Double = Math.Max(0, Math.Min(Rho, Math.Min(rt * sd / (1 - g * sd), g * (rS * rS - rt * rt) / (2 * rt))))
        Dim rc As Double = rt + g * f, thc As Double = ths + Math.Asin(f / rc)
        Dim T1() As Double = Pt(Math.Sqrt(rc * rc - f * f), ths), T2() As Double = Pt(rt, thc), C() As Double = Pt(rc, thc)
        For Each k As Integer In {1, -1}
            If Length(p(n, 0), p(n, 1), T1(0), T1(1)) > 0.0000001 Then sc.Add(New LineCI(k * p(n, 0), p(n, 1), k * T1(0), T1(1)))
            sc.Add(If(g * k = 1, Arc(C, T2, T1, k), Arc(C, T1, T2, k)))
        Next
        sc.Add(New ArcByCSECI(0, 0, T2(0), T2(1), -T2(0), T2(1), 1))
        sc.Add(New ArcByCSECI(0, 0, p(0, 0), p(0, 1), -p(0, 0), p(0, 1), 1))
    End Sub
    ''' <summary>One rack space centred at x = xc: straight flanks at angle a, root fillets, root line and a line above the tips.</summary>
    Private Sub RackSpace(ByVal sc As SketchCI, ByVal xc As Double, ByVal e As Double, ByVal a As Double)
        Dim tn As Double = Math.Tan(a), h As Double = Hf, yt As Double = Ha + Mn / 2
        Dim f As Double = Math.Max(0, Math.Min(Rho, (e / 2 - h * tn) * Math.Cos(a) / (1 - Math.Sin(a))))
        Dim yc As Double = -h + f, xr As Double = e / 2 + yc * tn - f / Math.Cos(a)
        Dim T1() As Double = {xr + f * Math.Cos(a), yc - f * Math.Sin(a)}, T2() As Double = {xr, -h}, C() As Double = {xr, yc}
        For Each k As Integer In {1, -1}
            sc.Add(New LineCI(xc + k * (e / 2 + yt * tn), yt, xc + k * T1(0), T1(1)))
            Dim ac As ArcByCSECI = If(k = 1, Arc(C, T2, T1, k), Arc(C, T1, T2, k))
            ac.Xc += xc : ac.Xs += xc : ac.Xe += xc
            sc.Add(ac)
        Next
        sc.Add(New LineCI(xc + T2(0), -h, xc - T2(0), -h))
        sc.Add(New LineCI(xc - (e / 2 + yt * tn), yt, xc + e / 2 + yt * tn, yt))
    End Sub

    ''' <summary>
    ''' The gear blank (a disc of the major diameter or a ring of the blank OD for an internal gear, revolved; a bar
    ''' for a rack, extruded to both sides of the Front plane), one tooth space cut through it (by a helix for a helical gear, on a
    ''' plane at the helix angle for a helical rack), patterned round the axis or along the rack, then hubs and bore.
    ''' </summary>
    Public Function PartCAD(ByVal myAP As AssyPosition, Optional ByVal blnFlag As Boolean = False) As PartFeaturesALL
        Dim sk As New PartFeaturesALL, fw As Double = dblFaceWidth, z As Integer = intNumberOfTeeth
        Dim blnHelix As Boolean = Math.Round(dblHelicalAngle, 4) <> 0, L As Double = z * dblCirclePitch
        Dim sc As New SketchCI
        sk.PartName = strName
        If IsRack Then
            With sk.SketchExtrudeBase
                .Name = "GearBlank" : .SketchCI.SketchName = "SketchBase" : .Depth1 = fw / 2 : .Depth2 = fw / 2 : .intSideSE = 2
                Dim y0 As Double = -Rack_Pitch_Line_Depth, y1 As Double = Ha
                .SketchCI.Add(New LineCI(0, y0, L, y0))
                .SketchCI.Add(New LineCI(L, y0, L, y1))
                .SketchCI.Add(New LineCI(L, y1, 0, y1))
                .SketchCI.Add(New LineCI(0, y1, 0, y0))
            End With
        Else
            ' The blank is revolved (a disc, or a ring for an internal gear), so its cylinder takes the gear mates.
            With sk.SketchRevolveBase
                .Name = "GearBlank" : .SketchCI.SketchName = "SketchRevolve" & strName : .SketchCI.Plane = PartFeaturesALL.PlanesCI.Top
                Dim r0 As Double = If(IsInternal, Ra, 0), r1 As Double = If(IsInternal, Blank_OD_of_Internal_Gear / 2, Ra)
                .SketchCI.Add(New LineCI(r0, -fw / 2, r1, -fw / 2))
                .SketchCI.Add(New LineCI(r1, -fw / 2, r1, fw / 2))
                .SketchCI.Add(New LineCI(r1, fw / 2, r0, fw / 2))
                .SketchCI.Add(New LineCI(r0, fw / 2, r0, -fw / 2))
            End With
        End If
        With sk.AuxiliarySketch.SketchCI
            .SketchName = "AuxiliarySketch" & strName
            .Add(If(IsRack, CObj(New LineCI(0, 0, L, 0)), New ArcByCSECI(0, 0, D / 2, 0, -D / 2, 0, 1)))
        End With
        If IsRack Then
            With sk.Pattern
                .Name = "TeethPattern" : .TeethToPattern = z : .PatternType = EntitiesCI.PatternType.Linear : .RepeatIncrement = dblCirclePitch / UnitsPerInch
            End With
        Else
            sk.Pattern.SetCircular("Pattern" & strName, z, D / 2)
        End If
        If IsRack Then
            If blnHelix Then RackSpace(sc, dblCirclePitch / 2 * Math.Cos(Bt), Math.PI * Mn - Sn, An) Else RackSpace(sc, dblCirclePitch / 2, dblCirclePitch - St, At)
        Else
            ToothSpace(sc)
        End If
        If Not blnHelix Then
            sc.SketchName = "SketchTooth" & strName
            With sk.SketchExtrudeTooth
                .Name = "TeethCutExtrude" : .SketchCI = sc : .IsCut = True : .Depth1 = fw / 2 : .Depth2 = fw / 2 : .intSideSE = 2
            End With
        Else
            Dim h As HelixCI = If(IsRack, sk.HelicalRackTooth, sk.HelicalGearTooth)
            sc.SketchName = If(IsRack, "SketchHelicalRackTooth", "SketchHelix" & strName)
            h.SketchCI = sc : h.SketchName = sc.SketchName : h.CutName = If(IsRack, "HelicalRackCut", "HelixCut")
            h.HelixName = "GearHelix" & strName : h.HelixPlaneName = "HelixPlane" : h.ToothPlaneName = "ToothPlane"
            h.dblHelixAngle = dblHelicalAngle : h.Clockwise = Helix_Direction = HelixDirection.Right_Hand
            h.dblPlaneOffset = fw / 2 : h.dblHelixDiameter = D : h.dblWormLead = Math.PI * D / Math.Tan(Bt)
            h.dblHelixDepth = If(IsRack, fw / 2 / Math.Cos(Bt) + Mn, fw)
        End If
        If Not IsRack Then AddHubBore(sk, fw)
        Return sk
    End Function
#End Region
End Class
