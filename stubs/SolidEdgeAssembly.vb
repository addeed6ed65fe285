' Stand-in for the CAD system's automation library (SolidEdgeAssembly namespace): an assembly kept in
' memory as its occurrences (file, place, turn) and 3D relations, in the order made.
Imports SolidEdgeFramework

Namespace SolidEdgeAssembly

    Public Enum ConstraintTypeConstants
        seConstraintGround = 1
        seConstraintPlanar = 2
        seConstraintGear = 3
    End Enum

    Public Enum Relation3dGearTypeConstants
        igRelation3dGearTypeRotaryRotary = 0
    End Enum

    Public Enum Relation3dGearRatioTypeConstants
        igRelation3dGearRatioTypeNumberOfTurns = 0
        igRelation3dGearRatioTypeNumberOfTeeth = 1
    End Enum

    Public Class AssemblyDocument
        Inherits SolidEdgeDocument

        Friend Sub New(app As SolidEdgeFramework.Application, template As String)
            MyBase.New(app, template)
            Occurrences = New Occurrences With {.Doc = Me}
        End Sub

        Friend Overrides ReadOnly Property Extension As String
            Get
                Return ".asm"
            End Get
        End Property

        Public ReadOnly Property Occurrences As Occurrences

        Public ReadOnly Property Relations3d As New Relations3d

        ''' <summary>Entity (a plane, axis or face of a part) as seen through Occurrence, for a relation.</summary>
        Public Function CreateReference(Occurrence As Object, Entity As Object) As Reference
            If Not TypeOf Occurrence Is Occurrence OrElse Entity Is Nothing Then Throw New ArgumentException("A reference needs an occurrence and an element of its part.")
            Return New Reference(Occurrence, Entity)
        End Function

        Friend Overrides Sub Describe(lines As List(Of String))
            For Each o As Occurrence In Occurrences.L
                lines.Add("Occurrence " & o.Number & " " & Listing.Q(o.Name) & " file=" & Listing.Q(o.OccurrenceFileName) & " origin=" & Vec.Text(o.T) &
                          " x=" & Vec.Text(o.Axes(0)) & " y=" & Vec.Text(o.Axes(1)) & " z=" & Vec.Text(o.Axes(2)))
            Next
            For i As Integer = 0 To Relations3d.L.Count - 1
                Dim r = Relations3d.L(i)
                lines.Add("Relation3d " & (i + 1) & " " & r.Kind & " " & String.Join(", ", r.Parts.Select(Function(p) Listing.Label(p))) & r.Params)
            Next
        End Sub
    End Class

    ''' <summary>A part placed in the assembly: turned by Axes (its x, y, z directions) and moved to T.</summary>
    Public Class Occurrence
        Friend Doc As AssemblyDocument
        Friend Number As Integer
        Friend T As Double() = Vec.V(0, 0, 0)
        Friend Axes As Double()() = {Vec.V(1, 0, 0), Vec.V(0, 1, 0), Vec.V(0, 0, 1)}
        Private m_Name As String
        Private m_File As String

        Friend Sub New(doc As AssemblyDocument, file As String, name As String, number As Integer)
            Me.Doc = doc : m_File = file : m_Name = name : Me.Number = number
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return m_Name
            End Get
        End Property

        ''' <summary>The part's file, with forward slashes.</summary>
        Public ReadOnly Property OccurrenceFileName As String
            Get
                Return m_File
            End Get
        End Property

        ''' <summary>The document saved under that file in this session (else an empty one).</summary>
        Public ReadOnly Property OccurrenceDocument As Object
            Get
                Return Doc.App.OpenFile(m_File)
            End Get
        End Property

        Public Sub Move(DeltaX As Double, DeltaY As Double, DeltaZ As Double)
            T = Vec.Add(T, Vec.V(DeltaX, DeltaY, DeltaZ))
        End Sub

        ''' <summary>Turns the part by Angle (radians, right hand) about the line from point 1 to point 2.</summary>
        Public Sub Rotate(AxisX1 As Double, AxisY1 As Double, AxisZ1 As Double, AxisX2 As Double, AxisY2 As Double, AxisZ2 As Double, Angle As Double)
            Dim p = Vec.V(AxisX1, AxisY1, AxisZ1), k = Vec.Unit(Vec.Subt(Vec.V(AxisX2, AxisY2, AxisZ2), p))
            If Vec.Len(k) = 0 Then Throw New ArgumentException("The two axis points are the same.")
            For i As Integer = 0 To 2
                Axes(i) = Vec.Turn(Axes(i), k, Angle)
            Next
            T = Vec.TurnAbout(T, p, k, Angle)
        End Sub
    End Class

    Public Class Occurrences
        Inherits ItemList(Of Occurrence)
        Friend Doc As AssemblyDocument

        ''' <summary>Places the part file at the origin, grounded (the ground relation is the newest relation).</summary>
        Public Function AddByFilename(OccurrenceFileName As String) As Occurrence
            Dim f As String = Listing.FilePath(OccurrenceFileName)
            If f = "" Then Throw New ArgumentException("No file name.", "OccurrenceFileName")
            Dim n As String = System.IO.Path.GetFileName(f)
            Dim o As New Occurrence(Doc, f, n & ":" & (L.Where(Function(x) System.IO.Path.GetFileName(x.OccurrenceFileName) = n).Count() + 1), L.Count + 1)
            Append(o)
            Doc.Relations3d.Append(New GroundRelation3d With {.Owner = Doc.Relations3d, .Kind = "Ground", .Parts = {o}})
            Return o
        End Function
    End Class

    ''' <summary>What every 3D relation has: its kind, the parts it ties, its parameters.</summary>
    Public MustInherit Class Relation3d
        Friend Owner As Relations3d
        Friend Kind As String
        Friend Parts As Object()
        Friend Overridable ReadOnly Property Params As String
            Get
                Return ""
            End Get
        End Property
    End Class

    Public Class GroundRelation3d
        Inherits Relation3d
        Public Sub Delete()
            Owner.L.Remove(Me)
        End Sub
    End Class

    Public Class PlanarRelation3d
        Inherits Relation3d
        Friend Aligned As Boolean
        Friend Overrides ReadOnly Property Params As String
            Get
                Return " aligned=" & Aligned
            End Get
        End Property
    End Class

    Public Class GearRelation3d
        Inherits Relation3d
        Friend Text As String
        Public Property FixedRotate As Boolean = True
        Friend Overrides ReadOnly Property Params As String
            Get
                Return Text & " fixedrotate=" & FixedRotate
            End Get
        End Property
    End Class

    Public Class Relations3d
        Inherits ItemList(Of Relation3d)

        Private Shared Function Refs(ParamArray r() As Object) As Object()
            For Each x In r
                If Not TypeOf x Is Reference Then Throw New ArgumentException("A relation needs references made by CreateReference.")
            Next
            Return r
        End Function

        ''' <summary>Keeps the two planes (or faces) on one plane, facing alike when NormalsAligned.</summary>
        Public Function AddPlanar(Element1 As Object, Element2 As Object, NormalsAligned As Boolean, ConstraintPoint1 As Object, ConstraintPoint2 As Object) As PlanarRelation3d
            Return Append(New PlanarRelation3d With {.Kind = "Planar", .Parts = Refs(Element1, Element2), .Aligned = NormalsAligned})
        End Function

        ''' <summary>Turns the two parts together in the ratio RatioValue1 : RatioValue2.</summary>
        Public Function AddGear(Element1 As Object, Element2 As Object, GearType As Integer, RatioType As Integer, RatioValue1 As Double, RatioValue2 As Double) As GearRelation3d
            Return Append(New GearRelation3d With {.Kind = "Gear", .Parts = Refs(Element1, Element2),
                .Text = " type=" & Listing.EnumText(GetType(Relation3dGearTypeConstants), GearType) & " ratiotype=" &
                        Listing.EnumText(GetType(Relation3dGearRatioTypeConstants), RatioType) & " ratio=" & Listing.F(RatioValue1) & ":" & Listing.F(RatioValue2)})
        End Function
    End Class

End Namespace
