''' <summary>Length units of a component.</summary>
Public Enum ciUnits
    Inches = 0
    Millimeters = 1
End Enum

Public Enum HelixDirection
    Left_Hand = 1
    Right_Hand = 2
    igRight = 2
End Enum

Public Enum MateType
    None = 0
    Gear = 1
    Shaft = 2
    Belt_or_Chain = 3
    Bore = 4
    Joined_Part_Side_1 = 5
    Joined_Part_Side_2 = 6
End Enum

''' <summary>The piece numbers CreatePartInCad takes for a worm wheel and its cutter.</summary>
Public Enum enumPartNumber
    GEARNUMBER = 1
    Cutter = 3
End Enum

''' <summary>The piece numbers CreatePartInCad takes for the two-part kinds.</summary>
Public Enum IPartType
    Nut = 10
    Screw = 11
    CycloidalLobes = 12
    CycloidalPins = 13
End Enum

''' <summary>Planetary arrangements; the numbers match Options.PlanetMode's figures.</summary>
Public Enum PlanetCarrierMode
    Planetary_Carrier_and_ring = 1
    Half_Planetary_Carrier_and_ring = 2
End Enum

Public Enum ComponentActiveType
    None = 0
    ComponentActive = 1
End Enum

Public Module CadObjects
    Public Enum CadUnits
        ciM = 0
    End Enum
End Module

''' <summary>The main window and the spur pair and worm set it starts with.</summary>
Public Module DefaultGTX
    Public objSpurPinion As Spur = NewComponent(New Spur, "Pinion")
    Public objSpurGear As Spur = NewGear()
    Public objWorm01 As WormGearSet = NewComponent(New WormGearSet, "Worm Set")

    Public ReadOnly Property objGearTeq As frmGearTrax
        Get
            Return My.Forms.frmGearTrax
        End Get
    End Property

    Private Function NewGear() As Spur
        Dim objGear As Spur = NewComponent(New Spur, "Gear")
        objGear.intNumberOfTeeth = 40
        Return objGear
    End Function

    Friend Function NewComponent(Of T)(ByVal objComponent As T, ByVal strName As String) As T
        CObj(objComponent).strName = strName
        Return objComponent
    End Function
End Module

''' <summary>The options, the other default components, the assembly and what the main window has active.</summary>
Public Module Default1
    Public objOptions As New Options
    Public strPartExtension As String = ".par"
    Public objBaseModel As Object
    Public objCadAssy As Object

    Public objBevel01 As Bevel = NewComponent(New Bevel, "Bevel Pinion")
    Public objBevel02 As Bevel = NewBevelGear()
    Public objSprocket01 As Sprocket = NewComponent(New Sprocket, "Sprocket")
    Public objPulley01 As BeltPulley = NewComponent(New BeltPulley, "Belt Pulley")
    Public objGearBelt01 As GearBelt = NewComponent(New GearBelt, "Timing Pulley")
    Public objSplineEXT As SplineExternal = NewComponent(New SplineExternal, "External Spline")
    Public objSplineINT As SplineInternal = NewComponent(New SplineInternal, "Internal Spline")
    Public objEllipticalGear As Elliptical = NewComponent(New Elliptical, "Elliptical Gear")
    Public colGears As Collection = NewGearCollection()

    Public objAssemblyGearTeq As New AssemblyGearTeq
    Public objAPSpurGear As AssyPosition = NewSpurPair()

    Public objActiveComponent As Object
    Public objActivePosition As AssyPosition

    Private Function NewBevelGear() As Bevel
        Dim objGear As Bevel = NewComponent(New Bevel, "Bevel Gear")
        objGear.intNumberOfTeeth = 36
        Return objGear
    End Function

    Private Function NewGearCollection() As Collection
        Dim col As New Collection
        For Each obj As Object In New Object() {objSpurPinion, objSpurGear, objBevel01, objBevel02, objSprocket01, objPulley01,
                objGearBelt01, objWorm01, objSplineEXT, objSplineINT, NewComponent(New ACMEScrewThreadSet, "ACME Set"),
                NewComponent(New CycloidalSet, "Cycloidal Set"), objEllipticalGear}
            col.Add(obj)
        Next
        Return col
    End Function

    ''' <summary>Puts the spur pinion and the spur gear meshed into the assembly; returns the gear's position.</summary>
    Private Function NewSpurPair() As AssyPosition
        Dim apPinion As New AssyPosition With {.objComponent = objSpurPinion, .intInstance = 1}
        Dim apGear As New AssyPosition With {.objComponent = objSpurGear, .objParentAssyPosition = apPinion, .Mate_Type = MateType.Gear,
            .Gear_Type = Spur.GearType.Follower, .intInstance = 1}
        objAssemblyGearTeq.colAssyPositions.Add(apPinion)
        objAssemblyGearTeq.colAssyPositions.Add(apGear)
        apGear.Recalculate()
        Return apGear
    End Function

    ''' <summary>Whether the main window has a component active.</summary>
    Public Function ComponentActive() As ComponentActiveType
        Return If(objActiveComponent Is Nothing, ComponentActiveType.None, ComponentActiveType.ComponentActive)
    End Function

    ''' <summary>Brings every assembly position up to date with its components.</summary>
    Public Sub RecalculateALL()
        For Each objAP As AssyPosition In objAssemblyGearTeq.colAssyPositions
            objAP.Recalculate()
        Next
    End Sub

    ''' <summary>The position of objComponent in the assembly, or a free position of its own.</summary>
    Public Function PositionOf(ByVal objComponent As Object) As AssyPosition
        For Each objAP As AssyPosition In objAssemblyGearTeq.colAssyPositions
            If objAP.objComponent Is objComponent Then Return objAP
        Next
        Return New AssyPosition With {.objComponent = objComponent, .intInstance = 1}
    End Function
End Module
