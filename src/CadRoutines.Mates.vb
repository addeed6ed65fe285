' Builds Solid Edge assembly relations and wheel cavity cuts for generated gear parts. Each
' routine finds occurrences in the assembly by name, by file name, or by file name plus instance
' count. It then takes reference planes, axes or faces from their part documents and adds planar
' or gear relations between them. Worm wheel cutting places the hob through
' AddCadWormCutterMatesRev1, steps wheel and hob together and cuts a cavity at each step, then
' numbers the cavities with RenameCavityRev1 and saves the wheel. AddCadFaceGearMates,
' AddCadHelicalToWormMates and AddCadGearMates work on Default1.objCadAssy rather than on their
' objAssy argument, so that assembly must be set before they are called.
Option Strict Off
Option Explicit On
Imports SolidEdgeFramework
Imports SolidEdgeFrameworkSupport
Imports SolidEdgePart
Imports SolidEdgeGeometry
Imports SolidEdgeConstants
Imports SolidEdgeAssembly
Imports SolidEdgeDraft
Imports System.IO



Partial Module CadRoutines

#Region "Mate Routines for Versions up to V2018 10.295 or lower"
    ''' <summary>
    ''' Adds a rotary gear relation between the lobe occurrence and the pin occurrence. Each side
    ''' references the first face of the first body in its part, and the ratio is given as numbers
    ''' of turns, with intPins and intLobes as the two values.
    ''' </summary>
    Public Sub AddCadCycloidalMates(ByVal objAssy As Object, ByVal myCycloid As CycloidalSet, ByVal strLobes As String,
                                    ByVal strPins As String, ByVal intPins As Short, ByVal intLobes As Short, ByVal dblE As Double)

        Dim objAssyDoc As SolidEdgeAssembly.AssemblyDocument = objAssy

        Dim occurLobes As SolidEdgeAssembly.Occurrence = Nothing
        Dim occurPins As SolidEdgeAssembly.Occurrence = Nothing
        Dim objRef1 As SolidEdgeFramework.Reference = Nothing
        Dim objRef2 As SolidEdgeFramework.Reference = Nothing
        Dim objFace1 As SolidEdgeGeometry.Face = Nothing
        Dim objFace2 As SolidEdgeGeometry.Face = Nothing

        'Test mates between faces

        Dim objApp As SolidEdgeFramework.Application
        ' GetCAD attaches to the running instance, or starts one.
        objApp = GetCAD()

        ' The cast of objAssy above is replaced here by the application's active document, so the
        ' active document must be the assembly being mated.
        objAssyDoc = objApp.ActiveDocument

        'Find the lobes and pins in the assembly
        Dim intNumOccurrences As Short

        intNumOccurrences = objAssyDoc.Occurrences.Count

        ' Occurrences are indexed from 1. InStr returns the match position, or 0 when there is
        ' none, and a nonzero value reads as True, so a name such as "Lobe" matches
        ' "CycloidLobe:1". When several names contain the text, the last one in the collection
        ' wins.
        For i As Short = 1 To intNumOccurrences
            Dim objOccurrence As SolidEdgeAssembly.Occurrence = objAssyDoc.Occurrences.Item(i)
            If InStr(objOccurrence.Name, strLobes) Then occurLobes = objAssyDoc.Occurrences.Item(i)
            If InStr(objOccurrence.Name, strPins) Then occurPins = objAssyDoc.Occurrences.Item(i)
        Next

        ' Any failure here is caught and dropped, and the sub returns with no relation and no
        ' report. That covers an occurrence that was not found (still Nothing), a part with no
        ' faces, or a rejected AddGear call.
        Try
            objFace1 = occurLobes.OccurrenceDocument.Models.Item(1).Body.Faces(SolidEdgeConstants.FeatureTopologyQueryTypeConstants.igQueryAll).Item(1)
            objRef1 = objAssyDoc.CreateReference(occurLobes, objFace1)

            objFace2 = occurPins.OccurrenceDocument.Models.Item(1).Body.Faces(SolidEdgeConstants.FeatureTopologyQueryTypeConstants.igQueryAll).Item(1)
            objRef2 = objAssyDoc.CreateReference(occurPins, objFace2)

            objAssyDoc.Relations3d.AddGear(objRef1, objRef2,
                                      SolidEdgeAssembly.Relation3dGearTypeConstants.igRelation3dGearTypeRotaryRotary,
                                      SolidEdgeAssembly.Relation3dGearRatioTypeConstants.igRelation3dGearRatioTypeNumberOfTurns,
                                      intPins, intLobes)

        Catch ex As Exception
        End Try

    End Sub

    Public Sub AddCadAcmeNutMates(ByVal objAssy As Object, ByVal ACME As ACMEScrewThreadSet, ByVal strScrew As String,
                            ByVal strNut As String)

        'Updated November 11, 2016
    End Sub

    ''' <summary>
    ''' Cuts the worm wheel's teeth. The hob is placed and set back, both parts are turned in small
    ''' matching steps, and the wheel takes one cavity per step. The wheel file is then saved with
    ''' its cavities renamed in cut order.
    ''' </summary>
    Public Sub CavityCutTheWheelRev1(ByVal objAssy As Object, ByVal dblCDMeters As Double,
                              ByVal dblPitchDiameterMeters As Double,
                              ByVal intNumberOfCuts As Short,
                              ByVal dblWheelLeadMeters As Double,
                              ByVal WheelName As String, ByVal CutterName As String,
                              ByVal intTeeth As Short,
                              ByVal intThreads As Short,
                              ByVal myTweek As Double, ByVal Direction As WormGearSet.Direction)

        Dim objDraw As SolidEdgeDraft.DraftDocument
        frmGearTrax.DrawStatusText("Cavity cutting the wheel")

        Dim objAssyDoc As SolidEdgeAssembly.AssemblyDocument = objAssy

        ' The roll runs the wheel lead along the pitch circle, so the hob starts half of it back.
        AddCadWormCutterMatesRev1(objAssy, dblPitchDiameterMeters, dblCDMeters, -dblWheelLeadMeters / 2, CutterName, 1, Direction)

        ' Occurrences are matched on the exact file name plus the part extension, and the last
        ' match wins. The comparison is case-sensitive because no Option Compare is set.
        Dim occWheel As SolidEdgeAssembly.Occurrence = Nothing
        Dim occCutter As SolidEdgeAssembly.Occurrence = Nothing
        For Each objOcc As SolidEdgeAssembly.Occurrence In objAssyDoc.Occurrences
            Dim strFile As String = New FileInfo(objOcc.OccurrenceFileName).Name
            If strFile = WheelName & Default1.strPartExtension Then occWheel = objOcc
            If strFile = CutterName & Default1.strPartExtension Then occCutter = objOcc
        Next
        ' If either part is missing, the sub leaves without cutting. The hob placed by the call
        ' above stays in the assembly.
        If occWheel Is Nothing Or occCutter Is Nothing Then Exit Sub

        Dim objWheel As SolidEdgePart.PartDocument = occWheel.OccurrenceDocument
        ' Each step turns the wheel (about the assembly's z) by its share of the roll, and the hob (about
        ' its axis along x at -dblCDMeters) by that times teeth over threads, the way that carries its
        ' thread along with the wheel's pitch circle: against the wheel for a right hand hob.
        Dim dblWheelStep As Double = dblWheelLeadMeters / (dblPitchDiameterMeters / 2) / intNumberOfCuts
        Dim dblHobStep As Double = dblWheelStep * intTeeth / intThreads
        If Direction = WormGearSet.Direction.Right_Hand Then dblHobStep = -dblHobStep

        ' myTweek turns the hob (degrees) before the first cut, to set its thread against the blank.
        occCutter.Rotate(0, -dblCDMeters, 0, 1, -dblCDMeters, 0, myTweek * Math.PI / 180)
        ' Each pass turns both parts before cutting, so the first cavity lies one step past the
        ' start position, and the cavity count equals intNumberOfCuts. With the wheel first turned
        ' back 0.2 rad in the example above, the cuts fall at -0.18, -0.16, … up to +0.2 rad.
        For intCut As Short = 1 To intNumberOfCuts
            occWheel.Rotate(0, 0, 0, 0, 0, 1, dblWheelStep)
            occCutter.Rotate(0, -dblCDMeters, 0, 1, -dblCDMeters, 0, dblHobStep)
            ' The cavity is added to the wheel's first model, with the hob occurrence as the
            ' cutting body at its current pose.
            objWheel.Models.Item(1).Cavities.Add(occCutter, occWheel)
        Next

        ' Renaming runs only after all cuts, so the numbers follow the order of the cuts.
        RenameCavityRev1(objWheel)
        ' The part is saved to the file the occurrence was loaded from, so the cuts persist in the
        ' wheel's own file.
        SaveCadPart(objWheel, occWheel.OccurrenceFileName)

    End Sub

    ''' <summary>Names the part's cavity cuts ToothCavity1, ToothCavity2, … in the order cut; returns how many.</summary>
    Public Function RenameCavityRev1(ByVal objPart As Object)

        ' Only the first model's cavities are counted and named.
        Dim objCavities As SolidEdgePart.Cavities = objPart.Models.Item(1).Cavities
        For i As Integer = 1 To objCavities.Count
            ' Numbering restarts at 1 on every call, so any cavities already there are renamed
            ' along with the new ones. With no cavities, the loop is skipped and 0 is returned.
            objCavities.Item(i).Name = "ToothCavity" & i
        Next
        Return objCavities.Count

    End Function
    ''' <summary>
    ''' Places the hob from its file (saved by CreateAdvanceWormGearRev1 as "\" & strCutter) with its axis
    ''' along the assembly's x, dblCDMeters from the wheel's axis on the side of the wheel's throat, and
    ''' dblBaseLineDistMeters along its axis; holds it on the wheel's mid plane instead of its ground, and
    ''' turns the wheel (the first occurrence) back as far round its pitch circle as the hob is set back.
    ''' </summary>
    Public Sub AddCadWormCutterMatesRev1(ByVal objAssy As Object, ByVal dblPitchDiaMeters As Double, ByVal dblCDMeters As Double,
                                         ByVal dblBaseLineDistMeters As Double, ByVal strCutter As String, ByVal intInstance As Short,
                                            ByVal Direction As WormGearSet.Direction)

        Dim objAssyDoc As SolidEdgeAssembly.AssemblyDocument = objAssy
        ' These six-element arrays (indexes 0 to 5) go to AddPlanar as its constraint arrays and
        ' are left at zero.
        Dim dblPreConsts(5) As Double
        Dim dblPostConsts(5) As Double

        AddToAssemblyComponentSE(GetCAD(), objAssyDoc, "\" & strCutter & Default1.strPartExtension, "Default", dblBaseLineDistMeters, -dblCDMeters, 0, 0, Math.PI / 2, 0, 0, "Z"c)
        ' UnfixPartCad deletes whatever ground relation is last in the collection. It must
        ' therefore run straight after the component is added, while that component's ground is
        ' still the last relation.
        UnfixPartCad(objAssyDoc, strCutter)

        ' The wheel is taken to be the first occurrence in the assembly.
        Dim objWheel As SolidEdgeAssembly.Occurrence = objAssyDoc.Occurrences.Item(1)
        Dim objCutter As SolidEdgeAssembly.Occurrence = Nothing
        ' Counts occurrences of the cutter file in collection order and stops at number
        ' intInstance. If intInstance is 0 or larger than the number of copies, no cutter is
        ' chosen.
        Dim intFound As Short = 0
        For Each objOcc As SolidEdgeAssembly.Occurrence In objAssyDoc.Occurrences
            If New FileInfo(objOcc.OccurrenceFileName).Name = strCutter & Default1.strPartExtension Then
                intFound += 1
                If intFound = intInstance Then
                    objCutter = objOcc
                    Exit For
                End If
            End If
        Next
        ' Without a cutter, neither the planar relation nor the wheel rotation is applied.
        If objCutter Is Nothing Then Exit Sub

        ' The wheel's Front plane is its mid plane; the hob's Right plane holds its axis.
        Dim objReference1 As Object = objAssyDoc.CreateReference(objWheel, objWheel.OccurrenceDocument.RefPlanes.Item(3))
        Dim objReference2 As Object = objAssyDoc.CreateReference(objCutter, objCutter.OccurrenceDocument.RefPlanes.Item(2))
        ' The plane relation holds the hob's axis plane on the wheel's mid plane while leaving the
        ' hob free to turn about its axis.
        objAssyDoc.Relations3d.AddPlanar(objReference1, objReference2, True, dblPreConsts, dblPostConsts)

        ' Turns the wheel about the assembly z axis by the arc length over the pitch radius.
        ' Example: a base line of -0.005 m on a 0.05 m pitch diameter gives -0.005 / 0.025 = -0.2
        ' rad, the same sense as the hob offset.
        objWheel.Rotate(0, 0, 0, 0, 0, 1, dblBaseLineDistMeters / (dblPitchDiaMeters / 2))

    End Sub


    Public Sub AddCadWormCutterMates(ByVal objAssy As Object, ByVal dblPitchDia As Double, ByVal dblCDMeters As Double,
                                     ByVal dblStartHob As Double, ByVal strWheel As String,
                                        ByVal strCutter As String, ByVal Direction As WormGearSet.Direction)

    End Sub
    Public Sub AddCadRackToGearMates(ByVal objAssy As Object, ByVal dblPitchDia As Double, ByVal dblCD As Double,
                                     ByVal PlaneDistanceMeters As Double, ByVal dblHalfPitch As Double, ByVal strRack As String,
                                            ByVal strPinion As String, ByVal strArcName As String)

        frmGearTrax.DrawStatusText("Adding rack mates")

    End Sub

    Public Sub AddCadBevelGearMates(ByVal objAssy As Object, ByVal intTeeth1 As Integer, ByVal intTeeth2 As Integer,
                                    ByVal dblPitchAngle As Double, ByVal strPart1 As String, ByVal strPart2 As String,
                                    ByVal strTrailer1 As String, ByVal strTrailer2 As String)

    End Sub

    Public Sub AddCadMateToOrigin(ByVal objAssy As Object, ByVal objPart As Object, ByVal strGearName As String,
                                  ByVal strTrailer1 As String, ByVal PlaneDistanceMeters As Double)

        '### Added PlaneDistance to offset fixed point for gear spacer boss- 11-28-09

        frmGearTrax.DrawStatusText("Adding mates")

    End Sub

    Public Sub AddCadSimpleGearMate(ByVal objAssy As Object, ByVal dblTeeth1 As Double, ByVal dblTeeth2 As Double, ByVal PlaneDistanceMeters As Double,
                                    ByVal strPart1 As String, ByVal strTrailer1 As String, ByVal strPart2 As String, ByVal strTrailer2 As String,
                                    ByVal blnFlipGearDir As Boolean)

        '##### Revised mate naming to accomodate other names that could be assembled


        frmGearTrax.DrawStatusText("Adding gear mates")

    End Sub

    Public Sub AddCadSimpleGearZMate(ByVal objAssy As Object, ByVal dblTeeth1 As Double, ByVal dblTeeth2 As Double, ByVal PlaneDistanceMeters As Double,
                                     ByVal strPart1 As String, ByVal strTrailer1 As String, ByVal strPart2 As String, ByVal strTrailer2 As String,
                                     ByVal blnFlipGearDir As Boolean)

        '##### Revised mate naming to accomodate other names that could be assembled

    End Sub

    ''' <summary>
    ''' Finds the given instance of each part and holds their third reference planes together with a
    ''' planar relation. It then takes each part's first axis and the first cylindrical side face of
    ''' its first revolved protrusion.
    ''' </summary>
    Public Sub AddCadFaceGearMates(ByVal objAssy As Object, ByVal dblTeeth1 As Double, ByVal dblTeeth2 As Double, ByVal XDistanceMeters As Double,
                                   ByVal YDistanceMeters As Double, ByVal PlaneDistanceMeters As Double, ByVal sngRotationRAD As Single,
                                   ByVal strPart1 As String, ByVal intInstance1 As Short, ByVal strPart2 As String,
                                   ByVal intInstance2 As Short, ByVal strAssyName As String)


        ' The assembly comes from Default1.objCadAssy, not from objAssy.
        Dim objAssyDoc As SolidEdgeAssembly.AssemblyDocument = Default1.objCadAssy
        Dim objRelations3d As SolidEdgeAssembly.Relations3d = objAssyDoc.Relations3d
        Dim objOccurrences As SolidEdgeAssembly.Occurrences = objAssyDoc.Occurrences

        Dim objOccurrence1 As SolidEdgeAssembly.Occurrence = Nothing
        Dim objOccurrence2 As SolidEdgeAssembly.Occurrence = Nothing

        Dim intInstance As Short = 1
        Dim dblPreConsts(5) As Double
        Dim dblPostConsts(5) As Double
        Dim blnIsPart1Found As Boolean
        Dim blnIsPart2Found As Boolean

        ' The loop uses a control variable declared outside it. When no match ends the loop early,
        ' that variable keeps the last occurrence visited rather than Nothing, so the found flag,
        ' not the variable, decides whether to go on.
        For Each objOccurrence1 In objOccurrences

            Dim strName As String = objOccurrence1.OccurrenceFileName
            ' The name is compared with a literal ".par" extension. intInstance counts matching
            ' files: with intInstance1 = 2, the first match raises the count to 2 and the second
            ' match is taken. A value of 0 or less never matches.
            If New FileInfo(strName).Name = strPart1 & ".par" Then
                If intInstance = intInstance1 Then
                    blnIsPart1Found = True
                    Exit For

                Else
                    intInstance += 1
                End If
            End If
        Next

        ' The counter is reset so part 2's copies are counted on their own. If both names are the
        ' same, the two instance numbers pick different copies of the same file.
        intInstance = 1

        For Each objOccurrence2 In objOccurrences
            Dim strName As String = objOccurrence2.OccurrenceFileName

            If New FileInfo(strName).Name = strPart2 & ".par" Then
                If intInstance = intInstance2 Then
                    blnIsPart2Found = True
                    Exit For

                Else
                    intInstance += 1
                End If
            End If
        Next

        ' Nothing is added unless both parts were found.
        If blnIsPart1Found = True And blnIsPart2Found = True Then
            Dim objPartDoc1 As SolidEdgePart.PartDocument = objOccurrence1.OccurrenceDocument
            Dim objPartDoc2 As SolidEdgePart.PartDocument = objOccurrence2.OccurrenceDocument

            'Find the mating pair of refplanes
            Dim objReference1 As Object = objAssyDoc.CreateReference(objOccurrence1, objPartDoc1.RefPlanes.Item(3))
            ' The third reference plane of each part is paired. With False passed, AddPlanar is
            ' given the opposite setting to the one used for the hob in AddCadWormCutterMatesRev1.
            Dim objReference2 As Object = objAssyDoc.CreateReference(objOccurrence2, objPartDoc2.RefPlanes.Item(3))

            'Make the planar mate

            objAssyDoc.Relations3d.AddPlanar(objReference1, objReference2, False, dblPreConsts, dblPostConsts)

            'Now add a face mate between the gears
            Dim objFaces As SolidEdgeGeometry.Faces
            Dim objFace As SolidEdgeGeometry.Face
            Dim objFace1 As SolidEdgeGeometry.Face = Nothing
            Dim objRefAxis1 As SolidEdgePart.RefAxis
            Dim objRefAxis2 As SolidEdgePart.RefAxis
            Dim objFace2 As SolidEdgeGeometry.Face

            ' Item(1) raises an error if the first model has no revolved protrusion. Nothing here
            ' catches it, so the error reaches the caller after the planar relation has been
            ' added.
            objFaces = objPartDoc1.Models.Item(1).RevolvedProtrusions.Item(1).SideFaces

            objRefAxis1 = objPartDoc1.RefAxes.Item(1)
            Dim objAxisReference1 As Object = objAssyDoc.CreateReference(objOccurrence1, objRefAxis1)
            objRefAxis2 = objPartDoc2.RefAxes.Item(1)
            Dim objAxisReference2 As Object = objAssyDoc.CreateReference(objOccurrence2, objRefAxis2)

            ' Side faces are scanned in collection order, and the first face whose geometry is a
            ' cylinder is kept.
            For Each objFace In objFaces
                If objFace.Geometry.Type = GNTTypePropertyConstants.igCylinder Then
                    objFace1 = objFace
                    Exit For
                End If
            Next

            Dim objExtPart2 As SolidEdgePart.RevolvedProtrusion = objPartDoc2.Models.Item(1).RevolvedProtrusions.Item(1)

            objFace2 = Nothing
            objFaces = objExtPart2.SideFaces

            For Each objFace In objFaces
                If objFace.Geometry.Type = GNTTypePropertyConstants.igCylinder Then
                    objFace2 = objFace
                    Exit For
                End If
            Next

        End If

    End Sub

    ''' <summary>
    ''' Follows the same search-and-plane pattern as AddCadFaceGearMates. It finds each part's
    ''' instance by file name, holds their third planes together, and picks each part's first axis
    ''' and first cylindrical side face.
    ''' </summary>
    Public Sub AddCadHelicalToWormMates(ByVal objAssy As Object, ByVal dblTeeth1 As Double, ByVal dblTeeth2 As Double, ByVal CenterDistanceMeters As Double,
                                        ByVal sngRotationRAD As Single, ByVal strPart1 As String, ByVal intInstance1 As Short,
                                        ByVal strPart2 As String, ByVal intInstance2 As Short, ByVal strJoinedPart As String, ByVal strAssyName As String, ByVal blnFlipGearMate As Boolean)

        frmGearTrax.DrawStatusText("Adding worm mates")

        ' Works on Default1.objCadAssy, not on objAssy.
        Dim objAssyDoc As SolidEdgeAssembly.AssemblyDocument = Default1.objCadAssy
        Dim objRelations3d As SolidEdgeAssembly.Relations3d = objAssyDoc.Relations3d
        Dim objOccurrences As SolidEdgeAssembly.Occurrences = objAssyDoc.Occurrences

        Dim objOccurrence1 As SolidEdgeAssembly.Occurrence = Nothing
        Dim objOccurrence2 As SolidEdgeAssembly.Occurrence = Nothing

        Dim intInstance As Short = 1
        Dim dblPreConsts(5) As Double
        Dim dblPostConsts(5) As Double
        Dim blnIsPart1Found As Boolean
        Dim blnIsPart2Found As Boolean

        For Each objOccurrence1 In objOccurrences

            Dim strName As String = objOccurrence1.OccurrenceFileName
            If New FileInfo(strName).Name = strPart1 & ".par" Then
                If intInstance = intInstance1 Then
                    blnIsPart1Found = True
                    Exit For

                Else
                    intInstance += 1
                End If
            End If
        Next


        ' The counter is reset so part 2's copies are counted separately from part 1's.
        intInstance = 1

        For Each objOccurrence2 In objOccurrences
            Dim strName As String = objOccurrence2.OccurrenceFileName
            If New FileInfo(strName).Name = strPart2 & ".par" Then

                If intInstance = intInstance2 Then
                    blnIsPart2Found = True
                    Exit For

                Else
                    intInstance += 1
                End If
            End If
        Next

        If blnIsPart1Found = True And blnIsPart2Found = True Then
            Dim objPartDoc1 As SolidEdgePart.PartDocument = objOccurrence1.OccurrenceDocument
            Dim objPartDoc2 As SolidEdgePart.PartDocument = objOccurrence2.OccurrenceDocument

            'Find the mating pair of refplanes
            Dim objReference1 As Object = objAssyDoc.CreateReference(objOccurrence1, objPartDoc1.RefPlanes.Item(3))
            Dim objReference2 As Object = objAssyDoc.CreateReference(objOccurrence2, objPartDoc2.RefPlanes.Item(3))

            'Make the planar mate

            objAssyDoc.Relations3d.AddPlanar(objReference1, objReference2, False, dblPreConsts, dblPostConsts)

            'Now add a face mate between the pinion and worm

            Dim objFaces As SolidEdgeGeometry.Faces
            Dim objFace As SolidEdgeGeometry.Face
            Dim objFace1 As SolidEdgeGeometry.Face = Nothing
            Dim objRefAxis1 As SolidEdgePart.RefAxis
            Dim objRefAxis2 As SolidEdgePart.RefAxis
            Dim objFace2 As SolidEdgeGeometry.Face

            ' Raises an uncaught error if part 1's first model has no revolved protrusion.
            objFaces = objPartDoc1.Models.Item(1).RevolvedProtrusions.Item(1).SideFaces

            objRefAxis1 = objPartDoc1.RefAxes.Item(1)
            Dim objAxisReference1 As Object = objAssyDoc.CreateReference(objOccurrence1, objRefAxis1)
            objRefAxis2 = objPartDoc2.RefAxes.Item(1)
            Dim objAxisReference2 As Object = objAssyDoc.CreateReference(objOccurrence2, objRefAxis2)

            For Each objFace In objFaces
                If objFace.Geometry.Type = GNTTypePropertyConstants.igCylinder Then
                    objFace1 = objFace
                    Exit For
                End If
            Next

            Dim objExtPart2 As SolidEdgePart.RevolvedProtrusion = objPartDoc2.Models.Item(1).RevolvedProtrusions.Item(1)

            objFace2 = Nothing
            objFaces = objExtPart2.SideFaces

            For Each objFace In objFaces
                If objFace.Geometry.Type = GNTTypePropertyConstants.igCylinder Then
                    objFace2 = objFace
                    Exit For
                End If
            Next


        End If

    End Sub




    ''' <summary>
    ''' Finds both parts, holds their third reference planes together, and, when both parts show a
    ''' cylindrical side face, links their first axes with a rotary gear relation based on their
    ''' teeth counts.
    ''' </summary>
    Public Sub AddCadGearMates(ByVal objAssy As Object, ByVal dblTeeth1 As Double, ByVal dblTeeth2 As Double, ByVal XDistanceMeters As Double,
                                        ByVal YDistanceMeters As Double, ByVal PlaneDistanceMeters As Double, ByVal sngRotationRAD As Single, ByVal strPart1 As String, ByVal intInstance1 As Short,
                                        ByVal strPart2 As String, ByVal intInstance2 As Short, ByVal strJoinedPart As String, ByVal strAssyName As String)

        'Add the gear mates

        frmGearTrax.DrawStatusText("Adding gear mates")


        ' Like the other teeth-based routines, this one reads the assembly from
        ' Default1.objCadAssy.
        Dim objAssyDoc As SolidEdgeAssembly.AssemblyDocument = Default1.objCadAssy
        Dim objRelations3d As SolidEdgeAssembly.Relations3d = objAssyDoc.Relations3d
        Dim objOccurrences As SolidEdgeAssembly.Occurrences = objAssyDoc.Occurrences

        Dim objOccurrence1 As SolidEdgeAssembly.Occurrence = Nothing
        Dim objOccurrence2 As SolidEdgeAssembly.Occurrence = Nothing

        Dim intInstance As Short = 1
        Dim dblPreConsts(5) As Double
        Dim dblPostConsts(5) As Double
        Dim blnIsPart1Found As Boolean
        Dim blnIsPart2Found As Boolean

        ' Instance counting works as in AddCadFaceGearMates. The flags, not the loop variables,
        ' show whether a part was found.
        For Each objOccurrence1 In objOccurrences

            Dim strName As String = objOccurrence1.OccurrenceFileName
            If New FileInfo(strName).Name = strPart1 & ".par" Then
                If intInstance = intInstance1 Then
                    blnIsPart1Found = True
                    Exit For

                Else
                    intInstance += 1
                End If
            End If
        Next


        ' The count starts again at 1 for part 2.
        intInstance = 1

        For Each objOccurrence2 In objOccurrences
            Dim strName As String = objOccurrence2.OccurrenceFileName
            If New FileInfo(strName).Name = strPart2 & ".par" Then

                If intInstance = intInstance2 Then
                    blnIsPart2Found = True
                    Exit For

                Else
                    intInstance += 1
                End If
            End If
        Next

        ' Both flags are required, so no relation is made when either part is missing.
        If blnIsPart1Found = True And blnIsPart2Found = True Then
            Dim objPartDoc1 As SolidEdgePart.PartDocument = objOccurrence1.OccurrenceDocument
            Dim objPartDoc2 As SolidEdgePart.PartDocument = objOccurrence2.OccurrenceDocument

            'Find the mating pair of refplanes
            Dim objReference1 As Object = objAssyDoc.CreateReference(objOccurrence1, objPartDoc1.RefPlanes.Item(3))
            Dim objReference2 As Object = objAssyDoc.CreateReference(objOccurrence2, objPartDoc2.RefPlanes.Item(3))

            'Make the planar mate

            objAssyDoc.Relations3d.AddPlanar(objReference1, objReference2, False, dblPreConsts, dblPostConsts)

            'Now add a face mate between the gears

            Dim resultExt1 As SolidEdgePart.RevolvedProtrusions
            Dim resultExt1_1 As SolidEdgePart.RevolvedProtrusion

            resultExt1 = objPartDoc1.Models.Item(1).RevolvedProtrusions

            ' If part 1 has no revolved protrusion, the sub leaves here. The planar relation added
            ' above stays, but no gear relation is made.
            Try
                resultExt1_1 = resultExt1.Item(1)
            Catch ex As Exception 'Not sure why the following command has worked reliably for some versions but not others
                Exit Sub
            End Try

            Dim objFaces As SolidEdgeGeometry.Faces
            Dim objFace As SolidEdgeGeometry.Face
            Dim objGearCircle As SolidEdgeGeometry.Face = Nothing
            Dim objRefAxis1 As SolidEdgePart.RefAxis
            Dim objRefAxis2 As SolidEdgePart.RefAxis
            Dim objFace2 As SolidEdgeGeometry.Face

            objFaces = resultExt1_1.SideFaces

            ' The gear relation is built on these axes. The cylindrical faces found below only
            ' decide whether it is added.
            objRefAxis1 = objPartDoc1.RefAxes.Item(1)
            Dim objAxisReference1 As Object = objAssyDoc.CreateReference(objOccurrence1, objRefAxis1)
            objRefAxis2 = objPartDoc2.RefAxes.Item(1)
            Dim objAxisReference2 As Object = objAssyDoc.CreateReference(objOccurrence2, objRefAxis2)

            ' Takes part 1's first cylindrical side face, in collection order.
            For Each objFace In objFaces

                If objFace.Geometry.Type = GNTTypePropertyConstants.igCylinder Then
                    objGearCircle = objFace
                    Exit For
                End If

            Next

            'Then find the pinion circle

            Dim objExtPart2 As SolidEdgePart.RevolvedProtrusion = objPartDoc2.Models.Item(1).RevolvedProtrusions.Item(1)

            objFace2 = Nothing
            ' Part 2's revolved protrusion is not guarded the way part 1's is, so a missing one
            ' raises an error to the caller.
            objFaces = objExtPart2.SideFaces

            For Each objFace In objFaces

                If objFace.Geometry.Type = GNTTypePropertyConstants.igCylinder Then
                    objFace2 = objFace
                    Exit For
                End If

            Next

            ' Both faces must have been found. If either part has no cylindrical side face, the
            ' gear relation is skipped.
            If Not objGearCircle Is Nothing And Not objFace2 Is Nothing Then

                Dim objGearMate As SolidEdgeAssembly.GearRelation3d
                ' The teeth counts go in as the two ratio values in part 1, part 2 order. Unlike
                ' AddCadCycloidalMates, this call gives the ratio as numbers of teeth.
                objGearMate = objRelations3d.AddGear(objAxisReference1, objAxisReference2, SolidEdgeAssembly.Relation3dGearTypeConstants.igRelation3dGearTypeRotaryRotary, SolidEdgeAssembly.Relation3dGearRatioTypeConstants.igRelation3dGearRatioTypeNumberOfTeeth, dblTeeth1, dblTeeth2)

                ' AddGear may return Nothing, so FixedRotate is set only on a relation that
                ' exists.
                If Not objGearMate Is Nothing Then
                    Try
                        ' If setting FixedRotate fails, the exception is discarded and the
                        ' relation stays as created.
                        objGearMate.FixedRotate = False
                    Catch ex As Exception
                    End Try

                End If

            End If
        End If
    End Sub

    Public Sub AddCadCycloidMates(ByVal objAssy As Object, ByVal dblTeeth1 As Double, ByVal dblTeeth2 As Double, ByVal CenterDistanceMeters As Double,
                                        ByVal PlaneDistanceMeters As Double, ByVal strPart1 As String, ByVal strTrailer1 As String, ByVal strPart2 As String,
                                        ByVal strCarrier As String, ByVal strTrailer2 As String)

    End Sub

    ''' <summary>
    ''' Places the carrier plate through AddToAssemblyComponentSE and returns what that call
    ''' returns. X is kept while Y and Z are negated, all scaled by dblCadScaling, with no rotation.
    ''' Example: (10, 5, 2) at 0.001 scaling goes in as (0.01, -0.005, -0.002).
    ''' </summary>
    Public Function AddCarrierPlate(ByVal objCad As Object, ByVal objCadAssy As Object, ByVal myAP As AssyPosition, ByVal objPC As PlanetCarrier, ByVal myInstance As Integer, ByVal dblCadScaling As Double, ByRef strPathNameExt As String)

        AddCarrierPlate = AddToAssemblyComponentSE(objCad, objCadAssy, strPathNameExt, "Default", myAP.dblX * dblCadScaling, -myAP.dblY * dblCadScaling, -myAP.dblZ * dblCadScaling,
            0, 0, 0, 0, "Z")

    End Function

    Public Sub AddCadPlanet1ToCarrierMate(ByVal objAssy As Object, ByVal PlaneDistanceMeters As Double, ByVal apPlanet1 As AssyPosition,
                                      ByVal strTrailer1 As String, ByVal apCarrier As AssyPosition, ByVal strTrailer3 As String)

        '######## This sub is no longer used in GearTrax V5 with more sophisticated plate-planet mate approach

        Exit Sub

    End Sub

    Public Sub AddCadPlanetToCarrierGearMate(ByVal objAssy As Object, ByVal dblTeeth1 As Double, ByVal dblTeeth2 As Double,
            ByVal intPlanet As Integer, ByVal intNumOfPlanets As Integer, ByVal sngPreRotate As Single,
            ByVal XDistanceMeters As Double, ByVal YDistanceMeters As Double,
            ByVal PlaneDistanceMeters As Double, ByVal strPart1 As String, ByVal strTrailer1 As String,
            ByVal strSun As String, ByVal strTrailer2 As String, ByVal strCarrier As String,
            ByVal strTrailer3 As String, ByRef sngReturnAngle As Single, ByVal isRing As Boolean)


        '###### This sub is no longer used with GearTrax version 5 and its planet mate approach
        Exit Sub

    End Sub

    Public Sub AddCadPlanetToCarrierPlanetShaftMate(ByVal objAssy As Object,
                                                                              ByVal intPlanet As Integer, ByVal PlaneDistanceMeters As Double,
                                                                              ByVal strPlanetNew As String,
                                                                              ByVal strTrailer1 As String, ByVal strPlanet As String, ByVal strTrailer2 As String,
                                                                              ByVal strCarrier As String)

        Exit Sub
    End Sub

    Public Sub AddCadGearFixedMates(ByVal objAssy As Object, ByVal strPart1 As String, ByVal strTrailer1 As String)


    End Sub

    Public Sub AddCadRingGearFixedMatesFig10(ByVal objAssy As Object, ByVal dblTeeth1 As Double, ByVal dblTeeth2 As Double, ByVal blnRotateHalfTooth As Boolean, ByVal CenterDistanceMeters As Double,
                                        ByVal PlaneDistanceMeters As Double, ByVal strPart1 As String, ByVal strPart2 As String)

    End Sub

    Public Sub AddCadSunFixedMates(ByVal objAssy As Object, ByVal dblTeeth1 As Double, ByVal dblTeeth2 As Double, ByVal CenterDistanceMeters As Double,
                                        ByVal PlaneDistanceMeters As Double, ByVal strPart1 As String, ByVal strTrailer1 As String, ByVal strPart2 As String, ByVal strTrailer2 As String)
    End Sub

    Public Sub AddCadRingGearFollowerMates(ByVal objAssy As Object, ByVal dblTeeth1 As Double, ByVal dblTeeth2 As Double, ByVal CenterDistanceMeters As Double,
                                        ByVal PlaneDistanceMeters As Double, ByVal strPart1 As String, ByVal strTrailer1 As String,
                                        ByVal strPart2 As String, ByVal strTrailer2 As String, ByVal sngPlanetAngle As Single)

    End Sub
#End Region
    Public Sub AddCadSplineMate(ByVal objAssy As Object, ByVal dblTeeth1 As Double, ByVal dblTeeth2 As Double, ByVal CenterDistanceMeters As Double,
                                        ByVal PlaneDistanceMeters As Double, ByVal strPart1 As String, ByVal strTrailer1 As String, ByVal strPart2 As String, ByVal strTrailer2 As String)
        '2016 Version
        frmGearTrax.DrawStatusText("Adding shaft mates")


    End Sub

    Public Sub AddCadShaftMate(ByVal objAssy As Object, ByVal dblTeeth1 As Double, ByVal dblTeeth2 As Double, ByVal CenterDistanceMeters As Double,
                                        ByVal PlaneDistanceMeters As Double, ByVal strPart1 As String, ByVal strTrailer1 As String, ByVal strPart2 As String, ByVal strTrailer2 As String,
                                        ByVal blnRotateHalfTooth As Boolean)

        '2016 Version
        frmGearTrax.DrawStatusText("Adding shaft mates")

    End Sub
    Public Sub AddCadNoneMate(ByVal objAssy As Object, ByVal PlaneDistanceMeters As Double, ByVal strPart As String, ByVal strTrailer As String)
        'This sub just lines up the origin, putting the XY plane on top

        frmGearTrax.DrawStatusText("Adding basic mates")

    End Sub


    ''' <summary>
    ''' Reads the last relation in the assembly into a ground relation variable. If there are no
    ''' relations, or the last one is not a ground relation, the error is caught and the sub returns
    ''' quietly.
    ''' </summary>
    Public Sub FixPartCad(ByVal objCadAssy As Object, ByVal strPart As String)
        Try

            Dim objRel3ds As SolidEdgeAssembly.Relations3d = objCadAssy.Relations3d
            Dim objRel3d As SolidEdgeAssembly.GroundRelation3d

            Try
                ' Count is the index of the last relation. With an empty collection this asks for
                ' Item(0), which raises an error that is caught below.
                objRel3d = objRel3ds.Item(objRel3ds.Count)
            Catch ex As Exception

            End Try
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Removes the ground relation of the part most recently added, on the basis that it is the
    ''' last relation in the collection. The strPart name plays no part in the choice.
    ''' </summary>
    Public Sub UnfixPartCad(ByVal objCadAssy As Object, ByVal strPart As String)
        Try

            Dim objRel3ds As SolidEdgeAssembly.Relations3d = objCadAssy.Relations3d
            Dim objRel3d As SolidEdgeAssembly.GroundRelation3d

            Try
                ' If the last relation is not a ground relation, the assignment fails and nothing
                ' is deleted. If there are no relations, Item(0) fails the same way. Either error
                ' is swallowed.
                objRel3d = objRel3ds.Item(objRel3ds.Count)
                ' Deleting the ground lets the occurrence be moved by the relations and rotations
                ' applied afterwards.
                objRel3d.Delete()

            Catch ex As Exception

            End Try

        Catch ex As Exception
        End Try

    End Sub


End Module
