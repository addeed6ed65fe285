''' <summary>
''' Where one component sits in the assembly and how it mates to its parent position. Mate_Type and
''' intMateType are two names of one value.
''' </summary>
<Serializable>
Public Class AssyPosition
    Public objComponent As Object
    Public objParentAssyPosition As AssyPosition
    Public strComponentName As String = ""
    Public intInstance As Short = 1
    Public Gear_Type As Spur.GearType
    Public dblX As Double
    Public dblY As Double
    Public dblZ As Double
    Public sngMateCompensateAngle As Single
    Public dblSpurShaftAngle As Double
    Private m_MateType As MateType = MateType.None

    Public Property Mate_Type As MateType
        Get
            Return m_MateType
        End Get
        Set(ByVal value As MateType)
            m_MateType = value
        End Set
    End Property
    Public Property intMateType As MateType
        Get
            Return m_MateType
        End Get
        Set(ByVal value As MateType)
            m_MateType = value
        End Set
    End Property

    ''' <summary>The component of the parent position.</summary>
    Public ReadOnly Property objComponentParent As Object
        Get
            Return If(objParentAssyPosition Is Nothing, Nothing, objParentAssyPosition.objComponent)
        End Get
    End Property

    ''' <summary>Half the sum of the pitch diameters, or half their difference when one gear is internal.</summary>
    Public ReadOnly Property dblCenterDistanceStandard As Double
        Get
            If Not (TypeOf objComponent Is Spur AndAlso TypeOf objComponentParent Is Spur) Then Return 0
            Dim g1 As Spur = objComponent, g2 As Spur = objComponentParent
            If g1.External_Internal_Rack = Spur.ExternalInternalRack.Internal Or g2.External_Internal_Rack = Spur.ExternalInternalRack.Internal Then
                Return Math.Abs(g1.dblPitchDiameter - g2.dblPitchDiameter) / 2
            End If
            Return (g1.dblPitchDiameter + g2.dblPitchDiameter) / 2
        End Get
    End Property

    ''' <summary>
    ''' The operating centre distance less the standard one: the pair's addendum modifications set the working
    ''' pressure angle, inv aw = inv at + 2 tan an (x2 +- x1) / (z2 +- z1), and aw = a cos at / cos aw.
    ''' </summary>
    Public ReadOnly Property Center_Distance_Extension As Double
        Get
            Dim a As Double = dblCenterDistanceStandard
            If a = 0 Then Return 0
            Dim g1 As Spur = objComponent, g2 As Spur = objComponentParent
            If g1.External_Internal_Rack = Spur.ExternalInternalRack.Internal Then g1 = objComponentParent : g2 = objComponent
            Dim k As Integer = If(g2.External_Internal_Rack = Spur.ExternalInternalRack.Internal, -1, 1)
            Dim at As Double = g1.dblPressureAngle * Deg2Rad
            Dim dblInvW As Double = Inv(at) + 2 * Math.Tan(g1.Pressure_Angle_Normal * Deg2Rad) *
                (g2.Addendum_Modification_Coefficient + k * g1.Addendum_Modification_Coefficient) / (g2.intNumberOfTeeth + k * g1.intNumberOfTeeth)
            Return a * Math.Cos(at) / Math.Cos(InvInverse(dblInvW)) - a
        End Get
    End Property

    Public ReadOnly Property dblCenterDistanceActual As Double
        Get
            Return dblCenterDistanceStandard + Center_Distance_Extension
        End Get
    End Property

    ''' <summary>The shaft angle of a bevel pair: the sum of the two pitch angles.</summary>
    Public ReadOnly Property dblSumofPitchAngles As Double
        Get
            If TypeOf objComponent Is Bevel Then Return DirectCast(objComponent, Bevel).Angles_Sum_of_Pitch
            Return 0
        End Get
    End Property

    Public ReadOnly Property dblBevelShaftAngle As Double
        Get
            Return dblSumofPitchAngles
        End Get
    End Property

    ''' <summary>A gear-mated position sits beside its parent at the operating centre distance.</summary>
    Public Sub Recalculate()
        If m_MateType = MateType.Gear AndAlso objParentAssyPosition IsNot Nothing AndAlso TypeOf objComponent Is Spur Then
            dblX = objParentAssyPosition.dblX + dblCenterDistanceActual
            dblY = objParentAssyPosition.dblY
            dblZ = objParentAssyPosition.dblZ
        End If
        If objComponent IsNot Nothing Then strComponentName = objComponent.strName
    End Sub

    ''' <summary>The gear-mated position of this spur pair: this one, or the one mated to it.</summary>
    Private Function GearMate() As AssyPosition
        If m_MateType = MateType.Gear AndAlso objParentAssyPosition IsNot Nothing Then Return Me
        For Each objAP As AssyPosition In objAssemblyGearTeq.colAssyPositions
            If objAP.objParentAssyPosition Is Me AndAlso objAP.Mate_Type = MateType.Gear Then Return objAP
        Next
        Return Nothing
    End Function

    ''' <summary>The mesh note of a spur pair; a single line when this position has no gear mate.</summary>
    Public Function GetAssemblyNoteText() As String()
        Dim objAP As AssyPosition = GearMate()
        If objAP Is Nothing OrElse Not TypeOf objAP.objComponent Is Spur OrElse Not TypeOf objAP.objComponentParent Is Spur Then
            Return New String() {"GEAR MESH DATA"}
        End If
        Dim g1 As Spur = objAP.objComponentParent, g2 As Spur = objAP.objComponent
        Dim f As String = g1.strDecimals
        Return New String() {"GEAR MESH DATA",
            CadCase(g1.strName & ": ") & g1.intNumberOfTeeth & CadCase(" teeth"),
            CadCase(g2.strName & ": ") & g2.intNumberOfTeeth & CadCase(" teeth"),
            CadCase("Ratio: ") & Format(g2.intNumberOfTeeth / g1.intNumberOfTeeth, "0.0000"),
            CadCase("Standard center distance: ") & Format(objAP.dblCenterDistanceStandard, f) & " " & g1.LengthUnits,
            CadCase("Operating center distance: ") & Format(objAP.dblCenterDistanceActual, f) & " " & g1.LengthUnits}
    End Function

    ''' <summary>The planet note: the planets and their angles about the sun, from the assembly.</summary>
    Public Function GetPlanetAssemblyNoteText() As String()
        Dim colLines As New List(Of String) From {"PLANETARY GEAR DATA"}
        With objAssemblyGearTeq
            colLines.Add(CadCase("Number of planets: ") & .intPlanets)
            For i As Integer = 0 To .intPlanets - 1
                colLines.Add(CadCase("Planet " & (i + 1) & " position: ") & Format(.dblPlanetPosition(i), "0.00") & "°")
            Next
            For Each objAP As AssyPosition In .colAssyPositions
                If TypeOf objAP.objComponent Is Spur Then
                    colLines.Add(CadCase(objAP.strComponentName & ": ") & DirectCast(objAP.objComponent, Spur).intNumberOfTeeth & CadCase(" teeth"))
                End If
            Next
        End With
        Return colLines.ToArray
    End Function

    ''' <summary>The fit note of the external and internal spline pair; a single line unless this position holds a spline.</summary>
    Public Function GetSplineAssemblyNoteText() As String()
        If Not (TypeOf objComponent Is SplineExternal Or TypeOf objComponent Is SplineInternal) Then Return New String() {"SPLINE FIT DATA"}
        Return New String() {"SPLINE FIT DATA",
            CadCase("External: ") & objSplineEXT.Designation,
            CadCase("Internal: ") & objSplineINT.Designation,
            CadCase("Minimum effective clearance: ") & objSplineEXT.Clearance_Effective_Minimum.ToString & " " & objSplineEXT.LengthUnits}
    End Function
End Class

''' <summary>The assembly the main window builds: its positions and its planet arrangement.</summary>
<Serializable>
Public Class AssemblyGearTeq
    Public colAssyPositions As New Collection
    Public Mode_Planet As Options.PlanetMode = Options.PlanetMode.NotPlanet
    Public apPlanet_Carrier As AssyPosition
    Public intPlanets As Integer

    ''' <summary>The angle of planet intIndex about the sun, in degrees, the planets spaced evenly.</summary>
    Public ReadOnly Property dblPlanetPosition(ByVal intIndex As Integer) As Double
        Get
            Return If(intPlanets = 0, 0, 360.0 * intIndex / intPlanets)
        End Get
    End Property
End Class

''' <summary>The carrier of a planetary assembly; the program only tests for this type.</summary>
<Serializable>
Public Class PlanetCarrier
End Class
