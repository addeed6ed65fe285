Imports SolidEdgePart

Partial Module CadRoutines

    ''' <summary>
    ''' Draws the entities (LineCI, ArcByCSECI, CircleCI, BSplineCI) in a new profile on objRefPlane, or
    ''' on the base plane Plane when objRefPlane is Nothing (Front for a plane that is not a base plane),
    ''' or into objRefPlane itself when it is an open sketch (a Profile).
    ''' Coordinates are turned clockwise by RotateRad and multiplied by Scale. Ends that meet are joined
    ''' with keypoint relations; blnOrigin also fixes every element where it lies about the part origin.
    ''' When AxisLine is given it is drawn and set as the axis of revolution, which comes back in objAxis.
    ''' Returns Nothing, leaving objAxis untouched, when there are no entities.
    ''' </summary>
    Public Function DrawSketch(ByVal objCadPart As Object, ByVal Entities As Collection, ByVal Plane As PartFeaturesALL.PlanesCI,
                               ByVal objRefPlane As Object, ByRef objAxis As Object, ByVal SketchName As String,
                               ByVal AxisLine As LineCI, ByVal Scale As Double, ByVal RotateRad As Single, ByVal blnOrigin As Boolean) As SolidEdgePart.Profile
        If Entities Is Nothing OrElse Entities.Count = 0 Then Return Nothing
        If objRefPlane Is Nothing AndAlso (Plane < PartFeaturesALL.PlanesCI.Front OrElse Plane > PartFeaturesALL.PlanesCI.Right) Then Plane = PartFeaturesALL.PlanesCI.Front
        Dim prof As Object = If(TypeOf objRefPlane Is Profile, objRefPlane, InsertNewSketch(objCadPart, Plane, objRefPlane))
        Dim c As Double = Math.Cos(RotateRad) * Scale, s As Double = Math.Sin(RotateRad) * Scale
        Dim P = Function(x As Double, y As Double) New Double() {x * c + y * s, y * c - x * s}
        ' Each end keypoint: element, keypoint index, x, y.
        Dim kp As New List(Of Object())
        Dim els As New List(Of Object)
        Dim el As Object = Nothing
        For Each e As Object In Entities
            If TypeOf e Is LineCI Then
                Dim a = P(e.Xs, e.Ys), b = P(e.Xe, e.Ye)
                el = CreateLineCI(objCadPart, prof, a(0), a(1), 0, Nothing, b(0), b(1), 0, Nothing, 1, False)
                kp.Add({el, 0, a(0), a(1)}) : kp.Add({el, 1, b(0), b(1)})
            ElseIf TypeOf e Is ArcByCSECI Then
                Dim m = P(e.Xc, e.Yc), a = P(e.Xs, e.Ys), b = P(e.Xe, e.Ye)
                el = CreateArcCI(objCadPart, prof, m(0), m(1), 0, a(0), a(1), 0, Nothing, b(0), b(1), 0, Nothing, 1, False, e.Direction)
                ' CreateArcCI swaps start and end for a clockwise arc.
                If e.Direction <= 0 Then
                    Dim t = a : a = b : b = t
                End If
                kp.Add({el, 1, a(0), a(1)}) : kp.Add({el, 2, b(0), b(1)})
            ElseIf TypeOf e Is CircleCI Then
                Dim m = P(e.Xc, e.Yc)
                el = CreateCircleCI(objCadPart, prof, m(0), m(1), 0, 2 * e.Radius * Scale, 1, False)
            ElseIf TypeOf e Is BSplineCI Then
                Dim pts(,) As Double = e.Points
                Dim n As Integer = pts.GetLength(0)
                Dim xy(2 * n - 1) As Double
                For i As Integer = 0 To n - 1
                    Dim q = P(pts(i, 0), pts(i, 1))
                    xy(2 * i) = q(0) : xy(2 * i + 1) = q(1)
                Next
                el = prof.BSplineCurves2d.AddByPoints(Math.Min(4, n), n, xy)
                kp.Add({el, 0, xy(0), xy(1)}) : kp.Add({el, el.NodeCount - 1, xy(2 * n - 2), xy(2 * n - 1)})
            Else
                Continue For
            End If
            els.Add(el)
        Next
        Dim rel As Object = prof.Relations2d
        For i As Integer = 0 To kp.Count - 1
            For j As Integer = i + 1 To kp.Count - 1
                If kp(i)(0) IsNot kp(j)(0) AndAlso Math.Abs(kp(i)(2) - kp(j)(2)) + Math.Abs(kp(i)(3) - kp(j)(3)) < 0.000000001 Then
                    rel.AddKeypoint(kp(i)(0), kp(i)(1), kp(j)(0), kp(j)(1))
                End If
            Next
        Next
        If blnOrigin Then
            For Each el In els
                ConstraintFixedCI(objCadPart, prof, el)
            Next
        End If
        If AxisLine IsNot Nothing Then
            Dim a = P(AxisLine.Xs, AxisLine.Ys), b = P(AxisLine.Xe, AxisLine.Ye)
            objAxis = prof.SetAxisOfRevolution(CreateLineCI(objCadPart, prof, a(0), a(1), 0, Nothing, b(0), b(1), 0, Nothing, 1, False))
        End If
        SetName(prof, SketchName)
        prof.End(ProfileValidationType.igProfileClosed)
        Return prof
    End Function

    ''' <summary>Draws one line in objSketch, coordinates multiplied by mUnits.</summary>
    Public Function CreateLineCI(ByVal objCadPart As Object, ByVal objSketch As Object, ByVal Xs As Double, ByVal Ys As Double, ByVal Zs As Double, ByVal objStartPoint As Object,
                                 ByVal Xe As Double, ByVal Ye As Double, ByVal Ze As Double, ByVal objEndPoint As Object, ByVal mUnits As Double, ByVal Construction As Boolean) As Object
        If objSketch Is Nothing Then Return Nothing
        Dim Line As Object = objSketch.Lines2d.AddBy2Points(Xs * mUnits, Ys * mUnits, Xe * mUnits, Ye * mUnits)
        ConstructionCI(Line, Construction)
        Return Line
    End Function

    ''' <summary>
    ''' Extrudes objSketch Depth1 to the normal side of its plane and Depth2 to the other side (with
    ''' intSideSE 2 and no Depth2, Depth1 to both sides), both times Scale. blnThroughAll cuts through
    ''' everything on both sides. Returns the feature named Name, or Nothing when it cannot be made.
    ''' </summary>
    Public Function ExtrudeSketchCI(ByVal objCadPart As Object, ByVal objSketch As Object, ByVal IsCut As Boolean, ByVal blnThroughAll As Boolean,
                                    ByVal Depth1 As Double, ByVal Depth2 As Double, ByVal Scale As Double, ByVal Name As String, ByVal intSideSE As Integer) As Object
        If objSketch Is Nothing Then Return Nothing
        frmGearTrax.DrawStatusText(If(IsCut, "Cutting: ", "Extruding: ") & Name)
        If intSideSE = 2 AndAlso Depth2 = 0 Then Depth2 = Depth1
        Dim side As FeaturePropertyConstants = FeaturePropertyConstants.igRight, d As Double = Depth1
        If Depth1 = Depth2 Then
            side = FeaturePropertyConstants.igSymmetric : d = Depth1 + Depth2
        ElseIf Depth1 = 0 Then
            side = FeaturePropertyConstants.igLeft : d = Depth2
        End If
        Dim arr() As Object = {objSketch}, f As Object
        Try
            If objCadPart.Models.Count = 0 Then
                If IsCut Then Return Nothing
                f = objCadPart.Models.AddFiniteExtrudedProtrusion(1, arr, side, d * Scale).ExtrudedProtrusions.Item(1)
            ElseIf IsCut And blnThroughAll Then
                f = objCadPart.Models.Item(1).ExtrudedCutouts.AddThroughAllMulti(1, arr, FeaturePropertyConstants.igSymmetric)
            Else
                f = CallByName(CallByName(objCadPart.Models.Item(1), If(IsCut, "ExtrudedCutouts", "ExtrudedProtrusions"), CallType.Get), "AddFiniteMulti", CallType.Method, 1, arr, side, d * Scale)
            End If
            If side = FeaturePropertyConstants.igRight AndAlso Depth2 > 0 AndAlso Not (IsCut And blnThroughAll) Then
                f.ApplyDirection2Extent(FeaturePropertyConstants.igFinite, FeaturePropertyConstants.igLeft, Depth2 * Scale)
            End If
        Catch ex As Exception
            Return Nothing
        End Try
        SetName(f, Name)
        Return f
    End Function

    ''' <summary>Revolves objSketch Degrees about objAxis; returns the feature named Name, or Nothing.</summary>
    Public Function RevolveSketchCI(ByVal objCadPart As Object, ByVal objSketch As Object, ByVal objAxis As Object, ByVal Degrees As Double,
                                    ByVal Name As String, ByVal IsCut As Boolean) As Object
        If objSketch Is Nothing OrElse objAxis Is Nothing Then Return Nothing
        frmGearTrax.DrawStatusText(If(IsCut, "Cutting: ", "Revolving: ") & Name)
        Dim arr() As Object = {objSketch}, a As Double = Degrees * Deg2Rad, f As Object
        Try
            If objCadPart.Models.Count = 0 Then
                If IsCut Then Return Nothing
                f = objCadPart.Models.AddFiniteRevolvedProtrusion(1, arr, objAxis, FeaturePropertyConstants.igRight, a).RevolvedProtrusions.Item(1)
            Else
                f = CallByName(CallByName(objCadPart.Models.Item(1), If(IsCut, "RevolvedCutouts", "RevolvedProtrusions"), CallType.Get), "AddFiniteMulti", CallType.Method, 1, arr, objAxis, FeaturePropertyConstants.igRight, a)
            End If
        Catch ex As Exception
            Return Nothing
        End Try
        SetName(f, Name)
        Return f
    End Function

    ''' <summary>
    ''' Cuts objSketch along a helix about objAxis: dblLength long (from the axis end when blnReversed),
    ''' one turn per dblLead, right hand when blnClockwise, lengths times Scale. The helix takes its
    ''' radius from the sketch and its start from the axis, so the diameter, Yc and planes are not needed
    ''' here. More than one thread patterns the cut evenly about the axis. Returns the cut (in objHelix
    ''' too) in a collection, empty when nothing was cut.
    ''' </summary>
    Public Function CreateHelix(ByVal objCadPart As Object, ByVal objSketch As Object, ByVal objAxis As Object, ByVal dblHelixDiameter As Double,
                                ByVal dblYc As Double, ByVal intThreads As Integer, ByVal StartPlane As PartFeaturesALL.PlanesCI, ByVal dblLength As Double,
                                ByVal HelixPlane As PartFeaturesALL.PlanesCI, ByVal HelixPlaneName As String, ByVal dblLead As Double,
                                ByVal blnReversed As Boolean, ByVal blnClockwise As Boolean, ByVal blnFlipPlaneDirection As Boolean,
                                ByVal SketchName As String, ByVal HelixName As String, ByRef objHelix As Object, ByVal Scale As Double,
                                ByVal intHelixKind As Integer) As Collection
        Dim col As New Collection
        If objSketch Is Nothing OrElse objAxis Is Nothing OrElse dblLead = 0 OrElse dblLength = 0 Then Return col
        frmGearTrax.DrawStatusText("Cutting: " & HelixName)
        SetName(objSketch, SketchName)
        Dim arr() As Object = {objSketch}, h As Double = Math.Abs(dblLength) * Scale, p As Double = Math.Abs(dblLead) * Scale
        Try
            objHelix = objCadPart.Models.Item(1).HelixCutouts.AddFinite(objAxis, If(blnReversed, FeaturePropertyConstants.igEnd, FeaturePropertyConstants.igStart), 1, arr,
                FeaturePropertyConstants.igRight, h, p, h / p, If(blnClockwise, FeaturePropertyConstants.igRight, FeaturePropertyConstants.igLeft))
        Catch ex As Exception
            Return col
        End Try
        SetName(objHelix, HelixName)
        col.Add(objHelix)
        Try
            If intThreads > 1 Then PatternCircularCI(Nothing, objCadPart, HelixName, col, "", objAxis, intThreads, 0, 2 * Math.PI / intThreads, HelixName & "Threads", True, 0)
        Catch ex As Exception
        End Try
        Return col
    End Function

    ''' <summary>
    ''' Patterns the features about objAxis (named strAxisName when one is given): intCount copies, or
    ''' intGoNoGoSector copies when that is above 0, each dblIncrement further (radians when blnRadians,
    ''' else degrees), on a circle of dblRadius metres. Returns the pattern named strName, or Nothing.
    ''' </summary>
    Public Function PatternCircularCI(ByVal myCAD As Object, ByVal objCadPart As Object, ByVal strFeatureName As String, ByVal colFeatures As Collection,
                                      ByVal strAxisName As String, ByVal objAxis As Object, ByVal intCount As Integer, ByVal intGoNoGoSector As Integer,
                                      ByVal dblIncrement As Double, ByVal strName As String, ByVal blnRadians As Boolean, ByVal dblRadius As Double) As Object
        If objAxis Is Nothing OrElse colFeatures Is Nothing OrElse colFeatures.Count = 0 Then Return Nothing
        frmGearTrax.DrawStatusText("Patterning: " & strFeatureName)
        SetName(objAxis, strAxisName)
        If intGoNoGoSector > 0 Then intCount = intGoNoGoSector
        If Not blnRadians Then dblIncrement *= Deg2Rad
        Dim arr(colFeatures.Count - 1) As Object
        For i As Integer = 1 To colFeatures.Count
            arr(i - 1) = colFeatures(i)
        Next
        Dim f As Object = objCadPart.Models.Item(1).Patterns.AddByCircular(arr.Length, arr, objAxis, intCount, dblIncrement, dblRadius)
        SetName(f, strName)
        Return f
    End Function

    ''' <summary>
    ''' Patterns the features intCount times, dblSpacing metres apart, along the x direction of the Front
    ''' plane, which is the direction of objAxis (named strAxisName when one is given). Returns the pattern.
    ''' </summary>
    Public Function PatternLinearCI(ByVal myCAD As Object, ByVal objCadPart As Object, ByVal strFeatureName As String, ByVal colFeatures As Collection,
                                    ByVal strAxisName As String, ByVal objAxis As Object, ByVal intCount As Integer, ByVal dblSpacing As Double,
                                    ByVal strName As String) As Object
        If colFeatures Is Nothing OrElse colFeatures.Count = 0 Then Return Nothing
        frmGearTrax.DrawStatusText("Patterning: " & strFeatureName)
        SetName(objAxis, strAxisName)
        Dim arr(colFeatures.Count - 1) As Object
        For i As Integer = 1 To colFeatures.Count
            arr(i - 1) = colFeatures(i)
        Next
        Dim f As Object = objCadPart.Models.Item(1).Patterns.AddByRectangular(arr.Length, arr, GetPlaneObjectByName(objCadPart, "Front"), intCount, 1, dblSpacing, 0)
        SetName(f, strName)
        Return f
    End Function

    ''' <summary>Mirrors the feature named strFeatureName across the base plane Plane; returns the copy named strName, or Nothing.</summary>
    Public Function MirrorCI(ByVal myCAD As Object, ByVal objCadPart As Object, ByVal strFeatureName As String, ByVal Plane As PartFeaturesALL.PlanesCI,
                             ByVal strName As String) As Object
        Dim f As Object = Nothing
        Try
            For Each o As Object In objCadPart.Models.Item(1).Features
                If o.Name = strFeatureName Then f = o : Exit For
            Next
            If f Is Nothing Then Return Nothing
            frmGearTrax.DrawStatusText("Mirroring: " & strFeatureName)
            Dim arr() As Object = {f}
            f = objCadPart.Models.Item(1).MirrorCopies.Add(GetPlaneObjectByName(objCadPart, strPlane(objCadPart, Plane)), 1, arr)
        Catch ex As Exception
            Return Nothing
        End Try
        SetName(f, strName)
        Return f
    End Function

    ''' <summary>
    ''' The reference plane named strName, or whose name begins with strName and a space or bracket
    ''' ("Front Plane", "Front (xz)"); else for "Front", "Top" and "Right" the base plane (3, 1, 2).
    ''' </summary>
    Public Function GetPlaneObjectByName(ByVal objCadPart As Object, ByVal strName As String) As Object
        If strName = "" Then Return Nothing
        For Each p As Object In objCadPart.RefPlanes
            Dim n As String = CStr(p.Name)
            If n = strName OrElse n.StartsWith(strName & " ") OrElse n.StartsWith(strName & "(") Then Return p
        Next
        Dim i As Integer = Array.IndexOf({"Top", "Right", "Front"}, strName) + 1
        Return If(i > 0, objCadPart.RefPlanes.Item(i), Nothing)
    End Function

End Module
