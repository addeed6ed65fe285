' Builds the geometry of an enveloping tooth cut in a Solid Edge part and holds the session
' helpers around it. CreateDoubleEnvelopingToothCut makes three key-point guide curves with
' CreateGuideCurveCI. These are anchored to edges of the part's first revolved protrusion, so that
' feature must exist first. The cut then sweeps a four-line closed profile along those curves,
' with a manual fallback if the sweep fails. Input points (x, y, z) enter the model with Y and Z
' swapped, and some paths also negate Y. CreateSplineCI appends each 3D spline's first sketch
' point to the module-level OriginArray, and GetCAD caches the application object in au for later
' calls.
Imports AGT = SolidEdgeAssembly
Imports DFT = SolidEdgeDraft
Imports PAR = SolidEdgePart
Imports CONSTANTS = SolidEdgeConstants
Imports SolidEdgeFramework
Imports SolidEdgeConstants
Imports SolidEdgePart
Imports GEOM = SolidEdgeGeometry
Imports SolidEdgeAssembly
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports SolidEdgeFrameworkSupport
Imports System.Math
Partial Module CadRoutines

    ''' <summary>
    ''' Returns a Collection holding one swept cutout, made from GuideCurve1-3 as paths and a
    ''' profile whose corners are the first points of GuideCurve1-4.
    ''' </summary>
    Public Function CreateDoubleEnvelopingToothCut(ByVal myCAD As Object, ByVal objCadPart As Object, ByVal colGuideCurves As GuideCurveSetCI, ByVal mUnits As Double, ByVal RotateRad As Single) As Collection
        Dim colCutouts As New Collection
        Dim objCurve(4) As PAR.KeyPointCurve
        ' Only slots 1 to 3 of objCurve are filled; slots 0 and 4 stay Nothing.
        objCurve(1) = CreateGuideCurveCI(myCAD, objCadPart, colGuideCurves.GuideCurve1, "Curve01", mUnits)
        objCurve(2) = CreateGuideCurveCI(myCAD, objCadPart, colGuideCurves.GuideCurve2, "Curve02", mUnits)
        objCurve(3) = CreateGuideCurveCI(myCAD, objCadPart, colGuideCurves.GuideCurve3, "Curve03", mUnits)

        ' Each row is the first point of guide curves 1 to 3 with its Y negated, giving the three
        ' points that define the profile plane.
        Dim tmpArray(2, 2) As Double
        tmpArray(0, 0) = colGuideCurves.GuideCurve1.Item(1)(0)
        tmpArray(0, 1) = -colGuideCurves.GuideCurve1.Item(1)(1)
        tmpArray(0, 2) = colGuideCurves.GuideCurve1.Item(1)(2)
        tmpArray(1, 0) = colGuideCurves.GuideCurve2.Item(1)(0)
        tmpArray(1, 1) = -colGuideCurves.GuideCurve2.Item(1)(1)
        tmpArray(1, 2) = colGuideCurves.GuideCurve2.Item(1)(2)
        tmpArray(2, 0) = colGuideCurves.GuideCurve3.Item(1)(0)
        tmpArray(2, 1) = -colGuideCurves.GuideCurve3.Item(1)(1)
        tmpArray(2, 2) = colGuideCurves.GuideCurve3.Item(1)(2)
        Dim objSketchPlane As PAR.RefPlane
        objSketchPlane = CreatePlaneBy3Points(objCadPart, tmpArray, "SketchPlane", mUnits)
        Dim objSketch As PAR.Profile = InsertNewSketch(objCadPart, PartFeaturesALL.PlanesCI.Origin, objSketchPlane)
        Dim c1X, c1Y, c2X, c2Y, c3X, c3Y, c4X, c4Y As Double
        Dim c1Z, c2Z, c3Z, c4Z As Double
        ' Coordinates are passed in x, z, y order, the same Y/Z swap CreateGuideCurveCI uses. The
        ' two sketch-plane results land in the cNX and cNZ pairs.
        objSketch.Convert3DCoordinate(colGuideCurves.GuideCurve1.Item(1)(0) * mUnits, colGuideCurves.GuideCurve1.Item(1)(2) * mUnits, colGuideCurves.GuideCurve1.Item(1)(1) * mUnits, c1X, c1Z)
        objSketch.Convert3DCoordinate(colGuideCurves.GuideCurve2.Item(1)(0) * mUnits, colGuideCurves.GuideCurve2.Item(1)(2) * mUnits, colGuideCurves.GuideCurve2.Item(1)(1) * mUnits, c2X, c2Z)
        ' The third corner comes from GuideCurve4 and the fourth from GuideCurve3, so the loop
        ' runs 1→2→4→3→1.
        objSketch.Convert3DCoordinate(colGuideCurves.GuideCurve4.Item(1)(0) * mUnits, colGuideCurves.GuideCurve4.Item(1)(2) * mUnits, colGuideCurves.GuideCurve4.Item(1)(1) * mUnits, c3X, c3Z)
        objSketch.Convert3DCoordinate(colGuideCurves.GuideCurve3.Item(1)(0) * mUnits, colGuideCurves.GuideCurve3.Item(1)(2) * mUnits, colGuideCurves.GuideCurve3.Item(1)(1) * mUnits, c4X, c4Z)
        Dim myArray(3) As Object
        ' Each line starts where the previous one ends, and the fourth closes back to the first
        ' corner.
        myArray(0) = CreateLineCI(objCadPart, objSketch, c1X, c1Z, 0, Nothing, c2X, c2Z, 0, Nothing, 1, False)
        myArray(1) = CreateLineCI(objCadPart, objSketch, c2X, c2Z, 0, Nothing, c3X, c3Z, 0, Nothing, 1, False)
        myArray(2) = CreateLineCI(objCadPart, objSketch, c3X, c3Z, 0, Nothing, c4X, c4Z, 0, Nothing, 1, False)
        myArray(3) = CreateLineCI(objCadPart, objSketch, c4X, c4Z, 0, Nothing, c1X, c1Z, 0, Nothing, 1, False)

        ' Keypoint 1 of each line is tied to keypoint 0 of the next, so the four lines stay a
        ' connected closed loop if the sketch is solved again.
        With DirectCast(objSketch.Relations2d, SolidEdgeFrameworkSupport.Relations2d)
            .AddKeypoint(myArray(0), 1, myArray(1), 0)
            .AddKeypoint(myArray(1), 1, myArray(2), 0)
            .AddKeypoint(myArray(2), 1, myArray(3), 0)
            .AddKeypoint(myArray(3), 1, myArray(0), 0)
        End With


        Dim cutout0 As PAR.SweptCutout = Nothing

        ' Models.Item(1) expects the part to already have a body.
        Dim objModel As PAR.Model = objCadPart.Models.Item(1)


        Dim objProfiles(0) As PAR.Profile
        Dim vntProfilePropType(0) As Object
        ' The three guide curves are the sweep paths, each tied at keypoint 0 with a path-keypoint
        ' type.
        Dim vntControlSection(2) As Object
        Dim vntKeypointPropType(2) As Object
        Dim vntKeyPoints(2) As Object
        objProfiles(0) = objSketch
        vntProfilePropType(0) = SolidEdgePart.FeaturePropertyConstants.igProfilePropClosedProfile
        vntControlSection(0) = objCurve(1)
        vntControlSection(1) = objCurve(2)
        vntControlSection(2) = objCurve(3)
        vntKeypointPropType(0) = SolidEdgePart.FeaturePropertyConstants.igKeyPointPropPathKeypoint
        vntKeypointPropType(1) = SolidEdgePart.FeaturePropertyConstants.igKeyPointPropPathKeypoint
        vntKeypointPropType(2) = SolidEdgePart.FeaturePropertyConstants.igKeyPointPropPathKeypoint
        vntKeyPoints(0) = 0
        vntKeyPoints(1) = 0
        vntKeyPoints(2) = 0
        Try
            ' Three paths and one closed section, with through-all extent. Any exception here
            ' sends control to the manual fallback below.
            cutout0 = objModel.SweptCutouts.Add(3, vntControlSection, vntKeypointPropType, 1, objProfiles, vntProfilePropType, vntKeyPoints, 0, SolidEdgePart.FeaturePropertyConstants.igThroughAll, SolidEdgePart.FeaturePropertyConstants.igCutoutExtrudeToObject, 0, objSketchPlane, SolidEdgePart.FeaturePropertyConstants.igCutoutExtrudeToObject, 0, Nothing)
        Catch ex As Exception

            ' The dialog blocks until OK, giving the user time to create the cutout by hand.
            MessageBox.Show("Please cut the sweep manually and then click OK. If needed, GearTrax will create a pattern of the tooth cut.", "MANUAL INTERVENTION REQUIRED!", MessageBoxButtons.OK)
            Dim partCutouts As PAR.SweptCutouts = objModel.SweptCutouts

            Try
                ' Takes the first swept cutout in the model's collection. If there is none, the
                ' exception is ignored and cutout0 stays Nothing.
                cutout0 = partCutouts.Item(1)
            Catch ex2 As Exception
            End Try
            If cutout0 IsNot Nothing Then

                ' The curves and sketch are hidden only on this manual path; after an automatic
                ' sweep they stay visible.
                objCurve(1).Visible = False
                objCurve(2).Visible = False
                objCurve(3).Visible = False


                objSketch.Visible = False
            End If

        End Try

        ' If cutout0 is Nothing, the assignment throws and the error is ignored.
        Try
            cutout0.Name = "SweptCutTooth"
        Catch ex As Exception

        End Try
        ' The collection receives cutout0 whatever its value, so callers may find Nothing in it.
        colCutouts.Add(cutout0)
        Return colCutouts
    End Function

    ''' <summary>
    ''' Builds a named key-point curve through colPoints, scaled by mUnits. Its first point is bound
    ''' to edge 1 and its last to edge 3 of the first revolved protrusion.
    ''' </summary>
    Public Function CreateGuideCurveCI(ByVal myCAD As Object, ByVal objCadPart As Object, ByVal colPoints As Collection, ByVal myName As String, ByVal mUnits As Double) As Object
        Dim ndx, size As Short
        size = colPoints.Count
        Dim objDoc As PartDocument = objCadPart
        Dim objConstructions As Constructions
        objConstructions = objDoc.Constructions
        Dim objReturn As PAR.KeyPointCurve
        Dim objKeyPointCurves As KeyPointCurves
        objKeyPointCurves = objConstructions.KeyPointCurves
        Dim nidx As Short
        Dim Points() As Double
        ' Three slots per point, filled as x, z, y.
        ReDim Points((size * 3) - 1)
        For Each tmpPoint In colPoints

            ' Y and Z swap places here. With mUnits 0.0254, the point (1, 2, 3) becomes 0.0254,
            ' 0.0762, 0.0508.
            Points(nidx + 0) = tmpPoint(0) * mUnits
            Points(nidx + 2) = tmpPoint(1) * mUnits
            Points(nidx + 1) = tmpPoint(2) * mUnits

            nidx = nidx + 3
        Next
        Dim objKeyPoints(size - 1) As SolidEdgeConstants.KeyPointType
        Dim vntPointType(size - 1) As PointTypeConstants
        Dim vntPath(size - 1) As Object
        Dim vntPoint(2) As Object


        Dim objEdges As GEOM.Edges
        objEdges = Nothing
        ' This needs the first model to have a revolved protrusion with at least three edges;
        ' edges 1 and 3 are the anchors.
        objEdges = objDoc.Models.Item(1).RevolvedProtrusions.Item(1).Edges(SolidEdgeGeometry.FeatureTopologyQueryTypeConstants.igQueryAll)

        Dim Edge3 As GEOM.Edge
        Edge3 = objEdges.Item(3)
        objConstructions = objDoc.Constructions
        ' The first index gets a start keypoint on edge 1 and the last an end keypoint on edge 3.
        ' Points between are free middle points. With a single point, only the start branch runs.
        For ndx = 0 To size - 1
            If ndx = 0 Then
                objKeyPoints(ndx) = CONSTANTS.KeyPointType.igKeyPointStart
                vntPointType(ndx) = PointTypeConstants.igKeyPoint
                vntPath(ndx) = objEdges.Item(1)
            ElseIf ndx = size - 1 Then
                objKeyPoints(ndx) = KeyPointType.igKeyPointEnd
                vntPointType(ndx) = PointTypeConstants.igKeyPoint
                vntPath(ndx) = objEdges.Item(3)
            Else
                objKeyPoints(ndx) = CONSTANTS.KeyPointType.igKeyPointMiddle
                vntPointType(ndx) = PointTypeConstants.igKeyPoint
                vntPath(ndx) = Nothing
            End If
        Next

        ' Both ends use the natural end condition, and the count passed is the number of points.
        objReturn = objKeyPointCurves.AddEx(size, vntPointType, vntPath, objKeyPoints, Points, SolidEdgeConstants.KeypointEndConditionConstants.seKeypointEndConditionNatural, SolidEdgeConstants.KeypointEndConditionConstants.seKeypointEndConditionNatural)
        ' If AddEx returns Nothing, no name is set and Nothing is returned.
        If objReturn IsNot Nothing Then
            objReturn.Name = myName
        End If
        Return objReturn
    End Function
    ''' <summary>
    ''' Adds a B-spline of order 4 to objSketch. The 2D branch rotates and thins (x, y) pairs. The
    ''' 3D branch projects (x, y, z) triples into the sketch, closes the shape with two lines to an
    ''' apex and records the first point in OriginArray.
    ''' </summary>
    Public Function CreateSplineCI(ByVal objCadPart As Object, ByVal objSketch As PAR.Profile, ByVal intSplineNumber As Short, ByVal dblSimplify As Double, ByVal myArray() As Double, ByVal mUnits As Double, ByVal Is2d As Boolean, ByVal Construction As Boolean, ByVal Fixed As Boolean, ByVal RotateRad As Single) As Object
        If objSketch Is Nothing Then
            Return Nothing
        End If
        Dim objDoc As PAR.PartDocument = objCadPart

        Dim Points() As Double


        Dim x As Double
        Dim y As Double
        Dim z As Double

        If Is2d Then
            Dim xOld, yOld As Double
            Dim CNT As Integer = -1
            ReDim Points(0)
            ' myArray holds flat x, y pairs.
            For ndx = 0 To CInt((myArray.Length / 2) - 1)
                ' This rotates by -RotateRad. With RotateRad = π/2, the point (1, 0) becomes (0,
                ' -1).
                x = myArray(ndx * 2) * Cos(RotateRad) + myArray(ndx * 2 + 1) * Sin(RotateRad)
                y = -myArray(ndx * 2) * Sin(RotateRad) + myArray(ndx * 2 + 1) * Cos(RotateRad)

                ' A point is dropped when it lies within 0.00001 (after scaling) of the last kept
                ' point. xOld and yOld start at 0, so a first point at the origin is also dropped.
                If Length(xOld, yOld, x, y) * mUnits < 0.00001 Then
                    CNT = CNT + 1 - 1
                    Continue For
                End If
                CNT = CNT + 1
                ' Grows the array by one pair per kept point.
                ReDim Preserve Points(CNT * 2 + 1)
                Points(CNT * 2) = x
                Points(CNT * 2 + 1) = y
                xOld = x
                yOld = y

            Next
            Dim Points2 As Double()
            ' Scaling is applied only after thinning, into a separate array.
            ReDim Points2(Points.Length - 1)

            For ndx = 0 To Points.Length - 1
                Points2(ndx) = Points(ndx) * mUnits
            Next

            ' The point count passed is the number of pairs. This branch returns before
            ' OriginArray is touched.
            Return objSketch.BSplineCurves2d.AddByPoints(4, CInt(Points2.Length / 2), Points2)

        End If

        Dim CNTP As Short
        Dim Xbegin As Double
        Dim Ybegin As Double
        Dim XLast As Double
        Dim YLast As Double
        CNTP = 0
        Dim YMid As Double
        Dim YHalf As Double
        Dim zHalf As Double

        Dim End1X As Double
        Dim End1Y As Double
        Dim blnRepeatedPoint As Boolean = False
        ' Size is the last point index, one less than the number of triples.
        Dim Size As Short = CInt(((myArray.Length / 3)) - 1)
        ReDim Points(CInt(((myArray.Length / 3) * 2) - 1))
        Dim X3 As Double
        Dim y3 As Double
        Dim z3 As Double
        For ndx = 0 To Size
            ' Y is negated and passed in the Z slot, while Z goes in the Y slot of
            ' Convert3DCoordinate.
            x = myArray(ndx * 3 + 0) * mUnits
            z = myArray(ndx * 3 + 2) * mUnits
            y = myArray(ndx * 3 + 1) * mUnits * (-1)
            Dim X2, Y2 As Double
            objSketch.Convert3DCoordinate(x, z, y, X2, Y2)

            If ndx > 0 Then
                ' A point counts as a repeat when its raw coordinates, rounded to 4 decimals,
                ' match the last kept point. For example, 1.00001 and 1.00003 both round to 1.0.
                ' Shrinking by two slots keeps the array length equal to twice the kept count.
                If Math.Round(X3, 4) = Math.Round(myArray(ndx * 3 + 0), 4) AndAlso Math.Round(y3, 4) = Math.Round(myArray(ndx * 3 + 1), 4) AndAlso Math.Round(z3, 4) = Math.Round(myArray(ndx * 3 + 2), 4) Then
                    blnRepeatedPoint = True
                    ReDim Preserve Points(Points.Length - 3)
                End If
            Else
                End1X = X2
                End1Y = Y2
            End If

            If blnRepeatedPoint = False Then
                X3 = myArray(ndx * 3 + 0)
                y3 = myArray(ndx * 3 + 1)
                z3 = myArray(ndx * 3 + 2)

                ' CNTP is the next free slot and moves only for kept points.
                Points(CNTP) = X2
                Points(CNTP + 1) = Y2
                CNTP += 2

            End If
            blnRepeatedPoint = False

            ' YMid holds the sketch Y of the point at the middle index. Below, it decides on
            ' which side of the chord the closing apex lies.
            If ndx = Int(Size / 2) Then
                YMid = Y2
            End If
            If ndx = 0 Then
                Xbegin = X2
                Ybegin = Y2
            End If
            ' XLast and YLast take every point, repeats included.
            XLast = X2
            YLast = Y2
        Next

        Dim Spline As SolidEdgeFrameworkSupport.BSplineCurve2d = Nothing
        Try
            ' On failure, Nothing is returned and OriginArray is left unchanged.
            Spline = objSketch.BSplineCurves2d.AddByPoints(4, CInt(Points.Length / 2), Points)
        Catch ex As Exception
            Return Nothing
        End Try

        Dim Relation2d As Relations2d = objSketch.Relations2d
        ' zHalf is never assigned, so no closing lines are drawn only when the last point sits at
        ' the sketch origin.
        If XLast = 0 And YLast = 0 And zHalf = 0 Then
        Else
            ' The angle of the chord from the first point to the last, converted with Deg2Rad. The
            ' apex sits one tenth of the chord length from the chord's midpoint.
            Dim criticalAngle As Double = GetLineAngle(Xbegin, Ybegin, XLast, YLast) * Deg2Rad
            Dim myLength As Double = CalculateLineLength(Xbegin, Ybegin, XLast, YLast) / 10
            ' The chord angle is turned by a quarter turn, which puts the apex on the side away
            ' from the middle point. For a first point (0, 0), last (10, 0) and YMid 2, the angle
            ' becomes -π/2 and the apex lands at (5, -1).
            If Ybegin < YMid Then
                ' 1.58 is just above π/2, so steep chords are forced to point straight down.
                If criticalAngle > 1.58 Then
                    criticalAngle = -PiOver2
                Else
                    criticalAngle = criticalAngle - PiOver2
                End If
            Else
                criticalAngle = criticalAngle + PiOver2
            End If
            Dim cX3, cy3 As Double
            cX3 = (XLast + Xbegin) / 2
            cy3 = (YLast + Ybegin) / 2
            Dim X5 As Double
            Dim Y5 As Double
            X5 = cX3 + Cos(criticalAngle) * myLength
            Y5 = cy3 + Sin(criticalAngle) * myLength
            Dim Line3 As SolidEdgeFrameworkSupport.Line2d = objSketch.Lines2d.AddBy2Points(XLast, YLast, X5, Y5)
            Dim Line4 As SolidEdgeFrameworkSupport.Line2d = objSketch.Lines2d.AddBy2Points(X5, Y5, Xbegin, Ybegin)
            Try


                ' Links the spline start to Line4's end, Line4's start to Line3's end, and the
                ' spline's last node to Line3's start. Any failure leaves the lines unlinked and
                ' is ignored.
                Relation2d.AddKeypoint(Spline, 0, Line4, 1)
                Relation2d.AddKeypoint(Line4, 0, Line3, 1)
                Relation2d.AddKeypoint(Spline, Spline.NodeCount - 1, Line3, 0)

            Catch ex As Exception

            End Try
        End If

        ' The unscaled first sketch point is appended to OriginArray, which grows by one entry per
        ' spline that succeeds.
        Dim Cent(1) As Double
        Cent(0) = End1X
        Cent(1) = End1Y
        If OriginArray Is Nothing Then
            ReDim Preserve OriginArray(0)
        Else
            ReDim Preserve OriginArray(OriginArray.Length)
        End If
        OriginArray(OriginArray.Length - 1) = Cent
        Return Spline
    End Function
    ''' <summary>
    ''' Z values are ignored. With Direction 0 or below, start and end are swapped, which gives the
    ''' complementary arc around the same center.
    ''' </summary>
    Private Function CreateArcCI(ByVal objCadPart As Object, ByVal objSketch As Object, ByVal Xc As Double, ByVal Yc As Double, ByVal Zc As Double, ByVal Xs As Double, ByVal Ys As Double, ByVal Zs As Double, ByVal objStartPoint As Object, ByVal Xe As Double, ByVal Ye As Double, ByVal Ze As Double, ByVal objEndPoint As Object, ByVal mUnits As Double, ByVal Construction As Boolean, ByVal Direction As Short) As Object
        If objSketch Is Nothing Then
            Return Nothing
        End If
        If Direction > 0 Then
            Return objSketch.Arcs2d.AddByCenterStartEnd(Xc * mUnits, Yc * mUnits, Xs * mUnits, Ys * mUnits, Xe * mUnits, Ye * mUnits)
        Else
            Return objSketch.Arcs2d.AddByCenterStartEnd(Xc * mUnits, Yc * mUnits, Xe * mUnits, Ye * mUnits, Xs * mUnits, Ys * mUnits)
        End If
    End Function
    Private Function CreateCircleCI(ByVal objCadPart As Object, ByVal objSketch As Object, ByVal Xc As Double, ByVal Yc As Double, ByVal Zc As Double, ByVal dblDiameter As Double, ByVal mUnits As Double, ByVal Construction As Boolean) As Object
        ' The radius is half the diameter times mUnits; a diameter of 2 with mUnits 0.0254 gives
        ' 0.0254.
        Dim Circle As SolidEdgeFrameworkSupport.Circle2d = objSketch.Circles2d.AddByCenterRadius(Xc * mUnits, Yc * mUnits, (dblDiameter / 2) * mUnits)
        If Circle IsNot Nothing Then
            ConstructionCI(Circle, Construction)
        End If
        Return Circle

    End Function
    ''' <summary>
    ''' When IsConstruction is True, restyles the element with a light color, a dash-dot-dot pattern
    ''' and a thin width; otherwise does nothing.
    ''' </summary>
    Private Sub ConstructionCI(ByVal Line As Object, ByVal IsConstruction As Boolean)
        If IsConstruction = True Then
            Dim GeoStyleLine As GeometryStyle2d = Line.Style
            GeoStyleLine.LinearColor = System.Drawing.Color.BlanchedAlmond.ToArgb
            GeoStyleLine.DashStrokePercent = 10.0
            GeoStyleLine.DashName = "Dash Dot Dot"
            GeoStyleLine.Width = 0.00013

        End If
    End Sub
    ''' <summary>
    ''' Cached application reference shared by every GetCAD call; it is cleared when the version
    ''' check fails or throws.
    ''' </summary>
    Private au As SolidEdgeFramework.Application

    ''' <summary>
    ''' Returns the cached application, attaching to a running instance or starting one, and Nothing
    ''' when none can be reached or the version is rejected.
    ''' </summary>
    Public Function GetCAD() As Object
        'Link to CAD Application or start it running if necessary
        If au Is Nothing Then
            Try
                ' GetActiveObject throws when no instance is running, which leads to CreateObject;
                ' errors from both are ignored and leave au as Nothing.
                au = DirectCast(Marshal.GetActiveObject("SolidEdge.Application"), SolidEdgeFramework.Application)
            Catch E As Exception
                Try
                    au = CreateObject("SolidEdge.Application")
                Catch E1 As Exception
                End Try
            End Try
        End If
        If Not au Is Nothing Then
            Try  'to see if it is running
                ' Compares the leading three characters of the application version with this
                ' program's minor version. A version of "110.00" gives 110. Any exception here,
                ' such as from a closed application, clears au so the next call reconnects.
                If Val(Left(au.Version, 3)) > My.Application.Info.Version.Minor Then
                    Windows.Forms.MessageBox.Show("This version of GearTraxSE is not compatible with this version of Solid Edge." & vbCr & _
                                                  "Please check our web site (www.gearsupport.example) for newer version of GearTraxSE.", "GearTraxSE", Windows.Forms.MessageBoxButtons.OK)
                    au = Nothing
                    Return Nothing
                End If

                GetCAD = au
            Catch E As Exception
                au = Nothing
                GetCAD = Nothing
            End Try
        Else
            GetCAD = Nothing
        End If
    End Function
    ''' <summary>
    ''' Always returns 0.0254 and ignores objC. An inch value multiplied by it gives metres; for
    ''' example, 2 × 0.0254 = 0.0508.
    ''' </summary>
    Public Function GetCadScaling(ByVal objC As Object) As Double
        GetCadScaling = 0.0254 ' I have had to change the default back to inches, measuring in MM did not correctly resize some extremely
        'small gears. It also created a deadly bug in the assemblies!

    End Function
    Public Function CloseCadDoc(ByVal objCad As Object, ByVal strName As String) As Boolean
        ' Every open document of that name is closed; False when none is open.
        Dim objDocs As SolidEdgeFramework.Documents = objCad.Documents
        ' Walking backwards keeps the lower indexes valid as closed documents leave the
        ' collection.
        For i As Integer = objDocs.Count To 1 Step -1
            If String.Equals(objDocs.Item(i).Name, strName, StringComparison.OrdinalIgnoreCase) Then
                ' Close(False) closes the document without saving its changes.
                objDocs.Item(i).Close(False)
                CloseCadDoc = True
            End If
        Next
    End Function
End Module
