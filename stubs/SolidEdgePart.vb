' Stand-in for the CAD system's automation library (SolidEdgePart namespace): a plain in-memory model
' of a part (reference planes and axes, sketches, features, curves), no solids. Faces and edges are
' derived from a feature's sketches so that callers can walk them.
Imports SolidEdgeFramework
Imports SolidEdgeFrameworkSupport
Imports SolidEdgeGeometry

Namespace SolidEdgePart

    Public Enum FeaturePropertyConstants
        igLeft = 1
        igRight = 2
        igSymmetric = 3
        igInside = 4
        igFinite = 13
        igThroughAll = 16
        igCutoutExtrudeToObject = 17
        igStart = 21
        igEnd = 22
        igProfilePropClosedProfile = 31
        igKeyPointPropPathKeypoint = 32
        igNone = 44
        igProfileBasedCrossSection = 48
    End Enum

    ''' <summary>Which side of a plane, and a pivot's end.</summary>
    Public Enum ReferenceElementConstants
        igReverseNormalSide = 1
        igNormalSide = 2
        igPivotEnd = 4
    End Enum

    Public Enum KeypointEndConditionConstants
        seKeypointEndConditionNatural = 1
    End Enum

    Public Enum CoordinateSystemFeatureConstants
        seCoordSysXAxis = 1
        seCoordSysYAxis = 2
        seCoordSysZAxis = 3
    End Enum

    Public Enum ProfileValidationType
        igProfileClosed = 1
    End Enum

    Public Class PartDocument
        Inherits SolidEdgeDocument
        ''' <summary>Planes, sketches, axes, coordinate systems, curves and features in the order made.</summary>
        Friend ReadOnly Items As New List(Of Object)
        Friend Sketched As Integer

        Friend Sub New(app As SolidEdgeFramework.Application, template As String)
            MyBase.New(app, template)
            RefPlanes.Put(New RefPlane With {.Name = "Top (XY)", .How = "base", .U = Vec.V(1, 0, 0), .W = Vec.V(0, 1, 0)})
            RefPlanes.Put(New RefPlane With {.Name = "Right (YZ)", .How = "base", .U = Vec.V(0, 1, 0), .W = Vec.V(0, 0, 1)})
            RefPlanes.Put(New RefPlane With {.Name = "Front (XZ)", .How = "base", .U = Vec.V(1, 0, 0), .W = Vec.V(0, 0, 1)})
        End Sub

        Friend Overrides ReadOnly Property Extension As String
            Get
                Return ".par"
            End Get
        End Property

        ''' <summary>1 Top (XY), 2 Right (YZ), 3 Front (XZ), then the planes made, in order.</summary>
        Public ReadOnly Property RefPlanes As New RefPlanes With {.Doc = Me}
        ''' <summary>The axes of revolution set in sketches, in order.</summary>
        Public ReadOnly Property RefAxes As New RefAxes
        Public ReadOnly Property ProfileSets As New ProfileSets With {.Doc = Me}
        Public ReadOnly Property Sketches As New Sketches With {.Doc = Me}
        ''' <summary>Empty until the first base feature (Models.AddFinite…) is made.</summary>
        Public ReadOnly Property Models As New Models With {.Doc = Me}
        Public ReadOnly Property Constructions As New Constructions(Me)
        Public ReadOnly Property CoordinateSystems As New CoordinateSystems With {.Doc = Me}

        Public Property ComponentName As String = ""

        Friend Overrides Sub Describe(lines As List(Of String))
            If ComponentName <> "" Then lines.Add("ComponentName " & Listing.Q(ComponentName))
            For Each p As RefPlane In RefPlanes.L
                If p.How = "base" Then lines.Add(p.Describe())
            Next
            For Each o In Items
                Select Case True
                    Case TypeOf o Is RefPlane : lines.Add(DirectCast(o, RefPlane).Describe())
                    Case TypeOf o Is Profile : DirectCast(o, Profile).Describe(lines)
                    Case TypeOf o Is RefAxis : lines.Add(DirectCast(o, RefAxis).Describe())
                    Case TypeOf o Is CoordinateSystem : lines.Add(DirectCast(o, CoordinateSystem).Describe())
                    Case TypeOf o Is KeyPointCurve : lines.Add(DirectCast(o, KeyPointCurve).Describe())
                    Case TypeOf o Is PartFeature : lines.Add(DirectCast(o, PartFeature).Describe())
                End Select
            Next
        End Sub
    End Class

    ''' <summary>A plane: origin O, in-plane directions U and W, normal N = U x W.</summary>
    Public Class RefPlane
        Friend O As Double() = Vec.V(0, 0, 0)
        Friend U, W As Double()
        Friend How As String
        Friend Number As Integer
        ''' <summary>The plane a parallel plane was made from.</summary>
        Friend Parent As RefPlane
        Public Property Name As String
        Public Property Visible As Boolean = True

        Friend ReadOnly Property N As Double()
            Get
                Return Vec.Unit(Vec.Cross(U, W))
            End Get
        End Property

        Friend Function To3D(x As Double, y As Double) As Double()
            Return Vec.Add(Vec.Add(O, U, x), W, y)
        End Function

        ''' <summary>Puts a plane made parallel to another Distance away on side NormalSide (igReverseNormalSide the way this stand-in's N of the parent points, igNormalSide the other way).</summary>
        Public Sub ModifyParallelDistance(Distance As Double, NormalSide As Integer)
            If Parent Is Nothing Then Throw New InvalidOperationException("The plane was not made parallel to another.")
            O = Vec.Add(Parent.O, Parent.N, If(NormalSide = ReferenceElementConstants.igNormalSide, -Distance, Distance))
            How = "parallel to " & Listing.Label(Parent) & " distance=" & Listing.F(Distance) & " side=" & Listing.EnumText(GetType(ReferenceElementConstants), NormalSide)
        End Sub

        ''' <summary>Puts a plane made through three points through the three given as x, y, z triples in Points, in that order.</summary>
        Public Sub ModifyBy3Points(Points As Object, FlipNormal As Boolean)
            If Not How.StartsWith("through ") Then Throw New InvalidOperationException("The plane was not made through three points.")
            Dim v = Listing.Numbers(Points)
            Through(Enumerable.Range(0, 3).Select(Function(i) Vec.V(v(3 * i), v(3 * i + 1), v(3 * i + 2))).ToList(), FlipNormal)
        End Sub

        ''' <summary>Puts the plane through p(0) (its origin), p(1) (along its x) and p(2), the normal flipped if asked.</summary>
        Friend Sub Through(p As List(Of Double()), FlipNormal As Boolean)
            Dim n = Vec.Unit(Vec.Cross(Vec.Subt(p(1), p(0)), Vec.Subt(p(2), p(0))))
            If Vec.Len(n) = 0 Then Throw New ArgumentException("The three points lie on one line.")
            If FlipNormal Then n = Vec.Scale(n, -1)
            O = p(0) : U = Vec.Unit(Vec.Subt(p(1), p(0))) : W = Vec.Cross(n, U)
            How = "through " & String.Join(" ", p.Select(Function(x) Vec.Text(x)))
        End Sub

        Friend Function Describe() As String
            Return "RefPlane " & Number & " " & Listing.Q(Name) & " " & How & " origin=" & Vec.Text(O) & " x=" & Vec.Text(U) &
                " y=" & Vec.Text(W) & " normal=" & Vec.Text(N) & If(Visible, "", " hidden")
        End Function
    End Class

    Public Class RefPlanes
        Inherits ItemList(Of RefPlane)
        Friend Doc As PartDocument

        Friend Function Put(p As RefPlane) As RefPlane
            p.Number = L.Count + 1
            If p.Name Is Nothing Then p.Name = "Plane" & p.Number
            If p.How <> "base" Then Doc.Items.Add(p)
            Return Append(p)
        End Function

        Private Shared Function Plane(o As Object, what As String) As RefPlane
            If TypeOf o Is RefPlane Then Return DirectCast(o, RefPlane)
            Throw New ArgumentException(what & " must be a reference plane.")
        End Function

        ''' <summary>A plane parallel to ParentPlane, Distance away on side NormalSide (igReverseNormalSide the way this stand-in's N of it points, igNormalSide the other way).</summary>
        Public Function AddParallelByDistance(ParentPlane As Object, Distance As Double, NormalSide As Integer, Optional Pivot As Object = Nothing,
                                              Optional PivotOrigin As Object = Nothing, Optional Local As Object = Nothing, Optional Unused As Object = Nothing) As RefPlane
            Dim pp = Plane(ParentPlane, "ParentPlane"), p As New RefPlane With {.Parent = pp, .U = pp.U, .W = pp.W}
            p.ModifyParallelDistance(Distance, NormalSide)
            Return Put(p)
        End Function

        ''' <summary>
        ''' ParentPlane turned by Angle (radians; igReverseNormalSide one way, igNormalSide the other) about Pivot: an axis,
        ''' or a plane, whose line of intersection with ParentPlane is then the hinge.
        ''' </summary>
        Public Function AddAngularByAngle(ParentPlane As Object, Angle As Double, NormalSide As Integer, Pivot As Object, PivotOrigin As Integer,
                                          Optional Local As Object = Nothing) As RefPlane
            Dim pp = Plane(ParentPlane, "ParentPlane"), o As Double(), k As Double()
            If TypeOf Pivot Is RefAxis Then
                o = DirectCast(Pivot, RefAxis).P1 : k = DirectCast(Pivot, RefAxis).Dir
            Else
                Dim q = Plane(Pivot, "Pivot"), n1 = pp.N, n2 = q.N
                k = Vec.Cross(n1, n2)
                Dim kk As Double = Vec.Dot(k, k)
                If kk < 1.0E-24 Then Throw New ArgumentException("The pivot plane is parallel to the parent plane.")
                Dim h1 As Double = Vec.Dot(n1, pp.O), h2 As Double = Vec.Dot(n2, q.O), c As Double = Vec.Dot(n1, n2)
                o = Vec.Scale(Vec.Add(Vec.Scale(n1, h1 - h2 * c), n2, h2 - h1 * c), 1 / kk)
                k = Vec.Unit(k)
            End If
            Dim a As Double = If(NormalSide = ReferenceElementConstants.igNormalSide, -Angle, Angle)
            Return Put(New RefPlane With {.O = Vec.TurnAbout(pp.O, o, k, a), .U = Vec.Turn(pp.U, k, a), .W = Vec.Turn(pp.W, k, a),
                .How = "angle to " & Listing.Label(pp) & " about " & Listing.Label(Pivot) & " angle=" & Listing.F(Angle) & " side=" &
                       Listing.EnumText(GetType(ReferenceElementConstants), NormalSide)})
        End Function

        ''' <summary>The plane through the keypoints (igKeyPointStart or igKeyPointEnd) of the first three Elements (edges).</summary>
        Public Function AddBy3Points(NumberOfPoints As Integer, Elements As Object, KeyPoints As Object, FlipNormal As Boolean) As RefPlane
            Dim els = Listing.Items(Elements), kps = Listing.Items(KeyPoints), p As New List(Of Double())
            For i As Integer = 0 To 2
                Dim e = TryCast(els(i), Edge)
                If e Is Nothing Then Throw New ArgumentException("Each element must be an edge.")
                p.Add(If(i < kps.Count AndAlso kps(i) IsNot Nothing AndAlso CInt(kps(i)) = SolidEdgeConstants.KeyPointType.igKeyPointEnd, e.P2, e.P1))
            Next
            Dim r As New RefPlane
            r.Through(p, FlipNormal)
            Return Put(r)
        End Function
    End Class

    ''' <summary>An axis through P1 and P2, set in a sketch as its axis of revolution.</summary>
    Public Class RefAxis
        Friend P1, P2 As Double()
        Friend Prof As Profile
        Friend Number As Integer
        Public Property Name As String

        Friend ReadOnly Property Dir As Double()
            Get
                Return Vec.Unit(Vec.Subt(P2, P1))
            End Get
        End Property

        ''' <summary>The foot of the perpendicular from p on the axis line.</summary>
        Friend Function Foot(p As Double()) As Double()
            Return Vec.Add(P1, Dir, Vec.Dot(Vec.Subt(p, P1), Dir))
        End Function

        Friend Function Distance(p As Double()) As Double
            Return Vec.Len(Vec.Subt(p, Foot(p)))
        End Function

        Friend Function Describe() As String
            Return "RefAxis " & Number & " " & Listing.Q(Name) & " " & Vec.Text(P1) & " - " & Vec.Text(P2) & " from " & Listing.Label(Prof)
        End Function
    End Class

    Public Class RefAxes
        Inherits ItemList(Of RefAxis)
    End Class

    Public Class ProfileSet
        Friend Sub New(doc As PartDocument)
            Profiles = New Profiles With {.Doc = doc}
        End Sub
        Public ReadOnly Property Profiles As Profiles
    End Class

    Public Class Sketch
        Inherits ProfileSet
        Friend Sub New(doc As PartDocument)
            MyBase.New(doc)
        End Sub
    End Class

    Public Class ProfileSets
        Inherits ItemList(Of ProfileSet)
        Friend Doc As PartDocument
        Public Function Add() As ProfileSet
            Return Append(New ProfileSet(Doc))
        End Function
    End Class

    Public Class Sketches
        Inherits ItemList(Of Sketch)
        Friend Doc As PartDocument
        Public Function Add() As Sketch
            Return Append(New Sketch(Doc))
        End Function
    End Class

    Public Class Profiles
        Inherits ItemList(Of Profile)
        Friend Doc As PartDocument
        ''' <summary>A new sketch on the reference plane pRefPlaneDisp; it becomes the document's active sketch.</summary>
        Public Function Add(pRefPlaneDisp As Object) As Profile
            Dim pl = TryCast(pRefPlaneDisp, RefPlane)
            If pl Is Nothing Then Throw New ArgumentException("A sketch needs a reference plane.", "pRefPlaneDisp")
            Doc.Sketched += 1
            Dim p As New Profile(Doc, pl, Doc.Sketched)
            Doc.Items.Add(p)
            Doc.m_ActiveSketch = p
            Return Append(p)
        End Function
    End Class

    ''' <summary>A sketch: 2D elements on a reference plane, their relations and dimensions, an axis of revolution.</summary>
    Public Class Profile
        Friend ReadOnly Doc As PartDocument
        ''' <summary>The reference plane the sketch lies on.</summary>
        Public ReadOnly Plane As RefPlane
        Friend ReadOnly Number As Integer
        Friend ReadOnly Elements As New List(Of Geometry2d)
        Friend AxisLine As Line2d
        Friend Checked As String = ""

        Friend Sub New(doc As PartDocument, plane As RefPlane, number As Integer)
            Me.Doc = doc : Me.Plane = plane : Me.Number = number
            Name = "Sketch" & number
        End Sub

        Public Property Name As String
        Public Property Visible As Boolean = True

        Public ReadOnly Property Lines2d As New Lines2d With {.Prof = Me}
        Public ReadOnly Property Arcs2d As New Arcs2d With {.Prof = Me}
        Public ReadOnly Property Circles2d As New Circles2d With {.Prof = Me}
        Public ReadOnly Property BSplineCurves2d As New BSplineCurves2d With {.Prof = Me}
        Public ReadOnly Property Relations2d As New Relations2d
        Public ReadOnly Property Dimensions As New Dimensions With {.Prof = Me}

        Friend Function To3D(x As Double, y As Double) As Double()
            Return Plane.To3D(x, y)
        End Function

        ''' <summary>Where the model point (x, y, z) falls in this sketch's plane.</summary>
        Public Sub Convert3DCoordinate(x As Double, y As Double, z As Double, ByRef x2d As Double, ByRef y2d As Double)
            Dim d = Vec.Subt(Vec.V(x, y, z), Plane.O)
            x2d = Vec.Dot(d, Plane.U)
            y2d = Vec.Dot(d, Plane.W)
        End Sub

        ''' <summary>Makes the line (of this sketch) the axis of revolution and returns it as a reference axis.</summary>
        Public Function SetAxisOfRevolution(LineForAxis As Object) As RefAxis
            Dim l = TryCast(LineForAxis, Line2d)
            If l Is Nothing OrElse l.Prof IsNot Me Then Throw New ArgumentException("The axis must be a line of this sketch.", "LineForAxis")
            AxisLine = l
            Dim a As New RefAxis With {.P1 = To3D(l.X1, l.Y1), .P2 = To3D(l.X2, l.Y2), .Prof = Me, .Number = Doc.RefAxes.Count + 1}
            a.Name = "Axis" & a.Number
            Doc.Items.Add(a)
            Return Doc.RefAxes.Append(a)
        End Function

        ''' <summary>Ends the sketch; with igProfileClosed checks every open end meets another (0 if so, 1 if not).</summary>
        Public Function [End](ValidationCriteria As Integer) As Integer
            Dim ends As New List(Of Double())
            For Each g In Elements
                If g IsNot AxisLine AndAlso g.Style.DashName = "" Then ends.AddRange(g.Ends())
            Next
            Dim open As Integer = 0
            For i As Integer = 0 To ends.Count - 1
                Dim met As Boolean = False
                For j As Integer = 0 To ends.Count - 1
                    If j <> i AndAlso Math.Abs(ends(i)(0) - ends(j)(0)) + Math.Abs(ends(i)(1) - ends(j)(1)) < 0.00000001 Then met = True : Exit For
                Next
                If Not met Then open += 1
            Next
            Checked = If(open = 0, " closed", " open ends=" & open)
            Return If(ValidationCriteria = ProfileValidationType.igProfileClosed AndAlso open > 0, 1, 0)
        End Function

        ''' <summary>Takes element g out of the sketch, with the relations and dimensions that name it.</summary>
        Friend Sub Remove(g As Geometry2d)
            Elements.Remove(g)
            Lines2d.Drop(g) : Arcs2d.Drop(g) : Circles2d.Drop(g) : BSplineCurves2d.Drop(g)
            Relations2d.L.RemoveAll(Function(r) r.Objects.Contains(g))
            Dimensions.L.RemoveAll(Function(d) d.Objects.Contains(g))
            If AxisLine Is g Then AxisLine = Nothing
        End Sub

        Friend Sub Describe(lines As List(Of String))
            lines.Add("Sketch " & Number & " " & Listing.Q(Name) & " on " & Listing.Label(Plane) & " elements=" & Elements.Count & Checked & If(Visible, "", " hidden"))
            For Each g In Elements
                lines.Add("  " & Listing.Label(g) & " " & g.Describe() & g.StyleText())
            Next
            If AxisLine IsNot Nothing Then lines.Add("  AxisOfRevolution " & Listing.Label(AxisLine))
            For Each r As Relation2d In Relations2d.L
                lines.Add("  Relation " & r.Describe())
            Next
            For Each d As Dimension In Dimensions.L
                lines.Add("  Dimension " & d.Describe())
            Next
        End Sub
    End Class

    Public Class Models
        Inherits ItemList(Of Model)
        Friend Doc As PartDocument

        Private Function NewModel() As Model
            Return Append(New Model(Doc, L.Count + 1))
        End Function

        ''' <summary>A new model whose base feature extrudes the profiles ExtrusionDistance to ProfilePlaneSide.</summary>
        Public Function AddFiniteExtrudedProtrusion(NumberOfProfiles As Integer, ProfileArray As Object, ProfilePlaneSide As Integer, ExtrusionDistance As Double) As Model
            Dim m = NewModel()
            m.ExtrudedProtrusions.AddFiniteMulti(NumberOfProfiles, ProfileArray, ProfilePlaneSide, ExtrusionDistance)
            Return m
        End Function

        ''' <summary>A new model whose base feature revolves the profiles AngleOfRevolution (radians) about ReferenceAxis.</summary>
        Public Function AddFiniteRevolvedProtrusion(NumberOfProfiles As Integer, ProfileArray As Object, ReferenceAxis As Object, ProfilePlaneSide As Integer, AngleOfRevolution As Double) As Model
            Dim m = NewModel()
            m.RevolvedProtrusions.AddFiniteMulti(NumberOfProfiles, ProfileArray, ReferenceAxis, ProfilePlaneSide, AngleOfRevolution)
            Return m
        End Function
    End Class

    ''' <summary>One body of the part and the features that make it, in order.</summary>
    Public Class Model
        Friend ReadOnly Doc As PartDocument
        Friend ReadOnly Number As Integer

        Friend Sub New(doc As PartDocument, number As Integer)
            Me.Doc = doc : Me.Number = number
        End Sub

        Public ReadOnly Property Features As New ItemList(Of PartFeature)
        Public ReadOnly Property ExtrudedProtrusions As New ExtrudedProtrusions With {.M = Me}
        Public ReadOnly Property ExtrudedCutouts As New ExtrudedCutouts With {.M = Me}
        Public ReadOnly Property RevolvedProtrusions As New RevolvedProtrusions With {.M = Me}
        Public ReadOnly Property RevolvedCutouts As New RevolvedCutouts With {.M = Me}
        Public ReadOnly Property LoftedCutouts As New LoftedCutouts With {.M = Me}
        Public ReadOnly Property SweptCutouts As New SweptCutouts With {.M = Me}
        Public ReadOnly Property HelixCutouts As New HelixCutouts With {.M = Me}
        Public ReadOnly Property Patterns As New Patterns With {.M = Me}
        Public ReadOnly Property MirrorCopies As New MirrorCopies With {.M = Me}
        Public ReadOnly Property Cavities As New Cavities With {.M = Me}

        ''' <summary>The faces of the model's extruded and revolved features.</summary>
        Public ReadOnly Property Body As Body
            Get
                Dim b As New Body
                For Each f As PartFeature In Features.L
                    b.Found.AddRange(f.MakeFaces())
                Next
                Return b
            End Get
        End Property

        ''' <summary>Records a new feature: numbered and named in its collection, kept in the model and the document.</summary>
        Friend Function Put(Of T As PartFeature)(list As ItemList(Of T), f As T, profiles As Object, count As Integer, ParamArray params() As String) As T
            f.Model = Me
            For Each o In Listing.Items(profiles).Take(If(count > 0, count, Integer.MaxValue))
                If TypeOf o Is Profile Then f.Profiles.Add(DirectCast(o, Profile))
            Next
            f.Params.AddRange(params)
            f.Name = f.GetType().Name & (list.Count + 1)
            Features.Append(f)
            Doc.Items.Add(f)
            Return list.Append(f)
        End Function

        Friend Shared Function Side(v As Integer) As String
            Return Listing.EnumText(GetType(FeaturePropertyConstants), v)
        End Function

        Friend Shared Function Need(Of T)(o As Object, what As String, count As Integer) As List(Of Object)
            Dim r = Listing.Items(o).Where(Function(x) TypeOf x Is T).ToList()
            If r.Count < count Then Throw New ArgumentException("Needs " & count & " " & what & ".")
            Return r
        End Function
    End Class

    ''' <summary>What every feature has: a name, the sketches it uses, other elements it refers to, its parameters.</summary>
    Public MustInherit Class PartFeature
        Friend Model As Model
        Friend ReadOnly Profiles As New List(Of Profile)
        Friend ReadOnly Refs As New List(Of Object)
        Friend ReadOnly Params As New List(Of String)
        Friend Axis As RefAxis
        Public Property Name As String

        ''' <summary>Gives the extrusion a second extent, the other way from the first.</summary>
        Public Sub ApplyDirection2Extent(ExtentType As Integer, ExtentSide As Integer, Distance As Double)
            Params.Add("direction2=" & SolidEdgePart.Model.Side(ExtentType) & " side2=" & SolidEdgePart.Model.Side(ExtentSide) & " distance2=" & Listing.F(Distance))
        End Sub

        ''' <summary>Sets the extrusion's first extent (igSymmetric: half each way) and drops its second.</summary>
        Public Sub ApplyDirection1Extent(ExtentType As Integer, ExtentSide As Integer, Distance As Double)
            Params.RemoveAll(Function(p) p.StartsWith("direction2="))
            SetParams("side=" & SolidEdgePart.Model.Side(ExtentSide), "distance=" & Listing.F(Distance))
        End Sub

        ''' <summary>Replaces each parameter "name=…" by the one given.</summary>
        Friend Sub SetParams(ParamArray kv() As String)
            For Each p In kv
                Dim i As Integer = Params.FindIndex(Function(q) q.StartsWith(p.Substring(0, p.IndexOf("="c) + 1)))
                If i < 0 Then Params.Add(p) Else Params(i) = p
            Next
        End Sub

        ''' <summary>The elements of the feature's sketches that make faces (not an axis line, not construction).</summary>
        Friend Iterator Function Shape() As IEnumerable(Of Geometry2d)
            For Each p In Profiles
                For Each g In p.Elements
                    If g IsNot p.AxisLine AndAlso g.Style.DashName = "" Then Yield g
                Next
            Next
        End Function

        Friend Overridable Function MakeFaces() As List(Of Face)
            Return New List(Of Face)
        End Function

        Friend Function NewFace(faces As List(Of Face), kind As SurfaceKind) As Face
            Dim f As New Face With {.Kind = kind, .Owner = Me, .Number = faces.Count + 1}
            faces.Add(f)
            Return f
        End Function

        Friend Function Describe() As String
            Dim s As String = "Feature " & (Model.Doc.Items.Where(Function(o) TypeOf o Is PartFeature).ToList().IndexOf(Me) + 1) & " " & Listing.Label(Me) &
                " model " & Model.Number
            If Profiles.Count > 0 Then s &= " profiles " & Listing.Text(Profiles)
            If Axis IsNot Nothing Then s &= " axis " & Listing.Label(Axis)
            If Refs.Count > 0 Then s &= " refs " & Listing.Text(Refs)
            Return s & If(Params.Count > 0, " " & String.Join(" ", Params), "")
        End Function
    End Class

    ''' <summary>A feature swept along a straight line: a side face per sketch element and two end faces.</summary>
    Public MustInherit Class ExtrudedFeature
        Inherits PartFeature
        Friend Overrides Function MakeFaces() As List(Of Face)
            Dim r As New List(Of Face)
            For Each g In Shape()
                NewFace(r, If(TypeOf g Is Line2d, SurfaceKind.Plane, If(TypeOf g Is BSplineCurve2d, SurfaceKind.Other, SurfaceKind.Cylinder)))
            Next
            NewFace(r, SurfaceKind.Plane)
            NewFace(r, SurfaceKind.Plane)
            Return r
        End Function
    End Class

    ''' <summary>A feature turned about its axis: a face per sketch element, a circular edge per point off the axis.</summary>
    Public MustInherit Class RevolvedFeature
        Inherits PartFeature

        Friend Overrides Function MakeFaces() As List(Of Face)
            Dim r As New List(Of Face)
            For Each g In Shape()
                If TypeOf g Is Line2d Then
                    Dim l = DirectCast(g, Line2d), a = g.Prof.To3D(l.X1, l.Y1), b = g.Prof.To3D(l.X2, l.Y2), d = Vec.Unit(Vec.Subt(b, a))
                    If Axis.Distance(a) < 0.000000001 AndAlso Axis.Distance(b) < 0.000000001 Then Continue For
                    NewFace(r, If(Vec.Len(Vec.Cross(d, Axis.Dir)) < 0.000000001, SurfaceKind.Cylinder,
                                  If(Math.Abs(Vec.Dot(d, Axis.Dir)) < 0.000000001, SurfaceKind.Plane, SurfaceKind.Cone)))
                Else
                    NewFace(r, If(TypeOf g Is BSplineCurve2d, SurfaceKind.Other, SurfaceKind.Torus))
                End If
            Next
            Return r
        End Function

        ''' <summary>The circles swept by the ends of the sketch elements, one per point off the axis.</summary>
        Public Function Edges(QueryType As Integer) As Edges
            Dim r As New Edges, pts As New List(Of Double())
            For Each g In Shape()
                For Each e In g.Ends()
                    Dim p = g.Prof.To3D(e(0), e(1))
                    If Axis.Distance(p) < 0.000000001 OrElse pts.Any(Function(q) Vec.Len(Vec.Subt(p, q)) < 0.000000001) Then Continue For
                    pts.Add(p)
                    Dim c = Axis.Foot(p)
                    r.Append(New Edge With {.Kind = "circle", .P1 = p, .P2 = p, .Center = c, .Radius = Vec.Len(Vec.Subt(p, c)),
                                            .Owner = Listing.Label(Me), .Number = r.Count + 1})
                Next
            Next
            Return r
        End Function

        ''' <summary>The faces made by turning the sketch elements.</summary>
        Public ReadOnly Property SideFaces As Faces
            Get
                Dim r As New Faces
                r.L.AddRange(MakeFaces())
                Return r
            End Get
        End Property
    End Class

    Public Class ExtrudedProtrusion
        Inherits ExtrudedFeature
    End Class
    Public Class ExtrudedCutout
        Inherits ExtrudedFeature
    End Class
    Public Class RevolvedProtrusion
        Inherits RevolvedFeature
    End Class
    Public Class RevolvedCutout
        Inherits RevolvedFeature
    End Class
    Public Class LoftedCutout
        Inherits PartFeature
    End Class
    Public Class SweptCutout
        Inherits PartFeature
    End Class
    Public Class HelixCutout
        Inherits PartFeature
        ''' <summary>Sets the helix Height long, one turn per Pitch.</summary>
        Public Sub ModifyHelix(Height As Double, Pitch As Double)
            SetParams("height=" & Listing.F(Height), "pitch=" & Listing.F(Pitch), "turns=" & Listing.F(Height / Pitch))
        End Sub
    End Class
    Public Class Pattern
        Inherits PartFeature
        ''' <summary>Sets a circular pattern to Count copies, each AngleIncrement (radians) further, on a circle of Radius.</summary>
        Public Sub ModifyCircular(Count As Integer, AngleIncrement As Double, Radius As Double)
            SetParams("count=" & Count, "increment=" & Listing.F(AngleIncrement), "radius=" & Listing.F(Radius))
        End Sub
    End Class
    Public Class MirrorCopy
        Inherits PartFeature
    End Class

    Public Class ExtrudedProtrusions
        Inherits ItemList(Of ExtrudedProtrusion)
        Friend M As Model
        ''' <summary>Extrudes the profiles ExtrusionDistance to ProfilePlaneSide (igSymmetric: half each way).</summary>
        Public Function AddFiniteMulti(NumberOfProfiles As Integer, ProfileArray As Object, ProfilePlaneSide As Integer, ExtrusionDistance As Double) As ExtrudedProtrusion
            Model.Need(Of Profile)(ProfileArray, "profile", 1)
            Return M.Put(Me, New ExtrudedProtrusion, ProfileArray, NumberOfProfiles, "side=" & Model.Side(ProfilePlaneSide), "distance=" & Listing.F(ExtrusionDistance))
        End Function
    End Class

    Public Class ExtrudedCutouts
        Inherits ItemList(Of ExtrudedCutout)
        Friend M As Model
        Public Function AddFiniteMulti(NumberOfProfiles As Integer, ProfileArray As Object, ProfilePlaneSide As Integer, ExtrusionDistance As Double) As ExtrudedCutout
            Model.Need(Of Profile)(ProfileArray, "profile", 1)
            Return M.Put(Me, New ExtrudedCutout, ProfileArray, NumberOfProfiles, "side=" & Model.Side(ProfilePlaneSide), "distance=" & Listing.F(ExtrusionDistance))
        End Function
        Public Function AddThroughAllMulti(NumberOfProfiles As Integer, ProfileArray As Object, ProfilePlaneSide As Integer) As ExtrudedCutout
            Model.Need(Of Profile)(ProfileArray, "profile", 1)
            Return M.Put(Me, New ExtrudedCutout, ProfileArray, NumberOfProfiles, "side=" & Model.Side(ProfilePlaneSide), "through-all")
        End Function
    End Class

    Public Class RevolvedProtrusions
        Inherits ItemList(Of RevolvedProtrusion)
        Friend M As Model
        ''' <summary>Revolves the profiles AngleOfRevolution (radians) about ReferenceAxis.</summary>
        Public Function AddFiniteMulti(NumberOfProfiles As Integer, ProfileArray As Object, ReferenceAxis As Object, ProfilePlaneSide As Integer, AngleOfRevolution As Double) As RevolvedProtrusion
            Model.Need(Of Profile)(ProfileArray, "profile", 1)
            Dim f As New RevolvedProtrusion With {.Axis = Model.Need(Of RefAxis)(ReferenceAxis, "axis", 1)(0)}
            Return M.Put(Me, f, ProfileArray, NumberOfProfiles, "side=" & Model.Side(ProfilePlaneSide), "angle=" & Listing.F(AngleOfRevolution))
        End Function
    End Class

    Public Class RevolvedCutouts
        Inherits ItemList(Of RevolvedCutout)
        Friend M As Model
        Public Function AddFiniteMulti(NumberOfProfiles As Integer, ProfileArray As Object, ReferenceAxis As Object, ProfilePlaneSide As Integer, AngleOfRevolution As Double) As RevolvedCutout
            Model.Need(Of Profile)(ProfileArray, "profile", 1)
            Dim f As New RevolvedCutout With {.Axis = Model.Need(Of RefAxis)(ReferenceAxis, "axis", 1)(0)}
            Return M.Put(Me, f, ProfileArray, NumberOfProfiles, "side=" & Model.Side(ProfilePlaneSide), "angle=" & Listing.F(AngleOfRevolution))
        End Function
    End Class

    Public Class LoftedCutouts
        Inherits ItemList(Of LoftedCutout)
        Friend M As Model
        ''' <summary>Cuts a loft through the sections (profiles), each starting at its origin point.</summary>
        Public Function AddSimple(NumberOfSections As Integer, Sections As Object, SectionTypes As Object, Origins As Object,
                                  StartExtent As Integer, StartTangent As Integer, EndTangent As Integer) As LoftedCutout
            Model.Need(Of Profile)(Sections, "sections", 2)
            Return M.Put(Me, New LoftedCutout, Sections, NumberOfSections, "types=" & Listing.Text(SectionTypes), "origins=" & Listing.Text(Origins),
                         "start=" & Model.Side(StartExtent), "tangents=" & StartTangent & "/" & EndTangent)
        End Function
    End Class

    Public Class SweptCutouts
        Inherits ItemList(Of SweptCutout)
        Friend M As Model
        ''' <summary>Cuts the cross sections swept along the trace curves.</summary>
        Public Function Add(NumCurves As Integer, TraceCurves As Object, TraceCurveTypes As Object, NumSections As Integer, CrossSections As Object,
                            CrossSectionTypes As Object, Origins As Object, SegmentMaps As Object, ExtentType As Integer, StartExtentType As Integer,
                            StartExtentDistance As Double, StartSurface As Object, EndExtentType As Integer, EndExtentDistance As Double, EndSurface As Object) As SweptCutout
            Model.Need(Of Profile)(CrossSections, "cross section", 1)
            Dim f As New SweptCutout
            f.Refs.AddRange(Model.Need(Of KeyPointCurve)(TraceCurves, "trace curve", 1).Take(NumCurves))
            Return M.Put(Me, f, CrossSections, NumSections, "curvetypes=" & Listing.Text(TraceCurveTypes), "origins=" & Listing.Text(Origins),
                         "extent=" & Model.Side(ExtentType), "start=" & Model.Side(StartExtentType) & " " & Listing.F(StartExtentDistance) & " " & Listing.Label(StartSurface),
                         "end=" & Model.Side(EndExtentType) & " " & Listing.F(EndExtentDistance) & " " & Listing.Label(EndSurface))
        End Function
    End Class

    Public Class HelixCutouts
        Inherits ItemList(Of HelixCutout)
        Friend M As Model
        ''' <summary>Cuts the cross sections along a helix about HelixAxis: Height long, one turn per Pitch.</summary>
        Public Function AddFinite(HelixAxis As Object, AxisStart As Integer, NumCrossSections As Integer, CrossSectionArray As Object, ProfileSide As Integer,
                                  Height As Double, Pitch As Double, NumberOfTurns As Double, HelixDir As Integer) As HelixCutout
            Model.Need(Of Profile)(CrossSectionArray, "cross section", 1)
            Dim f As New HelixCutout With {.Axis = Model.Need(Of RefAxis)(HelixAxis, "axis", 1)(0)}
            Return M.Put(Me, f, CrossSectionArray, NumCrossSections, "from=" & Model.Side(AxisStart), "side=" & Model.Side(ProfileSide),
                         "height=" & Listing.F(Height), "pitch=" & Listing.F(Pitch), "turns=" & Listing.F(NumberOfTurns), "hand=" & Model.Side(HelixDir))
        End Function
    End Class

    Public Class Patterns
        Inherits ItemList(Of Pattern)
        Friend M As Model
        ''' <summary>Count copies of the features about Axis, each AngleIncrement (radians) further, on a circle of Radius.</summary>
        Public Function AddByCircular(NumberOfFeatures As Integer, FeatureArray As Object, Axis As Object, Count As Integer, AngleIncrement As Double, Radius As Double) As Pattern
            Dim f As New Pattern With {.Axis = Model.Need(Of RefAxis)(Axis, "axis", 1)(0)}
            f.Refs.AddRange(Model.Need(Of PartFeature)(FeatureArray, "feature", 1).Take(NumberOfFeatures))
            Return M.Put(Me, f, Nothing, 0, "circular", "count=" & Count, "increment=" & Listing.F(AngleIncrement), "radius=" & Listing.F(Radius))
        End Function

        ''' <summary>XCount by YCount copies of the features on Plane, XSpacing and YSpacing apart.</summary>
        Public Function AddByRectangular(NumberOfFeatures As Integer, FeatureArray As Object, Plane As Object, XCount As Integer, YCount As Integer,
                                         XSpacing As Double, YSpacing As Double) As Pattern
            Dim f As New Pattern
            f.Refs.AddRange(Model.Need(Of PartFeature)(FeatureArray, "feature", 1).Take(NumberOfFeatures))
            f.Refs.Add(Model.Need(Of RefPlane)(Plane, "plane", 1)(0))
            Return M.Put(Me, f, Nothing, 0, "rectangular", "count=" & XCount & "x" & YCount, "spacing=" & Listing.F(XSpacing) & "x" & Listing.F(YSpacing))
        End Function
    End Class

    Public Class MirrorCopies
        Inherits ItemList(Of MirrorCopy)
        Friend M As Model
        ''' <summary>Mirrors the features across MirrorPlane.</summary>
        Public Function Add(MirrorPlane As Object, NumberOfFeatures As Integer, FeatureArray As Object) As MirrorCopy
            Dim f As New MirrorCopy
            f.Refs.AddRange(Model.Need(Of PartFeature)(FeatureArray, "feature", 1).Take(NumberOfFeatures))
            f.Refs.Add(Model.Need(Of RefPlane)(MirrorPlane, "plane", 1)(0))
            Return M.Put(Me, f, Nothing, 0)
        End Function
    End Class

    ''' <summary>A cut of this part by another part's body, placed as the tool's occurrence stands to this part's occurrence.</summary>
    Public Class Cavity
        Inherits PartFeature
    End Class

    Public Class Cavities
        Inherits ItemList(Of Cavity)
        Friend M As Model
        ''' <summary>Cuts the body of the Tool occurrence's part out of this part, placed in the Target occurrence (of this part).</summary>
        Public Function Add(Tool As Object, Target As Object) As Cavity
            Dim t = TryCast(Tool, SolidEdgeAssembly.Occurrence), w = TryCast(Target, SolidEdgeAssembly.Occurrence)
            If t Is Nothing OrElse w Is Nothing OrElse w.OccurrenceDocument IsNot M.Doc Then Throw New ArgumentException("Needs the tool's occurrence and an occurrence of this part.")
            If DirectCast(t.OccurrenceDocument, PartDocument).Models.Count = 0 Then Throw New ArgumentException("The tool part has no body.")
            ' The tool's origin and axes in this part's coordinates.
            Dim q As New List(Of String) From {"origin=" & Listing.P(Enumerable.Range(0, 3).Select(Function(j) Vec.Dot(Vec.Subt(t.T, w.T), w.Axes(j))).ToArray())}
            For i As Integer = 0 To 2
                q.Add("xyz"(i) & "=" & Listing.P(Enumerable.Range(0, 3).Select(Function(j) Vec.Dot(t.Axes(i), w.Axes(j))).ToArray()))
            Next
            Dim f As New Cavity
            f.Refs.Add(t)
            Return M.Put(Me, f, Nothing, 0, q.ToArray())
        End Function
    End Class

    Public Class Constructions
        Friend Sub New(doc As PartDocument)
            KeyPointCurves = New KeyPointCurves With {.Doc = doc}
        End Sub
        Public ReadOnly Property KeyPointCurves As KeyPointCurves
    End Class

    ''' <summary>A 3D curve through points, some of them held on other elements (paths).</summary>
    Public Class KeyPointCurve
        Friend Number As Integer
        Friend ReadOnly Pts As New List(Of Double())
        Friend Paths As List(Of Object)
        Friend Ends As String
        Public Property Name As String
        Public Property Visible As Boolean = True

        Friend Function Describe() As String
            Dim s As New List(Of String)
            For i As Integer = 0 To Pts.Count - 1
                s.Add(Vec.Text(Pts(i)) & If(i < Paths.Count AndAlso Paths(i) IsNot Nothing, " on " & Listing.Label(Paths(i)), ""))
            Next
            Return "KeyPointCurve " & Number & " " & Listing.Q(Name) & " " & Ends & " points " & Pts.Count & ": " & String.Join(", ", s) & If(Visible, "", " hidden")
        End Function
    End Class

    Public Class KeyPointCurves
        Inherits ItemList(Of KeyPointCurve)
        Friend Doc As PartDocument
        ''' <summary>A curve through NumberOfPoints points given as x, y, z triples in Points; Paths holds the element each point is on, or Nothing.</summary>
        Public Function AddEx(NumberOfPoints As Integer, PointTypes As Object, Paths As Object, KeyPointTypes As Object, Points As Object,
                              StartCondition As Integer, EndCondition As Integer) As KeyPointCurve
            Dim v = Listing.Numbers(Points)
            If NumberOfPoints < 2 OrElse v.Count < 3 * NumberOfPoints Then Throw New ArgumentException("A curve needs at least two points, given as x, y, z triples.")
            Dim c As New KeyPointCurve With {.Number = L.Count + 1, .Paths = Listing.Items(Paths), .Ends = "ends=" & StartCondition & "/" & EndCondition}
            c.Name = "KeyPointCurve" & c.Number
            For i As Integer = 0 To NumberOfPoints - 1
                c.Pts.Add(Vec.V(v(3 * i), v(3 * i + 1), v(3 * i + 2)))
            Next
            Doc.Items.Add(c)
            Return Append(c)
        End Function
    End Class

    ''' <summary>A coordinate system at an origin, turned about x, then y, then z (radians).</summary>
    Public Class CoordinateSystem
        Friend Number As Integer
        Friend O As Double()
        Friend Axes As Double()()
        Public Property Visible As Boolean = True

        ''' <summary>The axis (1 x, 2 y, 3 z) as an edge from the origin, one unit long.</summary>
        Public Function Axis(AxisType As Integer) As Edge
            If AxisType < 1 OrElse AxisType > 3 Then Throw New ArgumentOutOfRangeException("AxisType")
            Return New Edge With {.Kind = "line", .P1 = O, .P2 = Vec.Add(O, Axes(AxisType - 1)), .Owner = "CoordinateSystem " & Number, .Number = AxisType}
        End Function

        Friend Function Describe() As String
            Return "CoordinateSystem " & Number & " origin=" & Vec.Text(O) & " x=" & Vec.Text(Axes(0)) & " y=" & Vec.Text(Axes(1)) & " z=" & Vec.Text(Axes(2)) & If(Visible, "", " hidden")
        End Function
    End Class

    Public Class CoordinateSystems
        Inherits ItemList(Of CoordinateSystem)
        Friend Doc As PartDocument
        Public Function Add(OriginX As Double, OriginY As Double, OriginZ As Double, RotationX As Double, RotationY As Double, RotationZ As Double) As CoordinateSystem
            Dim ax As Double()() = {Vec.V(1, 0, 0), Vec.V(0, 1, 0), Vec.V(0, 0, 1)}
            For i As Integer = 0 To 2
                ax(i) = Vec.Turn(Vec.Turn(Vec.Turn(ax(i), Vec.V(1, 0, 0), RotationX), Vec.V(0, 1, 0), RotationY), Vec.V(0, 0, 1), RotationZ)
            Next
            Dim c As New CoordinateSystem With {.Number = L.Count + 1, .O = Vec.V(OriginX, OriginY, OriginZ), .Axes = ax}
            Doc.Items.Add(c)
            Return Append(c)
        End Function
    End Class

End Namespace
