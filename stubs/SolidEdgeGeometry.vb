' Stand-in for the CAD system's automation library (SolidEdgeGeometry namespace): the edges and
' faces a feature reports, derived from its sketches (no solid is computed).
Imports SolidEdgeFramework

Namespace SolidEdgeGeometry

    Public Enum FeatureTopologyQueryTypeConstants
        igQueryAll = 1
    End Enum

    Public Enum GNTTypePropertyConstants
        igCylinder = -114972029
    End Enum

    ''' <summary>The kind of surface a face lies on, as Face.Geometry.Type gives it.</summary>
    Friend Enum SurfaceKind
        Cylinder = GNTTypePropertyConstants.igCylinder
        Plane = 1
        Cone = 2
        Torus = 3
        Other = 4
    End Enum

    ''' <summary>An edge: a circle (centre, radius, through P1) or a line from P1 to P2.</summary>
    Public Class Edge
        Friend Kind As String
        Friend P1, P2, Center As Double()
        Friend Radius As Double
        Friend Owner As String
        Friend Number As Integer
        Friend Function Label() As String
            Return "Edge " & Number & " (" & Kind & If(Kind = "circle", " radius " & Listing.F(Radius) & " through " & Listing.P(P1), " " & Listing.P(P1) & " - " & Listing.P(P2)) &
                ") of " & Owner
        End Function
    End Class

    Public Class Edges
        Inherits ItemList(Of Edge)
    End Class

    Public Class Face
        Friend Kind As SurfaceKind
        Friend Owner As Object
        Friend Number As Integer

        ''' <summary>The surface the face lies on.</summary>
        Public ReadOnly Property Geometry As Object
            Get
                Return New Surface With {.Type = Kind}
            End Get
        End Property

        Friend Function Label() As String
            Return "Face " & Number & " (" & Kind.ToString().ToLower() & ") of " & Listing.Label(Owner)
        End Function
    End Class

    Public Class Surface
        Public Property Type As Integer
    End Class

    Public Class Faces
        Inherits ItemList(Of Face)
    End Class

    ''' <summary>Declared by callers only.</summary>
    Public Class Vertex
    End Class

    ''' <summary>The faces of a model's features, in the order the features were made.</summary>
    Public Class Body
        Friend ReadOnly Found As New List(Of Face)
        Public Function Faces(QueryType As Integer) As Faces
            Dim r As New Faces
            r.L.AddRange(Found)
            Return r
        End Function
    End Class

End Namespace
