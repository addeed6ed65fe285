' Builds a complete Solid Edge part from a gear, thread, cycloidal or spline definition object
' `S`. The definition first yields a `PartFeaturesALL` feature set `sk`. The function then opens a
' new part document and adds features in a fixed order: base body, one tooth cut, the pattern of
' that cut, hubs, bore, keyway and auxiliary sketches, joined parts, an internal spline bore and a
' bushing. It finishes with a comment, a restored display state and an optional save. `colProf`
' carries the most recently created tooth feature(s) from each cut step to the patterning step, so
' later tooth steps overwrite earlier ones. Every length is multiplied by the scale factor from
' `CadScale` before it reaches the CAD calls.
Imports SolidEdgeFramework
Imports SolidEdgeFrameworkSupport
Imports SolidEdgePart
Imports SolidEdgeGeometry

Partial Module CadRoutines

    ''' <summary>
    ''' Returns False only when no part document can be started; otherwise it returns True, or the
    ''' save result when `strSaveName` is non-empty. `intWorm` selects which `PartCAD` variant of
    ''' `S` produces the feature set.
    ''' </summary>
    Public Function CreatePartInCad(ByVal S As Object, ByVal myAP As AssyPosition, ByVal strSaveName As String, ByVal intWorm As Short) As Boolean
        'S Variable's object type will be based upon input part type.

        Dim strGeneric As String = ""
        Dim partModel As SolidEdgePart.PartDocument
        ' Holds the tooth feature(s) to be patterned. Each tooth step clears it or replaces it, so
        ' only the last tooth step that runs decides what gets patterned.
        Dim colProf As New Collection
        Dim PartType As IPartType

        Dim AID As Object
        Dim dblXs As Double
        Dim dblYs As Double

        Dim objSketch As Object
        Dim objRefAxis As Object
        Dim objExtrude As Object
        Dim sk As PartFeaturesALL

        ' Set per joined part as the absolute tooth offset plus half the component face width. For
        ' example, an offset of -0.5 and a face width of 1 give 1.0.
        Dim dblLoftBoss As Double

        ' The first matching Case wins. `sk` is assigned only inside this Select, so `intWorm`
        ' must match one of the cases for the later `sk` accesses to work. `strGeneric` is later
        ' handed to `ProcessCustomProperty`.
        Select Case intWorm
            Case 0
                sk = S.PartCAD(myAP, False)
                strGeneric = ""
            Case enumPartNumber.GEARNUMBER
                sk = S.PartCADGear(myAP)
                strGeneric = "Gear"
            Case enumPartNumber.Cutter
                sk = S.PartCADhobb
            Case 2
                sk = S.PartCADworm
                strGeneric = "Worm"
            Case PartType.Nut
                sk = CType(S, ACMEScrewThreadSet).PartCADNut
                strGeneric = "Nut"
            Case PartType.Screw
                sk = CType(S, ACMEScrewThreadSet).PartCADScrew
                strGeneric = "Screw"
            Case PartType.CycloidalLobes
                sk = DirectCast(S, CycloidalSet).PartCAD(myAP, False)
                strGeneric = "Lobes"
            Case PartType.CycloidalPins
                sk = DirectCast(S, CycloidalSet).PartCADPins(myAP, False)
                strGeneric = "Pins"
        End Select

        ' Scale from the definition's units to metres. Every sketch coordinate, depth and pattern
        ' radius below is multiplied by it, except the spline bore, which uses its own scale.
        Dim dblSFactor As Double = CadScale(S, CadUnits.ciM)
        Dim intUnits As Integer = S.Units
        Dim objAxis As Object = Nothing

        objCAD = GetCAD()

        ' Both branches make the same call, passing the text of the definition's length units.
        Select Case intWorm
            Case 0
                partModel = StartNewPart(objCAD, S.LengthUnits.ToString)
            Case Else
                partModel = StartNewPart(objCAD, S.LengthUnits.ToString)
        End Select

        ' Nothing can be built without a document, so the function warns the user and stops before
        ' any geometry is attempted.
        If partModel Is Nothing Then
            MessageBox.Show("Cannot start a new part document in CAD. Reducing the number of open CAD documents and try again.", "GearTraxSE", MessageBoxButtons.OK)
            Return False
        End If

        ' The view and rendering are set before modelling begins. `RestoreStates` near the end
        ' returns the display to shaded.
        SetToIsometricView()
        SetToHiddenEdgeRendering()

        'Call the Add X-Axis command to draw the axes of this part.
        objRefAxis = CreateCadAxisAt00(partModel, sk.Pattern.Plane)
        'Draw the base sketch for Extrude and revolve
        If sk.SketchExtrudeBase.SketchCI.Entities IsNot Nothing Then
            ' Base body by extrusion. The resulting feature is stored on `Default1.objBaseModel`
            ' as well as being built here.
            objSketch = DrawSketch(partModel, sk.SketchExtrudeBase.SketchCI.Entities, sk.SketchExtrudeBase.SketchCI.Plane, Nothing, objAxis, sk.SketchExtrudeBase.SketchCI.SketchName, sk.SketchRevolveBase.Axis, dblSFactor, 0, False)
            ' `Depth1` and `Depth2` are the extents on the two sides, scaled by `dblSFactor`.
            ' `intSideSE` chooses the side setting.
            Default1.objBaseModel = ExtrudeSketchCI(partModel, objSketch, False, False, sk.SketchExtrudeBase.Depth1, sk.SketchExtrudeBase.Depth2, dblSFactor, sk.SketchExtrudeBase.Name, sk.SketchExtrudeBase.intSideSE)
        End If
        ' Base body by revolution. The revolve uses `objAxis`, the variable that was passed into
        ' `DrawSketch` just before.
        If sk.SketchRevolveBase.SketchCI.Entities IsNot Nothing Then
            objSketch = DrawSketch(partModel, sk.SketchRevolveBase.SketchCI.Entities, sk.SketchRevolveBase.SketchCI.Plane, Nothing, objAxis, sk.SketchRevolveBase.SketchCI.SketchName, sk.SketchRevolveBase.Axis, dblSFactor, 0, False)
            RevolveSketchCI(partModel, objSketch, objAxis, sk.SketchRevolveBase.Degrees, sk.SketchRevolveBase.Name, sk.SketchRevolveBase.IsCut)
        End If

        'Draw the first extruded tooth in the 3D model
        If sk.SketchExtrudeTooth IsNot Nothing Then
            ' The last `DrawSketch` argument is True only for internal splines and for spurs whose
            ' `External_Internal_Rack` is Internal. It is False for every other part type.
            Dim bolOrigin As Boolean = False
            If TypeOf S Is SplineInternal Then bolOrigin = True
            If TypeOf S Is Spur Then
                If DirectCast(S, Spur).External_Internal_Rack = Spur.ExternalInternalRack.Internal Then
                    bolOrigin = True
                End If
            End If
            objSketch = DrawSketch(partModel, sk.SketchExtrudeTooth.SketchCI.Entities, sk.SketchExtrudeTooth.SketchCI.Plane, Nothing, objAxis, sk.SketchExtrudeTooth.SketchCI.SketchName, Nothing, dblSFactor, 0, bolOrigin)
            If objSketch IsNot Nothing Then
                ' The tooth extrude becomes the single entry in `colProf`, ready for patterning
                ' further down. If the sketch or the extrude comes back Nothing, `colProf` is left
                ' unchanged.
                objExtrude = ExtrudeSketchCI(partModel, objSketch, sk.SketchExtrudeTooth.IsCut, False, sk.SketchExtrudeTooth.Depth1, sk.SketchExtrudeTooth.Depth2, dblSFactor, sk.SketchExtrudeTooth.Name, sk.SketchExtrudeTooth.intSideSE)
                If objExtrude IsNot Nothing Then
                    colProf.Clear()
                    colProf.Add(objExtrude)
                End If
            End If
        End If

        'Cut the Helical Gear Tooth for a Rack
        If sk.HelicalRackTooth.CutName <> "" Then
            ' A helical rack tooth is an extrude on a plane tilted by the helix angle. The step
            ' runs only when `CutName` is non-empty.
            Dim oHelixTooth As HelicalRackCI
            oHelixTooth = sk.HelicalRackTooth

            Dim objRefPlane = Nothing

            ' `Clockwise` selects right-hand tilt and its absence selects left-hand tilt. Both
            ' tilts use the same angle value.
            If oHelixTooth.Clockwise Then
                objRefPlane = CreatePlaneAtAngle(partModel, Nothing, PartFeaturesALL.PlanesCI.Origin, oHelixTooth.dblHelixAngle, HelixDirection.Right_Hand)
            Else 'left hand cut
                objRefPlane = CreatePlaneAtAngle(partModel, Nothing, PartFeaturesALL.PlanesCI.Origin, oHelixTooth.dblHelixAngle, HelixDirection.Left_Hand)
            End If
            Dim oProfSet As Object = DrawSketch(partModel, oHelixTooth.SketchCI.Entities, PartFeaturesALL.PlanesCI.Origin, objRefPlane, Nothing, oHelixTooth.SketchName, Nothing, dblSFactor, 0, False)
            DeactivateSketch(partModel)
            ' Both extents equal `dblHelixDepth`, so the cut spans the same distance on either
            ' side of the tilted plane. The side argument is fixed at 2.
            objExtrude = ExtrudeSketchCI(partModel, oProfSet, oHelixTooth.IsCut, False, oHelixTooth.dblHelixDepth, oHelixTooth.dblHelixDepth, dblSFactor, oHelixTooth.CutName, 2)
            If objExtrude IsNot Nothing Then
                colProf.Clear()
                colProf.Add(objExtrude)
            End If
            oHelixTooth = Nothing
        End If

        'Cut the Helix Gear Tooth
        If sk.HelicalGearTooth.CutName <> "" Then
            Dim oHelixTooth As HelixCI = sk.HelicalGearTooth

            'Create the axis.
            Dim objHelixAxis = Nothing

            ' Reference plane index 2 of the new part is used as the sketch plane for the
            ' revolution axis.
            Dim objRefPlane = partModel.RefPlanes(2)

            Dim oPS = partModel.ProfileSets.Add()
            Dim prof As Object = oPS.Profiles.Add(objRefPlane)

            ' The axis line runs from +offset to -offset along X, scaled. For example, an offset
            ' of 1 with a scale of 0.0254 gives a line from (0.0254, 0) to (-0.0254, 0).
            Dim objAxisLine2D = prof.Lines2d.AddBy2Points(x1:=oHelixTooth.dblPlaneOffset * dblSFactor, Y1:=0, x2:=-oHelixTooth.dblPlaneOffset * dblSFactor, Y2:=0.0)

            Dim objRevolveAxis = prof.SetAxisOfRevolution(lineforaxis:=objAxisLine2D)

            ' The tooth profile is drawn on a plane offset from `StartPlane` by the scaled plane
            ' offset.
            Dim objToothPlane = CreatePlaneAtOffset(partModel, Nothing, oHelixTooth.StartPlane, oHelixTooth.dblPlaneOffset * dblSFactor, True, oHelixTooth.ToothPlaneName)

            Dim oLine As New LineCI
            oLine.Xs = 0
            oLine.Ys = oHelixTooth.dblPlaneOffset * -2
            oLine.Xe = 0
            oLine.Ye = oHelixTooth.dblPlaneOffset * +2

            'Tell the program that we want to cut
            If DirectCast(S, Spur).External_Internal_Rack = Spur.ExternalInternalRack.External Then
                objSketch = DrawSketch(partModel, oHelixTooth.SketchCI.Entities, oHelixTooth.SketchCI.Plane, objToothPlane, Nothing, oHelixTooth.SketchCI.SketchName, Nothing, dblSFactor, 0, False)
            Else
                objSketch = DrawSketch(partModel, oHelixTooth.SketchCI.Entities, oHelixTooth.SketchCI.Plane, objToothPlane, Nothing, oHelixTooth.SketchCI.SketchName, Nothing, dblSFactor, 0, True)
            End If

            ' The helix length passed is twice the plane offset. `CreateHelix` returns a new
            ' collection that replaces `colProf`.
            colProf = CreateHelix(partModel, objSketch, objRevolveAxis, oHelixTooth.dblHelixDiameter, oHelixTooth.dblYc, 1,
                                 oHelixTooth.StartPlane, oHelixTooth.dblPlaneOffset * 2, oHelixTooth.HelixPlane, oHelixTooth.HelixPlaneName,
                                 oHelixTooth.dblWormLead, oHelixTooth.Reversed, oHelixTooth.Clockwise, oHelixTooth.FlipPlaneDirection,
                                 oHelixTooth.SketchName, oHelixTooth.HelixName, objHelixAxis, dblSFactor, 0)
            oHelixTooth = Nothing
        End If

        'Draw the first loft in the 3D model
        Dim LoftOffset(sk.SketchLoftTooth.intSketches - 1, 2) As Double

        ' The loft runs only when the first loft sketch exists. It also needs `intSketches` to
        ' match the number of sketches, because the arrays are sized from it.
        If sk.SketchLoftTooth.Sketch(0) IsNot Nothing Then
            Dim bolOKLoft As Boolean = True
            Dim colProf2 As New Collection

            ' A worm gear whose cut method is Cavity skips the loft entirely. In that case
            ' `colProf` keeps whatever an earlier step put there.
            If intWorm = enumPartNumber.GEARNUMBER And sk.WormWheelCutMethod = PartFeaturesALL.WormWheelCutType.Cavity Then bolOKLoft = False

            If bolOKLoft = True Then
                Dim profLoftArray() As Object = Nothing

                ReDim profLoftArray(sk.SketchLoftTooth.intSketches - 1)

                Dim j As Short
                Dim objAX As Object = Nothing

                'Create dimensional construction geometry
                For j = 0 To sk.SketchLoftTooth.intSketches - 1

                    ' Each loft section sits on one of three planes. It may be a plane through the
                    ' worm axis at the sketch's angle, the Front plane when `dblXc` is zero, or a
                    ' plane offset by `dblXc` from the named offset plane.
                    If sk.SketchLoftTooth.Sketch(j).Plane = PartFeaturesALL.PlanesCI.WormGearToothByWormAxis Then
                        ' The worm axis is created once, lazily, and then reused for every section
                        ' that needs it.
                        If objAX Is Nothing Then
                            objAX = CreateCadAxisAtWorm(partModel, sk.SketchLoftTooth.dblWormAxisDist, dblSFactor)
                        End If

                        Dim objWormAxisPlane As Object = CreatePlaneAtAngle(partModel, objAX, PartFeaturesALL.PlanesCI.Top, sk.SketchLoftTooth.Sketch(j).dblPlaneAngle, HelixDirection.Right_Hand)
                        Dim profL As SolidEdgePart.Profile = DrawSketch(partModel, sk.SketchLoftTooth.Sketch(j).Entities, PartFeaturesALL.PlanesCI.Origin, objWormAxisPlane, objAxis, sk.SketchLoftTooth.Sketch(j).SketchName, Nothing, dblSFactor, 0, False)

                        Dim arrloftOffset(1) As Double
                        ' dblXs and dblYs are declared for the whole function. A profile with
                        ' neither lines nor arcs therefore reuses the previous sketch's point, or
                        ' (0, 0) for the first one.
                        If profL.Lines2d.Count > 0 Then
                            ' The start of the first line, or else the first arc, becomes this
                            ' section's point for `InsertLoftSE`. Lines win when both exist.
                            profL.Lines2d.Item(1).GetStartPoint(dblXs, dblYs)
                        ElseIf profL.Arcs2d.Count > 0 Then
                            profL.Arcs2d.Item(1).GetStartPoint(dblXs, dblYs)
                        End If
                        arrloftOffset(0) = dblXs
                        arrloftOffset(1) = dblYs
                        profLoftArray(j) = arrloftOffset

                        colProf2.Add(profL)
                        DeactivateSketch(partModel)

                    Else

                        ' Rounding to 4 decimals treats tiny offsets as zero. For example, 0.00004
                        ' rounds to 0, so that section is drawn on the Front plane.
                        If Math.Round(sk.SketchLoftTooth.dblXc(j), 4) = 0 Then

                            Dim profL As SolidEdgePart.Profile = DrawSketch(partModel, sk.SketchLoftTooth.Sketch(j).Entities, PartFeaturesALL.PlanesCI.Front, Nothing, objAxis, sk.SketchLoftTooth.Sketch(j).SketchName, Nothing, dblSFactor, 0, False)

                            Dim arrloftOffset(1) As Double
                            If profL.Lines2d.Count > 0 Then
                                profL.Lines2d.Item(1).GetStartPoint(dblXs, dblYs)
                            ElseIf profL.Arcs2d.Count > 0 Then
                                profL.Arcs2d.Item(1).GetStartPoint(dblXs, dblYs)
                            End If
                            arrloftOffset(0) = dblXs
                            arrloftOffset(1) = dblYs
                            profLoftArray(j) = arrloftOffset

                            colProf2.Add(profL)
                        Else

                            Dim strFieldPlane As String = strPlane(partModel, sk.SketchLoftTooth.Offsetplane)
                            Dim FieldPlane As Object = GetPlaneObjectByName(partModel, strFieldPlane)

                            ' Each offset plane is named `ToothPlane` followed by the section
                            ' index, so names stay unique within the loop. `blnPlaneDirection(j)`
                            ' picks the side of the offset.
                            Dim objToothPlane1 As Object = CreatePlaneAtOffset(partModel, FieldPlane, PartFeaturesALL.PlanesCI.Origin, sk.SketchLoftTooth.dblXc(j) * dblSFactor, sk.SketchLoftTooth.blnPlaneDirection(j), "ToothPlane" & j.ToString)

                            Dim profL As SolidEdgePart.Profile = DrawSketch(partModel, sk.SketchLoftTooth.Sketch(j).Entities, PartFeaturesALL.PlanesCI.Origin, objToothPlane1, objAxis, sk.SketchLoftTooth.Sketch(j).SketchName, Nothing, dblSFactor, 0, False)

                            Dim arrloftOffset(1) As Double
                            If profL.Lines2d.Count > 0 Then
                                profL.Lines2d.Item(1).GetStartPoint(dblXs, dblYs)
                            ElseIf profL.Arcs2d.Count > 0 Then
                                profL.Arcs2d.Item(1).GetStartPoint(dblXs, dblYs)
                            End If
                            arrloftOffset(0) = dblXs
                            arrloftOffset(1) = dblYs
                            profLoftArray(j) = arrloftOffset

                            colProf2.Add(profL)
                        End If
                        DeactivateSketch(partModel)
                    End If
                Next

                DeactivateSketch(partModel)

                colProf.Clear()

                ' `colProf2` and `profLoftArray` are filled in the same order as `j`, so each
                ' profile lines up with its start point.
                Dim objLoft = InsertLoftSE(partModel, colProf2, profLoftArray, sk.SketchLoftTooth.Name, sk.SketchLoftTooth.IsCut)

                'Tell the program that I want to add a cut
                colProf.Clear()
                ' After this, the loft alone is what gets patterned.
                colProf.Add(objLoft)
            End If
        End If

        'Sweep the bevel crown rack tooth for a Cone Bevel machine ( Not for Cone Bevel Planing)

        If sk.Sweep.Name <> "" Then
            ' `colProf` is handed to the bevel sweep routine. The step runs only when
            ' `sk.Sweep.Name` is non-empty.
            CreateCompleteBevelToothCut(sk, partModel, dblSFactor, colProf)
        End If

        ' A worm thread is either a helix cut or, failing that, a double-enveloping cut built from
        ' guide curves. At most one of the two runs.
        If sk.WormHelix.HelixName <> "" Then

            'Create a Helix Cut
            Dim oHelixTooth As HelixCI = sk.WormHelix

            'Create the axis.
            Dim objHelixAxis = Nothing

            Dim oLine As New LineCI
            oLine.Xs = 0
            ' The axis line is passed to `DrawSketch` and runs ±2 × the plane offset along Y,
            ' already scaled. For example, an offset of 0.5 at a scale of 0.0254 gives ±0.0254.
            oLine.Ys = oHelixTooth.dblPlaneOffset * -2 * dblSFactor
            oLine.Xe = 0
            oLine.Ye = oHelixTooth.dblPlaneOffset * +2 * dblSFactor

            Dim objRefPlane = partModel.RefPlanes(1)

            Dim oPS = partModel.ProfileSets.Add()
            Dim prof = oPS.Profiles.Add(objRefPlane)

            'Tell the program that we want to cut
            objSketch = DrawSketch(partModel, oHelixTooth.SketchCI.Entities, oHelixTooth.SketchCI.Plane, Nothing, objHelixAxis, oHelixTooth.SketchCI.SketchName, oLine, dblSFactor, 0, False)

            ' The thread count is passed so that a multi-start worm is cut in one helix call. Its
            ' result replaces `colProf`.
            colProf = CreateHelix(partModel, objSketch, objHelixAxis, oHelixTooth.dblHelixDiameter, 0, oHelixTooth.intWormThreads,
                                 oHelixTooth.StartPlane, oHelixTooth.dblPlaneOffset * 2, PartFeaturesALL.PlanesCI.Right, oHelixTooth.HelixPlaneName,
                                 oHelixTooth.dblWormLead, oHelixTooth.Reversed, oHelixTooth.Clockwise, oHelixTooth.FlipPlaneDirection,
                                 oHelixTooth.SketchName, oHelixTooth.HelixName, Nothing, dblSFactor, 2)
            oHelixTooth = Nothing

        ElseIf sk.GuideCurveSet.Name <> "" Then ' This is for all Double Enveloping worms

            ' The double-enveloping routine returns the collection that the pattern step below
            ' will use.
            colProf = CreateDoubleEnvelopingToothCut(objCAD, partModel, sk.GuideCurveSet, dblSFactor, 0)

        End If

        If sk.WormGearHelix.HelixName <> "" Then

            'Create a Helix Cut
            Dim oHelixTooth As HelixCI = sk.WormGearHelix
            Dim obj1 As New Object
            ' The tooth plane is offset from `StartPlane` by `dblYc`, scaled. Here `dblYc` sets
            ' the tooth plane distance rather than being passed to `CreateHelix` as in the helical
            ' gear step.
            Dim objToothPlane = CreatePlaneAtOffset(partModel, Nothing, oHelixTooth.StartPlane, oHelixTooth.dblYc * dblSFactor, True, oHelixTooth.ToothPlaneName)


            'Create the axis.
            Dim objHelixAxis = Nothing
            ' This axis line runs 2.0 units along X and is not multiplied by `dblSFactor`, unlike
            ' the worm helix line above.
            Dim oLine As New LineCI
            oLine.Xs = 0
            oLine.Ys = 0
            oLine.Xe = 2.0
            oLine.Ye = 0

            objSketch = DrawSketch(partModel, oHelixTooth.SketchCI.Entities, oHelixTooth.SketchCI.Plane, objToothPlane, objHelixAxis, oHelixTooth.SketchCI.SketchName, oLine, dblSFactor, 0, False)

            ' When the sketch fails, `colProf` keeps its earlier contents.
            If objSketch IsNot Nothing Then
                'Tell the program that we want to cut
                colProf = CreateHelix(partModel, objSketch, objHelixAxis, oHelixTooth.dblHelixDiameter, 0, oHelixTooth.intWormThreads,
                                 oHelixTooth.StartPlane, oHelixTooth.dblPlaneOffset * 2, PartFeaturesALL.PlanesCI.Right, oHelixTooth.HelixPlaneName,
                                 oHelixTooth.dblWormLead, oHelixTooth.Reversed, oHelixTooth.Clockwise, oHelixTooth.FlipPlaneDirection,
                                 oHelixTooth.SketchName, oHelixTooth.HelixName, Nothing, dblSFactor, 1)
            End If
            oHelixTooth = Nothing

        End If

        ' Patterning and mirroring act only on the features left in `colProf` by the last tooth
        ' step. Pattern failures are reported to the user without stopping the build.
        If colProf IsNot Nothing Then
            If colProf.Count > 0 Then
                Dim str As New Object
                'Create a circular pattern.
                If sk.Pattern.PatternType = EntitiesCI.PatternType.Circular Then
                    Try
                        ' A circular pattern is created only when the repeat increment is at most
                        ' π. Larger increments skip the pattern with no message.
                        If sk.Pattern.RepeatIncrement <= Math.PI Then
                            AID = PatternCircularCI(objCAD, partModel, colProf(1).Name, colProf, "AxisPattern", objRefAxis, sk.Pattern.TeethToPattern, 0, sk.Pattern.RepeatIncrement, sk.Pattern.Name, True, sk.Pattern.dblPatternRadius * dblSFactor)
                        End If
                    Catch ex As Exception
                        MessageBox.Show("The circular pattern could not be created.", "GearTraxSE", MessageBoxButtons.OK)
                    End Try
                ElseIf sk.Pattern.PatternType = EntitiesCI.PatternType.Linear Then
                    Try
                        'Call the linear pattern subroutine.
                        AID = PatternLinearCI(objCAD, partModel, colProf(1).Name, colProf, "", objRefAxis, sk.Pattern.TeethToPattern, sk.Pattern.RepeatIncrement * 0.0254, sk.Pattern.Name)
                    Catch ex As Exception
                        MessageBox.Show("The linear pattern could not be created.", "GearTraxSE", MessageBoxButtons.OK)
                    End Try

                End If

            End If

            'Mirror the gear tooth.
            If sk.MirrorDouble.blnCreate Then
                ' The order matters: the second mirror reflects the feature named `Mirror1`, so it
                ' must run after the first. Both rely on a feature named `TeethCutExtrude`
                ' existing.
                MirrorCI(objCAD, partModel, "TeethCutExtrude", sk.MirrorDouble.Plane1, "Mirror1")
                MirrorCI(objCAD, partModel, "Mirror1", sk.MirrorDouble.Plane2, "Mirror2")
            End If
        End If

        'Draw the first revolved sketch in the 3D model
        objSketch = DrawSketch(partModel, sk.HubRevolve1.SketchCI.Entities, sk.HubRevolve1.SketchCI.Plane, Nothing, objAxis, sk.HubRevolve1.SketchCI.SketchName, sk.SketchRevolveBase.Axis, dblSFactor, 0, False)
        ' `DrawSketch` runs even when the hub has no entities. The revolve needs both a sketch and
        ' a non-Nothing `objAxis`.
        If objSketch IsNot Nothing AndAlso objAxis IsNot Nothing Then
            RevolveSketchCI(partModel, objSketch, objAxis, sk.HubRevolve1.Degrees, sk.HubRevolve1.Name, sk.HubRevolve1.IsCut)
        End If
        'Draw the second revolved sketch in the 3D model
        objSketch = DrawSketch(partModel, sk.HubRevolve2.SketchCI.Entities, sk.HubRevolve2.SketchCI.Plane, Nothing, objAxis, sk.HubRevolve2.SketchCI.SketchName, sk.SketchRevolveBase.Axis, dblSFactor, 0, False)
        If objSketch IsNot Nothing AndAlso objAxis IsNot Nothing Then
            RevolveSketchCI(partModel, objSketch, objAxis, sk.HubRevolve2.Degrees, sk.HubRevolve2.Name, sk.HubRevolve2.IsCut)
        End If
        'Draw the Taper Bore Revolve 
        If sk.TaperBoreRevolve.SketchCI.Entities IsNot Nothing AndAlso sk.TaperBoreRevolve.SketchCI.Entities.Count > 0 Then


            objSketch = DrawSketch(partModel, sk.TaperBoreRevolve.SketchCI.Entities, sk.TaperBoreRevolve.SketchCI.Plane, Nothing, objAxis, sk.TaperBoreRevolve.SketchCI.SketchName, sk.TaperBoreRevolve.Axis, dblSFactor, 0, False)

            If objSketch IsNot Nothing AndAlso objAxis IsNot Nothing Then
                RevolveSketchCI(partModel, objSketch, objAxis, sk.TaperBoreRevolve.Degrees, sk.TaperBoreRevolve.Name, sk.TaperBoreRevolve.IsCut)
            End If
        End If

        'Cut a Keyway m Gear Hub
        If sk.Keyway.SketchCI.Entities IsNot Nothing Then
            If sk.Keyway.SketchCI.Entities.Count > 0 Then
                objSketch = DrawSketch(partModel, sk.Keyway.SketchCI.Entities, sk.Keyway.SketchCI.Plane, Nothing, Nothing, sk.Keyway.SketchCI.SketchName, Nothing, dblSFactor, 0, False)


                ' When both keyway depths are zero, the fourth `ExtrudeSketchCI` argument becomes
                ' True and zero depths are passed. Otherwise the given depths are used.
                If sk.Keyway.Depth1 = 0 And sk.Keyway.Depth2 = 0 Then
                    objExtrude = ExtrudeSketchCI(partModel, objSketch, sk.Keyway.IsCut, True, 0, 0, dblSFactor, sk.Keyway.Name, 1)
                Else
                    objExtrude = ExtrudeSketchCI(partModel, objSketch, sk.Keyway.IsCut, False, sk.Keyway.Depth1, sk.Keyway.Depth2, dblSFactor, sk.Keyway.Name, 1)
                End If
            End If
        End If

        ' The auxiliary sketch is only drawn and then closed; no feature is built from it.
        If sk.AuxiliarySketch.SketchCI.Entities IsNot Nothing Then
            objSketch = DrawSketch(partModel, sk.AuxiliarySketch.SketchCI.Entities, sk.AuxiliarySketch.SketchCI.Plane, Nothing, Nothing, sk.AuxiliarySketch.SketchCI.SketchName, Nothing, dblSFactor, 0, False)
            DeactivateSketch(partModel)
        End If
        ' Custom properties are written for the main definition before any joined parts. Each
        ' joined component then gets its own call inside the loop.
        ProcessCustomProperty(S, partModel, "", strGeneric, "New")
        If sk.colJoinedObjects IsNot Nothing Then

            ' Each joined component builds its own feature set from its `AssyPosition`. Its body,
            ' tooth cut and pattern are added to this same part document.
            For Each objJoinedAP As AssyPosition In sk.colJoinedObjects
                Dim CO As Object = objJoinedAP.objComponent
                Dim sk1 As PartFeaturesALL = CO.PartCAD(objJoinedAP, False)
                objSketch = DrawSketch(partModel, sk1.SketchRevolveBase.SketchCI.Entities, sk1.SketchRevolveBase.SketchCI.Plane, Nothing, objAxis, sk1.SketchRevolveBase.SketchCI.SketchName, sk1.SketchRevolveBase.Axis, dblSFactor, 0, False)
                ' Without an axis, the joined body is extruded symmetrically, half its depth on
                ' each side. For example, a depth of 2 gives 1 each way.
                If objAxis Is Nothing Then
                    Default1.objBaseModel = ExtrudeSketchCI(partModel, objSketch, False, False, sk1.SketchRevolveBase.Depth / 2, sk1.SketchRevolveBase.Depth / 2, dblSFactor, sk1.SketchRevolveBase.Name, 1)
                Else
                    RevolveSketchCI(partModel, objSketch, objAxis, sk1.SketchRevolveBase.Degrees, sk1.SketchRevolveBase.Name, sk1.SketchRevolveBase.IsCut)
                End If
                Dim holdPlane As Object = Nothing
                If sk.SketchExtrudeTooth IsNot Nothing Then
                    If sk1.SketchExtrudeTooth.Offset = 0 Then
                        objSketch = DrawSketch(partModel, sk1.SketchExtrudeTooth.SketchCI.Entities, sk1.SketchExtrudeTooth.SketchCI.Plane, Nothing, objAxis, sk1.SketchExtrudeTooth.SketchCI.SketchName, Nothing, dblSFactor, 0, False)
                    Else
                        Dim strFieldPlane As String = strPlane(partModel, sk1.SketchExtrudeTooth.SketchCI.Plane)
                        Dim FieldPlane As Object = GetPlaneObjectByName(partModel, strFieldPlane)

                        ' The offset plane is named from the component's part name. It points in
                        ' the positive direction only when the offset is positive.
                        holdPlane = CreatePlaneAtOffset(partModel, FieldPlane, PartFeaturesALL.PlanesCI.Origin, sk1.SketchExtrudeTooth.Offset * dblSFactor, sk1.SketchExtrudeTooth.Offset > 0, "OffsetPlane" & sk1.PartName)

                        objSketch = DrawSketch(partModel, sk1.SketchExtrudeTooth.SketchCI.Entities, PartFeaturesALL.PlanesCI.Origin, holdPlane, objAxis, sk1.SketchExtrudeTooth.SketchCI.SketchName, Nothing, dblSFactor, 0, False)
                    End If
                    colProf.Clear()
                    ' `colProf` now holds only the joined component's tooth cut. That cut is
                    ' patterned next, using the component's own pattern settings.
                    colProf.Add(ExtrudeSketchCI(partModel, objSketch, True, False, sk1.SketchExtrudeTooth.Depth1, sk1.SketchExtrudeTooth.Depth2, dblSFactor, sk1.SketchExtrudeTooth.Name, 1))
                End If
                If colProf.Count > 0 Then
                    If sk1.Pattern.PatternType = EntitiesCI.PatternType.Circular Then
                        Try
                            AID = PatternCircularCI(objCAD, partModel, colProf(1).Name, colProf, objRefAxis.Name, objRefAxis, sk1.Pattern.TeethToPattern, sk1.Pattern.TeethToPatternGoNoGoSector, sk1.Pattern.RepeatIncrement, sk1.Pattern.Name, True, sk1.Pattern.dblPatternRadius * dblSFactor)
                        Catch ex As Exception
                            MessageBox.Show("The circular pattern could not be created.", "GearTraxSE", MessageBoxButtons.OK)
                        End Try
                    ElseIf sk1.Pattern.PatternType = EntitiesCI.PatternType.Linear Then
                        ' This linear pattern is not inside a Try block, so an exception here
                        ' leaves the function. The circular branch above reports its failure and
                        ' continues instead.
                        AID = PatternLinearCI(objCAD, partModel, colProf(1).Name, colProf, objRefAxis.Name, objRefAxis, sk1.Pattern.TeethToPattern, sk1.Pattern.RepeatIncrement * 0.0254, sk1.Pattern.Name)
                    End If
                End If
                ' Both mate sides compute the same value.
                If objJoinedAP.intMateType = MateType.Joined_Part_Side_1 Then
                    dblLoftBoss = Math.Abs(sk1.SketchExtrudeTooth.Offset) + CO.dblFaceWidth / 2
                ElseIf objJoinedAP.intMateType = MateType.Joined_Part_Side_2 Then
                    dblLoftBoss = Math.Abs(sk1.SketchExtrudeTooth.Offset) + CO.dblFaceWidth / 2
                End If
                'create an aux sketch
                If sk1.AuxiliarySketch.SketchCI.Entities IsNot Nothing Then
                    ' `holdPlane` is Nothing unless an offset plane was created for this
                    ' component.
                    objSketch = DrawSketch(partModel, sk1.AuxiliarySketch.SketchCI.Entities, PartFeaturesALL.PlanesCI.Origin, holdPlane, Nothing, sk1.AuxiliarySketch.SketchCI.SketchName, Nothing, dblSFactor, 0, False)
                    DeactivateSketch(partModel)
                End If

                ProcessCustomProperty(CO, partModel, "", "", "New")
            Next
        End If
        ' An internal spline used as a bore is cut into this part, using the spline's own feature
        ' set and scale.
        If sk.objBore IsNot Nothing AndAlso TypeOf sk.objBore Is SplineInternal Then

            Dim CO As SplineInternal = sk.objBore
            Dim skB As PartFeaturesALL = CO.PartCAD(myAP, False)
            ' The spline's sketch, extrude depths and pattern radius use the spline's own scale.
            Dim dblSplineSF As Double = CadScale(CO, CadUnits.ciM)
            If skB.SketchExtrudeTooth IsNot Nothing Then
                objSketch = DrawSketch(partModel, skB.SketchExtrudeTooth.SketchCI.Entities, skB.SketchExtrudeTooth.SketchCI.Plane, Nothing, objAxis, skB.SketchExtrudeTooth.SketchCI.SketchName, Nothing, dblSplineSF, 0, True)

                If objSketch IsNot Nothing Then
                    colProf.Clear()
                    colProf.Add(ExtrudeSketchCI(partModel, objSketch, True, True, skB.SketchExtrudeTooth.Depth1, skB.SketchExtrudeTooth.Depth2, dblSplineSF, skB.SketchExtrudeTooth.Name, 2))
                End If

            End If
            If colProf.Count > 0 Then
                If colProf(1) IsNot Nothing Then
                    ' The bore pattern is circular around `objAxis` and passes 0 where the joined
                    ' parts pass their go/no-go sector.
                    AID = PatternCircularCI(objCAD, partModel, colProf(1).Name, colProf, "", objAxis, skB.Pattern.TeethToPattern, 0, skB.Pattern.RepeatIncrement, skB.Pattern.Name, True, skB.Pattern.dblPatternRadius * dblSplineSF)
                End If
            End If
            If skB.AuxiliarySketch.SketchCI.Entities IsNot Nothing Then
                ' The auxiliary sketch here is scaled by the main part's factor, not by the
                ' spline's.
                objSketch = DrawSketch(partModel, skB.AuxiliarySketch.SketchCI.Entities, skB.AuxiliarySketch.SketchCI.Plane, Nothing, Nothing, skB.AuxiliarySketch.SketchCI.SketchName, Nothing, dblSFactor, 0, False)
                DeactivateSketch(partModel)
            End If
        End If
        If sk.colJoinedObjects IsNot Nothing Then
            Dim intJoinedCount As Int32 = sk.colJoinedObjects.Count
        End If

        ' The bushing is skipped for external splines, internal splines and planet carriers. For
        ' every other type, it is built only when its sketch has entities and `objAxis` is set.
        If Not TypeOf S Is SplineExternal And Not TypeOf S Is SplineInternal And Not TypeOf S Is PlanetCarrier Then
            If sk.BushingRevolve.SketchCI.Entities IsNot Nothing AndAlso sk.BushingRevolve.SketchCI.Entities.Count > 0 Then


                objSketch = DrawSketch(partModel, sk.BushingRevolve.SketchCI.Entities, sk.BushingRevolve.SketchCI.Plane, Nothing, objAxis, sk.BushingRevolve.SketchCI.SketchName,
                                      sk.SketchRevolveBase.Axis, dblSFactor, 0, False)


                If objAxis IsNot Nothing Then
                    'Tell the program that I want to add a cut
                    RevolveSketchCI(partModel, objSketch, objAxis, sk.BushingRevolve.Degrees, sk.BushingRevolve.Name, sk.BushingRevolve.IsCut)
                End If
            End If
        End If
        'Add comment to part PropAT
        AddCommentToCADPart(partModel, S, False)

        'restore the wireframe to shaded display
        RestoreStates(objCAD, partModel)
        ' An empty name leaves the part unsaved and reports success. Otherwise the save result
        ' decides the return value.
        If strSaveName <> "" Then
            Return SaveCadPart(partModel, strSaveName)
        Else
            Return True
        End If

    End Function
End Module
