Option Strict Off
Option Explicit On

Imports System.Reflection
Imports GearTraxSE.CadObjects
Imports SolidEdgeFramework

Partial Module CadRoutines

#Region "Solid Edge Functions"
    Public Function CreateCadAxisAtWorm(ByVal objCadPart As Object, ByVal myCenterDist As Double, Scale As Double) As Object
        Dim objProfile As SolidEdgePart.Profile
        Dim objLine As Object 'SolidEdgeFrameworkSupport.Line2d
        Dim objAxis As Object

        objProfile = objCadPart.ProfileSets.Add.Profiles.Add _
        (objCadPart.RefPlanes(3))
        ' This draws a horizontal line on plane 3 at height myCenterDist * Scale. A centre
        ' distance of 40 with Scale 0.001 puts the axis at 0.04.
        objLine = objProfile.Lines2d.AddBy2Points(0.05, myCenterDist * Scale, -0.05, myCenterDist * Scale)
        objAxis = objProfile.SetAxisOfRevolution(objLine)

        CreateCadAxisAtWorm = objAxis
    End Function

    Public Function CreateCadAxisAt00(ByVal objCadPart As Object, mPlane As PartFeaturesALL.PlanesCI) As Object
        Dim objProfile As SolidEdgePart.Profile
        Dim objLine As Object        'SolidEdgeFrameworkSupport.Line2d
        Dim objAxis As Object

        ' Front and Top both use a vertical line through the origin, on planes 1 and 3. Any plane
        ' not listed here returns Nothing.
        If mPlane = PartFeaturesALL.PlanesCI.Front Then
            objProfile = objCadPart.ProfileSets.Add.Profiles.Add(objCadPart.RefPlanes(1))
            objLine = objProfile.Lines2d.AddBy2Points(0, 0.01, 0, -0.01)
            objAxis = objProfile.SetAxisOfRevolution(objLine)
        ElseIf mPlane = PartFeaturesALL.PlanesCI.Top Then
            objProfile = objCadPart.ProfileSets.Add.Profiles.Add(objCadPart.RefPlanes(3))
            objLine = objProfile.Lines2d.AddBy2Points(0, 0.01, 0, -0.01)
            objAxis = objProfile.SetAxisOfRevolution(objLine)
        ElseIf mPlane = PartFeaturesALL.PlanesCI.Right Then
            ' Right uses plane 3 as well, but with a horizontal line through the origin.
            objProfile = objCadPart.ProfileSets.Add.Profiles.Add(objCadPart.RefPlanes(3))
            objLine = objProfile.Lines2d.AddBy2Points(-0.1, 0, 0.1, 0)
            objAxis = objProfile.SetAxisOfRevolution(objLine)
        Else
            objAxis = Nothing
        End If

        CreateCadAxisAt00 = objAxis
    End Function


    Public Function CreatePlaneAtAngle(ByVal objCadPart As Object, ByVal objAxis As Object, mPlane As PartFeaturesALL.PlanesCI, dblAngle As Double, DirSE As HelixDirection) As Object  'As SolidEdgePart.RefPlane
        Dim objRefPlane2 = Nothing         'As SolidEdgePart.RefPlane
        Dim objDoc As SolidEdgePart.PartDocument

        objDoc = CType(objCadPart, SolidEdgePart.PartDocument)

        If Not objAxis Is Nothing Then
            If dblAngle < 0 Then    'Negative angles measured in the opposite direction
                ' Degrees become radians. A negative angle is
                ' flipped to its magnitude and placed on the igNormalSide side, so -30 gives 0.5236 rad
                ' on igNormalSide.
                objRefPlane2 = objDoc.RefPlanes.AddAngularByAngle(objCadPart.RefPlanes(3), Math.Abs(dblAngle * Deg2Rad), SolidEdgePart.ReferenceElementConstants.igNormalSide, objAxis, SolidEdgePart.ReferenceElementConstants.igPivotEnd, Missing.Value)
            Else
                ' Zero and positive angles are placed on the igReverseNormalSide side of plane 3, rotated about
                ' objAxis.
                objRefPlane2 = objDoc.RefPlanes.AddAngularByAngle(objCadPart.RefPlanes(3), Math.Abs(dblAngle * Deg2Rad), SolidEdgePart.ReferenceElementConstants.igReverseNormalSide, objAxis, SolidEdgePart.ReferenceElementConstants.igPivotEnd, Missing.Value)
            End If
        Else
            If DirSE = HelixDirection.igRight Then
                ' With no axis, the plane turns about plane 3 starting from plane 1. The angle is
                ' taken from 90 degrees, so an input of 20 gives 70 degrees (1.2217 rad). The
                ' helix direction picks the side.
                objRefPlane2 = objDoc.RefPlanes.AddAngularByAngle(objCadPart.RefPlanes(1), (90 - dblAngle) * Deg2Rad, SolidEdgePart.ReferenceElementConstants.igReverseNormalSide, objDoc.RefPlanes.Item(3), SolidEdgePart.ReferenceElementConstants.igPivotEnd, Missing.Value)
            Else
                objRefPlane2 = objDoc.RefPlanes.AddAngularByAngle(objCadPart.RefPlanes(1), (90 - dblAngle) * Deg2Rad, SolidEdgePart.ReferenceElementConstants.igNormalSide, objDoc.RefPlanes.Item(3), SolidEdgePart.ReferenceElementConstants.igPivotEnd, Missing.Value)
            End If
        End If

        CreatePlaneAtAngle = objRefPlane2

    End Function

    Public Function CreatePlaneAtOffset(ByVal objCadPart As Object, objPlane As Object, ByVal PlaneCI As PartFeaturesALL.PlanesCI, dblDist As Double, ByVal blnFlipDir As Boolean, strName As String) As Object   'SolidEdgePart.RefPlane
        Dim objRefPlaneReturn As Object  'New SolidEdgePart.RefPlane
        objRefPlaneReturn = New Object

        If objPlane Is Nothing Then
            objPlane = objCadPart.RefPlanes(2)
            ' Front offsets from plane 3, and every other choice offsets from plane 1.
            If PlaneCI = PartFeaturesALL.PlanesCI.Front Then objPlane = objCadPart.RefPlanes(3) Else objPlane = objCadPart.RefPlanes(1)
            If blnFlipDir = False Then
                objRefPlaneReturn = objCadPart.RefPlanes.AddParallelByDistance(ParentPLane:=objPlane, Distance:=dblDist, NormalSide:=SolidEdgePart.ReferenceElementConstants.igReverseNormalSide)
            Else
                objRefPlaneReturn = objCadPart.RefPlanes.AddParallelByDistance(ParentPLane:=objPlane, Distance:=dblDist, NormalSide:=SolidEdgePart.ReferenceElementConstants.igNormalSide)
            End If
        Else
            ' Only a strictly positive distance uses igReverseNormalSide. Zero and negative distances
            ' use their magnitude on igNormalSide.
            If dblDist > 0 Then
                objRefPlaneReturn = objCadPart.RefPlanes.AddParallelByDistance(ParentPLane:=objPlane, Distance:=dblDist, NormalSide:=SolidEdgePart.ReferenceElementConstants.igReverseNormalSide)
            Else
                objRefPlaneReturn = CType(objCadPart, SolidEdgePart.PartDocument).RefPlanes.AddParallelByDistance(objPlane, Math.Abs(dblDist), SolidEdgePart.ReferenceElementConstants.igNormalSide, Missing.Value, Missing.Value, Missing.Value, Missing.Value)
            End If
        End If
        CreatePlaneAtOffset = objRefPlaneReturn
    End Function

    Public Function Create3dCurvesSE(ByVal objCadPart As Object, ByVal objPartCI As PartFeaturesALL, ByVal dblPlanePoints As System.Array, ByVal strName As String, ByVal Scale As Double) As SolidEdgePart.KeyPointCurves
        Dim objDoc As SolidEdgePart.PartDocument
        objDoc = CType(objCadPart, SolidEdgePart.PartDocument)

        Dim intLoop As Short
        Dim intInnerLoop As Short
        Dim intCurveLoop As Integer

        Dim objKeyPoints(7) As SolidEdgeConstants.KeyPointType
        Dim objPointTypes(7) As System.Array
        Dim objParent(7) As Object
        Dim RetArray(7) As Object
        Dim dblPointCoords(23) As Double
        Dim CadKeyPointCurve As SolidEdgePart.KeyPointCurve
        Dim dblSweepPoints(,) As Double

        Dim k As Double
        Dim r As Double
        Dim z As Double
        Dim objKeyPointCurves As SolidEdgePart.KeyPointCurves

        objKeyPointCurves = objDoc.Constructions.KeyPointCurves

        ' Three curves are built, one for each sweep index from 0 to 2.
        intCurveLoop = 0
        'Need to figure out how many 3D curves we can make from
        'the spline points
        For intLoop = 0 To 2
            dblSweepPoints = objPartCI.Sweep(intLoop)

            'Populate the array of spline points
            'for this curve
            For intInnerLoop = 0 To 7
                'This first and last point on the start and end
                'curve must be curvature continuous so the
                'curve will have a smooth transition beween the
                ' two splines


                If intInnerLoop = 0 Then 'First point
                    objKeyPoints(intInnerLoop) = SolidEdgeConstants.KeyPointType.igKeyPointStart
                ElseIf intInnerLoop = 7 Then 'Last point
                    objKeyPoints(intInnerLoop) = SolidEdgeConstants.KeyPointType.igKeyPointEnd
                Else 'All the rest of the points
                    objKeyPoints(intInnerLoop) = SolidEdgeConstants.KeyPointType.igKeyPointMiddle
                End If

                'Get the point coordinates we want to use for the points
                'that will be used to create the splines
                r = dblSweepPoints(intInnerLoop, 0)
                k = dblSweepPoints(intInnerLoop, 2)
                z = -dblSweepPoints(intInnerLoop, 1)

                ' Each point takes three slots in a row, a sweep point (x, y, z) going in as (x, z,
                ' -y), as CreatePlaneBy3Points places its points: (1, 2, 3) with Scale 0.001 gives
                ' (0.001, 0.003, -0.002).
                dblPointCoords((intInnerLoop * 3) + 0) = r * Scale
                dblPointCoords((intInnerLoop * 3) + 1) = k * Scale
                dblPointCoords((intInnerLoop * 3) + 2) = z * Scale
            Next

            Try
                ' The count 8 must match the eight point types and the 24 coordinates. If any of
                ' the three curves fails, the whole call returns Nothing after the message.
                CadKeyPointCurve = objKeyPointCurves.AddEx(8, objPointTypes, objParent, objKeyPoints, dblPointCoords, SolidEdgePart.KeypointEndConditionConstants.seKeypointEndConditionNatural, SolidEdgePart.KeypointEndConditionConstants.seKeypointEndConditionNatural)
            Catch objEx As Exception
                MessageBox.Show("Solid Edge Is Not able to create the curve required for completing the bevel gear tooth.", "GearTraxSE", MessageBoxButtons.OK)
                Return Nothing
            End Try


            'Add 3D KeyPoints to Collection of Parent Curves
            RetArray(intCurveLoop) = CadKeyPointCurve

            'Increment the curve loop count
            intCurveLoop = intCurveLoop + 1
        Next

        Create3dCurvesSE = objKeyPointCurves
    End Function

    Public Function CreatePlaneBy3Points(ByVal objCadPart As Object, ByVal dblPlanePoints As System.Array, ByVal strName As String, ByVal Scale As Double)
        frmGearTrax.DrawStatusText("Creating 3 point plane")

        Dim MyNewAP As SolidEdgeFramework.Application
        Dim MyNewAD As SolidEdgePart.PartDocument
        Dim CoordSys As SolidEdgePart.CoordinateSystem
        Dim CoordSys1 As SolidEdgePart.CoordinateSystem
        Dim CoordSys2 As SolidEdgePart.CoordinateSystem

        Dim dblPoint1(3) As Double
        Dim dblPoint2(3) As Double
        Dim dblPoint3(3) As Double

        Dim objNewRefPoints(2) As SolidEdgeGeometry.Edge
        Dim objNewPoints(2) As SolidEdgeGeometry.Vertex
        Dim objPointType(2) As SolidEdgeConstants.KeyPointType

        'Get the ActiveDocument.
        Try
            ' This attaches to the running Solid Edge instance through GetCAD. The plane goes into
            ' that instance's active document, not into objCadPart.
            MyNewAP = GetCAD()
        Catch ex As Exception
            Err.Clear()
        End Try
        MyNewAD = CType(MyNewAP.ActiveDocument, SolidEdgePart.PartDocument)

        ' Each row of dblPlanePoints is one point. Column 2 becomes the second coordinate and
        ' column 1, negated, becomes the third. So (1, 2, 3) with Scale 0.001 gives (0.001, 0.003,
        ' -0.002).
        dblPoint1(0) = dblPlanePoints(0, 0) * Scale
        dblPoint1(2) = -dblPlanePoints(0, 1) * Scale
        dblPoint1(1) = dblPlanePoints(0, 2) * Scale

        dblPoint2(0) = dblPlanePoints(1, 0) * Scale
        dblPoint2(2) = -dblPlanePoints(1, 1) * Scale
        dblPoint2(1) = dblPlanePoints(1, 2) * Scale

        dblPoint3(0) = dblPlanePoints(2, 0) * Scale
        dblPoint3(2) = -dblPlanePoints(2, 1) * Scale
        dblPoint3(1) = dblPlanePoints(2, 2) * Scale

        ' Each coordinate system has its origin at one point and no rotation. Its axis then stands
        ' in for that point in AddBy3Points.
        CoordSys = MyNewAD.CoordinateSystems.Add(dblPoint1(0), dblPoint1(1), dblPoint1(2), 0, 0, 0)
        CoordSys1 = MyNewAD.CoordinateSystems.Add(dblPoint2(0), dblPoint2(1), dblPoint2(2), 0, 0, 0)
        CoordSys2 = MyNewAD.CoordinateSystems.Add(dblPoint3(0), dblPoint3(1), dblPoint3(2), 0, 0, 0)

        'Make the coordinates systems invisible to the user
        CoordSys.Visible = False
        CoordSys1.Visible = False
        CoordSys2.Visible = False

        objNewRefPoints(0) = CoordSys.Axis(SolidEdgePart.CoordinateSystemFeatureConstants.seCoordSysXAxis)
        objNewRefPoints(1) = CoordSys1.Axis(SolidEdgePart.CoordinateSystemFeatureConstants.seCoordSysXAxis)
        objNewRefPoints(2) = CoordSys2.Axis(SolidEdgePart.CoordinateSystemFeatureConstants.seCoordSysXAxis)

        objPointType(0) = SolidEdgeConstants.KeyPointType.igKeyPointStart
        objPointType(1) = SolidEdgeConstants.KeyPointType.igKeyPointStart
        objPointType(2) = SolidEdgeConstants.KeyPointType.igKeyPointStart

        Dim plane3 As SolidEdgePart.RefPlane
        plane3 = MyNewAD.RefPlanes.AddBy3Points(3, objNewRefPoints, objPointType, False)

        plane3.Visible = False

        Return plane3
    End Function

    ''' <summary>
    ''' The value is the number of metres in one model unit, read from objComponent.Units. Inches
    ''' give 0.0254 and anything else gives 0.001.
    ''' </summary>
    Public Function CadScale(ByVal objComponent As Object, ByVal Units As CadObjects.CadUnits) As Double
        If objComponent.Units = ciUnits.Inches Then
            CadScale = 0.0254 'M to Inch
        Else
            CadScale = 0.001 'M to mm
        End If
    End Function

    ''' <summary>
    ''' Draws the tooth sketch of the component at myAPorComp (an AssyPosition or a component) into the sketch
    ''' open in the active part, as CreatePartInCad draws it (the helical tooth section when blnCreateWithHelix),
    ''' naming the sketch strSketchNameOptional when one is given. A crowned spur's intOption 1 to intNumOfSketches
    ''' is its section at that place along the face, thinned by the crown's drop there. Returns 0 when drawn, 5
    ''' when there is no CAD, 2 when the active document is not a part, 1 when it has no open sketch, 3 when a
    ''' crowned sketch is asked of a component that is not a spur.
    ''' </summary>
    Public Function CreateToothEntitiesOnly(ByVal myAPorComp As Object, ByVal intOption As Short, ByVal strSketchNameOptional As String, ByVal blnIsCrownedSpur As Boolean, ByVal blnCreateWithHelix As Boolean) As Short
        frmGearTrax.DrawStatusText("Creating tooth entities")

        Dim myAP As AssyPosition = TryCast(myAPorComp, AssyPosition)
        Dim S As Object = If(myAP Is Nothing, myAPorComp, myAP.objComponent)
        objCAD = GetCAD()
        If objCAD Is Nothing Then Return 5
        Dim partModel As Object = objCAD.ActiveDocument
        If Not TypeOf partModel Is SolidEdgePart.PartDocument Then Return 2
        Dim objSketch As Object = GetOpenSketch(partModel)
        If objSketch Is Nothing Then Return 1
        If blnIsCrownedSpur And Not TypeOf S Is Spur Then Return 3

        ' Sections 1 to intNumOfSketches run evenly from one face end to the other. At z from the face centre the
        ' circular arc crown drops Crowning_Radius - Sqrt(Crowning_Radius^2 - z^2) (Crowning_Drop at the ends),
        ' taken off each flank as added backlash while the tooth is computed.
        Dim dblBacklash As Double
        If blnIsCrownedSpur And intOption > 0 Then
            With DirectCast(S, Spur)
                Dim z As Double = If(.intNumOfSketches > 1, .dblFaceWidth * ((intOption - 1) / (.intNumOfSketches - 1) - 0.5), 0)
                Dim Rc As Double = .Crowning_Radius
                dblBacklash = .dblBacklash
                If Rc > 0 Then .dblBacklash = dblBacklash + 2 * (Rc - Math.Sqrt(Rc * Rc - z * z))
            End With
        End If
        Dim sk As PartFeaturesALL = S.PartCAD(myAP, False)
        If blnIsCrownedSpur And intOption > 0 Then S.dblBacklash = dblBacklash

        Dim sc As SketchCI = sk.SketchExtrudeTooth.SketchCI
        If sc.Entities Is Nothing And blnCreateWithHelix Then sc = If(sk.HelicalGearTooth.CutName <> "", sk.HelicalGearTooth.SketchCI, sk.HelicalRackTooth.SketchCI)
        ' Internal splines and internal spur gears fix their elements, as CreatePartInCad draws them.
        Dim bolOrigin As Boolean = TypeOf S Is SplineInternal OrElse (TypeOf S Is Spur AndAlso S.External_Internal_Rack = Spur.ExternalInternalRack.Internal)
        DrawSketch(partModel, sc.Entities, sc.Plane, objSketch, Nothing, strSketchNameOptional, Nothing, CadScale(S, CadUnits.ciM), 0, bolOrigin)

        CreateToothEntitiesOnly = 0
    End Function

    Public Function GetOpenSketch(ByRef objCadPartRET As Object) As Object
        Dim myActiveSketch As SolidEdgePart.Profile

        ' This keeps the application in objCAD for the module. The sketch returned is the one open
        ' in its active document.
        objCAD = GetCAD()

        myActiveSketch = CType(CType(objCAD.ActiveDocument, SolidEdgeFramework.SolidEdgeDocument).ActiveSketch, SolidEdgePart.Profile)

        GetOpenSketch = myActiveSketch
    End Function
    Private Function InsertHelixCut(objPart As Object, Sketch As Object, Helix As Object, strName As String, isCut As Boolean) As Collection
        frmGearTrax.DrawStatusText("Cutting: " & strName)

        InsertHelixCut = New Collection
    End Function
    Private Function CreateCycloidalHelix(objCadPart As Object, DiaWorm As Double, CenterDistance As Double, ZDistance As Double, Threads As Integer, Teeth As Integer, dblRevs As Double, sngStartAngle As Single, intDirection As Integer, blnCCW As Boolean, strHelixName As String, Scale As Double) As Object
        CreateCycloidalHelix = Nothing
    End Function
#End Region
End Module
