' Stand-in for the CAD system's automation library (SolidEdgeFrameworkSupport namespace): the 2D
' elements of a sketch, their relations and dimensions, and text boxes, kept in memory as drawn.
Imports SolidEdgeFramework

Namespace SolidEdgeFrameworkSupport

    ''' <summary>
    ''' Keeps sketch elements, relations, dimensions and text boxes as plain in-memory records, so
    ''' that adding a relation only stores its kind, elements and keypoints and moves no geometry,
    ''' and a dimension's value is computed once from the geometry when it is added, with nothing
    ''' keeping the two in step afterwards.
    ''' </summary>
    Public Enum TextBorderTypeConstants
        igTextBorderRectangle = 1
    End Enum

    Public Enum TextHorizontalAlignmentConstants
        igTextHzAlignLeft = 0
    End Enum

    ''' <summary>What every 2D element of a sketch has: its sketch, its number among its kind, a style.</summary>
    Public MustInherit Class Geometry2d
        Friend Prof As SolidEdgePart.Profile
        Friend Number As Integer

        Public ReadOnly Property Style As New GeometryStyle2d

        ''' <summary>Start and end point (x, y); none for a closed element.</summary>
        Friend MustOverride Function Ends() As List(Of Double())
        Friend MustOverride Function Describe() As String
        Friend MustOverride Function Length() As Double

        Public Sub GetStartPoint(ByRef x As Double, ByRef y As Double)
            Dim e = Ends()
            If e.Count > 0 Then x = e(0)(0) : y = e(0)(1)
        End Sub

        ''' <summary>Point number k (0 start, last the end; an arc counts its centre as 0, start 1, end 2).</summary>
        Friend Overridable Function KeyPoint(k As Integer) As Double()
            Dim e = Ends()
            Return e(Math.Min(Math.Max(k, 0), e.Count - 1))
        End Function

        Friend Function StyleText() As String
            Return If(Style.DashName = "", "", " style=" & Listing.Q(Style.DashName))
        End Function

        ''' <summary>Takes the element out of its sketch, with its relations and dimensions.</summary>
        Public Sub Delete()
            Prof.Remove(Me)
        End Sub
    End Class

    Public Class GeometryStyle2d
        Public Property LinearColor As Integer
        Public Property DashStrokePercent As Double
        Public Property DashName As String = ""
        Public Property Width As Double
    End Class

    Public Class Line2d
        Inherits Geometry2d
        Friend X1, Y1, X2, Y2 As Double
        ''' <summary>Whether this line is its sketch's axis of revolution.</summary>
        Public ReadOnly Property IsAxisOfRevolution As Boolean
            Get
                Return Prof IsNot Nothing AndAlso Prof.AxisLine Is Me
            End Get
        End Property
        Friend Overrides Function Ends() As List(Of Double())
            Return New List(Of Double()) From {New Double() {X1, Y1}, New Double() {X2, Y2}}
        End Function
        Friend Overrides Function Length() As Double
            Return Math.Sqrt((X2 - X1) ^ 2 + (Y2 - Y1) ^ 2)
        End Function
        Friend Overrides Function Describe() As String
            Return Listing.P(X1, Y1) & " - " & Listing.P(X2, Y2)
        End Function
    End Class

    Public Class Arc2d
        Inherits Geometry2d
        Friend Xc, Yc, Xs, Ys, Xe, Ye As Double
        Friend ReadOnly Property Radius As Double
            Get
                Return Math.Sqrt((Xs - Xc) ^ 2 + (Ys - Yc) ^ 2)
            End Get
        End Property
        ''' <summary>The counter-clockwise sweep from start to end, in radians.</summary>
        Friend ReadOnly Property Sweep As Double
            Get
                Dim a As Double = Math.Atan2(Ye - Yc, Xe - Xc) - Math.Atan2(Ys - Yc, Xs - Xc)
                Return If(a <= 0, a + 2 * Math.PI, a)
            End Get
        End Property
        Friend Overrides Function Ends() As List(Of Double())
            Return New List(Of Double()) From {New Double() {Xs, Ys}, New Double() {Xe, Ye}}
        End Function
        Friend Overrides Function KeyPoint(k As Integer) As Double()
            Return If(k = 0, New Double() {Xc, Yc}, If(k = 1, New Double() {Xs, Ys}, New Double() {Xe, Ye}))
        End Function
        Friend Overrides Function Length() As Double
            Return Radius * Sweep
        End Function
        Friend Overrides Function Describe() As String
            Return "center " & Listing.P(Xc, Yc) & " start " & Listing.P(Xs, Ys) & " end " & Listing.P(Xe, Ye) & " radius " & Listing.F(Radius)
        End Function
    End Class

    Public Class Circle2d
        Inherits Geometry2d
        Friend Xc, Yc, R As Double
        Friend Overrides Function Ends() As List(Of Double())
            Return New List(Of Double())
        End Function
        Friend Overrides Function KeyPoint(k As Integer) As Double()
            Return New Double() {Xc, Yc}
        End Function
        Friend Overrides Function Length() As Double
            Return 2 * Math.PI * R
        End Function
        Friend Overrides Function Describe() As String
            Return "center " & Listing.P(Xc, Yc) & " radius " & Listing.F(R)
        End Function
    End Class

    Public Class BSplineCurve2d
        Inherits Geometry2d
        Friend Order As Integer
        Friend ReadOnly Pts As New List(Of Double())

        ''' <summary>The number of points the curve passes through.</summary>
        Public ReadOnly Property NodeCount As Integer
            Get
                Return Pts.Count
            End Get
        End Property
        Friend Overrides Function Ends() As List(Of Double())
            Return If(Pts.Count = 0, New List(Of Double()), New List(Of Double()) From {Pts(0), Pts(Pts.Count - 1)})
        End Function
        Friend Overrides Function KeyPoint(k As Integer) As Double()
            Return Pts(Math.Min(Math.Max(k, 0), Pts.Count - 1))
        End Function
        Friend Overrides Function Length() As Double
            Dim s As Double
            For i As Integer = 1 To Pts.Count - 1
                s += Math.Sqrt((Pts(i)(0) - Pts(i - 1)(0)) ^ 2 + (Pts(i)(1) - Pts(i - 1)(1)) ^ 2)
            Next
            Return s
        End Function
        Friend Overrides Function Describe() As String
            Return "order " & Order & " nodes " & Pts.Count & ": " & String.Join(" ", Pts.Select(Function(p) Listing.P(p)))
        End Function
    End Class

    ''' <summary>The 2D elements of one kind in a sketch.</summary>
    Public Class Geometries2d(Of T As Geometry2d)
        Inherits ItemList(Of T)
        Friend Prof As SolidEdgePart.Profile
        Friend Function Put(g As T) As T
            g.Prof = Prof
            g.Number = L.Count + 1
            Prof.Elements.Add(g)
            Return Append(g)
        End Function
        Friend Sub Drop(g As Geometry2d)
            If L.Remove(TryCast(g, T)) Then
                For i As Integer = 0 To L.Count - 1
                    L(i).Number = i + 1
                Next
            End If
        End Sub
    End Class

    Public Class Lines2d
        Inherits Geometries2d(Of Line2d)
        Public Function AddBy2Points(x1 As Double, y1 As Double, x2 As Double, y2 As Double) As Line2d
            Return Put(New Line2d With {.X1 = x1, .Y1 = y1, .X2 = x2, .Y2 = y2})
        End Function
    End Class

    Public Class Arcs2d
        Inherits Geometries2d(Of Arc2d)
        ''' <summary>The arc from the start point counter-clockwise to the end point.</summary>
        Public Function AddByCenterStartEnd(xCenter As Double, yCenter As Double, xStart As Double, yStart As Double, xEnd As Double, yEnd As Double) As Arc2d
            Return Put(New Arc2d With {.Xc = xCenter, .Yc = yCenter, .Xs = xStart, .Ys = yStart, .Xe = xEnd, .Ye = yEnd})
        End Function
    End Class

    Public Class Circles2d
        Inherits Geometries2d(Of Circle2d)
        Public Function AddByCenterRadius(x As Double, y As Double, Radius As Double) As Circle2d
            Return Put(New Circle2d With {.Xc = x, .Yc = y, .R = Radius})
        End Function
    End Class

    Public Class BSplineCurves2d
        Inherits Geometries2d(Of BSplineCurve2d)
        ''' <summary>The curve of the given order through ArraySize points, given as x, y pairs in PointArray.</summary>
        Public Function AddByPoints(Order As Integer, ArraySize As Integer, PointArray As Object) As BSplineCurve2d
            Dim v = Listing.Numbers(PointArray)
            If ArraySize < 2 OrElse v.Count < 2 * ArraySize Then Throw New ArgumentException("A curve needs at least two points, given as x, y pairs.")
            Dim c As New BSplineCurve2d With {.Order = Order}
            For i As Integer = 0 To ArraySize - 1
                c.Pts.Add(New Double() {v(2 * i), v(2 * i + 1)})
            Next
            Return Put(c)
        End Function
    End Class

    ''' <summary>A relation between elements of a sketch, kept as made.</summary>
    Public Class Relation2d
        Friend Kind As String
        Friend Objects As Object()
        Friend KeyPoints As Integer()
        Friend Function Describe() As String
            Dim s As New List(Of String)
            For i As Integer = 0 To Objects.Length - 1
                s.Add(Listing.Label(Objects(i)) & If(KeyPoints Is Nothing, "", " keypoint " & KeyPoints(i)))
            Next
            Return Kind & " " & String.Join(", ", s)
        End Function
    End Class

    Public Class Relations2d
        Inherits ItemList(Of Relation2d)
        Private Function Put(kind As String, objects As Object(), Optional keys As Integer() = Nothing) As Relation2d
            For Each o In objects
                If o Is Nothing Then Throw New ArgumentNullException("Object", kind & " needs an element.")
            Next
            Return Append(New Relation2d With {.Kind = kind, .Objects = objects, .KeyPoints = keys})
        End Function
        ''' <summary>Joins keypoint KeypointIndex1 of Object1 to keypoint KeypointIndex2 of Object2.</summary>
        Public Function AddKeypoint(Object1 As Object, KeypointIndex1 As Integer, Object2 As Object, KeypointIndex2 As Integer) As Relation2d
            Return Put("Keypoint", {Object1, Object2}, {KeypointIndex1, KeypointIndex2})
        End Function
        Public Function AddVertical(Object1 As Object) As Relation2d
            Return Put("Vertical", {Object1})
        End Function
        Public Function AddHorizontal(Object1 As Object) As Relation2d
            Return Put("Horizontal", {Object1})
        End Function
        Public Function AddFix(Object1 As Object) As Relation2d
            Return Put("Fix", {Object1})
        End Function
        Public Function AddColinear(Object1 As Object, Object2 As Object) As Relation2d
            Return Put("Colinear", {Object1, Object2})
        End Function
        Public Function AddParallel(Object1 As Object, Object2 As Object) As Relation2d
            Return Put("Parallel", {Object1, Object2})
        End Function
        Public Function AddTangent(Object1 As Object, Object2 As Object) As Relation2d
            Return Put("Tangent", {Object1, Object2})
        End Function
        Public Function AddConcentric(Object1 As Object, Object2 As Object) As Relation2d
            Return Put("Concentric", {Object1, Object2})
        End Function
        Public Function AddPerpendicular(Object1 As Object, Object2 As Object) As Relation2d
            Return Put("Perpendicular", {Object1, Object2})
        End Function
    End Class

    Public Class Dimension
        Friend Kind As String
        Friend Objects As Object()
        Friend Value As Double
        Public Property ExposeName As String = ""
        Friend Function Describe() As String
            Return Kind & " " & String.Join(", ", Objects.Select(Function(o) Listing.Label(o))) & " value=" & Listing.F(Value) &
                If(ExposeName = "", "", " name=" & Listing.Q(ExposeName))
        End Function
    End Class

    Public Class Dimensions
        Inherits ItemList(Of Dimension)
        Friend Prof As SolidEdgePart.Profile

        ''' <summary>The length of a 2D element.</summary>
        Public Function AddLength(Object1 As Object) As Dimension
            Return Append(New Dimension With {.Kind = "Length", .Objects = {Object1}, .Value = DirectCast(Object1, Geometry2d).Length()})
        End Function

        ''' <summary>The distance from the start of Object1 to Object2 (to its line, for a line or an axis).</summary>
        Public Function AddDistanceBetweenObjects(Object1 As Object, x1 As Double, y1 As Double, z1 As Double, KeyPoint1 As Boolean,
                                                  Object2 As Object, x2 As Double, y2 As Double, z2 As Double, KeyPoint2 As Boolean) As Dimension
            Dim a As Double() = DirectCast(Object1, Geometry2d).KeyPoint(0), d As Double
            If TypeOf Object2 Is Line2d Then
                Dim l = DirectCast(Object2, Line2d), u As Double() = {l.X2 - l.X1, l.Y2 - l.Y1}
                d = Math.Abs((a(0) - l.X1) * u(1) - (a(1) - l.Y1) * u(0)) / Math.Max(Math.Sqrt(u(0) ^ 2 + u(1) ^ 2), 1.0E-300)
            ElseIf TypeOf Object2 Is SolidEdgePart.RefAxis Then
                d = DirectCast(Object2, SolidEdgePart.RefAxis).Distance(Prof.To3D(a(0), a(1)))
            Else
                Dim b As Double() = DirectCast(Object2, Geometry2d).KeyPoint(0)
                d = Math.Sqrt((a(0) - b(0)) ^ 2 + (a(1) - b(1)) ^ 2)
            End If
            Return Append(New Dimension With {.Kind = "Distance", .Objects = {Object1, Object2}, .Value = d})
        End Function
    End Class

    Public Class TextBox
        Friend Corners As Double()
        Public Property BorderType As TextBorderTypeConstants
        Public Property BorderOffset As Double
        Public Property Text As String = ""
    End Class

    Public Class TextBoxes
        Inherits ItemList(Of TextBox)
        ''' <summary>A text box between the corners (x1, y1, z1) and (x2, y2, z2).</summary>
        Public Function AddByTwoPoints(x1 As Double, y1 As Double, z1 As Double, x2 As Double, y2 As Double, z2 As Double) As TextBox
            Return Append(New TextBox With {.Corners = {x1, y1, z1, x2, y2, z2}})
        End Function
    End Class

End Namespace
