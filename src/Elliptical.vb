''' <summary>
''' An elliptical gear. Its pitch curve is an ellipse of the input eccentricity whose length is the
''' teeth times the circular pitch: a = N·p / (4·E(ε)) with E the complete elliptic integral of the
''' second kind, b = a·√(1 − ε²). The gear turns about a focus (the origin), so two equal gears mesh at
''' a centre distance of 2a. Each tooth space is the involute space of the spur gear osculating the
''' pitch ellipse at its centre, the spaces spaced at equal arc lengths along the ellipse.
''' </summary>
<Serializable>
Public Class Elliptical
    Inherits HubBore

    Private m_dblModule As Double = 25.4 / 12
    Public intNumberOfTeeth As Integer = 24

    Public Property strName As String = "Elliptical"
    Public Overrides Property Units As ciUnits = ciUnits.Inches
    ''' <summary>The eccentricity of the pitch ellipse, 0 (a circle) to below 1.</summary>
    Public Property Eccentricity As Double = 0.3
    Public Property Pressure_Angle As Double = 20
    Public Property Coefficient_Addendum As Double = 1
    Public Property Coefficient_Clearance As Double = 0.25
    ''' <summary>The backlash of a pair; each gear's spaces are widened by half of it.</summary>
    Public Property Backlash As Double
    Public Property Thickness As Double = 0.5

    Public ReadOnly Property Annotation As New AnnotationElliptical

    Public Sub New()
        dblBore(Me) = 0.5
    End Sub

    Public Property Number_of_Teeth As Integer
        Get
            Return intNumberOfTeeth
        End Get
        Set(ByVal value As Integer)
            intNumberOfTeeth = value
        End Set
    End Property
    ''' <summary>Teeth per inch of pitch diameter, 25.4 / module.</summary>
    Public Property Pitch_Diametral As Double
        Get
            Return 25.4 / m_dblModule
        End Get
        Set(ByVal value As Double)
            m_dblModule = 25.4 / value
        End Set
    End Property
    ''' <summary>The module in millimetres.</summary>
    Public Property Module_ As Double
        Get
            Return m_dblModule
        End Get
        Set(ByVal value As Double)
            m_dblModule = value
        End Set
    End Property
    Public Property Bore As Double
        Get
            Return dblBore(Me)
        End Get
        Set(ByVal value As Double)
            dblBore(Me) = value
        End Set
    End Property
    ' The module in the part's units.
    Private ReadOnly Property mU As Double
        Get
            Return If(Units = ciUnits.Inches, m_dblModule / 25.4, m_dblModule)
        End Get
    End Property
    Public ReadOnly Property Pitch_Circular As Double
        Get
            Return Math.PI * mU
        End Get
    End Property
    Public ReadOnly Property Pitch_Length_of_Curve As Double
        Get
            Return intNumberOfTeeth * Pitch_Circular
        End Get
    End Property
    Public ReadOnly Property Major_Radius As Double
        Get
            ' E(ε) = ∫ √(1 − ε² sin² θ) dθ over 0..π/2, by Simpson's rule.
            Dim n As Integer = 200, h As Double = PiOver2 / n, s As Double = 0
            For i As Integer = 0 To n
                Dim f As Double = Math.Sqrt(1 - (Eccentricity * Math.Sin(i * h)) ^ 2)
                s += f * If(i = 0 Or i = n, 1, If(i Mod 2 = 1, 4, 2))
            Next
            Return Pitch_Length_of_Curve / (4 * s * h / 3)
        End Get
    End Property
    Public ReadOnly Property Minor_Radius As Double
        Get
            Return Major_Radius * Math.Sqrt(1 - Eccentricity ^ 2)
        End Get
    End Property
    Public ReadOnly Property Major_Outside_Radius As Double
        Get
            Return Major_Radius + Coefficient_Addendum * mU
        End Get
    End Property
    Public ReadOnly Property Minor_Outside_Radius As Double
        Get
            Return Minor_Radius + Coefficient_Addendum * mU
        End Get
    End Property

    ''' <summary>
    ''' The blank bounded by the outside curve (the pitch ellipse offset by the addendum), one cut
    ''' holding a closed tooth space per tooth, then hubs and bore. The ellipse is x = a·cos t − c,
    ''' y = b·sin t (c = a·ε), its near vertex at t = 0. Tooth centres lie (N + 1)/4 pitches along the
    ''' curve from that vertex and every pitch on, so a gear meshes with its own copy: an odd count puts
    ''' a tooth or a space on the major axis, an even count a quarter pitch off it.
    ''' </summary>
    Public Function PartCAD(ByVal myAP As AssyPosition, Optional ByVal blnFlag As Boolean = False) As PartFeaturesALL
        Dim sk As New PartFeaturesALL
        Dim a As Double = Major_Radius, b As Double = Minor_Radius, c As Double = a * Eccentricity
        Dim N As Integer = Math.Max(1, intNumberOfTeeth), p As Double = Pitch_Circular, m As Double = mU
        Dim ha As Double = Coefficient_Addendum * m, hf As Double = (Coefficient_Addendum + Coefficient_Clearance) * m
        Dim alpha As Double = Pressure_Angle * Deg2Rad

        ' Arc length arc(i) at t = i·2π/nS, by Simpson's rule on each step.
        Dim nS As Integer = 4096, dt As Double = 2 * Math.PI / nS
        Dim arc(nS) As Double
        For i As Integer = 1 To nS
            Dim t0 As Double = (i - 1) * dt
            arc(i) = arc(i - 1) + dt / 6 * (Speed(a, b, t0) + 4 * Speed(a, b, t0 + dt / 2) + Speed(a, b, t0 + dt))
        Next

        sk.PartName = strName
        Dim nb As Integer = 16 * N
        Dim pts(nb, 1) As Double
        For i As Integer = 0 To nb
            Dim t As Double = 2 * Math.PI * i / nb
            Dim l As Double = Speed(a, b, t)
            pts(i, 0) = a * Math.Cos(t) - c + ha * b * Math.Cos(t) / l
            pts(i, 1) = b * Math.Sin(t) + ha * a * Math.Sin(t) / l
        Next
        With sk.SketchExtrudeBase
            .Name = "Blank"
            .SketchCI.SketchName = "BlankSketch"
            .SketchCI.Add(New BSplineCI(pts))
            .Depth1 = Thickness / 2
            .Depth2 = Thickness / 2
            .intSideSE = 2
        End With

        Dim nf As Integer = Math.Max(3, CInt(objOptions.Involute_Precision)) - 1
        With sk.SketchExtrudeTooth
            .Name = "ToothSpaces"
            .IsCut = True
            .SketchCI.SketchName = "ToothSpaceSketch"
            .Depth1 = Thickness / 2 + m
            .Depth2 = Thickness / 2 + m
            .intSideSE = 2
            For k As Integer = 0 To N - 1
                ' The parameter t at arc length sArc of the space centre, by interpolation in arc.
                Dim sArc As Double = ((N + 1) / 4 + 0.5 + k) * p
                sArc -= Math.Floor(sArc / arc(nS)) * arc(nS)
                Dim j As Integer = Array.BinarySearch(arc, sArc)
                If j < 0 Then j = Math.Max(0, (Not j) - 1)
                j = Math.Min(j, nS - 1)
                Dim t As Double = (j + (sArc - arc(j)) / (arc(j + 1) - arc(j))) * dt
                Dim l As Double = Speed(a, b, t)
                Dim nx As Double = b * Math.Cos(t) / l, ny As Double = a * Math.Sin(t) / l
                Dim rho As Double = l ^ 3 / (a * b)
                Dim cx As Double = a * Math.Cos(t) - c - rho * nx, cy As Double = b * Math.Sin(t) - rho * ny
                Dim beta As Double = Math.Atan2(ny, nx)
                Dim rb As Double = rho * Math.Cos(alpha), rf As Double = rho - hf, rt As Double = rho + ha + m / 4
                Dim r0 As Double = Math.Max(rb, rf)
                Dim psiP As Double = (p + Backlash) / (4 * rho) - Inv(alpha)
                Dim fr(nf, 1) As Double, fl(nf, 1) As Double
                Dim psi As Double
                For i As Integer = 0 To nf
                    Dim r As Double = r0 + (rt - r0) * i / nf
                    psi = psiP + Inv(Math.Acos(rb / r))
                    If i = 0 And rf < rb Then
                        .SketchCI.Add(New LineCI(cx + rf * Math.Cos(beta - psi), cy + rf * Math.Sin(beta - psi), cx + r * Math.Cos(beta - psi), cy + r * Math.Sin(beta - psi)))
                        .SketchCI.Add(New LineCI(cx + rf * Math.Cos(beta + psi), cy + rf * Math.Sin(beta + psi), cx + r * Math.Cos(beta + psi), cy + r * Math.Sin(beta + psi)))
                    End If
                    If i = 0 Then .SketchCI.Add(New ArcByCSECI(cx, cy, cx + rf * Math.Cos(beta - psi), cy + rf * Math.Sin(beta - psi), cx + rf * Math.Cos(beta + psi), cy + rf * Math.Sin(beta + psi), 1))
                    fr(i, 0) = cx + r * Math.Cos(beta - psi) : fr(i, 1) = cy + r * Math.Sin(beta - psi)
                    fl(i, 0) = cx + r * Math.Cos(beta + psi) : fl(i, 1) = cy + r * Math.Sin(beta + psi)
                Next
                .SketchCI.Add(New BSplineCI(fr))
                .SketchCI.Add(New BSplineCI(fl))
                .SketchCI.Add(New ArcByCSECI(cx, cy, fr(nf, 0), fr(nf, 1), fl(nf, 0), fl(nf, 1), 1))
            Next
        End With
        AddHubBore(sk, Thickness)
        Return sk
    End Function

    ''' <summary>|dP/dt| of the ellipse x = a·cos t, y = b·sin t.</summary>
    Private Shared Function Speed(ByVal a As Double, ByVal b As Double, ByVal t As Double) As Double
        Return Math.Sqrt((a * Math.Sin(t)) ^ 2 + (b * Math.Cos(t)) ^ 2)
    End Function
End Class
