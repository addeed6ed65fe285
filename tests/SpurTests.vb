Imports System.Text.RegularExpressions
Imports System.Windows.Forms

Public Class SpurTests
    ' Name, value pairs of saved properties.
    Private Shared Sub Has(s As String, intPlaces As Integer, ParamArray nv() As Object)
        For i As Integer = 0 To nv.Length - 1 Step 2
            Dim v As String = Regex.Match(s, "(?m)^" & Regex.Escape(nv(i)) & " = (\S+)\r?$").Groups(1).Value
            Assert.Equal(nv(i) & " = " & Math.Round(CDbl(nv(i + 1)), intPlaces), nv(i) & " = " & If(v = "", "none", Math.Round(CDbl(v), intPlaces)))
        Next
    End Sub

    ' The number after strAfter on strLine's line, in inches.
    Private Shared Function Inches(s As String, strLine As String, strAfter As String) As Double
        Return Val(Regex.Match(s, strLine & ".*?" & strAfter & "([\d.]+)").Groups(1).Value) / 0.0254
    End Function

    ' The drawing note names properties the part carries.
    Private Shared Sub NoteIsOnPart(s As String, blnHelical As Boolean, k As Spur.ExternalInternalRack)
        Dim strNote As String = New AnnotationSpur().CreateAnnotationString("X", blnHelical, k, False)
        Assert.NotEmpty(strNote)
        For Each m As Match In Regex.Matches(strNote, "X""([^""]+)""")
            Assert.Matches("(?m)^" & Regex.Escape(m.Groups(1).Value) & " = ", s)
        Next
    End Sub

    <Fact>
    Public Sub PinionPartHasBlankTeethCutPatternedTwentyTimesBoreAndTextbookValues()
        Dim s As String = PartListing(New Spur)
        Assert.Contains("RevolvedProtrusion ""GearBlank""", s)
        Assert.Matches("Pattern ""PatternSpur Gear"" .*refs \[ExtrudedCutout ""TeethCutExtrude""\] circular count=20 ", s)
        Assert.Equal(1.0, Inches(s, "PatternSpur Gear", " radius="), 6)
        Assert.Contains("RevolvedCutout ""Bore""", s)
        ' 20 T, P = 10, 20° (Shigley ch. 13). W = m cos α [(k - ½)π + z inv α] (ISO 21771). Pins 1.728/P: inv φ =
        ' inv α + dp/db + s/d - π/z, M = db/cos φ + dp; chordal d sin(90°/z), a + d/2 (1 - cos(90°/z)) (Machinery's).
        Has(s, 4, "Pitch Diameter", 2, "Base Diameter", 1.8794, "Major Diameter", 2.2, "Minor Diameter", 1.75, "Whole Depth", 0.225,
            "Circular Pitch", 0.3142, "Tooth Thickness", 0.1571, "Span Measurement Teeth to Gage Over", 3, "Span Measurement", 0.766,
            "Pin Diameter", 0.1728, "Measurement Over Pins - Max", 2.239, "Chordal Tooth Thickness", 0.1569, "Chordal Tooth Height", 0.1031)
        NoteIsOnPart(s, False, Spur.ExternalInternalRack.External)
    End Sub

    <Fact>
    Public Sub HelicalGearCutsAlongItsLeadInItsHandAndIsMeasuredOverBalls()
        Dim s As String = PartListing(New Spur With {.dblHelicalAngle = 15})
        ' ψ = 15°, Pn = 10: Pt = Pn cos ψ, tan αt = tan αn/cos ψ, L = π d/tan ψ. Balls 1.728/Pn: inv φ = inv αt
        ' + dp/(z mn cos αn) + st/d - π/z, M = db/cos φ + dp (ISO 21771).
        Assert.Matches("Pattern ""PatternSpur Gear"" .*refs \[HelixCutout ""GearHelixSpur Gear""\] circular count=20 ", s)
        Assert.Equal(24.2764, Inches(s, "HelixCutout", " pitch="), 4)
        Assert.Contains("hand=igRight", s)
        Has(s, 4, "Diametral Pitch", 9.6593, "Pressure Angle", 20.6469, "Pitch Diameter", 2.0706, "Lead", 24.2764,
            "Major Diameter", 2.2706, "Measurement Over Balls - Max", 2.3101, "Ball Diameter", 0.1728)
        NoteIsOnPart(s, True, Spur.ExternalInternalRack.External)
        Assert.Contains("hand=igLeft", PartListing(New Spur With {.dblHelicalAngle = 15, .Helix_Direction = HelixDirection.Left_Hand}))
    End Sub

    <Fact>
    Public Sub InternalGearPartIsARingWithSixtySpacesMeasuredBetweenPins()
        Dim s As String = PartListing(New Spur With {.External_Internal_Rack = Spur.ExternalInternalRack.Internal, .intNumberOfTeeth = 60})
        Assert.Matches("Pattern ""PatternSpur Gear"" .*refs \[ExtrudedCutout ""TeethCutExtrude""\] circular count=60 ", s)
        ' 60 T, P = 10: minor (tips) d - 2/P, major d + 2.5/P; the blank a ring. Pins 1.44/P: inv φ = e/d + inv α
        ' - dp/db, M = db/cos φ - dp, e = p/2, and e + 2 Fr tan α with Fr = 75 µm (Q8, d = 152.4 mm, as below).
        Assert.Equal(2.9, Inches(s, """SketchRevolveSpur Gear""", "\n  Line2d 1 \("), 6)
        Assert.True(Inches(s, """SketchRevolveSpur Gear""", "\n  Line2d 1 \(\S+ \S+ - \(") > 3.125)
        Has(s, 4, "Minor Diameter", 5.8, "Major Diameter", 6.25, "Measurement Between Pins - Min", 5.8665,
            "Measurement Between Pins - Max", 5.8723, "Pin Diameter", 0.144)
        NoteIsOnPart(s, False, Spur.ExternalInternalRack.Internal)
    End Sub

    <Fact>
    Public Sub ToothSpaceFlanksAreInvolutesOfTheBaseCircleAtTheShiftedThinnedThickness()
        ' Involute: at radius r, inv αr - inv α past the reference point. External: x = 0.3, B = 0.004, s = m(π/2
        ' + 2x tan α) - B, space half angle π/z - s/d; internal 60 T: half angle e/d, e = p/2 + B, pitch to tip.
        Dim a As Double = 20 * Math.PI / 180
        For Each z As Integer In {20, -60}
            Dim g As New Spur With {.intNumberOfTeeth = Math.Abs(z), .dblBacklash = 0.004, .dblAddModCoef = If(z > 0, 0.3, 0), .External_Internal_Rack = If(z > 0, 0, 1)}
            Dim sg As Integer = Math.Sign(z), rp As Double = Math.Abs(z) / 20, rb As Double = rp * Math.Cos(a), n As Integer
            Dim th As Double = If(z > 0, Math.PI / z - (0.1 * (Math.PI / 2 + 0.6 * Math.Tan(a)) - 0.004) / 2, (Math.PI * 0.05 + 0.004) / 6)
            Dim ra As Double = rp + If(z > 0, 0.13, -0.1)
            Dim blk As String = Regex.Match(PartListing(g), """SketchToothSpur Gear"".*\n((  .*\n)+)").Groups(1).Value
            For Each v As Match In Regex.Matches(blk, "(?m)^  Line2d \d+ \((\S+), (\S+)\)")
                Dim x As Double = Val(v.Groups(1).Value) / 0.0254, y As Double = Val(v.Groups(2).Value) / 0.0254, r As Double = Math.Sqrt(x * x + y * y)
                If x <= 0 OrElse (r - rp) * (r - ra) > 0 Then Continue For
                Dim ar As Double = Math.Acos(rb / r)
                Assert.Equal(th + sg * (Math.Tan(ar) - ar - Math.Tan(a) + a), Math.Atan2(x, y), 6)
                n += 1
            Next
            Assert.InRange(n, 3, 99)
        Next
    End Sub

    <Fact>
    Public Sub MetricGearTakesTheModuleInMillimetresAndScalesThePart()
        Dim s As String = PartListing(New Spur With {.Units = ciUnits.Millimeters, .Normal_Module = 2})
        ' m = 2, z = 20 (ISO 21771): d = 40, da = 44, df = 35, W3 = 15.321, M over 3.456 pins = 44.780.
        Assert.Equal(20.0, Inches(s, "PatternSpur Gear", " radius=") * 25.4, 6)
        Has(s, 3, "Pitch Diameter", 40, "Major Diameter", 44, "Minor Diameter", 35, "Span Measurement", 15.321,
            "Pin Diameter", 3.456, "Measurement Over Pins - Max", 44.78)
    End Sub

    <Fact>
    Public Sub HelixAngleRoundedToFourPlacesChoosesPinsOrBallsWithTheCut()
        For Each h As Double In {0.0001, 0.00004}
            Dim s As String = PartListing(New Spur With {.dblHelicalAngle = h})
            Dim w() As String = If(h > 0.00005, {"HelixCutout", "Balls", "Ball", "Pins"}, {"ExtrudedCutout", "Pins", "Pin", "Balls"})
            Assert.Matches("refs \[" & w(0), s)
            Assert.Matches("(?m)^Measurement Over " & w(1) & " - Max = ", s)
            Assert.Matches("(?m)^" & w(2) & " Diameter = ", s)
            Assert.DoesNotContain(w(3), s)
        Next
    End Sub

    <Fact>
    Public Sub RackPatternsItsSpaceAlongThePitchLineWithoutPinsOrSpan()
        Dim s As String = PartListing(New Spur With {.External_Internal_Rack = Spur.ExternalInternalRack.Rack})
        Assert.Contains("ExtrudedProtrusion ""GearBlank""", s)
        ' One space per tooth, p = π/P = 0.314159 apart.
        Assert.Matches("Pattern ""TeethPattern"" .*refs \[ExtrudedCutout ""TeethCutExtrude"".* count=20x1 ", s)
        Assert.Equal(0.314159, Inches(s, "TeethPattern", " spacing="), 6)
        Assert.DoesNotMatch("Measurement (Over|Between)", s)
        Has(s, 0, "Span Measurement Teeth to Gage Over", 0)
        NoteIsOnPart(s, False, Spur.ExternalInternalRack.Rack)
    End Sub

    <Fact>
    Public Sub AgmaClassPicksItsStandardAndCodeWidensTheThicknessTolerance()
        ' ANSI/AGMA 2015-1-A01 equations (as ISO 1328-1:2013, 5.3), d = 50.8, mn = 2.54, b = 25.4 mm, step √2 a
        ' class, 1 µm steps above 10 µm: A8 fpT = 17, FpT = 50, FαT = 23, FβT = 26 µm.
        Dim g As New Spur With {.AGMA_Class = Spur.AGMA.AGMA_2015_A8}
        Assert.Equal({"0.00067", "0.00197", "0.00091", "0.00102", "", ""}, {g.Single_Pitch_Deviation_Tolerance,
            g.Cumulative_Pitch_Deviation_Tolerance, g.Profile_Tolerance_Total, g.Helix_Tolerance_Total, g.Radial_Runout, g.Tolerance_Tooth_Thickness})
        ' AGMA 2000-A88 Q classes rest on the correlation A = 17 - Q (AGMA 2015-1-A01 annex A) applied to the 2015
        ' equations, as the program documents. Q8 → A9:
        ' runout 0.9 FpT = 64 µm, pitch 24 µm. Thickness codes (the program's rule): 2 Fr tan α for A, ×1.4 a letter.
        g.AGMA_Class = Spur.AGMA.AGMA_Q8
        Assert.Equal({"0.00252", "0.00094", ""}, {g.Radial_Runout, g.Pitch_Variation, g.Single_Pitch_Deviation_Tolerance})
        For c As Integer = 0 To 3
            g.Code_Tooth_Thickness = c
            Assert.Equal({"0.00183", "0.00257", "0.00359", "0.00503"}(c), g.Tolerance_Tooth_Thickness)
        Next
    End Sub

    <Fact>
    Public Sub ToleranceScreenFollowsTheClassCodeAndGearPicked()
        Dim p As Spur = objSpurPinion, g As Spur = objSpurGear
        Dim old() As Object = {p.AGMA_Class, p.Code_Tooth_Thickness, g.AGMA_Class, g.Code_Tooth_Thickness}
        Try
            p.AGMA_Class = Spur.AGMA.AGMA_Q8 : g.AGMA_Class = Spur.AGMA.AGMA_Q8
            p.Code_Tooth_Thickness = 0 : g.Code_Tooth_Thickness = 0
            objGearTeq.mnuTolerance.PerformClick()
            Dim frm As frmToleranceANSI = Application.OpenForms.OfType(Of frmToleranceANSI).Single
            Assert.True(frm.radPinion.Checked AndAlso frm.boxANSIAGMA2000A88.Enabled And Not frm.boxANSIAGMA20151A01.Enabled)
            Assert.Equal("0.00252", frm.txtRadialRunout.Text)
            frm.cboAGMAClass.SelectedItem = frmToleranceANSI.AGMA.AGMA_2015_A8
            Assert.Equal(Spur.AGMA.AGMA_2015_A8, p.AGMA_Class)
            Assert.True(frm.boxANSIAGMA20151A01.Enabled And Not frm.boxANSIAGMA2000A88.Enabled)
            Assert.Equal("0.00067", frm.txtSingleFlankDeviationTol.Text)
            Assert.Equal(p.Helix_Tolerance_Total, frm.txtHelixToleranceTotal.Text)
            ' Q10 → A7: Fr = 32 µm; code C: 2 Fr tan 20° × 1.4² = 0.00180.
            frm.cboAGMAClass.SelectedItem = frmToleranceANSI.AGMA.AGMA_Q10
            frm.cboToothThicknessToleranceCode.SelectedItem = "C"
            Assert.Equal("0.00180", frm.txtToleranceToothThickness.Text)
            ' 40 T gear, d = 101.6 mm, A9: 0.9 FpT = 70 µm.
            frm.radGear.Checked = True
            Assert.Equal("0.00276", frm.txtRadialRunout.Text)
            ' Capture copies the form's picture to the clipboard and says so.
            Assert.Contains("saved to the clipboard", Answering("", DialogResult.OK, Sub() frm.btnClipboard.PerformClick()).Single)
        Finally
            For Each f As Form In Application.OpenForms.OfType(Of frmToleranceANSI).ToList : f.Close() : Next
            p.AGMA_Class = old(0) : p.Code_Tooth_Thickness = old(1) : g.AGMA_Class = old(2) : g.Code_Tooth_Thickness = old(3)
        End Try
    End Sub

    <Fact>
    Public Sub AddendumModificationsSetTheOperatingCentreDistance()
        Dim p As Spur = objSpurPinion, g As Spur = objSpurGear, x() As Double = {p.dblAddModCoef, g.dblAddModCoef}
        Try
            p.dblAddModCoef = 0 : g.dblAddModCoef = 0
            Assert.Equal(0.0, objAPSpurGear.Center_Distance_Extension, 9)
            ' 20 + 40 T, P = 10, x1 = 0.5 (ISO 21771): inv αw = inv α + 2 tan α (0.5)/60, aw = a cos α/cos αw = 3.047325.
            p.dblAddModCoef = 0.5
            RecalculateALL()
            Assert.Equal(0.047325, objAPSpurGear.Center_Distance_Extension, 6)
            Assert.Equal(objAPSpurGear.objParentAssyPosition.dblX + 3.047325, objAPSpurGear.dblX, 6)
        Finally
            p.dblAddModCoef = x(0) : g.dblAddModCoef = x(1)
            RecalculateALL()
        End Try
    End Sub

    ' Draws g's tooth (crowned section intOption) into a sketch open in a new part, names it "Open"; the saved listing.
    Private Shared Function OpenSketchTooth(g As Spur, Optional intOption As Short = 0) As String
        Dim doc As Object = GetCAD().Documents.Add("SolidEdge.PartDocument"), strFile As String = NewPath("open.par")
        doc.Sketches.Add().Profiles.Add(doc.RefPlanes(3))
        Assert.Equal(0S, CreateToothEntitiesOnly(New AssyPosition With {.objComponent = g}, intOption, "Open", intOption > 0, True))
        doc.SaveAs(strFile)
        Return File.ReadAllText(strFile)
    End Function

    <Fact>
    Public Sub ToothSketchDrawsThePartsToothIntoTheOpenSketch()
        Dim g As New Spur With {.intNumberOfTeeth = 23}, s As String = OpenSketchTooth(g), p As String = PartListing(g)
        Dim strTooth As String = Regex.Match(p, "ExtrudedCutout ""[^""]*"" model \d+ profiles \[Profile ""([^""]+)""").Groups(1).Value
        Assert.Equal(Regex.Match(p, "Sketch \d+ """ & strTooth & """ .*elements=(\d+)").Groups(1).Value, Regex.Match(s, "Sketch 1 ""Open"" .*elements=(\d+)").Groups(1).Value)
        ' A flank point near r = 1.2 lies on the involute: angle from the space centre π/z - s/d + inv αr - inv α.
        Dim a As Double = 20 * Math.PI / 180, rb As Double = 1.15 * Math.Cos(a), n As Integer
        For Each v As Match In Regex.Matches(s, "(?m)^  Line2d \d+ \((\S+), (\S+)\)")
            Dim x As Double = Val(v.Groups(1).Value) / 0.0254, y As Double = Val(v.Groups(2).Value) / 0.0254, b As Double = Math.Acos(rb / Math.Sqrt(x * x + y * y))
            If x <= 0 OrElse Math.Abs(Math.Sqrt(x * x + y * y) - 1.2) > 0.01 Then Continue For
            Assert.Equal(Math.PI / 23 - Math.PI / 20 / 2.3 + Math.Tan(b) - b - Math.Tan(a) + a, Math.Atan2(x, y), 6)
            n += 1
        Next
        Assert.InRange(n, 1, 9)
    End Sub

    <Fact>
    Public Sub ToothSketchNeedsAnOpenSketchInAPartAndCrownsOnlySpurs()
        Dim ap As New AssyPosition With {.objComponent = New Spur}
        Dim doc As Object = GetCAD().Documents.Add("SolidEdge.PartDocument")
        Assert.Equal(1S, CreateToothEntitiesOnly(ap, 0, "", False, True))
        doc.Sketches.Add().Profiles.Add(doc.RefPlanes(3))
        Assert.Equal(3S, CreateToothEntitiesOnly(objSprocket01, 1, "", True, True))
        GetCAD().Documents.Add("SolidEdge.DraftDocument")
        Assert.Equal(2S, CreateToothEntitiesOnly(ap, 0, "", False, True))
    End Sub

    <Fact>
    Public Sub CrownedSectionIsThinnedByTheDropWhereItLies()
        ' Five sections over the face: section 1 at a face end drops 0.01 on each flank, so its flanks turn 2(0.01)/d
        ' = 0.01 rad further; section 3 at the face centre does not drop.
        Dim g As New Spur With {.Crowning_Type = CrowningType.Circular_Arc, .Crowning_Drop = 0.01}, th(3) As Double
        For Each i As Short In {0, 1, 3}
            Dim m As Match = Regex.Match(OpenSketchTooth(g, i), "Line2d 1 \((\S+), (\S+)\)")
            th(i) = Math.Atan2(Val(m.Groups(1).Value), Val(m.Groups(2).Value))
        Next
        Assert.Equal(0.01, th(1) - th(0), 6)
        Assert.Equal(th(0), th(3), 9)
    End Sub
End Class
