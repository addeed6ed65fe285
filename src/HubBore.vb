''' <summary>
''' The data shared by the component kinds: units, internal ID, bore, bore chamfer, and per side (1 and 2)
''' the hub diameter, fillet and projection, with the keyway. The projection is the default
''' property, so sOut(1) = sIn(1) copies side 1.
''' </summary>
<Serializable>
Public MustInherit Class HubBore
    Public Enum BushingSide
        Side_1 = 1
        Side_2 = 2
    End Enum

    Private ReadOnly m_strInternalID As String = Guid.NewGuid.ToString
    Private m_dblBore As Double
    Private m_dblBoreChamfer As Double
    Private m_dblHubDiameter(2) As Double
    Private m_dblHubFillet(2) As Double
    Private m_dblHubProjection(2) As Double
    Private m_blnKeyway As Boolean
    Private m_dblKeywayPosition As Double

    ''' <summary>The length units of the component; each kind keeps its own.</summary>
    Public MustOverride Property Units As ciUnits
    <Browsable(False)>
    Public ReadOnly Property strInternalID As String
        Get
            Return m_strInternalID
        End Get
    End Property
    Public ReadOnly Property LengthUnits As String
        Get
            Return If(Units = ciUnits.Inches, "in", "mm")
        End Get
    End Property
    ''' <summary>The component's length units in one inch.</summary>
    Protected ReadOnly Property UnitsPerInch As Double
        Get
            Return If(Units = ciUnits.Inches, 1, 25.4)
        End Get
    End Property
    ''' <summary>The Format$ pattern of the component's lengths.</summary>
    <Browsable(False)>
    Public ReadOnly Property strDecimals As String
        Get
            Return DecimalFormat(Units)
        End Get
    End Property

    ''' <summary>The bore diameter; callers pass the component itself as objOwner.</summary>
    Public Property dblBore(ByVal objOwner As Object) As Double
        Get
            Return m_dblBore
        End Get
        Set(ByVal value As Double)
            m_dblBore = value
        End Set
    End Property
    Public Property dblBoreChamfer As Double
        Get
            Return m_dblBoreChamfer
        End Get
        Set(ByVal value As Double)
            m_dblBoreChamfer = value
        End Set
    End Property
    Public Property dblHubDiameterSide(ByVal intSide As Integer) As Double
        Get
            Return m_dblHubDiameter(intSide)
        End Get
        Set(ByVal value As Double)
            m_dblHubDiameter(intSide) = value
        End Set
    End Property
    Public Property dblHubFilletSide(ByVal intSide As Integer) As Double
        Get
            Return m_dblHubFillet(intSide)
        End Get
        Set(ByVal value As Double)
            m_dblHubFillet(intSide) = value
        End Set
    End Property
    Default Public Property dblHubProjectionSide(ByVal intSide As Integer) As Double
        Get
            Return m_dblHubProjection(intSide)
        End Get
        Set(ByVal value As Double)
            m_dblHubProjection(intSide) = value
        End Set
    End Property
    ''' <summary>True cuts a keyway in the bore.</summary>
    Public Property Keyway As Boolean
        Get
            Return m_blnKeyway
        End Get
        Set(ByVal value As Boolean)
            m_blnKeyway = value
        End Set
    End Property
    ''' <summary>The angle of the keyway about the axis, in degrees.</summary>
    Public Property Keyway_Position As Double
        Get
            Return m_dblKeywayPosition
        End Get
        Set(ByVal value As Double)
            m_dblKeywayPosition = value
        End Set
    End Property

    ''' <summary>
    ''' Fills the hub revolves, the bore revolve and the keyway of sk for a body whose faces lie at
    ''' +dblFaceWidth/2 (side 1) and -dblFaceWidth/2 (side 2) along the axis. The revolve sketches
    ''' are on the Top plane with x radial and y along the axis; the keyway is on the Front plane.
    ''' The assembly's parts mated to this one hand on the spline cut as its bore (a Bore mate) and
    ''' the parts joined to its sides; a spline bore is bored to the spline's minor diameter.
    ''' </summary>
    Protected Sub AddHubBore(ByVal sk As PartFeaturesALL, ByVal dblFaceWidth As Double)
        For Each objAP As AssyPosition In objAssemblyGearTeq.colAssyPositions
            If objAP.objComponentParent Is Me Then
                Select Case objAP.Mate_Type
                    Case MateType.Bore
                        sk.objBore = objAP.objComponent
                    Case MateType.Joined_Part_Side_1, MateType.Joined_Part_Side_2
                        If sk.colJoinedObjects Is Nothing Then sk.colJoinedObjects = New Collection
                        sk.colJoinedObjects.Add(objAP)
                End Select
            End If
        Next
        Dim dblHalf As Double = dblFaceWidth / 2
        Dim dblL1 As Double = dblHalf + m_dblHubProjection(1)
        Dim dblL2 As Double = dblHalf + m_dblHubProjection(2)
        If sk.SketchRevolveBase.Axis Is Nothing Then sk.SketchRevolveBase.Axis = New LineCI(0, -dblL2, 0, dblL1)
        Dim r As Double = If(TypeOf sk.objBore Is SplineInternal, sk.objBore.Diameter_Minor_Minimum / 2, m_dblBore / 2)
        Dim hub() As RevolveCI = {Nothing, sk.HubRevolve1, sk.HubRevolve2}
        For intSide As Integer = 1 To 2
            If m_dblHubProjection(intSide) > 0 AndAlso m_dblHubDiameter(intSide) / 2 > r Then
                Dim s As Double = If(intSide = 1, 1, -1)
                Dim rh As Double = m_dblHubDiameter(intSide) / 2
                Dim y0 As Double = s * dblHalf, y1 As Double = s * (dblHalf + m_dblHubProjection(intSide))
                With hub(intSide)
                    .Name = "Hub" & intSide
                    .SketchCI.SketchName = "HubSketch" & intSide
                    .SketchCI.Plane = PartFeaturesALL.PlanesCI.Top
                    .SketchCI.Add(New LineCI(r, y0, rh, y0))
                    .SketchCI.Add(New LineCI(rh, y0, rh, y1))
                    .SketchCI.Add(New LineCI(rh, y1, r, y1))
                    .SketchCI.Add(New LineCI(r, y1, r, y0))
                End With
            End If
        Next
        If r > 0 Then
            Dim c As Double = m_dblBoreChamfer
            With sk.TaperBoreRevolve
                .Name = "Bore"
                .IsCut = True
                .Axis = sk.SketchRevolveBase.Axis
                .SketchCI.SketchName = "BoreRevolveSketch"
                .SketchCI.Plane = PartFeaturesALL.PlanesCI.Top
                .SketchCI.Add(New LineCI(0, -dblL2, 0, dblL1))
                .SketchCI.Add(New LineCI(0, dblL1, r + c, dblL1))
                .SketchCI.Add(New LineCI(r + c, dblL1, r, dblL1 - c))
                .SketchCI.Add(New LineCI(r, dblL1 - c, r, -dblL2 + c))
                .SketchCI.Add(New LineCI(r, -dblL2 + c, r + c, -dblL2))
                .SketchCI.Add(New LineCI(r + c, -dblL2, 0, -dblL2))
            End With
            If m_blnKeyway Then
                ' A square key of a quarter of the bore, sunk half its width into the hub.
                Dim w As Double = m_dblBore / 4
                Dim a As Double = m_dblKeywayPosition * Math.PI / 180
                Dim pts(,) As Double = {{-w / 2, 0}, {-w / 2, r + w / 2}, {w / 2, r + w / 2}, {w / 2, 0}}
                Dim xy(3, 1) As Double
                For i As Integer = 0 To 3
                    xy(i, 0) = pts(i, 0) * Math.Cos(a) - pts(i, 1) * Math.Sin(a)
                    xy(i, 1) = pts(i, 0) * Math.Sin(a) + pts(i, 1) * Math.Cos(a)
                Next
                With sk.Keyway
                    .Name = "Keyway"
                    .IsCut = True
                    .SketchCI.SketchName = "KeywaySketch"
                    .SketchCI.Plane = PartFeaturesALL.PlanesCI.Front
                    For i As Integer = 0 To 3
                        .SketchCI.Add(New LineCI(xy(i, 0), xy(i, 1), xy((i + 1) Mod 4, 0), xy((i + 1) Mod 4, 1)))
                    Next
                End With
            End If
        End If
    End Sub
End Class
