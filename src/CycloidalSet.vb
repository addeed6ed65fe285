''' <summary>Which models CreateActiveComponent makes of a cycloidal set.</summary>
Public Enum CycloidalCreation
    Both_Pin_and_Lobe
    Lobe_Model
    Pin_Model
End Enum

''' <summary>
''' A cycloidal drive: a disc of intLobes lobes running eccentrically (dblEccentricRadius) inside a ring
''' of intLobes + 1 pins on the pitch circle. The path of a pin centre seen from the disc is the curtate
''' epicycloid of a rolling circle r2 = R/Zp on a base circle r1 = R·(Zp − 1)/Zp (R the pitch radius,
''' Zp the pins): x = R·cos t − e·cos(Zp·t), y = R·sin t − e·sin(Zp·t). The disc profile is that path
''' offset inward by the pin radius.
''' </summary>
<Serializable>
Public Class CycloidalSet
    Inherits HubBore

    Public intLobes As Integer = 10
    Public dblEccentricRadius As Double = 0.1

    Public Property strName As String = "Cycloidal"
    Public Overrides Property Units As ciUnits = ciUnits.Inches
    Public Property Create_Lobes_and_or_Pins As CycloidalCreation = CycloidalCreation.Both_Pin_and_Lobe
    ''' <summary>The diameter of the circle through the pin centres.</summary>
    Public Property Pitch_Diameter As Double = 4
    Public Property Pin_Diameter As Double = 0.375
    ''' <summary>The thickness of the disc and the length of the pins.</summary>
    Public Property Thickness As Double = 0.5

    Public Sub New()
        dblBore(Me) = 1
    End Sub

    Public Property Number_of_Lobes As Integer
        Get
            Return intLobes
        End Get
        Set(ByVal value As Integer)
            intLobes = value
        End Set
    End Property
    Public ReadOnly Property Number_of_Pins As Integer
        Get
            Return intLobes + 1
        End Get
    End Property
    ''' <summary>The eccentricity e of the disc centre; e·Zp/R below 1 keeps the curve curtate.</summary>
    Public Property Eccentricity As Double
        Get
            Return dblEccentricRadius
        End Get
        Set(ByVal value As Double)
            dblEccentricRadius = value
        End Set
    End Property
    Public Property Bore As Double
        Get
            Return dblBore(Me)
        End Get
        Set(ByVal value As Double)
            dblBore(Me) = value
        End Set
    End Property
    ''' <summary>The base circle radius of the epicycloid, R·Zl/Zp.</summary>
    Public ReadOnly Property r1 As Double
        Get
            Return Pitch_Diameter / 2 * intLobes / Number_of_Pins
        End Get
    End Property
    ''' <summary>The rolling circle radius of the epicycloid, R/Zp.</summary>
    Public ReadOnly Property r2 As Double
        Get
            Return Pitch_Diameter / 2 / Number_of_Pins
        End Get
    End Property

    ''' <summary>The lobe disc: the offset epicycloid as a closed B-spline, 36 points a lobe, with its bore.</summary>
    Public Function PartCAD(ByVal myAP As AssyPosition, Optional ByVal blnFlag As Boolean = False) As PartFeaturesALL
        Dim sk As New PartFeaturesALL
        Dim R As Double = r1 + r2, e As Double = dblEccentricRadius, rp As Double = Pin_Diameter / 2
        Dim z As Integer = Number_of_Pins, n As Integer = 36 * Math.Max(1, intLobes)
        Dim pts(n, 1) As Double
        For i As Integer = 0 To n
            Dim t As Double = 2 * Math.PI * i / n
            Dim dx As Double = -R * Math.Sin(t) + e * z * Math.Sin(z * t)
            Dim dy As Double = R * Math.Cos(t) - e * z * Math.Cos(z * t)
            Dim l As Double = Math.Sqrt(dx * dx + dy * dy)
            pts(i, 0) = R * Math.Cos(t) - e * Math.Cos(z * t) - rp * dy / l
            pts(i, 1) = R * Math.Sin(t) - e * Math.Sin(z * t) + rp * dx / l
        Next
        sk.PartName = strName & "Lobes"
        With sk.SketchExtrudeBase
            .Name = "LobeDisc"
            .SketchCI.SketchName = "LobeSketch"
            .SketchCI.Add(New BSplineCI(pts))
            .Depth1 = Thickness / 2
            .Depth2 = Thickness / 2
            .intSideSE = 2
        End With
        AddHubBore(sk, Thickness)
        Return sk
    End Function

    ''' <summary>The pins: one pin extruded at the pitch radius and patterned Zp times round the axis.</summary>
    Public Function PartCADPins(ByVal myAP As AssyPosition, Optional ByVal blnFlag As Boolean = False) As PartFeaturesALL
        Dim sk As New PartFeaturesALL
        sk.PartName = strName & "Pins"
        With sk.SketchExtrudeTooth
            .Name = "Pin"
            .SketchCI.SketchName = "PinSketch"
            .SketchCI.Add(New CircleCI(Pitch_Diameter / 2, 0, Pin_Diameter / 2))
            .Depth1 = Thickness / 2
            .Depth2 = Thickness / 2
            .intSideSE = 2
        End With
        sk.Pattern.SetCircular("PinPattern", Number_of_Pins, Pitch_Diameter / 2)
        Return sk
    End Function
End Class
