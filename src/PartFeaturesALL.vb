''' <summary>
''' Describes one part as CreatePartInCad reads it: the sketches (in the component's own length
''' units) and the features made from them. Every holder exists from the start; a holder whose
''' sketch has no entities, or whose name is empty, is skipped by the CAD routines.
''' </summary>
Public Class PartFeaturesALL
    ' Front, Top and Right keep the numbers strPlane reads (1, 2, 3).
    Public Enum PlanesCI
        Origin = 0
        Front = 1
        Top = 2
        Right = 3
        HelicalPlane = 4
        WormGearTooth = 5
        WormGearToothByWormAxis = 6
    End Enum
    Public Enum WormWheelCutType
        Loft = 0
        Cavity = 1
    End Enum

    Public PartName As String = ""
    Public SketchExtrudeBase As New ExtrudeCI
    Public SketchRevolveBase As New RevolveCI
    Public SketchExtrudeTooth As New ExtrudeCI
    Public HelicalRackTooth As New HelicalRackCI
    Public HelicalGearTooth As New HelixCI
    Public SketchLoftTooth As New LoftCI
    Public Sweep As New SweepCI
    Public WormHelix As New HelixCI
    Public WormGearHelix As New HelixCI
    Public GuideCurveSet As New GuideCurveSetCI
    Public WormWheelCutMethod As WormWheelCutType = WormWheelCutType.Loft
    Public Pattern As New PatternCI
    Public MirrorDouble As New MirrorDoubleCI
    Public HubRevolve1 As New RevolveCI
    Public HubRevolve2 As New RevolveCI
    Public TaperBoreRevolve As New RevolveCI
    Public BushingRevolve As New RevolveCI
    Public Keyway As New ExtrudeCI
    Public AuxiliarySketch As New ExtrudeCI
    ''' <summary>AssyPosition of each part joined to this one, or Nothing.</summary>
    Public colJoinedObjects As Collection
    ''' <summary>A SplineInternal cut as the bore, or Nothing.</summary>
    Public objBore As Object
End Class

''' <summary>One sketch: its entities (LineCI, ArcByCSECI, CircleCI, BSplineCI) and its plane.</summary>
Public Class SketchCI
    Public Entities As Collection
    Public SketchName As String = ""
    Public Plane As PartFeaturesALL.PlanesCI = PartFeaturesALL.PlanesCI.Front
    ''' <summary>Three points (x, y, z) of the sketch plane, for a plane made by three points.</summary>
    Public dblPlanePoints(2, 2) As Double
    Public dblPlaneAngle As Double

    ''' <summary>Adds an entity and returns it.</summary>
    Public Function Add(ByVal objEntity As Object) As Object
        If Entities Is Nothing Then Entities = New Collection
        Entities.Add(objEntity)
        Return objEntity
    End Function
End Class

Public Class EntitiesCI
    Public Enum PatternType
        None = 0
        Circular = 1
        Linear = 2
    End Enum
End Class

Public Class LineCI
    Public Xs, Ys, Xe, Ye As Double
    Public Sub New()
    End Sub
    Public Sub New(ByVal dblXs As Double, ByVal dblYs As Double, ByVal dblXe As Double, ByVal dblYe As Double)
        Xs = dblXs : Ys = dblYs : Xe = dblXe : Ye = dblYe
    End Sub
End Class

''' <summary>An arc by centre, start and end; Direction 1 runs counterclockwise from start to end.</summary>
Public Class ArcByCSECI
    Public Xc, Yc, Xs, Ys, Xe, Ye As Double
    Public Direction As Integer = 1
    Public Sub New()
    End Sub
    Public Sub New(ByVal dblXc As Double, ByVal dblYc As Double, ByVal dblXs As Double, ByVal dblYs As Double, ByVal dblXe As Double, ByVal dblYe As Double, ByVal intDirection As Integer)
        Xc = dblXc : Yc = dblYc : Xs = dblXs : Ys = dblYs : Xe = dblXe : Ye = dblYe : Direction = intDirection
    End Sub
End Class

Public Class CircleCI
    Public Xc, Yc, Radius As Double
    Public Sub New(ByVal dblXc As Double, ByVal dblYc As Double, ByVal dblRadius As Double)
        Xc = dblXc : Yc = dblYc : Radius = dblRadius
    End Sub
End Class

''' <summary>A curve through computed points, Points(i, 0) = x and Points(i, 1) = y.</summary>
Public Class BSplineCI
    Public Points(,) As Double
    Public Sub New(ByVal dblPoints(,) As Double)
        Points = dblPoints
    End Sub
End Class

Public Class ExtrudeCI
    Public SketchCI As New SketchCI
    Public Name As String = ""
    Public Depth1 As Double
    Public Depth2 As Double
    Public IsCut As Boolean
    ''' <summary>1 extrudes to one side, 2 to both sides.</summary>
    Public intSideSE As Integer = 1
    ''' <summary>Offset of the sketch plane from its base plane (joined parts).</summary>
    Public Offset As Double
End Class

Public Class RevolveCI
    Public SketchCI As New SketchCI
    Public Name As String = ""
    Public Axis As LineCI
    Public Degrees As Double = 360
    Public IsCut As Boolean
    ''' <summary>Thickness used when the part is extruded instead of revolved.</summary>
    Public Depth As Double
End Class

Public Class HelixCI
    Public SketchCI As New SketchCI
    Public SketchName As String = ""
    Public CutName As String = ""
    Public HelixName As String = ""
    Public HelixPlane As PartFeaturesALL.PlanesCI = PartFeaturesALL.PlanesCI.Right
    Public HelixPlaneName As String = ""
    Public StartPlane As PartFeaturesALL.PlanesCI = PartFeaturesALL.PlanesCI.Front
    Public ToothPlaneName As String = ""
    Public IsCut As Boolean = True
    Public Clockwise As Boolean
    Public Reversed As Boolean
    Public FlipPlaneDirection As Boolean
    Public dblHelixAngle As Double
    Public dblHelixDepth As Double
    Public dblHelixDiameter As Double
    Public dblPlaneOffset As Double
    Public dblWormLead As Double
    Public dblYc As Double
    Public intWormThreads As Integer = 1
End Class

Public Class HelicalRackCI
    Inherits HelixCI
End Class

Public Class LoftCI
    Public Const MaxSketches As Integer = 20
    Public Name As String = ""
    Public IsCut As Boolean = True
    Public intSketches As Integer
    Public Sketch(MaxSketches - 1) As SketchCI
    Public dblXc(MaxSketches - 1) As Double
    Public blnPlaneDirection(MaxSketches - 1) As Boolean
    Public Offsetplane As PartFeaturesALL.PlanesCI = PartFeaturesALL.PlanesCI.Front
    Public dblWormAxisDist As Double
End Class

''' <summary>The bevel tooth: its sketches on three-point planes, and the 3D sweep point sets.</summary>
Public Class SweepCI
    Public Name As String = ""
    Public intSketches As Integer
    Public SketchesCI(LoftCI.MaxSketches - 1) As SketchCI
    ''' <summary>Each a Double(,) of points (x, y, z).</summary>
    Public SweepPoints(2) As Object
    Default Public ReadOnly Property Item(ByVal intIndex As Integer) As Object
        Get
            Return SweepPoints(intIndex)
        End Get
    End Property
End Class

''' <summary>Each guide curve is a collection of points, each point a Double() of x, y, z.</summary>
Public Class GuideCurveSetCI
    Public Name As String = ""
    Public GuideCurve1 As New Collection
    Public GuideCurve2 As New Collection
    Public GuideCurve3 As New Collection
    Public GuideCurve4 As New Collection
End Class

Public Class PatternCI
    Public Name As String = ""
    Public PatternType As EntitiesCI.PatternType = EntitiesCI.PatternType.None
    Public Plane As PartFeaturesALL.PlanesCI = PartFeaturesALL.PlanesCI.Front
    ''' <summary>Circular: the angle between copies in radians. Linear: the spacing in inches.</summary>
    Public RepeatIncrement As Double
    Public TeethToPattern As Integer
    Public TeethToPatternGoNoGoSector As Integer
    Public dblPatternRadius As Double

    ''' <summary>intCount copies spaced evenly round the axis at dblRadius.</summary>
    Public Sub SetCircular(ByVal strName As String, ByVal intCount As Integer, ByVal dblRadius As Double)
        Name = strName
        PatternType = EntitiesCI.PatternType.Circular
        TeethToPattern = intCount
        RepeatIncrement = 2 * Math.PI / intCount
        dblPatternRadius = dblRadius
    End Sub
End Class

Public Class MirrorDoubleCI
    Public blnCreate As Boolean
    Public Plane1 As PartFeaturesALL.PlanesCI = PartFeaturesALL.PlanesCI.Front
    Public Plane2 As PartFeaturesALL.PlanesCI = PartFeaturesALL.PlanesCI.Right
End Class
