Imports System.Text.RegularExpressions
Imports GearTraxSE.Tests.SprocketPulleyTests
Imports GearTraxSE.Spline

Public Class SplineTests
    ' A gear whose part has a spline as bore (sk.objBore) or joined to it.
    ' Puts objComponent in the assembly, mated to the parent position as the mate says, while the part is built.
    Private Shared Function MatedListing(ByVal objPart As Spur, ByVal apPart As AssyPosition, ByVal objComponent As Object, ByVal mate As MateType) As String
        Dim ap As New AssyPosition With {.objComponent = objComponent, .objParentAssyPosition = apPart, .Mate_Type = mate}
        objAssemblyGearTeq.colAssyPositions.Add(ap)
        Try
            Return PartListing(objPart, 0, apPart)
        Finally
            objAssemblyGearTeq.colAssyPositions.Remove(objAssemblyGearTeq.colAssyPositions.Count)
        End Try
    End Function

    ' ANSI B92.1 24T 16/32 30° flat root side fit, class 5.
    Private Shared Function B92(Of T As {Spline, New})() As T
        Return New T With {.Standard = Standards.ANSI_B92_1, .Number_of_Teeth = 24, .Pitch_Diametral = 16, .Pitch_Diametral_Stub = 32,
            .Root_and_Fit = RootFits.Flat_Root_Side_Fit_30, .Tolerance_Class = ToleranceClasses.Class_5}
    End Function
    ' Module 2 (DIN 5480: dB 45 for 21 teeth).
    Private Shared Function Metric(Of T As {Spline, New})(st As Standards, z As Integer) As T
        Return New T With {.Standard = st, .Number_of_Teeth = z, .Modular = 2, .Reference_Diameter = If(z = 21, 45, 0)}
    End Function
    ' The body revolve's least (sg = -1) or greatest x (k = 0) or y (k = 1), inches.
    Private Shared Function Body(s As String, sg As Integer, Optional k As Integer = 0) As Double
        Return Most(Segs(s, "SketchRevolveSpline"), k, sg)
    End Function

    <Fact>
    Public Sub ExternalSplineIsBuiltToAnsiB92_1()
        ' B92.1: D N/P, Db D cos 30°, Do (N + 1)/P, Dre (N - 1.35)/P, DFe (N - 1)/P - 2cF (cF 0.002), s π/2P, pin d 1.92/P;
        ' over pins at max effective s: inv φ = s/D + inv 30° + d/Db - π/N, M = Db/cos φ + d.
        Dim e = B92(Of SplineExternal)()
        Assert.Equal(1.5, e.Diameter_Pitch, 4)
        Assert.Equal(1.299, e.Diameter_Base, 4)
        Assert.Equal(1.5625, e.Diameter_Major_Maximum, 4)
        Assert.Equal(1.4156, e.Diameter_Minor_Maximum, 4)
        Assert.Equal(1.4335, e.Diameter_True_Involute_Form, 4)
        Assert.Equal(0.0982, e.Tooth_Thickness_Effective_Maximum, 4)
        Assert.Equal(0.12, e.Pin_Diameter, 4)
        Assert.Equal(1.6859, e.Measurement_Over_Pins_Eff_Max, 4)
        Dim s As String = PartListing(e)
        Assert.Contains("""ToothCut""] circular count=24 ", s)
        Assert.Matches("^EXT 24T 16/32 .*CLASS 5 ANSI B92.1$", Prop(s, "Designation"))
        ' B92.1 side fits mate at zero effective clearance: the 37.5° external's max effective tooth
        ' thickness is the internal's min effective space width, (0.5π + 0.1)/P.
        e.Root_and_Fit = RootFits.Fillet_Root_Side_Fit_37_5
        Assert.Equal(0.1044, e.Tooth_Thickness_Effective_Maximum, 4)
        Assert.Equal(0.0, e.Clearance_Effective_Minimum, 4)
    End Sub

    <Fact>
    Public Sub InternalSplineIsBuiltToAnsiB92_1()
        ' B92.1: Dri (N + 1.35)/P, Di (N - 1)/P, DFi (N + 1)/P + 2cF, e π/2P, pin d 1.728/P;
        ' between pins at min effective e: inv φ = e/D + inv 30° - d/Db, M = Db/cos φ - d.
        Dim i = B92(Of SplineInternal)()
        Assert.Equal(1.5844, i.Diameter_Major_Minimum, 4)
        Assert.Equal(1.4375, i.Diameter_Minor_Minimum, 4)
        Assert.Equal(1.5665, i.Diameter_True_Involute_Form, 4)
        Assert.Equal(0.0982, i.Space_Width_Effective_Minimum, 4)
        Assert.Equal(0.108, i.Pin_Diameter, 4)
        Assert.Equal(1.3435, i.Measurement_Between_Pins_Eff_Min, 4)
        Dim s As String = PartListing(i)
        Assert.Contains("""ToothCut""] circular count=24 ", s)
        Assert.Matches("^INT 24T 16/32 .*CLASS 5 ANSI B92.1$", Prop(s, "Designation"))
    End Sub

    <Fact>
    Public Sub EachGageChoiceMakesItsGage()
        ' B92.1: a GO composite gage has its mate's max-material width: the GO plug (external teeth, solid to Do) measures
        ' over pins what the external does at max effective s, the GO ring (internal teeth, bored to Di) what the internal
        ' does at min effective e. NOT GO gages take the other limits; a sector has 3 teeth.
        Dim e = B92(Of SplineExternal)(), i = B92(Of SplineInternal)(), plug(3), ring(3) As Double
        For g As Integer = 1 To 3
            e.Spline_Gages_EXT = g : i.Spline_Gages_INT = g
            Dim sp As String = PartListing(i), sr As String = PartListing(e)
            Assert.Equal(i.Spline_Gages_INT.ToString, Prop(sp, "ProductType"))
            Assert.Equal(e.Spline_Gages_EXT.ToString, Prop(sr, "ProductType"))
            plug(g) = Val(Prop(sp, "Measurement Over Pins GoNoGo")) : ring(g) = Val(Prop(sr, "Measurement Over Pins GoNoGo"))
            Assert.Equal(0, Body(sp, -1)) : Assert.Equal(1.5625 / 2, Body(sp, 1), 4)
            Assert.Equal(1.4375 / 2, Body(sr, -1), 4)
            For Each s As String In {sp, sr}
                Assert.Contains("""ToothCut""] circular count=" & If(g = 3, 3, 24) & " ", s)
                Assert.Equal(g = 3, s.Contains("ExtrudedCutout ""SectorRelief"""))
            Next
        Next
        Assert.Equal(1.6859, plug(1), 4)
        Assert.Equal(1.3435, ring(1), 4)
        Assert.True(plug(1) < plug(2) And plug(2) < plug(3) And ring(1) > ring(2) And ring(2) > ring(3))
    End Sub

    <Fact>
    Public Sub EachStandardGivesItsBasicDiametersAndDesignation()
        ' ISO 4156 (B92.2M, JIS B 1603) 24z 2m 30P: DEE max m(z + 1) + es/tan 30°, DIE max m(z - 1.5) + es/tan 30°,
        ' DEI min m(z + 1.5), DFI min m(z + 1) + 2cF (cF 0.1m); fit f: es -25 µm (ISO 286, 30 to 50 mm).
        For Each st In {Standards.ISO_4156, Standards.ANSI_B92_2M, Standards.JIS_B_1603}
            Dim e = Metric(Of SplineExternal)(st, 24), i = Metric(Of SplineInternal)(st, 24)
            Assert.Equal(41.569, e.Diameter_Base, 3)
            Assert.Equal(50, e.Diameter_Major_Maximum, 3)
            Assert.Equal(45, e.Diameter_Minor_Maximum, 3)
            Assert.Equal(51, i.Diameter_Major_Minimum, 3)
            Assert.Equal(50.4, i.Diameter_True_Involute_Form, 3)
            Assert.StartsWith("INT 24z x 2m x 30P x 5H", i.Designation)
            e.Spline_Fit_Class = FitClasses.H_f : e.Spline_Fit_Class_JIS = FitClasses.H_f
            Assert.Equal(49.957, e.Diameter_Major_Maximum, 3)
            Assert.Equal(44.957, e.Diameter_Minor_Maximum, 3)
            Assert.StartsWith("EXT 24z x 2m x 30P x 5f", e.Designation)
        Next
        ' DIN 5480 W/N 45 x 2 x 21: xm = (dB - mz - 1.1m)/2, da1 = dB - 0.2m, df1 = mz + 2xm - 1.1m, da2 = dB - 2m, df2 = mz + 2xm + 1.1m.
        Dim w = Metric(Of SplineExternal)(Standards.DIN_5480, 21), n = Metric(Of SplineInternal)(Standards.DIN_5480, 21)
        Assert.Equal(44.6, w.Diameter_Major_Maximum, 3)
        Assert.Equal(40.6, w.Diameter_Minor_Maximum, 3)
        Assert.Equal(41, n.Diameter_Minor_Minimum, 3)
        Assert.Equal(45, n.Diameter_Major_Minimum, 3)
        Assert.Matches("^DIN 5480 - W 45 x 2 x .*21", w.Designation)
        Assert.Matches("^DIN 5480 - N 45 x 2 x .*21", n.Designation)
    End Sub

    <Fact>
    Public Sub InternalSplineIsCutAsTheBoreOfAnotherPart()
        ' The spline's space is cut through the part, patterned N times at its pitch radius.
        Dim g As New Spur
        Dim s As String = MatedListing(g, New AssyPosition With {.objComponent = g}, B92(Of SplineInternal)(), MateType.Bore)
        Assert.Matches("ExtrudedCutout ""ToothCut"" .*through-all", s)
        ' The part is bored to the spline's minor diameter, (N - 1)/P = 1.4375 in: radius 0.01825625 m.
        Assert.Contains("0.01825625", s.Substring(s.IndexOf("""BoreRevolveSketch""")))
        Assert.Contains("[ExtrudedCutout ""ToothCut""] circular count=24 increment=0.261799388 radius=0.01905" & vbLf, s)
    End Sub

    <Fact>
    Public Sub JoinedSplineIsCutWhereItsBodyIs()
        ' On side 1 of a 1 in gear a 1 in spline runs from y = 0.5 to 1.5; its teeth are cut from a plane at y = 1.
        Dim g As New Spur With {.dblFaceWidth = 1}
        Dim s As String = MatedListing(g, New AssyPosition With {.objComponent = g}, B92(Of SplineExternal)(), MateType.Joined_Part_Side_1)
        Assert.Equal(0.5, Body(s, -1, 1), 4)
        Assert.Equal(1.5, Body(s, 1, 1), 4)
        Dim strPlane As String = Regex.Match(s, """SketchToothSpline"" on RefPlane ""(\w+)""").Groups(1).Value
        Assert.Equal(0.0254, Val(Regex.Match(s, "RefPlane \d+ """ & strPlane & """ .*origin=\(\S+ (\S+),").Groups(1).Value), 6)
        ' A joined rack keeps its own tooth sketch name and linear pattern on the gear's part.
        s = MatedListing(g, New AssyPosition With {.objComponent = g}, New Spur With {.strName = "Rack", .External_Internal_Rack = Spur.ExternalInternalRack.Rack}, MateType.Joined_Part_Side_1)
        Assert.Matches("Sketch \d+ ""SketchToothRack"" ", s)
        Assert.Contains("Pattern ""TeethPattern"" model 1 refs [ExtrudedCutout", s)
    End Sub

    <Fact>
    Public Sub SplineNotesListTheValuesTheirPartsWrite()
        ' Each note line names a part property (2-letter ones skipped); legacy notes lack DIN, JIS, gage lines.
        Dim e = B92(Of SplineExternal)(), i = B92(Of SplineInternal)()
        e.Spline_Gages_EXT = 1 : i.Spline_Gages_INT = 1 ' GO ring and plug
        For Each c As Object In {e, i}
            Dim strNote As String = Note(c), blnE As Boolean = c Is e
            For Each blnLegacy As Boolean In {False, True}
                Dim a As String = If(blnE, e.Annotation.CreateAnnotationStringEXT("", blnLegacy), i.Annotation.CreateAnnotationStringINT("", blnLegacy))
                For Each m As Match In Regex.Matches(a, """([^""]*)""")
                    If m.Length > 4 Then Assert.Contains("| " & UCase(m.Groups(1).Value) & ":", strNote)
                Next
                Assert.Equal(Not blnLegacy, a.Contains("""Tolerance Grade""") And a.Contains("GoNoGo"))
            Next
            Assert.Matches("MEASUREMENT OVER PINS GONOGO: +" & If(blnE, "1.3435", "1.6859"), strNote)
        Next
    End Sub
End Class
