''' <summary>
''' Holds form settings as plain properties with no validation or change notification: the selected
''' tab from enmGearTraxTabs, a joined-parts flag and separate internal-spline-as-bore flags for
''' pinion and gear.
''' </summary>
Public Class FormControls
    ''' <summary>
    ''' A new instance reports Spur_Helical until GearTraxTabs is set.
    ''' </summary>
    Private m_GearTraxTabs As enmGearTraxTabs = enmGearTraxTabs.Spur_Helical
    Private m_blnJoinedParts As Boolean = False
    ''' <summary>
    ''' The pinion and gear flags default to False and are independent, so setting one leaves the
    ''' other unchanged.
    ''' </summary>
    Private m_blnInternalSplineasBoreforPinion As Boolean
    Private m_blnInternalSplineasBoreforGear As Boolean

    Public Sub New()

    End Sub

    Property blnJoinedParts() As Boolean
        Get
            Return m_blnJoinedParts
        End Get
        Set(ByVal value As Boolean)
            m_blnJoinedParts = value
        End Set
    End Property

    Property blnInternalSplineasBoreforPinion() As Boolean
        Get
            Return m_blnInternalSplineasBoreforPinion
        End Get
        Set(ByVal value As Boolean)
            m_blnInternalSplineasBoreforPinion = value
        End Set
    End Property

    Property blnInternalSplineasBoreforGear() As Boolean
        Get
            Return m_blnInternalSplineasBoreforGear
        End Get
        Set(ByVal value As Boolean)
            m_blnInternalSplineasBoreforGear = value
        End Set
    End Property
    ''' <summary>
    ''' Members get implicit Integer values 0 through 9 in declaration order, so reordering them
    ''' changes those values.
    ''' </summary>
    Public Enum enmGearTraxTabs
        Spur_Helical
        Bevel_Gears
        Sprockets
        Synchronous_Belt_Pulleys
        Belt_Pulleys
        Worm_Gears
        Splines
        Cycloidal
        Elliptical
        General_Options
    End Enum

    ''' <summary>
    ''' Always returns the fixed text "Menu" and has no backing field.
    ''' </summary>
    Public ReadOnly Property Menu() As String
        Get
            Return "Menu"
        End Get
    End Property
    ''' <summary>
    ''' The setter stores any value, including an Integer cast to the enum outside its ten defined
    ''' members.
    ''' </summary>
    Property GearTraxTabs() As enmGearTraxTabs
        Get
            Return m_GearTraxTabs
        End Get
        Set(ByVal value As enmGearTraxTabs)
            m_GearTraxTabs = value
        End Set
    End Property

End Class
