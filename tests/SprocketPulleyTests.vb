Imports System.Text.RegularExpressions

Public Class SprocketPulleyTests
    Friend Shared Function Block(s As String, strSketch As String) As String
        Return Regex.Match(s, "Sketch \d+ """ & strSketch & "[^""]*"" on[^\n]*\n((?:  [^\n]*\n)*)").Groups(1).Value
    End Function
    ' The listed sketch's lines off the axis as {x1, y1, x2, y2}, in units of u metres.
    Friend Shared Function Segs(s As String, Optional strSketch As String = "SketchRevolve", Optional u As Double = 0.0254) As Double()()
        Return Regex.Matches(Block(s, strSketch), "Line2d \d+ \((\S+), (\S+)\) - \((\S+), (\S+)\)").Cast(Of Match).
            Select(Function(m) Enumerable.Range(1, 4).Select(Function(k) Val(m.Groups(k).Value) / u).ToArray).
            Where(Function(q) q(0) <> 0 Or q(2) <> 0).ToArray
    End Function
    ' The largest (sg = -1: smallest) x (k = 0) or y (k = 1).
    Friend Shared Function Most(q As Double()(), k As Integer, Optional sg As Integer = 1) As Double
        Return sg * q.Max(Function(g) Math.Max(sg * g(k), sg * g(k + 2)))
    End Function
    Friend Shared Function Prop(s As String, strName As String) As String
        Return Regex.Match(s, "(?m)^" & strName & " = (.*)$").Groups(1).Value
    End Function
    ' The drawing note of the component's part, made as the main window does.
    Friend Shared Function Note(objC As Object) As String
        Dim strPart As String = NewPath("m.par"), strDraft As String = NewPath("d.dft")
        Assert.True(CreatePartInCad(objC, Nothing, strPart, 0))
        Dim objDraft As Object = GetCAD().Documents.Add("SolidEdge.DraftDocument")
        objDraft.ModelLinks.Add(strPart)
        InsertAnnotations(True, objC, False, False)
        objDraft.SaveAs(strDraft)
        Return File.ReadAllText(strDraft)
    End Function
    ' Angles (degrees) of the sloping lines to the x axis.
    Private Shared Function Slopes(q As Double()()) As Double()
        Return q.Where(Function(g) g(2) <> g(0) And g(3) <> g(1)).
            Select(Function(g) Math.Round(Math.Atan(Math.Abs((g(3) - g(1)) / (g(2) - g(0)))) * 180 / Math.PI, 3)).ToArray
    End Function

    <Fact>
    Public Sub No40SprocketOf20TeethIsBuiltToAnsiB29()
        ' B29.1 No. 40: P 0.5, Dr = W = 0.312; PD P/sin(180°/N), OD P(0.6 + cot(180°/N)), width 0.93W - 0.006,
        ' seating radius (1.005Dr + 0.003)/2, working radius 1.3025Dr + 0.0015.
        Dim sp As New Sprocket With {.Chain_Number = Sprocket.ChainNumber.ANSI_40, .intNumberOfTeeth = 20}
        Assert.Equal(3.19623, sp.Diameter_Pitch, 5)
        Dim s As String = PartListing(sp), q = Segs(s)
        Assert.Equal(3.45688 / 2, Most(q, 0), 5)
        Assert.Equal(0.28416 / 2, Most(q, 1), 5)
        Dim r = Regex.Matches(Block(s, "SketchTooth"), "radius (\S+)").Cast(Of Match).Select(Function(m) Val(m.Groups(1).Value) / 0.0254).ToArray
        Assert.Equal(0.15828, r(0), 5)
        Assert.Equal(0.40788, r(1), 5)
        Assert.Contains("""ToothCut""] circular count=20 ", s)
        Assert.Equal("ANSI_40", Prop(s, "Chain Number"))
    End Sub

    <Fact>
    Public Sub StrandsSeriesAndDoublePitchSetTheSprocket()
        ' B29.1 No. 80: W 0.625, transverse pitch 1.153 (heavy 1.283); width 0.90W - 0.006 for 2, 3 strands, 0.88W - 0.006 from 4.
        Dim sp As New Sprocket With {.Chain_Number = Sprocket.ChainNumber.ANSI_80, .intNumberOfStrands = 3}
        Dim s As String = PartListing(sp), q = Segs(s), ro As Double = Most(q, 0)
        Assert.Equal(2.8625 / 2, Most(q, 1), 5)
        Assert.Equal(3, q.Count(Function(g) g(0) = ro And g(2) = ro))
        Assert.Equal(2.8625 * 0.0254, Val(Regex.Match(s, """ToothCut"".*distance=(\S+)").Groups(1).Value), 6)
        sp.Chain_Series = Sprocket.ChainSeries.Heavy
        Assert.Equal(2 * 1.283 + 0.5565, sp.Sprocket_Width, 5)
        sp.Chain_Series = Sprocket.ChainSeries.Standard : sp.intNumberOfStrands = 4
        Assert.Equal(3 * 1.153 + 0.544, sp.Sprocket_Width, 5)
        ' B29.3 double pitch No. 40, single-duty teeth: 1.0 in pitch, PD 1/sin 18°; pointed (B29.1) below P(0.6 + cot 18°):
        ' OD = P·cot 18° + cos 18°(Ds - Dr) + 2H = 3.59723.
        sp = New Sprocket With {.Chain_Number = Sprocket.ChainNumber.ANSI_40, .intNumberOfTeeth = 10, .Double_Pitch_Single_Duty = True}
        Assert.Equal(3.23607, sp.Diameter_Pitch, 5)
        Assert.Equal(3.59723 / 2, Most(Segs(PartListing(sp)), 0), 4)
    End Sub

    <Fact>
    Public Sub SheaveGroovesFollowRmaIp20AndIp22()
        ' IP-20 B: 2a 0.350 (deep 0.710), S 0.750, Se 0.500 (deep 0.875, 0.562); 34° up to 7.0 in datum, 38° above.
        Dim bp As New BeltPulley With {.Belt_Section = BeltPulley.BeltSection.B, .intNumberOfGrooves = 2, .dblPitchDiameter = 5}
        Dim s As String = PartListing(bp), q = Segs(s)
        Assert.Equal(5.35 / 2, Most(q, 0), 5)
        Assert.Equal(1.75 / 2, Most(q, 1), 5)
        Assert.Equal({17.0, 17, 17, 17}, Slopes(q))
        Assert.Equal("5.35", Prop(s, "Pulley OD"))
        bp.intNumberOfGrooves = 1
        Assert.Equal(0.5, Most(Segs(PartListing(bp)), 1), 5)
        bp.intNumberOfGrooves = 3 : bp.Deep_Groove = True : bp.dblPitchDiameter = 8
        q = Segs(PartListing(bp))
        Assert.Equal(8.71 / 2, Most(q, 0), 5)
        Assert.Equal(0.875 + 0.562, Most(q, 1), 5)
        Assert.Equal(Enumerable.Repeat(19.0, 6), Slopes(q))
        ' IP-22 5V: outside (effective) diameter PD + 0.1; 40° from 10.0 to 16.0 in.
        bp = New BeltPulley With {.Belt_Section = BeltPulley.BeltSection.Narrow_5V, .intNumberOfGrooves = 1, .dblPitchDiameter = 12}
        q = Segs(PartListing(bp))
        Assert.Equal(12.1 / 2, Most(q, 0), 5)
        Assert.Equal({20.0, 20}, Slopes(q))
    End Sub

    <Fact>
    Public Sub TimingPulleysFollowTheirBeltSection()
        ' IP-24 XL: p 0.200, 2a 0.020, flanks 50° apart; PD = Np/π, OD (toothed face) PD - 2a.
        Dim gb As New GearBelt With {.Belt_Pitch = GearBelt.BeltPitch.XL, .intNumberOfTeeth = 24}
        Assert.Equal(1.52789, gb.Diameter_Pitch, 5)
        Dim s As String = PartListing(gb)
        Assert.Equal(1.50789 / 2, Segs(s).Where(Function(g) g(0) = g(2)).Min(Function(g) g(0)), 5)
        Assert.Equal({65.0, 65}, Slopes(Segs(s, "SketchTooth")))
        Assert.Contains("""ToothCut""] circular count=24 ", s)
        Assert.Equal("Standard_Flange", Prop(s, "Flanged"))
        ' ISO 13050 HTD 5M: p 5 mm, 2a 1.143 mm, round-bottomed grooves.
        gb = New GearBelt With {.Units = ciUnits.Millimeters, .Belt_Pitch = GearBelt.BeltPitch.HTD_5M, .intNumberOfTeeth = 30, .Belt_Width = 15}
        s = PartListing(gb)
        Assert.Equal(46.60348 / 2, Segs(s, , 0.001).Where(Function(g) g(0) = g(2)).Min(Function(g) g(0)), 4)
        Assert.Contains("Arc2d", Block(s, "SketchTooth"))
    End Sub

    <Fact>
    Public Sub EachFlangeChoiceShapesTheBody()
        ' XL: flanges rise the belt thickness 0.090 above the OD; pressed 0.045 thick, cast 0.090, single cast on side 1.
        Dim side1() As Double = {0, 0.045, 0.09, 0.09}, side2() As Double = {0, 0.045, 0.09, 0}
        For Each f As GearBelt.FlangeCreation In [Enum].GetValues(GetType(GearBelt.FlangeCreation))
            Dim q = Segs(PartListing(New GearBelt With {.Belt_Pitch = GearBelt.BeltPitch.XL, .intNumberOfTeeth = 24, .Flange_Creation = f}))
            Dim face()() As Double = {q.Single(Function(g) g(0) = g(2) And Math.Abs(g(0) - 0.753944) < 0.00001)}
            Assert.Equal(side1(f), Most(q, 1) - Most(face, 1), 5)
            Assert.Equal(side2(f), Most(face, 1, -1) - Most(q, 1, -1), 5)
            Assert.Equal(0.753944 + If(f = 0, 0, 0.09), Most(q, 0), 5)
        Next
    End Sub

    <Fact>
    Public Sub NotesOfEachKindListTheValuesTheirPartsWrite()
        For Each c As Object In {New Sprocket With {.Chain_Number = Sprocket.ChainNumber.ANSI_60}, New BeltPulley, New GearBelt}
            Dim strNote As String = Note(c)
            For Each m As Match In Regex.Matches(c.Annotation.CreateAnnotationString(""), """([^""]+)""")
                Assert.Contains("| " & UCase(m.Groups(1).Value) & ":", strNote)
            Next
            If TypeOf c Is Sprocket Then Assert.Matches("CHAIN NUMBER: +ANSI_60", strNote)
        Next
    End Sub
End Class
