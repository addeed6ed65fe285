''' <summary>
''' An Acme screw and its nut after ASME/ANSI B1.5, general purpose classes 2G, 3G and 4G: the basic
''' 29° profile (height and thickness 0.5P), the allowances, and the limits of the major, pitch and
''' minor diameters of the screw (Ext) and the nut (Int). The standard's formulas are in inches; the
''' results are given in the part's units, the limits rounded to 4 places (in) or 3 (mm) as tabulated.
''' </summary>
<Serializable>
Public Class ACMEScrewThreadSet
    Inherits HubBore

    Public Enum ACMEStandard
        ASME_B1_5_General_Purpose
    End Enum
    Public Enum ACMEClass
        Class_2G
        Class_3G
        Class_4G
    End Enum
    Public Enum ThreadHand
        Right_Hand
        Left_Hand
    End Enum

    Public Property strName As String = "ACME"
    Public Overrides Property Units As ciUnits = ciUnits.Inches
    Public Property ACME_Standard As ACMEStandard = ACMEStandard.ASME_B1_5_General_Purpose
    Public Property ACME_Class As ACMEClass = ACMEClass.Class_2G
    ''' <summary>The basic major diameter D, the size of the thread.</summary>
    Public Property Screw_Outside_Diameter As Double = 1
    ''' <summary>Threads per inch, n; the pitch is P = 1/n.</summary>
    Public Property Pitch As Double = 5
    Public Property Number_of_Starts As Integer = 1
    Public Property Hand_Direction As ThreadHand = ThreadHand.Right_Hand
    Public Property Length_Screw As Double = 6
    Public Property Length_Nut As Double = 1.5
    Public Property Diameter_Nut_Blank As Double = 1.75

    ' The pitch P and the size D in inches.
    Private ReadOnly Property P As Double
        Get
            Return 1 / Pitch
        End Get
    End Property
    Private ReadOnly Property D As Double
        Get
            Return Screw_Outside_Diameter / UnitsPerInch
        End Get
    End Property
    ''' <summary>A limit in inches given in the part's units, rounded half up to 4 places (in) or 3 (mm).</summary>
    Private Function Lim(ByVal dblInches As Double) As Double
        Return Math.Round(dblInches * UnitsPerInch + 0.000000001, If(Units = ciUnits.Inches, 4, 3), MidpointRounding.AwayFromZero)
    End Function
    ''' <summary>
    ''' B1.5 rounds to 4 places the allowance, the pitch diameter tolerance and each maximum limit before
    ''' taking a tolerance from it; the screw's minor diameter tolerance is 1.5 times the unrounded one.
    ''' </summary>
    Private Shared Function R4(ByVal x As Double) As Double
        Return Math.Round(x + 0.000000001, 4, MidpointRounding.AwayFromZero)
    End Function
    ''' <summary>Diametral clearance at the screw root and nut root: 0.020 for 10 tpi and coarser, else 0.010.</summary>
    Private ReadOnly Property Clearance As Double
        Get
            Return If(Pitch <= 10, 0.02, 0.01)
        End Get
    End Property
    ''' <summary>Tolerance on the screw major and the nut minor diameters: 0.05P, at least 0.005.</summary>
    Private ReadOnly Property TolCrest As Double
        Get
            Return Math.Max(0.05 * P, 0.005)
        End Get
    End Property
    ''' <summary>
    ''' Pitch diameter tolerance, the same for screw and nut: a diameter increment (0.006, 0.0028,
    ''' 0.002 × √D) plus a pitch increment (0.030, 0.014, 0.010 × √P) for 2G, 3G, 4G, increased for
    ''' multiple starts by 5% (2), 10% (3), 15% (4), 20% (5, 6) and 25% (7 and more).
    ''' </summary>
    Private ReadOnly Property TolPD As Double
        Get
            Return R4(TolPDRaw)
        End Get
    End Property
    Private ReadOnly Property TolPDRaw As Double
        Get
            Dim kD() As Double = {0.006, 0.0028, 0.002}
            Dim kP() As Double = {0.03, 0.014, 0.01}
            Dim f() As Double = {1, 1, 1.05, 1.1, 1.15, 1.2, 1.2, 1.25}
            Return (kD(ACME_Class) * Math.Sqrt(D) + kP(ACME_Class) * Math.Sqrt(P)) * f(Math.Max(0, Math.Min(Number_of_Starts, 7)))
        End Get
    End Property
    ''' <summary>Allowance (screw below basic) on the pitch diameter: 0.008, 0.006, 0.004 × √D.</summary>
    Private ReadOnly Property AllowPD As Double
        Get
            Dim k() As Double = {0.008, 0.006, 0.004}
            Return R4(k(ACME_Class) * Math.Sqrt(D))
        End Get
    End Property

    Public ReadOnly Property Angle_of_Thread As Double
        Get
            Return 29
        End Get
    End Property
    ''' <summary>The addendum over the pitch, 0.25: the pitch line halves the basic height.</summary>
    Public ReadOnly Property Coefficient_Addendum As Double
        Get
            Return 0.25
        End Get
    End Property
    Public ReadOnly Property Basic_Thread_Height As Double
        Get
            Return Lim(0.5 * P)
        End Get
    End Property
    Public ReadOnly Property Basic_Thread_Thickness As Double
        Get
            Return Lim(0.5 * P)
        End Get
    End Property
    Public ReadOnly Property Addendum As Double
        Get
            Return Lim(Coefficient_Addendum * P)
        End Get
    End Property
    Public ReadOnly Property Dedendum As Double
        Get
            Return Lim(Coefficient_Addendum * P + Clearance / 2)
        End Get
    End Property
    ''' <summary>The total depth of thread: basic height plus the root clearance.</summary>
    Public ReadOnly Property Basic_Tooth_Height As Double
        Get
            Return Lim(0.5 * P + Clearance / 2)
        End Get
    End Property
    ''' <summary>The basic pitch diameter, D − 0.5P.</summary>
    Public ReadOnly Property Pitch_Diameter As Double
        Get
            Return Lim(D - 0.5 * P)
        End Get
    End Property
    Public ReadOnly Property Allowance_on_Pitch_Diameter As Double
        Get
            Return Lim(AllowPD)
        End Get
    End Property
    ''' <summary>The nut's major diameter clearance over the basic major diameter.</summary>
    Public ReadOnly Property Allowance_on_Major_Diameter As Double
        Get
            Return Lim(Clearance)
        End Get
    End Property
    ''' <summary>The screw's minor diameter clearance under the basic minor diameter.</summary>
    Public ReadOnly Property Allowance_on_Minor_Diameter As Double
        Get
            Return Lim(Clearance)
        End Get
    End Property

    Public ReadOnly Property Major_Diameter_Max_Ext As Double
        Get
            Return Lim(D)
        End Get
    End Property
    Public ReadOnly Property Major_Diameter_Min_Ext As Double
        Get
            Return Lim(D - TolCrest)
        End Get
    End Property
    Public ReadOnly Property Pitch_Diameter_Max_Ext As Double
        Get
            Return Lim(D - 0.5 * P - AllowPD)
        End Get
    End Property
    Public ReadOnly Property Pitch_Diameter_Min_Ext As Double
        Get
            Return Lim(R4(D - 0.5 * P - AllowPD) - TolPD)
        End Get
    End Property
    Public ReadOnly Property Minor_Diameter_Max_Ext As Double
        Get
            Return Lim(D - P - Clearance)
        End Get
    End Property
    Public ReadOnly Property Minor_Diameter_Min_Ext As Double
        Get
            Return Lim(R4(D - P - Clearance) - 1.5 * TolPDRaw)
        End Get
    End Property
    Public ReadOnly Property Major_Diameter_Min_Int As Double
        Get
            Return Lim(D + Clearance)
        End Get
    End Property
    Public ReadOnly Property Major_Diameter_Max_Int As Double
        Get
            Return Lim(D + Clearance + TolPD)
        End Get
    End Property
    Public ReadOnly Property Pitch_Diameter_Min_Int As Double
        Get
            Return Lim(D - 0.5 * P)
        End Get
    End Property
    Public ReadOnly Property Pitch_Diameter_Max_Int As Double
        Get
            Return Lim(R4(D - 0.5 * P) + TolPD)
        End Get
    End Property
    Public ReadOnly Property Minor_Diameter_Min_Int As Double
        Get
            Return Lim(D - P)
        End Get
    End Property
    Public ReadOnly Property Minor_Diameter_Max_Int As Double
        Get
            Return Lim(D - P + TolCrest)
        End Get
    End Property
    ''' <summary>The nut's bore, its minimum minor diameter.</summary>
    Public ReadOnly Property Nut_Inside_Diameter As Double
        Get
            Return Minor_Diameter_Min_Int
        End Get
    End Property

    ''' <summary>The screw: a revolved bar of the mean major diameter with the thread cut by a helix.</summary>
    Public Function PartCADScrew() As PartFeaturesALL
        Dim sk As PartFeaturesALL = Part("_screw", Length_Screw, 0, (Major_Diameter_Max_Ext + Major_Diameter_Min_Ext) / 4,
            (Pitch_Diameter_Max_Ext + Pitch_Diameter_Min_Ext) / 4, (Minor_Diameter_Max_Ext + Minor_Diameter_Min_Ext) / 4, 1)
        AddHubBore(sk, Length_Screw)
        Return sk
    End Function

    ''' <summary>The nut: a revolved ring from its bore to the blank diameter with the thread cut by a helix.</summary>
    Public Function PartCADNut() As PartFeaturesALL
        Return Part("_nut", Length_Nut, Nut_Inside_Diameter / 2, Diameter_Nut_Blank / 2,
            (Pitch_Diameter_Max_Int + Pitch_Diameter_Min_Int) / 4, (Major_Diameter_Max_Int + Major_Diameter_Min_Int) / 4, -1)
    End Function

    ''' <summary>
    ''' Body from radius ri to ro, length L about the Front plane, and the thread space as a helical cut.
    ''' On the Top plane (x radial, y along the axis) the space is P/2 wide at the pitch radius rp, its
    ''' flanks at 14.5° to the radial, its bottom at radius rr (the root). intSide 1 is the screw (the
    ''' space widens outward), -1 the nut (it narrows outward). The space starts one pitch beyond the
    ''' −L/2 face and the helix runs L + 2P, so the thread leaves both faces.
    ''' </summary>
    Private Function Part(ByVal strSuffix As String, ByVal L As Double, ByVal ri As Double, ByVal ro As Double,
                          ByVal rp As Double, ByVal rr As Double, ByVal intSide As Integer) As PartFeaturesALL
        Dim sk As New PartFeaturesALL
        Dim Pu As Double = UnitsPerInch / Pitch
        Dim y As Double = L / 2
        sk.PartName = strName & strSuffix
        With sk.SketchRevolveBase
            .Name = "Body"
            .Axis = New LineCI(0, -L, 0, L)
            .SketchCI.SketchName = "BodySketch"
            .SketchCI.Plane = PartFeaturesALL.PlanesCI.Top
            .SketchCI.Add(New LineCI(ri, -y, ro, -y))
            .SketchCI.Add(New LineCI(ro, -y, ro, y))
            .SketchCI.Add(New LineCI(ro, y, ri, y))
            .SketchCI.Add(New LineCI(ri, y, ri, -y))
        End With
        ' The open side of the space lies 0.1P beyond the part's own crest, outside its body.
        Dim rOpen As Double = If(intSide = 1, ro, ri) + intSide * 0.1 * Pu
        Dim t As Double = Math.Tan(14.5 * Deg2Rad)
        Dim y0 As Double = -y - Pu
        Dim w1 As Double = Pu / 4 + intSide * (rr - rp) * t
        Dim w2 As Double = Pu / 4 + intSide * (rOpen - rp) * t
        With sk.WormHelix
            .SketchCI.SketchName = "ThreadSketch"
            .SketchCI.Plane = PartFeaturesALL.PlanesCI.Top
            .SketchCI.Add(New LineCI(rr, y0 - w1, rOpen, y0 - w2))
            .SketchCI.Add(New LineCI(rOpen, y0 - w2, rOpen, y0 + w2))
            .SketchCI.Add(New LineCI(rOpen, y0 + w2, rr, y0 + w1))
            .SketchCI.Add(New LineCI(rr, y0 + w1, rr, y0 - w1))
            .SketchName = "ThreadSketch"
            .HelixName = "ThreadHelix"
            .CutName = "ThreadCut"
            .HelixPlaneName = "ThreadHelixPlane"
            .StartPlane = PartFeaturesALL.PlanesCI.Front
            .dblYc = y0
            .dblHelixDiameter = 2 * rp
            .dblPlaneOffset = y + Pu
            .intWormThreads = Math.Max(1, Number_of_Starts)
            .dblWormLead = .intWormThreads * Pu
            .Clockwise = (Hand_Direction = ThreadHand.Right_Hand)
        End With
        Return sk
    End Function
End Class
