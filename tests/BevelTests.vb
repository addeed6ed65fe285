Imports System.Globalization
Imports System.Text.RegularExpressions

Public Class BevelTests
    ' A custom property of the saved listing.
    Private Shared Function Prop(ByVal s As String, ByVal strName As String) As Double
        Dim m As Match = Regex.Match(s, "(?m)^" & Regex.Escape(strName) & " = (\S+)\r?$")
        Assert.True(m.Success, strName)
        Return CDbl(m.Groups(1).Value)
    End Function

    ' How far the tooth cut turns from toe to heel, degrees, counterclockwise to an observer facing the
    ' teeth: the angle about the axis (CAD +y, toward the apex) of each loft section's first point.
    Private Shared Function TurnToeToHeel(ByVal s As String) As Double
        Dim m As Match = Regex.Match(s, "LoftedCutout ""ToothCut"" .* origins=\[\[(\S+), (\S+)\],.*\[(\S+), (\S+)\]\] ")
        Dim v() As Double = Enumerable.Range(1, 4).Select(Function(i) Double.Parse(m.Groups(i).Value, CultureInfo.InvariantCulture)).ToArray
        ' On planes parallel to Front a sketch (u, v) is CAD (u, y, v); the angle about +y is atan2(−v, u).
        Return (Math.Atan2(-v(3), v(2)) - Math.Atan2(-v(1), v(0))) * 180 / Math.PI
    End Function

    <Fact>
    Public Sub PinionPartHasBlankToothCutPatternAndPairProperties()
        Dim s As String = PartListing(objBevel01, 0)
        Assert.Contains("RevolvedProtrusion ""BevelBlank""", s)
        Assert.Matches("Pattern ""PatternBevel Pinion"" .*refs \[LoftedCutout ""ToothCut""\] circular count=18 ", s)
        Assert.Equal(36.0, Prop(s, "mgNumber of Teeth"))
        ' 18 × 36 teeth, P = 10: tan γ = 18/36, γ = 26.5651°; A0 = D / (2 sin γ) = 2.01246 (Shigley, bevel gearing).
        Assert.Equal(26.5651, Prop(s, "Pitch Angle"), 4)
        Assert.Equal(2.01246, Prop(s, "Outer Cone Distance"), 5)
        Assert.Equal(90.0, Prop(s, "Shaft Angle"), 6)
    End Sub

    <Fact>
    Public Sub DrawingNoteNamesPropertiesThePartCarries()
        Dim strNote As String = objBevel01.Annotation.CreateAnnotationString("X")
        Assert.Contains(CadCase("Pitch Angle:".PadRight(20)) & "X""Pitch Angle""", strNote)
        Dim s As String = PartListing(objBevel01, 0)
        For Each m As Match In Regex.Matches(strNote, "X""([^""]+)""")
            Assert.Matches("(?m)^" & Regex.Escape(m.Groups(1).Value) & " = ", s)
        Next
    End Sub

    <Fact>
    Public Sub PairOnA90DegreeShaftHasGleasonAnglesAndDepths()
        ' Gleason straight bevel system (Shigley Table 15-1, AGMA 2005), 18/36, P = 10: γ = 26.5651°, Γ = 63.4349°;
        ' hk = 2/P, ht = 2.188/P + 0.002 = 0.2208; aG = 0.54/P + 0.46/(P m90²), m90 = 2: 0.0655, aP = 0.1345;
        ' uniform clearance: face angle γ + δG = 30.9778°, root angle γ − δP = 24.1096°, δ = atan(b / A0).
        Dim p As Bevel = objBevel01, g As Bevel = objBevel02
        Assert.Equal(26.5651, p.Angle_Pitch, 4)
        Assert.Equal(63.4349, g.Angle_Pitch, 4)
        Assert.Equal(90.0, p.Angle_Pitch + g.Angle_Pitch, 9)
        Assert.Equal(2.01246, g.Outer_Cone_Distance, 5)
        Assert.Equal(0.2208, p.Whole_Depth, 6)
        Assert.Equal(0.1345, p.Addendum, 6)
        Assert.Equal(0.0655, g.Addendum, 6)
        Assert.Equal(30.9778, p.Angle_Face, 4)
        Assert.Equal(24.1096, p.Angle_Root, 4)
        Assert.Equal(65.8904, g.Angle_Face, 4)
        Assert.Equal(59.0222, g.Angle_Root, 4)
    End Sub

    <Fact>
    Public Sub ShaftAngleOtherThan90SplitsThePitchAnglesAndAddenda()
        Try
            objBevel01.Angles_Sum_of_Pitch = 60
            ' tan γ = sin Σ / (NG/NP + cos Σ): γ = 19.1066°, Γ = 40.8934°, A0 = 2.74955 (Shigley, AGMA 2005);
            ' m90 = √(NG cos γ / (NP cos Γ)) = 1.5811, aG = 0.54/P + 0.46/(P m90²) = 0.0724, aP = 0.1276.
            Assert.Equal(60.0, objBevel02.Angles_Sum_of_Pitch)
            Assert.Equal(19.1066, objBevel01.Angle_Pitch, 4)
            Assert.Equal(40.8934, objBevel02.Angle_Pitch, 4)
            Assert.Equal(2.74955, objBevel01.Outer_Cone_Distance, 5)
            Assert.Equal(2.74955, objBevel02.Outer_Cone_Distance, 5)
            Assert.Equal(0.0724, objBevel02.Addendum, 6)
            Assert.Equal(0.1276, objBevel01.Addendum, 6)
        Finally
            objBevel01.Angles_Sum_of_Pitch = 90
        End Try
    End Sub

    <Fact>
    Public Sub SpiralHandOfTheGearIsOppositeAndTurnsItsTeethTheOtherWay()
        ' AGMA 1012: a left-hand tooth's outer half leans counterclockwise to an observer facing the gear;
        ' the mate of a left-hand gear is right hand.
        Try
            objBevel01.Bevel_Type = Bevel.BevelType.Spiral
            objBevel01.Spiral_Direction = Bevel.SpiralHand.Left_Hand
            Assert.Equal(Bevel.SpiralHand.Right_Hand, objBevel02.Spiral_Direction)
            ' Gleason spiral bevel gear addendum 0.460/P + 0.390/(P m90^2), m90 = 2 for 18 x 36.
            Assert.Equal(0.05575, objBevel02.Addendum, 6)
            Assert.True(TurnToeToHeel(PartListing(objBevel01, 0)) > 10)
            Assert.True(TurnToeToHeel(PartListing(objBevel02, 0)) < -10)
            objBevel02.Spiral_Direction = Bevel.SpiralHand.Left_Hand
            Assert.Equal(Bevel.SpiralHand.Right_Hand, objBevel01.Spiral_Direction)
            Assert.True(TurnToeToHeel(PartListing(objBevel01, 0)) < -10)
        Finally
            objBevel01.Bevel_Type = Bevel.BevelType.Straight
            objBevel01.Spiral_Direction = Bevel.SpiralHand.Left_Hand
        End Try
    End Sub
End Class
