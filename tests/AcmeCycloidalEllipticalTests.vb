Imports System.Linq
Imports System.Text.RegularExpressions

Public Class AcmeCycloidalEllipticalTests
    Private Const M As Double = 0.0254 ' the stand-in's metres per inch

    Private Shared Function Prop(ByVal strListing As String, ByVal strName As String) As Double
        Return CDbl(Regex.Match(strListing, "^" & Regex.Escape(strName) & " = (.*?)\r?$", RegexOptions.Multiline).Groups(1).Value)
    End Function

    ''' <summary>The (x, y) points of the first B-spline in the listing, in inches.</summary>
    Private Shared Function SplinePoints(ByVal strListing As String) As Double(,)
        Dim ms As MatchCollection = Regex.Matches(Regex.Match(strListing, "BSplineCurve2d 1 .*").Value, "\(([-\dE.]+), ([-\dE.]+)\)")
        Dim pts(ms.Count - 1, 1) As Double
        For i As Integer = 0 To ms.Count - 1
            pts(i, 0) = CDbl(ms(i).Groups(1).Value) / M : pts(i, 1) = CDbl(ms(i).Groups(2).Value) / M
        Next
        Return pts
    End Function

    ''' <summary>Centre x (metres) of each arc centred on the x axis and symmetric about it.</summary>
    Private Shared Function AxisArcs(ByVal strListing As String) As List(Of Double)
        Return Regex.Matches(strListing, "Arc2d \d+ center \(([-\dE.]+), ([-\dE.]+)\) start \([-\dE.]+, ([-\dE.]+)\) end \([-\dE.]+, ([-\dE.]+)\)").Cast(Of Match).
            Select(Function(mt) {CDbl(mt.Groups(1).Value), CDbl(mt.Groups(2).Value), CDbl(mt.Groups(3).Value), CDbl(mt.Groups(4).Value)}).
            Where(Function(v) Math.Abs(v(1)) < 0.000001 AndAlso Math.Abs(v(2) + v(3)) < 0.000001).Select(Function(v) v(0)).ToList
    End Function

    <Fact>
    Public Sub ScrewAndNutPartsCarryTheB15Limits()
        ' ASME B1.5, 1-5 ACME-2G: basic PD D - P/2 = 0.9000, allowance 0.008·√D, PD tolerance
        ' 0.006·√D + 0.030·√P = 0.0194, screw minor tolerance 1.5 x that, crest tolerance 0.05P.
        Dim a As New ACMEScrewThreadSet
        Dim s As String = PartListing(a, IPartType.Screw)
        Assert.Contains("RevolvedProtrusion ""Body""", s)
        Assert.Matches("HelixCutout ""ThreadHelix"" .* pitch=0.00508 .* hand=igRight", s)
        Assert.Contains("ProductType = ACMEScrew", s)
        Assert.Contains("ACME Class = Class_2G", s)
        Dim expScrew() As Double = {0.9, 0.008, 1.0, 0.99, 0.892, 0.8726, 0.78, 0.7509}
        Dim names() As String = {"Pitch Diameter", "Allowance on Pitch Diameter", "Major Diameter Max Ext", "Major Diameter Min Ext",
            "Pitch Diameter Max Ext", "Pitch Diameter Min Ext", "Minor Diameter Max Ext", "Minor Diameter Min Ext"}
        For i As Integer = 0 To names.Length - 1
            Assert.Equal(expScrew(i), Prop(s, names(i)), 4)
        Next
        Dim n As String = PartListing(a, IPartType.Nut)
        Assert.Contains("RevolvedProtrusion ""Body""", n)
        Assert.Contains("HelixCutout ""ThreadHelix""", n)
        Assert.Contains("ProductType = ACMENut", n)
        Assert.Equal(0.9, Prop(n, "Pitch Diameter Min Int"), 4)
        Assert.Equal(0.9194, Prop(n, "Pitch Diameter Max Int"), 4)
        Assert.Equal(0.8, Prop(n, "Minor Diameter Min Int"), 4)
        Assert.Equal(0.81, Prop(n, "Minor Diameter Max Int"), 4)
    End Sub

    <Fact>
    Public Sub LimitsMatchPublishedB15Rows()
        ' ASME B1.5 / Machinery's Handbook, general purpose screw limits.
        Dim a As New ACMEScrewThreadSet With {.Screw_Outside_Diameter = 0.5, .Pitch = 10}
        Assert.Equal({0.495, 0.4443, 0.4306, 0.38, 0.3594},
            {a.Major_Diameter_Min_Ext, a.Pitch_Diameter_Max_Ext, a.Pitch_Diameter_Min_Ext, a.Minor_Diameter_Max_Ext, a.Minor_Diameter_Min_Ext})
        a.ACME_Class = ACMEScrewThreadSet.ACMEClass.Class_3G
        Assert.Equal(0.3704, a.Minor_Diameter_Min_Ext)
        ' 1/4-16 2G: finer than 10 tpi (root clearance 0.010), crest tolerance at its 0.005 minimum.
        Dim f As New ACMEScrewThreadSet With {.Screw_Outside_Diameter = 0.25, .Pitch = 16}
        Assert.Equal({0.245, 0.2148, 0.2043, 0.1775, 0.1618},
            {f.Major_Diameter_Min_Ext, f.Pitch_Diameter_Max_Ext, f.Pitch_Diameter_Min_Ext, f.Minor_Diameter_Max_Ext, f.Minor_Diameter_Min_Ext})
    End Sub

    <Fact>
    Public Sub StartsSetTheLeadAndLeftHandTurnsTheHelixLeft()
        ' Lead = starts x pitch (0.4 in), one cut per start; B1.5 widens the PD tolerance 5% for 2 starts.
        Dim a As New ACMEScrewThreadSet With {.Number_of_Starts = 2, .Hand_Direction = ACMEScrewThreadSet.ThreadHand.Left_Hand}
        Dim s As String = PartListing(a, IPartType.Screw)
        Assert.Matches("HelixCutout ""ThreadHelix"" .* pitch=0.01016 .* hand=igLeft", s)
        Assert.Matches("Pattern ""ThreadHelixThreads"" .* count=2", s)
        Assert.Equal(0.8716, Prop(s, "Pitch Diameter Min Ext"), 4)
    End Sub

    <Fact>
    Public Sub LobesAndPinsPartsFollowTheEpicycloid()
        ' Pin circle R = 2, e = 0.1, pin radius 0.1875, 11 pins: the offset curtate epicycloid starts
        ' at R - e - rp = 1.7125; r1 = R·10/11, r2 = R/11.
        Dim c As New CycloidalSet
        Dim l As String = PartListing(c, IPartType.CycloidalLobes)
        Assert.Contains("ExtrudedProtrusion ""LobeDisc""", l)
        Assert.Contains("RevolvedCutout ""Bore""", l)
        Dim pts As Double(,) = SplinePoints(l)
        Assert.Equal(1.7125, pts(0, 0), 5)
        Assert.Equal(0.0, pts(0, 1), 5)
        Assert.Equal(10.0, Prop(l, "Lobes"))
        Assert.Equal(1.818182, Prop(l, "r1"), 6)
        Assert.Equal(0.181818, Prop(l, "r2"), 6)
        Dim p As String = PartListing(c, IPartType.CycloidalPins)
        Assert.Contains("Circle2d 1 center (0.0508, 0) radius 0.0047625", p)
        Assert.Matches("Pattern ""PinPattern"" .* circular count=11 increment=0.5711986", p)
        Assert.Contains("ProductType = CYCLOIDALPins", p)
    End Sub

    <Fact>
    Public Sub PinsAreOneMoreThanLobesAndTheDiscHasThatManyLobes()
        ' 7 lobes: 8 pins 45° apart; the disc's radius peaks 7 times at R + e - rp = 1.9125.
        Dim c As New CycloidalSet With {.Number_of_Lobes = 7}
        Assert.Matches("circular count=8 increment=0.785398", PartListing(c, IPartType.CycloidalPins))
        Dim pts As Double(,) = SplinePoints(PartListing(c, IPartType.CycloidalLobes))
        Dim n As Integer = pts.GetLength(0) - 1, peaks As Integer = 0, rMax As Double = 0
        Dim r As Func(Of Integer, Double) = Function(i) Math.Sqrt(pts((i + n) Mod n, 0) ^ 2 + pts((i + n) Mod n, 1) ^ 2)
        For i As Integer = 0 To n - 1
            If r(i) > r(i - 1) AndAlso r(i) >= r(i + 1) Then peaks += 1
            rMax = Math.Max(rMax, r(i))
        Next
        Assert.Equal(7, peaks)
        Assert.Equal(1.9125, rMax, 4)
    End Sub

    <Fact>
    Public Sub EllipticalGearPartAndNote()
        ' 24 teeth at 12 DP: p = π/12, pitch curve N·p = 2π = 4a·E(0.3), E(0.3) = 1.534833,
        ' so a = 1.023431 and b = a·√(1 - 0.3²) = 0.976291.
        Dim e As New Elliptical
        Dim strFile As String = NewPath("elliptical.par")
        Assert.True(CreatePartInCad(e, Nothing, strFile, 0))
        Dim s As String = File.ReadAllText(strFile)
        Assert.Contains("ExtrudedProtrusion ""Blank""", s)
        Assert.Contains("ExtrudedCutout ""ToothSpaces""", s)
        Assert.Contains("RevolvedCutout ""Bore""", s)
        Assert.Contains("Sketch 3 ""ToothSpaceSketch"" on RefPlane ""Front (XZ)"" elements=144 closed", s)
        Assert.Equal(48, Regex.Matches(s, "Arc2d \d+ center").Count) ' root and tip arc of each space
        Assert.Equal(0.261799, Prop(s, "Circular Pitch"), 6)
        Assert.Equal(2 * Math.PI, Prop(s, "Pitch Curve Length"), 6)
        Assert.Equal(1.023431, Prop(s, "Major Pitch Radius"), 6)
        Assert.Equal(0.976291, Prop(s, "Minor Pitch Radius"), 6)
        Assert.Equal(24.0, Prop(s, "Number of Teeth"))
        Dim dft As Object = GetCAD().Documents.Add("SolidEdge.DraftDocument")
        dft.ModelLinks.Add(strFile)
        InsertAnnotations(True, e, False, False)
        Assert.Matches("NUMBER OF TEETH: +24", CStr(dft.ActiveSheet.TextBoxes.Item(1).Text))
    End Sub

    <Fact>
    Public Sub OddToothCountCentresASpaceOnTheNearVertex()
        ' Two equal gears mesh near vertex to far vertex: with 25 teeth a space sits on the near
        ' vertex (t = 0) and a tooth on the far one; its osculating centre lies at a - c - b²/a
        ' = a·(1 - 0.3 - 0.91), a = 25/24 x 1.023431. With 24 teeth no space sits on the axis.
        Dim s As String = PartListing(New Elliptical With {.Number_of_Teeth = 25})
        Dim onAxis As List(Of Double) = AxisArcs(s)
        Assert.Equal(50, Regex.Matches(s, "Arc2d \d+ center").Count)
        Assert.Equal(2, onAxis.Count)
        For Each x As Double In onAxis
            Assert.Equal(-0.21 * 1.023431 * 25 / 24, x / M, 5)
        Next
        Assert.Empty(AxisArcs(PartListing(New Elliptical)))
    End Sub
End Class
