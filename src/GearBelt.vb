''' <summary>
''' A synchronous (timing) belt pulley. Pitch diameter N·p/π; outside diameter the pitch diameter less
''' twice the pitch line differential a. Trapezoidal sections MXL to XXH (RMA IP-24, ISO 5294): the groove
''' of the generating rack, bottom width bg, depth hg, flank angle 2φ. HTD sections (ISO 13050): a round
''' bottomed groove as deep as the belt tooth (ht), its radius taken as 0.38·p, the belt tooth's.
''' </summary>
<Serializable>
Public Class GearBelt
    Inherits HubBore

    Public Enum BeltPitch
        MXL
        XL
        L
        H
        XH
        XXH
        HTD_3M
        HTD_5M
        HTD_8M
        HTD_14M
    End Enum
    Public Enum FlangeCreation
        No_Flange
        Standard_Flange
        Cast_Flange
        Single_Cast_Flange
    End Enum

    ' Inches, in the order of BeltPitch: pitch, pitch line differential a, flank angle 2φ (0: round
    ' bottom), groove bottom width bg (round: 2·radius), groove depth, belt thickness hs, and the toothed
    ' face over the belt width, flanged and unflanged.
    Private Const mm As Double = 1 / 25.4
    Private Shared ReadOnly m_Table(,) As Double = {
        {0.08, 0.01, 40, 0.033, 0.027, 0.045, 0.03, 0.07},
        {0.2, 0.01, 50, 0.052, 0.065, 0.09, 0.04, 0.17},
        {0.375, 0.015, 40, 0.12, 0.105, 0.14, 0.05, 0.17},
        {0.5, 0.0275, 40, 0.165, 0.12, 0.16, 0.06, 0.25},
        {0.875, 0.055, 40, 0.311, 0.281, 0.44, 0.12, 0.37},
        {1.25, 0.06, 40, 0.479, 0.406, 0.62, 0.12, 0.37},
        {3 * mm, 0.381 * mm, 0, 2.28 * mm, 1.21 * mm, 2.4 * mm, 1 * mm, 3 * mm},
        {5 * mm, 0.5715 * mm, 0, 3.8 * mm, 2.08 * mm, 3.8 * mm, 1.5 * mm, 4 * mm},
        {8 * mm, 0.686 * mm, 0, 6.08 * mm, 3.38 * mm, 6 * mm, 2 * mm, 6 * mm},
        {14 * mm, 1.397 * mm, 0, 10.64 * mm, 6.02 * mm, 10 * mm, 3 * mm, 9 * mm}}

    Private m_intTeeth As Integer = 24

    Public Property strName As String = "Timing Pulley"
    Public Overrides Property Units As ciUnits = ciUnits.Inches
    Public ReadOnly Property Annotation As New AnnotationGearBelt
    Public Property Belt_Pitch As BeltPitch = BeltPitch.XL
    Public Property Belt_Width As Double = 0.375
    ''' <summary>Flanges rise the belt thickness above the outside diameter; pressed ones are half the belt thickness thick, cast ones the whole.</summary>
    Public Property Flange_Creation As FlangeCreation = FlangeCreation.Standard_Flange

    Public Sub New()
        dblBore(Me) = 0.375
        dblHubDiameterSide(2) = 1
        dblHubProjectionSide(2) = 0.375
    End Sub

    ' Column i of the table in part units.
    Private Function T(ByVal i As Integer) As Double
        Return m_Table(Belt_Pitch, i) * If(i = 2, 1, UnitsPerInch)
    End Function

    Public Property intNumberOfTeeth As Integer
        Get
            Return m_intTeeth
        End Get
        Set(ByVal value As Integer)
            m_intTeeth = Math.Max(3, value)
        End Set
    End Property
    Public ReadOnly Property Diameter_Pitch As Double
        Get
            Return m_intTeeth * T(0) / Math.PI
        End Get
    End Property
    Private ReadOnly Property DiameterOutside As Double
        Get
            Return Diameter_Pitch - 2 * T(1)
        End Get
    End Property
    ''' <summary>The toothed face: the belt width with the allowance of a flanged or an unflanged pulley.</summary>
    Public ReadOnly Property dblToothWidth As Double
        Get
            Return Belt_Width + T(If(Flange_Creation = FlangeCreation.No_Flange, 7, 6))
        End Get
    End Property

    ''' <summary>
    ''' The body and its flanges revolved on the Top plane (x radial, y along the axis; side 1 at +y),
    ''' one groove on the Front plane cut across the toothed face and patterned N times, then hubs and
    ''' bore. A single cast flange is on side 1.
    ''' </summary>
    Public Function PartCAD(ByVal myAP As AssyPosition, Optional ByVal blnFlag As Boolean = False) As PartFeaturesALL
        Dim sk As New PartFeaturesALL
        Dim N As Integer = m_intTeeth, Ro As Double = DiameterOutside / 2, hs As Double = T(5), Rf As Double = Ro + hs
        Dim t1, t2 As Double
        Select Case Flange_Creation
            Case FlangeCreation.Standard_Flange : t1 = hs / 2 : t2 = hs / 2
            Case FlangeCreation.Cast_Flange : t1 = hs : t2 = hs
            Case FlangeCreation.Single_Cast_Flange : t1 = hs
        End Select
        Dim W As Double = dblToothWidth + t1 + t2, yA As Double = -W / 2 + t2, yB As Double = W / 2 - t1
        sk.PartName = strName

        Dim pts As New Collection
        pts.Add(New Double() {0, -W / 2})
        If t2 > 0 Then pts.Add(New Double() {Rf, -W / 2}) : pts.Add(New Double() {Rf, yA})
        pts.Add(New Double() {Ro, yA})
        pts.Add(New Double() {Ro, yB})
        If t1 > 0 Then pts.Add(New Double() {Rf, yB}) : pts.Add(New Double() {Rf, W / 2})
        pts.Add(New Double() {0, W / 2})
        With sk.SketchRevolveBase
            .Name = "Body"
            .SketchCI.SketchName = "SketchRevolve" & strName
            .SketchCI.Plane = PartFeaturesALL.PlanesCI.Top
            For i As Integer = 1 To pts.Count
                Dim p1() As Double = pts(i), p2() As Double = pts(i Mod pts.Count + 1)
                .SketchCI.Add(New LineCI(p1(0), p1(1), p2(0), p2(1)))
            Next
        End With

        ' The groove on the +y axis, closed a quarter pitch outside the outside diameter.
        Dim hg As Double = T(4), bg As Double = T(3), Rt As Double = Ro + T(0) / 4, Rb As Double = Ro - hg
        Dim tn As Double = Math.Tan(T(2) / 2 * Deg2Rad), wt As Double = bg / 2 + (Rt - Rb) * tn
        With sk.SketchExtrudeTooth
            .Name = "ToothCut"
            .IsCut = True
            .SketchCI.SketchName = "SketchTooth" & strName
            ' Depth1 runs along the Front plane's normal, toward side 2 (-y); Depth2 toward side 1.
            .Depth1 = -yA
            .Depth2 = yB
            .intSideSE = 2
            With .SketchCI
                If T(2) = 0 Then
                    Rb += bg / 2
                    .Add(New ArcByCSECI(0, Rb, -bg / 2, Rb, bg / 2, Rb, 1))
                Else
                    .Add(New LineCI(-bg / 2, Rb, bg / 2, Rb))
                End If
                .Add(New LineCI(bg / 2, Rb, wt, Rt))
                .Add(New LineCI(wt, Rt, -wt, Rt))
                .Add(New LineCI(-wt, Rt, -bg / 2, Rb))
            End With
        End With
        sk.Pattern.SetCircular("Pattern" & strName, N, Diameter_Pitch / 2)
        AddHubBore(sk, W)
        Return sk
    End Function
End Class
