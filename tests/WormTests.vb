Imports System.Globalization
Imports System.Reflection
Imports System.Text.RegularExpressions
Imports System.Windows.Forms

Public Class WormTests
    ' A custom property of the saved listing.
    Private Shared Function Prop(ByVal s As String, ByVal strName As String) As Double
        Dim m As Match = Regex.Match(s, "(?m)^" & Regex.Escape(strName) & " = (\S+)\r?$")
        Assert.True(m.Success, strName)
        Return CDbl(m.Groups(1).Value)
    End Function

    ' key= of the first feature line that starts with strFeature, metres turned to inches.
    Private Shared Function Inches(ByVal s As String, ByVal strFeature As String, ByVal strKey As String) As Double
        Dim m As Match = Regex.Match(s, "(?m)^Feature \d+ " & Regex.Escape(strFeature) & " .* " & strKey & "=(\S+)")
        Assert.True(m.Success, strFeature)
        Return Double.Parse(m.Groups(1).Value, CultureInfo.InvariantCulture) / 0.0254
    End Function

    <Fact>
    Public Sub WormPartCutsItsThreadAlongTheLead()
        ' Mott, Machine Elements in Mechanical Design, worm set example: 1 thread, 40 teeth, P = 10, d1 = 1.250,
        ' φn = 14.5°: L = px = π/P = 0.3142, λ = atan(L / π d1) = 4.574°, a = 0.3183 px = 0.100,
        ' b = 0.3683 px = 0.1157, DOW = d1 + 2a = 1.450, DG = 4.000, C = 2.625.
        Dim s As String = PartListing(New WormGearSet, 2)
        Assert.Contains("RevolvedProtrusion ""WormBody""", s)
        Assert.Equal(0.3142, Inches(s, "HelixCutout ""ThreadHelix""", "pitch"), 4)
        Assert.Contains("hand=igRight", s)
        Assert.DoesNotContain("ThreadHelixThreads", s)
        Assert.Equal(4.574, Prop(s, "Lead Worm Angle"), 3)
        Assert.Equal(0.1, Prop(s, "Addendum Worm"), 4)
        Assert.Equal(0.1157, Prop(s, "Dedendum Worm"), 4)
        Assert.Equal(1.45, Prop(s, "Worm Outside Diameter"), 4)
        Assert.Equal(4.0, Prop(s, "Pitch Diameter Gear"), 4)
        Assert.Equal(2.625, Prop(s, "Center Distance"), 4)
    End Sub

    <Fact>
    Public Sub WheelPartLoftsTheToothSpaceAndPatternsItForEachTooth()
        Dim s As String = PartListing(New WormGearSet, 1)
        Assert.Contains("RevolvedProtrusion ""WheelBlank""", s)
        Assert.Matches("Pattern ""ToothPattern"" .*refs \[LoftedCutout ""ToothLoftCut""\] circular count=40 ", s)
        ' Mott: DG = N / P = 4.000 (pattern on the pitch circle), C = 2.625; throat Dt = DG + 2a = 4.200 and
        ' OD = Dt + 0.4775 px for 1 or 2 threads = 4.350 (Machinery's Handbook, worm gearing).
        Assert.Equal(2.0, Inches(s, "Pattern ""ToothPattern""", "radius"), 4)
        Assert.Equal(2.625, Prop(s, "Center Distance"), 4)
        Assert.Equal(4.35, Prop(s, "Gear Outside Diameter"), 3)
        ' A non-enveloping wheel is cut by a helix run from its start, in the set's hand.
        s = PartListing(New WormGearSet With {.Enveloping_System = WormGearSet.EnvelopingSystem.Non_Enveloping}, 1)
        Assert.Matches("HelixCutout ""ToothHelix"" .*from=igStart .*hand=igRight", s)
    End Sub

    <Fact>
    Public Sub InspectionScreenShowsTheBestWireFollowsATypedPinAndResets()
        Dim objOld As WormGearSet = objWorm01
        objWorm01 = New WormGearSet
        Try
            objGearTeq.mnuWormInspection.PerformClick()
            Dim frm As frmWormInspection = Application.OpenForms.OfType(Of frmWormInspection).Single
            ' Three-wire method in the normal section (Machinery's Handbook): best wire W = px cos λ / (2 cos φn)
            ' = 0.1617; M = d1 + W (1 + 1/sin φn) − (px cos λ / 2) cot φn = 1.4521, and 1.4935 over 0.17 pins.
            Assert.Equal(0.1617, CDbl(frm.txtMOWPinDiameter.Text), 4)
            Assert.Equal(1.4521, CDbl(frm.txtMOWOver3Pins.Text), 4)
            frm.txtMOWPinDiameter.Text = CStr(0.17)
            GetType(Control).GetMethod("OnKeyPress", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm.txtMOWPinDiameter, {New KeyPressEventArgs(ChrW(Keys.Enter))})
            Assert.Equal(1.4935, CDbl(frm.txtMOWOver3Pins.Text), 4)
            Assert.False(objWorm01.blnUseAutoPin)
            frm.btnResetMOW.PerformClick()
            Assert.True(objWorm01.blnUseAutoPin)
            Assert.Equal(0.1617, CDbl(frm.txtMOWPinDiameter.Text), 4)
            Assert.Equal(1.4521, CDbl(frm.txtMOWOver3Pins.Text), 4)
        Finally
            For Each frm As Form In Application.OpenForms.OfType(Of frmWormInspection).ToList
                frm.Close()
            Next
            objWorm01 = objOld
        End Try
    End Sub

    <Fact>
    Public Sub MultipleThreadsMultiplyTheLeadButNotThePinPitch()
        ' Shigley, Mechanical Engineering Design, Ex. 13-10: 2 threads, 30 teeth, P = 6, d1 = 2: px = 0.5236,
        ' L = 2 px = 1.0472, λ = 9.462°, C = (2 + 5)/2 = 3.5. The best wire follows the pitch, not the lead:
        ' W = px cos λ / (2 cos 14.5°) = 0.2667.
        Dim w As New WormGearSet With {.intThreads = 2, .intNumberOfTeeth = 30, .dblDiametralPitch = 6, .dblWormPitchDiameter = 2}
        Dim s As String = PartListing(w, 2)
        Assert.Equal(1.0472, Inches(s, "HelixCutout ""ThreadHelix""", "pitch"), 4)
        Assert.Matches("Pattern ""ThreadHelixThreads"" .* circular count=2 increment=3.14159", s)
        Assert.Equal(9.462, Prop(s, "Lead Worm Angle"), 3)
        Assert.Equal(3.5, Prop(s, "Center Distance"), 4)
        Assert.Equal(0.2667, Prop(s, "Pin Diameter"), 4)
    End Sub

    <Fact>
    Public Sub CavityWheelLeavesItsTeethToTheHobThatReachesTheRoot()
        Dim w As New WormGearSet With {.Wheel_Cut_Method = WormGearSet.CutMethod.Cavity}
        Dim s As String = PartListing(w, 1)
        Assert.Contains("RevolvedProtrusion ""WheelBlank""", s)
        Assert.DoesNotContain("LoftedCutout", s)
        Assert.DoesNotContain("ToothPattern", s)
        ' The hob is the worm grown by the clearance: tip radius C − DG/2 + b = 2.625 − 2 + 0.1157 = 0.7407 (Mott).
        Dim h As String = PartListing(w, 3)
        Assert.Contains("HelixCutout ""ThreadHelix""", h)
        Dim m As Match = Regex.Match(h, "Sketch \d+ ""CutterBodySketch"".*\n  Line2d 1 \(0, \S+\) - \(([^,]+),")
        Assert.Equal(0.7407, Double.Parse(m.Groups(1).Value, CultureInfo.InvariantCulture) / 0.0254, 4)
    End Sub

    <Fact>
    Public Sub CreateIsRefusedWithoutLicenceAndBuildsNothing()
        Dim objBefore As Object = GetCAD().ActiveDocument
        Try
            Dim w As New WormGearSet With {.Create_Worm_and_or_Wheel = WormGearSet.CreateWormWheel.Both_models_only}
            Assert.False(CreateActiveComponent(w, Nothing, ""))
            Assert.Same(objBefore, GetCAD().ActiveDocument)
            Assert.False(objGearTeq.Enabled)
        Finally
            objGearTeq.EnableGearTrax(True)
        End Try
    End Sub
    <Fact>
    Public Sub CavityPathCutsTheWheelStepByStepTurningTheHobByTheRatio()
        ' A set of 36 teeth, 2 threads; Medium precision gives 15 cuts.
        Dim w As New WormGearSet With {.intNumberOfTeeth = 36, .intThreads = 2, .Wheel_Cut_Method = WormGearSet.CutMethod.Cavity}
        Dim strTemplate As String = NewPath("template.asm")
        File.WriteAllText(strTemplate, "")
        Dim strSaved As String = objOptions.Template_File_for_Assembly
        Try
            objOptions.Template_File_for_Assembly = strTemplate
            CreateAdvanceWormGearRev1(w, Nothing, "", Path.GetDirectoryName(strTemplate))
            Dim s As String = File.ReadAllText(Path.Combine(Path.GetDirectoryName(strTemplate), "Worm01_wheel.par"))
            Dim n As Double() = Nothing, psi0, phi0 As Double
            Dim cuts As MatchCollection = Regex.Matches(s, "(?m)^Feature \d+ Cavity ""ToothCavity\d+"" .*refs \[Occurrence ""Cutter.par:1""\] origin=(\(.*\)) x=(\(.*\)) y=(\(.*\)) z=")
            Assert.Equal(15, cuts.Count)
            For i As Integer = 0 To cuts.Count - 1
                ' The hob's origin and axes in the wheel (whose axis is y): its orbit about the wheel's axis,
                ' and its own turn about its axis, measured from the wheel's axis.
                Dim cut As Match = cuts(i)
                n = String.Join(",", {1, 2, 3}.Select(Function(g) cut.Groups(g).Value.Trim("("c, ")"c))).Split(","c).Select(Function(v) Double.Parse(v, CultureInfo.InvariantCulture)).ToArray
                Dim psi As Double = Math.Atan2(n(2), n(0)), phi As Double = Math.Atan2(n(5) * n(6) - n(3) * n(8), n(4))
                ' A right hand hob turns against the wheel, 36 / 2 times as far.
                If i > 0 Then Assert.Equal(-18, Math.IEEERemainder(phi - phi0, 2 * Math.PI) / Math.IEEERemainder(psi - psi0, 2 * Math.PI), 4)
                psi0 = psi : phi0 = phi
            Next
            Dim docs As SolidEdgeFramework.Documents = GetCAD().Documents
            Assert.DoesNotContain(Enumerable.Range(1, docs.Count).Select(Function(i) docs.Item(i).Name), Function(d) d = "Cutter.par" Or d = "InterimAssy.asm")
        Finally
            objOptions.Template_File_for_Assembly = strSaved
            objCadAssy = Nothing
        End Try
    End Sub

    <Fact>
    Public Sub CavityCutStopsWithAMessageWhenTheAssemblyTemplateIsEmpty()
        Dim strDir As String = Path.GetDirectoryName(NewPath("x"))
        Dim strSaved As String = objOptions.Template_File_for_Assembly
        Try
            objOptions.Template_File_for_Assembly = ""
            ' A wheel that cannot be saved (its folder is a file) stops the cut before anything else is made.
            File.WriteAllText(Path.Combine(strDir, "file"), "")
            Assert.Equal({"Worm01_wheel was Not created Or saved in CAD."}, Answering("", DialogResult.OK, Sub() CreateAdvanceWormGearRev1(New WormGearSet With {.Wheel_Cut_Method = WormGearSet.CutMethod.Cavity}, Nothing, "", Path.Combine(strDir, "file"))))
            Dim colTexts As List(Of String) = Answering("", DialogResult.OK, Sub() CreateAdvanceWormGearRev1(New WormGearSet With {.Wheel_Cut_Method = WormGearSet.CutMethod.Cavity}, Nothing, "", strDir))
            Assert.Equal({"Template for the assembly is empty. Specify a template in the GearTrax Options tab.", "GearTraxSE was Not able to start the assembly."}, colTexts)
            Assert.DoesNotContain("ToothCavity", File.ReadAllText(Path.Combine(strDir, "Worm01_wheel.par")))
        Finally
            objOptions.Template_File_for_Assembly = strSaved
        End Try
    End Sub

    <Fact>
    Public Sub DoubleEnvelopingWormSweepsItsThreadAlongGuideCurvesAndPatternsIt()
        Dim s As String = PartListing(New WormGearSet With {.Enveloping_System = WormGearSet.EnvelopingSystem.Double_Enveloping, .intThreads = 2}, 2)
        For Each c As String In {"Curve01", "Curve02", "Curve03"}
            Assert.Matches("KeyPointCurve \d+ """ & c & """ .* on Edge", s)
        Next
        Dim m As Match = Regex.Match(s, "SweptCutout ""SweptCutTooth"" model 1 profiles \[Profile ""(\w+)""\] refs \[KeyPointCurve ""Curve01"", KeyPointCurve ""Curve02"", KeyPointCurve ""Curve03""\]")
        Assert.True(m.Success)
        Assert.Matches("(?m)^Sketch \d+ """ & m.Groups(1).Value & """ on RefPlane .* elements=4", s)
        Assert.Matches("Pattern ""ThreadPattern"" .*refs \[SweptCutout ""SweptCutTooth""\] circular count=2 ", s)
        Assert.DoesNotContain("HelixCutout", s)
    End Sub
End Class
