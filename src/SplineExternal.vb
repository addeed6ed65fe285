''' <summary>
''' What the external and internal involute splines share: the inputs, the standard's basic rack,
''' tolerances and limit diameters, pin and span measurement, and the sketch of one tooth space.
''' Standards: ANSI B92.1 (inch, P = diametral pitch); ANSI B92.2M, ISO 4156 and JIS B 1603 (metric,
''' the same ISO 4156 formulas); DIN 5480 (metric, 30°, reference diameter d_B with profile shift
''' x·m = (d_B − m·z − 1.1·m)/2). Lengths are inches for B92.1 and millimetres for the others.
''' TG is the total tooth thickness (space width) tolerance, Teff the effective variation λ and
''' Tact = TG − Teff the machining tolerance.
''' </summary>
<Serializable>
Public MustInherit Class Spline
    Inherits HubBore

    Public Enum Standards
        ANSI_B92_1
        ANSI_B92_2M
        ISO_4156
        DIN_5480
        JIS_B_1603
    End Enum
    ''' <summary>Root form, fit and pressure angle; metric standards read the major diameter fit as flat root side fit.</summary>
    Public Enum RootFits
        Flat_Root_Side_Fit_30
        Flat_Root_Major_Dia_Fit_30
        Fillet_Root_Side_Fit_30
        Fillet_Root_Side_Fit_37_5
        Fillet_Root_Side_Fit_45
    End Enum
    Public Enum ToleranceClasses
        Class_4 = 4
        Class_5 = 5
        Class_6 = 6
        Class_7 = 7
    End Enum
    ''' <summary>ISO 4156 / JIS B 1603 fits: the internal spline H with the external d, e, f, h, js or k.</summary>
    Public Enum FitClasses
        H_d
        H_e
        H_f
        H_h
        H_js
        H_k
    End Enum
    ''' <summary>DIN 5480 tolerance quality.</summary>
    Public Enum ToleranceGrades
        Grade_5 = 5
        Grade_6
        Grade_7
        Grade_8
        Grade_9
        Grade_10
        Grade_11
        Grade_12
    End Enum
    ''' <summary>DIN 5480 making method; it sets the tool dedendum h_fP (0.55, 0.55, 0.60, 0.65 m).</summary>
    Public Enum ManufacturingMethods
        Hobbing
        Broaching
        Shaping
        Cold_Rolling
    End Enum

    Public intNumberOfTeeth As Integer = 24
    Public dblFaceWidth As Double = 1
    ''' <summary>The module of a metric spline, mm.</summary>
    Private dblModule As Double = 2
    ''' <summary>DIN 5480 reference diameter d_B, mm; 0 takes m·(z + 1.1), no profile shift.</summary>
    Private dblReferenceDiameter As Double
    Private m_dblP As Double = 16
    Private m_dblPs As Double = 32

    Public Property strName As String = "Spline"
    Public Property Standard As Standards = Standards.ANSI_B92_1
    Public Property Root_and_Fit As RootFits = RootFits.Flat_Root_Side_Fit_30
    Public Property Tolerance_Class As ToleranceClasses = ToleranceClasses.Class_5
    Public Property Spline_Fit_Class As FitClasses = FitClasses.H_h
    Public Property Tolerance_Class_JIS As ToleranceClasses = ToleranceClasses.Class_5
    Public Property Spline_Fit_Class_JIS As FitClasses = FitClasses.H_h
    Public Property Tolerance_Grade As ToleranceGrades = ToleranceGrades.Grade_9
    Public Property Manufacturing_Method_DIN As ManufacturingMethods

    ''' <summary>Inches for ANSI B92.1, millimetres otherwise; choosing inches picks B92.1, millimetres on B92.1 picks ISO 4156.</summary>
    Public Overrides Property Units As ciUnits
        Get
            Return If(Inch, ciUnits.Inches, ciUnits.Millimeters)
        End Get
        Set(ByVal value As ciUnits)
            If value = ciUnits.Inches Then
                Standard = Standards.ANSI_B92_1
            ElseIf Inch Then
                Standard = Standards.ISO_4156
            End If
        End Set
    End Property
    Public Property Number_of_Teeth As Integer
        Get
            Return intNumberOfTeeth
        End Get
        Set(ByVal value As Integer)
            intNumberOfTeeth = Math.Max(6, value)
        End Set
    End Property
    Public Property Face_Width As Double
        Get
            Return dblFaceWidth
        End Get
        Set(ByVal value As Double)
            dblFaceWidth = value
        End Set
    End Property
    ''' <summary>P of an inch spline; 25.4/m for a metric one.</summary>
    Public Property Pitch_Diametral As Double
        Get
            Return If(Inch, m_dblP, 25.4 / dblModule)
        End Get
        Set(ByVal value As Double)
            If Inch Then m_dblP = value Else dblModule = 25.4 / value
        End Set
    End Property
    Public ReadOnly Property dblDiametralPitch As Double
        Get
            Return Pitch_Diametral
        End Get
    End Property
    ''' <summary>The stub pitch (2·P in B92.1), which sets nothing but the name "P/Ps".</summary>
    Public Property Pitch_Diametral_Stub As Double
        Get
            Return If(Inch, m_dblPs, 2 * Pitch_Diametral)
        End Get
        Set(ByVal value As Double)
            m_dblPs = value
        End Set
    End Property
    Public ReadOnly Property dblStubPitch As Double
        Get
            Return Pitch_Diametral_Stub
        End Get
    End Property
    ''' <summary>The module in mm; 25.4/P for an inch spline.</summary>
    Public Property Modular As Double
        Get
            Return If(Inch, 25.4 / m_dblP, dblModule)
        End Get
        Set(ByVal value As Double)
            If Inch Then m_dblP = 25.4 / value Else dblModule = value
        End Set
    End Property
    Public Property Reference_Diameter As Double
        Get
            Return If(dblReferenceDiameter > 0, dblReferenceDiameter, Mn * (N + 1.1))
        End Get
        Set(ByVal value As Double)
            dblReferenceDiameter = value
        End Set
    End Property
    Public ReadOnly Property Pressure_Angle As Double
        Get
            Return Alpha / Deg2Rad
        End Get
    End Property
    Public ReadOnly Property Pitch_Circular As Double
        Get
            Return Rd(Math.PI * Mn)
        End Get
    End Property
    Public ReadOnly Property Diameter_Pitch As Double
        Get
            Return Rd(Dp)
        End Get
    End Property
    Public ReadOnly Property Diameter_Base As Double
        Get
            Return Rd(Db)
        End Get
    End Property
    Public ReadOnly Property Form_Clearance As Double
        Get
            Return Rd(Dims(0)(10))
        End Get
    End Property
    ''' <summary>The minimum root fillet radius of the basic rack: 0.2 (flat 30°), 0.4 (fillet 30°), 0.3 (37.5°), 0.25 (45°) module; DIN 0.16 m.</summary>
    Public ReadOnly Property Fillet_Radius As Double
        Get
            If Standard = Standards.DIN_5480 Then Return Rd(0.16 * Mn)
            Return Rd(Mn * {0.2, 0.2, 0.4, 0.3, 0.25}(Root_and_Fit))
        End Get
    End Property
    Public ReadOnly Property TG As Double
        Get
            Return Rd(Tol()(0))
        End Get
    End Property
    Public ReadOnly Property Teff As Double
        Get
            Return Rd(Tol()(1))
        End Get
    End Property
    Public ReadOnly Property Tact As Double
        Get
            Return Rd(Tol()(0) - Tol()(1))
        End Get
    End Property

    ' ---- the standard's numbers, in the part's units ----
    Protected ReadOnly Property Inch As Boolean
        Get
            Return Standard = Standards.ANSI_B92_1
        End Get
    End Property
    Protected ReadOnly Property N As Integer
        Get
            Return intNumberOfTeeth
        End Get
    End Property
    ''' <summary>The module in the part's units: 1/P or m.</summary>
    Protected ReadOnly Property Mn As Double
        Get
            Return If(Inch, 1 / m_dblP, dblModule)
        End Get
    End Property
    Protected ReadOnly Property Alpha As Double
        Get
            If Standard = Standards.DIN_5480 Then Return 30 * Deg2Rad
            Return {30, 30, 30, 37.5, 45}(Root_and_Fit) * Deg2Rad
        End Get
    End Property
    Protected ReadOnly Property Dp As Double
        Get
            Return N * Mn
        End Get
    End Property
    Protected ReadOnly Property Db As Double
        Get
            Return Dp * Math.Cos(Alpha)
        End Get
    End Property
    ''' <summary>DIN profile shift x·m (0 for the other standards).</summary>
    Protected ReadOnly Property XM As Double
        Get
            Return If(Standard = Standards.DIN_5480, (Reference_Diameter - Dp - 1.1 * Mn) / 2, 0)
        End Get
    End Property
    Private ReadOnly Property AddendumFactor As Double
        Get
            Return {0.5, 0.5, 0.5, 0.45, 0.4}(Root_and_Fit)
        End Get
    End Property
    Private ReadOnly Property Fillet As Boolean
        Get
            Return Root_and_Fit >= RootFits.Fillet_Root_Side_Fit_30
        End Get
    End Property
    Protected ReadOnly Property MajorFit As Boolean
        Get
            Return Inch AndAlso Root_and_Fit = RootFits.Flat_Root_Major_Dia_Fit_30
        End Get
    End Property
    Protected ReadOnly Property RootFillet As Boolean
        Get
            Return Standard <> Standards.DIN_5480 AndAlso Fillet
        End Get
    End Property

    Protected Function Rd(ByVal v As Double) As Double
        Return Math.Round(v, strDecimals.Length - 2)
    End Function
    Protected Function F(ByVal v As Double) As String
        Return Format$(v, strDecimals)
    End Function
    Protected Function Num(ByVal v As Double) As String
        Return Format$(v, "0.###")
    End Function

    ''' <summary>
    ''' The basic space width at the pitch diameter, which is also the basic tooth thickness: side fits mate
    ''' at zero effective clearance. B92.1 widens the 37.5° and 45° space (and so the mating tooth) by 0.1/P and 0.2/P.
    ''' </summary>
    Protected Function Basic() As Double
        If Standard = Standards.DIN_5480 Then Return Math.PI * Mn / 2 + 2 * XM * Math.Tan(Alpha)
        Return Math.PI * Mn / 2 + If(Inch, {0, 0, 0, 0.1, 0.2}(Root_and_Fit) * Mn, 0)
    End Function

    ' ISO 286 size ranges (mm) and the ISO 4156 fundamental deviations d, e, f (µm) over them.
    Private Shared ReadOnly Bounds() As Double = {3, 6, 10, 18, 30, 50, 80, 120, 180, 250, 315, 400, 500, 630, 800, 1000}
    Private Shared ReadOnly DevDEF(,) As Integer = {{20, 30, 40, 50, 65, 80, 100, 120, 145, 170, 190, 210, 230, 260, 290, 320},
        {14, 20, 25, 32, 40, 50, 60, 72, 85, 100, 110, 125, 135, 145, 160, 170},
        {6, 10, 13, 16, 20, 25, 30, 36, 43, 50, 56, 62, 68, 76, 80, 86}}
    Private Shared Function Range(ByVal D As Double) As Integer
        For i As Integer = 0 To Bounds.Length - 1
            If D <= Bounds(i) Then Return i
        Next
        Return Bounds.Length - 1
    End Function
    ''' <summary>The tolerance unit i = 0.45·∛D + 0.001·D (µm, D in mm) of ISO 286 and ISO 4156.</summary>
    Private Shared Function ToleranceUnit(ByVal D As Double) As Double
        Return 0.45 * D ^ (1 / 3) + 0.001 * D
    End Function
    ''' <summary>ISO 286 grade IT10/11/12 (on the range holding D mm), mm, the grade by module per ISO 4156 (DIN: IT11).</summary>
    Private Function IT(ByVal D As Double) As Double
        Dim k As Double = If(Standard = Standards.DIN_5480, 100, If(Mn <= 0.75, 64, If(Mn < 2, 100, 160)))
        Dim r As Integer = Range(D)
        Return Math.Round(k * ToleranceUnit(Math.Sqrt(If(r = 0, 1, Bounds(r - 1)) * Bounds(r)))) / 1000
    End Function
    ''' <summary>ISO 4156 total tolerance T + λ = K·(i* + 4·i**), µm: i* on D, i** on the basic space width.</summary>
    Private Function TotalIso(ByVal K As Double) As Double
        Return K * (ToleranceUnit(Dp) + 4 * ToleranceUnit(Basic()))
    End Function

    ''' <summary>{TG, λ} in the part's units.</summary>
    Protected Function Tol() As Double()
        If Inch Then
            ' ANSI B92.1 class 5 machining tolerance m and effective variation λ (1e-4 in) by pitch; classes 4, 6, 7 scale them 0.71, 1.4, 2.
            Dim P As Double = m_dblP
            Dim r As Integer = If(P < 4, 0, If(P < 6, 1, If(P < 10, 2, If(P < 16, 3, If(P < 24, 4, If(P <= 48, 5, If(P <= 80, 6, 7)))))))
            Dim c(,) As Double = {{0.18, 15, 0.35, 20}, {0.15, 13, 0.23, 18}, {0.15, 11, 0.2, 15}, {0.1, 11, 0.17, 14},
                                  {0.07, 11, 0.12, 13}, {0.07, 11, 0.12, 11}, {0.06, 9, 0.1, 10}, {0.05, 9, 0.08, 9}}
            Dim fc As Double = {0.71, 1, 1.4, 2}(Tolerance_Class - 4)
            Dim m As Double = Math.Round(fc * Math.Round((c(r, 0) * N + c(r, 1)) / 10000, 4), 4)
            Dim lam As Double = Math.Round(fc * Math.Round((c(r, 2) * N + c(r, 3)) / 10000, 4), 4)
            Return {m + lam, lam}
        End If
        ' ISO 4156: λ = 0.6·√(Fp² + ff² + Fβ²) from the class's total pitch, profile and helix deviations (µm).
        Dim K As Double, cls As Integer
        If Standard = Standards.DIN_5480 Then
            K = {2.5, 4, 6.3, 10, 16, 25, 40, 63}(Tolerance_Grade - 5) : cls = 5
        Else
            cls = If(Standard = Standards.JIS_B_1603, Tolerance_Class_JIS, Tolerance_Class)
            K = {10, 16, 25, 40}(cls - 4)
        End If
        Dim t As Double = TotalIso(K)
        Dim q(,) As Double = {{2.5, 6.3, 1.6, 10, 0.8, 4}, {3.55, 9, 2.5, 16, 1, 5}, {5, 12.5, 4, 25, 1.25, 6.3}, {7.1, 18, 6.3, 40, 2, 10}}
        Dim j As Integer = cls - 4
        Dim Fp As Double = q(j, 0) * Math.Sqrt(Math.PI * Dp / 2) + q(j, 1)
        Dim ff As Double = q(j, 2) * Mn * (1 + 0.0125 * N) + q(j, 3)
        Dim Fb As Double = q(j, 4) * Math.Sqrt(dblFaceWidth) + q(j, 5)
        Dim lm As Double = 0.6 * Math.Sqrt(Fp * Fp + ff * ff + Fb * Fb)
        If Standard = Standards.DIN_5480 Then lm *= K / 16
        Return {Math.Round(t) / 1000, Math.Round(lm) / 1000}
    End Function

    ''' <summary>The ISO 286 shaft deviation formula (µm) for letter strDev at D mm (DIN 5480 uses the pitch diameter itself).</summary>
    Protected Shared Function Iso286(ByVal strDev As String, ByVal D As Double) As Double
        Select Case strDev
            Case "a" : Return -If(D <= 120, 265 + 1.3 * D, 3.5 * D)
            Case "c" : Return -If(D <= 40, 52 * D ^ 0.2, 95 + 0.8 * D)
            Case "d" : Return -16 * D ^ 0.44
            Case "e" : Return -11 * D ^ 0.41
            Case "f" : Return -5.5 * D ^ 0.41
            Case "g" : Return -2.5 * D ^ 0.34
            Case "k" : Return 0.6 * D ^ (1 / 3)
        End Select
        Return 0
    End Function

    ''' <summary>The external deviation es (signed) for ISO fit class fc: table rows for d, e, f; js = (T+λ)/2; k = T+λ.</summary>
    Protected Function EsIso(ByVal fc As FitClasses) As Double
        Select Case fc
            Case FitClasses.H_d, FitClasses.H_e, FitClasses.H_f : Return -DevDEF(fc, Range(Dp)) / 1000
            Case FitClasses.H_js : Return Tol()(0) / 2
            Case FitClasses.H_k : Return Tol()(0)
        End Select
        Return 0
    End Function
    Protected ReadOnly Property FitIso As FitClasses
        Get
            Return If(Standard = Standards.JIS_B_1603, Spline_Fit_Class_JIS, Spline_Fit_Class)
        End Get
    End Property

    ''' <summary>
    ''' The limit diameters for an external deviation es: 0 Do max, 1 Do min, 2 Dre max, 3 Dre min, 4 D_Fe,
    ''' 5 Dri min, 6 Dri max, 7 Di min, 8 Di max, 9 D_Fi, 10 form clearance cF.
    ''' </summary>
    Protected Function Dims(ByVal es As Double) As Double()
        Dim r(10) As Double, a As Double = Alpha, ta As Double = Math.Tan(a), m As Double = Mn, z As Double = N
        Dim tg As Double = Tol()(0), ha As Double = AddendumFactor
        ' generated form diameter for a tool whose straight flank ends h below the pitch line
        Dim DF = Function(h As Double) 2 * Math.Sqrt((Db / 2) ^ 2 + Math.Max(0, Dp / 2 * Math.Sin(a) - h / Math.Sin(a)) ^ 2)
        Dim hs As Double = {0.6, 0.6, 0.6, 0.55, 0.5}(Root_and_Fit) * m
        If Inch Then
            Dim P As Double = m_dblP, D As Double = Dp
            Dim tab As Double = If(P < 3, 0.02, If(P < 4, 0.015, If(P < 5, 0.01, If(P < 6, 0.008, If(P < 32, 0.005, If(P < 64, 0.003, 0.002))))))
            Dim fn As Double = 0.2 / P + If(P < 3, 0.025, If(P < 4, 0.02, If(P < 5, 0.015, If(P < 6, 0.013, If(P < 32, 0.01, If(P < 64, 0.008, 0.007))))))
            Dim kr As Double = {1.35, 1.35, 1.8, 1.4, 1.2}(Root_and_Fit)
            r(10) = Math.Min(0.01, Math.Max(0.002, 0.001 * D))
            r(0) = (z + 2 * ha) * m - If(MajorFit, 0.0001, 0)
            r(1) = r(0) - If(MajorFit, (3 + 2 * D) / 10000, If(Fillet, tab, fn))
            r(2) = (z - kr) * m
            r(3) = r(2) - 2 * tg / ta
            r(4) = Math.Max((z - 2 * ha) * m - 2 * r(10), DF(hs - es / 2 / ta))
            r(5) = (z + If(MajorFit, 1, kr)) * m
            r(6) = r(5) + If(MajorFit, (10 + 3 * D) / 10000, 2 * tg / ta)
            r(7) = (z - 2 * ha) * m
            r(8) = r(7) + tab
            r(9) = If(MajorFit, (z + 0.8) * m - 0.004, (z + 2 * ha) * m) + 2 * r(10)
        ElseIf Standard = Standards.DIN_5480 Then
            ' DIN 5480: d_a1 = d_B − 0.2m, d_f1 = d + 2xm − 2h_fP, d_a2 = d_B − 2m, d_f2 = d + 2xm + 2h_fP, c_F = (d_a2 − d_Ff1)/2
            Dim hf As Double = {0.55, 0.55, 0.6, 0.65}(Manufacturing_Method_DIN) * m, dB As Double = Reference_Diameter
            Dim tv As Double = tg / ta
            r(0) = dB - 0.2 * m : r(1) = r(0) - IT(r(0))
            r(2) = Dp + 2 * XM - 2 * hf : r(3) = r(2) - tv
            r(4) = DF(hf - XM)
            r(7) = dB - 2 * m : r(8) = r(7) + IT(r(7))
            r(10) = (r(7) - r(4)) / 2
            r(5) = Dp + 2 * XM + 2 * hf : r(6) = r(5) + tv
            r(9) = r(0) + 2 * r(10)
        Else
            ' ISO 4156: root diameters take the class 7 total tolerance, (40i* + 160i**)/tan α
            Dim t7 As Double = TotalIso(40) / 1000 / ta
            Dim kr As Double = {1.5, 1.5, 1.8, 1.4, 1.2}(Root_and_Fit)
            Dim esD As Double = If(es > 0, 0, es)
            r(10) = 0.1 * m
            r(0) = (z + 2 * ha) * m + esD / ta : r(1) = r(0) - IT(r(0))
            r(2) = (z - kr) * m + es / ta : r(3) = r(2) - t7
            r(4) = DF(hs - es / 2 / ta)
            r(5) = (z + kr) * m : r(6) = r(5) + t7
            r(7) = DF(hs) + 2 * r(10) : r(8) = r(7) + IT(r(7))
            r(9) = (z + 2 * ha) * m + 2 * r(10)
        End If
        Return r
    End Function

    ''' <summary>The measuring pin: B92.1 30° 1.92/P over external and 1.728/P between internal teeth, else the pin touching the flanks at the pitch circle.</summary>
    Protected Function Pin(ByVal blnExt As Boolean) As Double
        If Inch AndAlso Root_and_Fit <= RootFits.Fillet_Root_Side_Fit_30 Then Return If(blnExt, 1.92, 1.728) * Mn
        Dim a As Double = Alpha, t As Double = Basic() / Dp
        Dim d As Double = Db * If(blnExt, Math.Tan(a + Math.PI / N - t) - Math.Tan(a), Math.Tan(a) - Math.Tan(a - t))
        Return Math.Round(d, If(Inch, 4, 2))
    End Function
    ''' <summary>Over two pins d (external, thickness w) or between them (internal, space width w); odd counts use the nearest-opposite form.</summary>
    Protected Function PinMeasure(ByVal blnExt As Boolean, ByVal w As Double, ByVal d As Double) As Double
        Dim a As Double = Alpha, sg As Integer = If(blnExt, 1, -1)
        Dim iv As Double = w / Dp + Inv(a) + sg * d / Db - If(blnExt, Math.PI / N, 0)
        If iv <= 0 Then Return 0
        Dim phi As Double = InvInverse(iv)
        Dim c As Double = If(N Mod 2 = 0, 1, Math.Cos(Math.PI / (2 * N)))
        Return Db * c / Math.Cos(phi) + sg * d
    End Function
    ''' <summary>Base tangent length over k teeth (external, thickness w) or k spaces (internal, space width w).</summary>
    Protected Function Span(ByVal blnExt As Boolean, ByVal w As Double, ByVal k As Integer) As Double
        Return Db * ((k - 1) * Math.PI / N + w / Dp + If(blnExt, 1, -1) * Inv(Alpha))
    End Function
    ''' <summary>The span count whose contact circle lies nearest the pitch circle.</summary>
    Protected Function SpanTeeth(ByVal blnExt As Boolean, ByVal w As Double) As Integer
        Dim k0 As Integer = CInt(Math.Floor(N * Alpha / Math.PI + 0.5)), best As Integer = 2, e As Double = Double.MaxValue
        For k As Integer = Math.Max(2, k0 - 1) To Math.Min(N - 1, k0 + 1)
            Dim rc As Double = Math.Sqrt((Db / 2) ^ 2 + (Span(blnExt, w, k) / 2) ^ 2)
            If Math.Abs(rc - Dp / 2) < e Then e = Math.Abs(rc - Dp / 2) : best = k
        Next
        Return best
    End Function
    Protected Function Chordal(ByVal blnExt As Boolean, ByVal w1 As Double, ByVal w2 As Double) As String
        Dim k As Integer = SpanTeeth(blnExt, (w1 + w2) / 2)
        Return F(Span(blnExt, w1, k)) & "/" & F(Span(blnExt, w2, k))
    End Function

    ''' <summary>The ISO 4156 / B92.2M / JIS designation of one member.</summary>
    Protected Function DesignationIso(ByVal blnExt As Boolean) As String
        Dim cls As Integer = If(Standard = Standards.JIS_B_1603, Tolerance_Class_JIS, Tolerance_Class)
        Dim pa As String = {"30P", "30P", "30R", "37.5", "45"}(Root_and_Fit)
        Dim fit As String = If(blnExt, FitIso.ToString.Substring(2), "H")
        Return If(blnExt, "EXT ", "INT ") & N & "z x " & Num(Mn) & "m x " & pa & " x " & cls & fit & " " &
            {"", "ANSI B92.2M", "ISO 4156", "", "JIS B 1603"}(Standard)
    End Function
    Protected Function DesignationAnsi(ByVal blnExt As Boolean) As String
        Return If(blnExt, "EXT ", "INT ") & N & "T " & Num(m_dblP) & "/" & Num(m_dblPs) & " DP " & Num(Pressure_Angle) & " " &
            {"FLAT ROOT SIDE FIT", "FLAT ROOT MAJOR DIA FIT", "FILLET ROOT SIDE FIT", "FILLET ROOT SIDE FIT", "FILLET ROOT SIDE FIT"}(Root_and_Fit) &
            " CLASS " & CInt(Tolerance_Class) & " ANSI B92.1"
    End Function

    ''' <summary>
    ''' The sketch of one tooth space centred on the x axis: for an external spline (thickness w) the gap
    ''' between two teeth, root at rIn and open past rOut; for an internal one (space width w) the space
    ''' that takes a mating tooth, open inside rIn and root at rOut. The involute flanks run from r1 to r2.
    ''' </summary>
    Protected Function GapSketch(ByVal blnExt As Boolean, ByVal w As Double, ByVal rIn As Double, ByVal r1 As Double, ByVal r2 As Double,
                                 ByVal rOut As Double, ByVal blnFillet As Boolean) As SketchCI
        Dim sk As New SketchCI With {.SketchName = "SketchTooth" & strName, .Plane = PartFeaturesALL.PlanesCI.Front}
        Dim rb As Double = Db / 2, a As Double = Alpha, np As Integer = Math.Max(5, CInt(objOptions.Involute_Precision))
        r1 = Math.Max(r1, rb * 1.000001)
        Dim up(np, 1) As Double, dn(np, 1) As Double
        For i As Integer = 0 To np
            Dim r As Double = r1 + (r2 - r1) * i / np
            Dim ir As Double = Inv(Math.Acos(rb / r))
            Dim phi As Double = If(blnExt, Math.PI / N - w / Dp - Inv(a) + ir, w / Dp + Inv(a) - ir)
            up(i, 0) = r * Math.Cos(phi) : up(i, 1) = r * Math.Sin(phi)
            dn(i, 0) = up(i, 0) : dn(i, 1) = -up(i, 1)
        Next
        sk.Add(New BSplineCI(up)) : sk.Add(New BSplineCI(dn))
        CloseGap(sk, up(0, 0), up(0, 1), rIn, blnFillet And blnExt)
        CloseGap(sk, up(np, 0), up(np, 1), rOut, blnFillet And Not blnExt)
        Return sk
    End Function
    ''' <summary>Joins the flank ends (x, ±y) at radius rc: radial lines and an arc, or one fillet arc through (rc, 0).</summary>
    Private Shared Sub CloseGap(ByVal sk As SketchCI, ByVal x As Double, ByVal y As Double, ByVal rc As Double, ByVal blnFillet As Boolean)
        If blnFillet Then
            Dim xc As Double = (x * x + y * y - rc * rc) / (2 * (x - rc))
            If rc < xc Then
                sk.Add(New ArcByCSECI(xc, 0, x, y, x, -y, 1))
            Else
                sk.Add(New ArcByCSECI(xc, 0, x, -y, x, y, 1))
            End If
            Return
        End If
        Dim phi As Double = Math.Atan2(y, x), xr As Double = rc * Math.Cos(phi), yr As Double = rc * Math.Sin(phi)
        If Math.Abs(rc - Math.Sqrt(x * x + y * y)) > 0.0000001 Then
            sk.Add(New LineCI(x, y, xr, yr)) : sk.Add(New LineCI(x, -y, xr, -yr))
        End If
        sk.Add(New ArcByCSECI(0, 0, xr, -yr, xr, yr, 1))
    End Sub

    ''' <summary>
    ''' Fills sk with the spline body (a revolve from radius rA to rB), the first tooth space cut and its
    ''' pattern of intTeeth copies; a sector gage (intSector > 0) is also relieved between rIn and rOut
    ''' outside its teeth. A joined part (myAP of this spline, mated Joined_Part_Side_1 or 2) sits beside
    ''' its parent's face.
    ''' </summary>
    Protected Sub FillPart(ByVal sk As PartFeaturesALL, ByVal myAP As AssyPosition, ByVal rA As Double, ByVal rB As Double,
                           ByVal tooth As SketchCI, ByVal intSector As Integer, ByVal rIn As Double, ByVal rOut As Double)
        Dim fw As Double = dblFaceWidth, off As Double = 0
        If myAP IsNot Nothing AndAlso myAP.objComponent Is Me AndAlso (myAP.Mate_Type = MateType.Joined_Part_Side_1 Or myAP.Mate_Type = MateType.Joined_Part_Side_2) Then
            Dim pfw As Double = 0
            Try
                pfw = CDbl(myAP.objComponentParent.dblFaceWidth)
            Catch ex As Exception
            End Try
            off = If(myAP.Mate_Type = MateType.Joined_Part_Side_1, 1, -1) * (pfw + fw) / 2
        End If
        With sk.SketchRevolveBase
            .Name = "SplineBody"
            .Depth = fw
            .SketchCI.SketchName = "SketchRevolve" & strName
            .SketchCI.Plane = PartFeaturesALL.PlanesCI.Top
            .SketchCI.Add(New LineCI(rA, off - fw / 2, rB, off - fw / 2))
            .SketchCI.Add(New LineCI(rB, off - fw / 2, rB, off + fw / 2))
            .SketchCI.Add(New LineCI(rB, off + fw / 2, rA, off + fw / 2))
            .SketchCI.Add(New LineCI(rA, off + fw / 2, rA, off - fw / 2))
        End With
        With sk.SketchExtrudeTooth
            .Name = "ToothCut"
            .SketchCI = tooth
            .IsCut = True
            .Depth1 = fw / 2
            .Depth2 = fw / 2
            .intSideSE = 2
            .Offset = -off
        End With
        With sk.Pattern
            .SetCircular("Pattern" & strName, N, Dp / 2)
            .TeethToPattern = If(intSector > 0, intSector, N)
            .TeethToPatternGoNoGoSector = intSector
        End With
        If intSector > 0 Then
            Dim p As Double = 2 * Math.PI / N, a1 As Double = (intSector - 0.5) * p, a2 As Double = -p / 2
            With sk.Keyway
                .Name = "SectorRelief"
                .IsCut = True
                .SketchCI.SketchName = "SectorReliefSketch"
                .SketchCI.Add(New ArcByCSECI(0, 0, rOut * Math.Cos(a1), rOut * Math.Sin(a1), rOut * Math.Cos(a2), rOut * Math.Sin(a2), 1))
                .SketchCI.Add(New LineCI(rOut * Math.Cos(a2), rOut * Math.Sin(a2), rIn * Math.Cos(a2), rIn * Math.Sin(a2)))
                .SketchCI.Add(New ArcByCSECI(0, 0, rIn * Math.Cos(a1), rIn * Math.Sin(a1), rIn * Math.Cos(a2), rIn * Math.Sin(a2), 1))
                .SketchCI.Add(New LineCI(rIn * Math.Cos(a1), rIn * Math.Sin(a1), rOut * Math.Cos(a1), rOut * Math.Sin(a1)))
            End With
        End If
    End Sub

    ''' <summary>The teeth of a NOT GO sector gage.</summary>
    Protected Const SectorTeeth As Integer = 3
    ''' <summary>Outer radius of a ring gage blank around a major diameter D.</summary>
    Protected Function RingRadius(ByVal D As Double) As Double
        Return D / 2 + Math.Max(0.25 * Dp, 4 * Mn)
    End Function
End Class

''' <summary>An external involute spline (shaft), or one of its ring gages.</summary>
<Serializable>
Public Class SplineExternal
    Inherits Spline

    ''' <summary>What PartCAD makes: the spline, or a ring gage (internal teeth) for it.</summary>
    Public Enum CADCreatingGoNoGo
        Creating_Model
        Go_Composite_Ring_Gage
        NotGo_Composite_Ring_Gage
        NotGo_Sector_Ring_Gage
    End Enum
    ''' <summary>DIN 5480 shaft deviations (ISO 286 shaft letters).</summary>
    Public Enum Deviations
        a
        c
        d
        e
        f
        g
        h
        js
        k
    End Enum

    Public Property Spline_Gages_EXT As CADCreatingGoNoGo = CADCreatingGoNoGo.Creating_Model
    Public Property Deviation As Deviations = Deviations.f
    Public ReadOnly Property Annotation As New AnnotationSplineExternal

    Public Sub New()
        Manufacturing_Method_DIN = ManufacturingMethods.Hobbing
    End Sub

    ''' <summary>The deviation As (es) of the maximum effective tooth thickness from basic: B92.1 0, or minus the major diameter fit's effective clearance.</summary>
    Public ReadOnly Property As_ As Double
        Get
            Return Rd(Es)
        End Get
    End Property
    Private ReadOnly Property Es As Double
        Get
            Select Case Standard
                Case Standards.ANSI_B92_1
                    If Not MajorFit Then Return 0
                    ' B92.1 effective clearance of the major diameter fit, 1e-4 in
                    Dim P As Double = Pitch_Diametral
                    Return -If(P < 4, 0.2 * N + 18, If(P < 6, 0.15 * N + 16, If(P < 10, 0.1 * N + 14, If(P < 16, 0.07 * N + 14, 15)))) / 10000
                Case Standards.DIN_5480
                    If Deviation = Deviations.js Then Return Tol()(0) / 2
                    Return Math.Round(Iso286(Deviation.ToString, Dp)) / 1000
            End Select
            Return EsIso(FitIso)
        End Get
    End Property
    Private ReadOnly Property D As Double()
        Get
            Return Dims(Es)
        End Get
    End Property
    Public ReadOnly Property Diameter_Major_Maximum As Double
        Get
            Return Rd(D(0))
        End Get
    End Property
    Public ReadOnly Property Diameter_Major_Minimum As Double
        Get
            Return Rd(D(1))
        End Get
    End Property
    Public ReadOnly Property Diameter_Minor_Maximum As Double
        Get
            Return Rd(D(2))
        End Get
    End Property
    Public ReadOnly Property Diameter_Minor_Minimum As Double
        Get
            Return Rd(D(3))
        End Get
    End Property
    ''' <summary>The minor diameter the model is drawn with, the mean of its limits.</summary>
    Public ReadOnly Property dblMinorDiameter As Double
        Get
            Return (D(2) + D(3)) / 2
        End Get
    End Property
    ''' <summary>The external form diameter D_Fe: the involute reaches at least this far down.</summary>
    Public ReadOnly Property Diameter_True_Involute_Form As Double
        Get
            Return Rd(D(4))
        End Get
    End Property
    Public ReadOnly Property Tooth_Thickness_Basic As Double
        Get
            Return Rd(Basic())
        End Get
    End Property
    Private ReadOnly Property S(ByVal i As Integer) As Double
        Get
            Dim t As Double() = Tol(), sv As Double = Basic() + Es
            Return {sv, sv - t(1), sv - t(0) + t(1), sv - t(0)}(i)
        End Get
    End Property
    Public ReadOnly Property Tooth_Thickness_Effective_Maximum As Double
        Get
            Return Rd(S(0))
        End Get
    End Property
    Public ReadOnly Property Tooth_Thickness_Actual_Maximum As Double
        Get
            Return Rd(S(1))
        End Get
    End Property
    Public ReadOnly Property Tooth_Thickness_Effective_Minimum As Double
        Get
            Return Rd(S(2))
        End Get
    End Property
    Public ReadOnly Property Tooth_Thickness_Actual_Minimum As Double
        Get
            Return Rd(S(3))
        End Get
    End Property
    ''' <summary>Minimum effective space width of the mating internal (basic) less the maximum effective tooth thickness.</summary>
    Public ReadOnly Property Clearance_Effective_Minimum As Double
        Get
            Return Rd(Basic() - S(0))
        End Get
    End Property
    Public ReadOnly Property Pin_Diameter As Double
        Get
            Return Pin(True)
        End Get
    End Property
    Public ReadOnly Property Measurement_Over_Pins_Act_Max As Double
        Get
            Return Rd(PinMeasure(True, S(1), Pin(True)))
        End Get
    End Property
    Public ReadOnly Property Measurement_Over_Pins_Act_Min As Double
        Get
            Return Rd(PinMeasure(True, S(3), Pin(True)))
        End Get
    End Property
    Public ReadOnly Property Measurement_Over_Pins_Eff_Max As Double
        Get
            Return Rd(PinMeasure(True, S(0), Pin(True)))
        End Get
    End Property
    ''' <summary>Span over the teeth at the maximum / minimum actual tooth thickness.</summary>
    Public ReadOnly Property Chordal_Measurement As String
        Get
            Return Chordal(True, S(1), S(3))
        End Get
    End Property
    Public ReadOnly Property Chordal_Measurement_Teeth_to_Gage_Over As Integer
        Get
            Return SpanTeeth(True, (S(1) + S(3)) / 2)
        End Get
    End Property
    ''' <summary>B92.1 major diameter fit tip chamfer, maximum 0.14/P + 0.006, minimum 0.10/P + 0.002; none for side fits.</summary>
    Public ReadOnly Property strMaxSplineChamfer As String
        Get
            Return If(MajorFit, F(0.14 * Mn + 0.006) & "/", "")
        End Get
    End Property
    Public ReadOnly Property strMinSplineChamfer As String
        Get
            Return If(MajorFit, F(0.1 * Mn + 0.002) & " " & LengthUnits, "")
        End Get
    End Property
    Public ReadOnly Property Designation As String
        Get
            Select Case Standard
                Case Standards.ANSI_B92_1 : Return DesignationAnsi(True)
                Case Standards.DIN_5480 : Return "DIN 5480 - W " & Num(Reference_Diameter) & " x " & Num(Mn) & " x " & N & " x " & CInt(Tolerance_Grade) & Deviation.ToString
            End Select
            Return DesignationIso(True)
        End Get
    End Property

    ' ---- ring gages: the mating internal spline's diameters with the gage's space width ----
    ''' <summary>A ring gage's space width: the maximum (GO) or minimum (NOT GO) effective, or the minimum actual (sector), tooth thickness.</summary>
    Private ReadOnly Property GageWidth As Double
        Get
            Return S({0, 0, 2, 3}(Spline_Gages_EXT))
        End Get
    End Property
    Public ReadOnly Property Pin_Diameter_GoNoGo As Double
        Get
            Return Pin(False)
        End Get
    End Property
    ''' <summary>Between pins of the GO composite ring gage.</summary>
    Public ReadOnly Property Measurement_Over_Pins_Go_Composite_Ring As Double
        Get
            Return Rd(PinMeasure(False, S(0), Pin(False)))
        End Get
    End Property
    Public ReadOnly Property Measurement_Over_Pins_NotGo_Composite_Ring As Double
        Get
            Return Rd(PinMeasure(False, S(2), Pin(False)))
        End Get
    End Property
    Public ReadOnly Property Measurement_Over_Pins_NotGo_Sector_Ring As Double
        Get
            Return Rd(PinMeasure(False, S(3), Pin(False)))
        End Get
    End Property

    ''' <summary>The spline (teeth cut into a revolved cylinder, drawn at the mean limits) or the chosen ring gage.</summary>
    Public Function PartCAD(ByVal myAP As AssyPosition, Optional ByVal blnFlag As Boolean = False) As PartFeaturesALL
        Dim sk As New PartFeaturesALL, r As Double() = D
        If Spline_Gages_EXT = CADCreatingGoNoGo.Creating_Model Then
            sk.PartName = strName
            Dim ro As Double = (r(0) + r(1)) / 4
            Dim tooth As SketchCI = GapSketch(True, (S(1) + S(3)) / 2, dblMinorDiameter / 2, r(4) / 2, ro + Mn / 2, ro + Mn / 2, RootFillet)
            FillPart(sk, myAP, 0, ro, tooth, 0, 0, 0)
            AddHubBore(sk, dblFaceWidth)
        Else
            sk.PartName = strName & Spline_Gages_EXT.ToString
            Dim sector As Integer = If(Spline_Gages_EXT = CADCreatingGoNoGo.NotGo_Sector_Ring_Gage, SectorTeeth, 0)
            Dim tooth As SketchCI = GapSketch(False, GageWidth, r(7) / 2 - Mn / 2, r(7) / 2 - Mn / 2, r(9) / 2, r(5) / 2, RootFillet)
            FillPart(sk, myAP, r(7) / 2, RingRadius(r(6)), tooth, sector, r(7) / 2 - Mn, r(6) / 2 + Mn / 2)
            sk.SketchRevolveBase.Axis = New LineCI(0, -dblFaceWidth, 0, dblFaceWidth)
        End If
        Return sk
    End Function
End Class
