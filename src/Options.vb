''' <summary>The program options shown in the main window's grid (objOptions).</summary>
<Serializable>
Public Class Options
    ''' <summary>
    ''' Normal gives DecimalFormat four decimal places in inches and three in millimetres; High adds
    ''' one to each.
    ''' </summary>
    Public Enum enmDecimalPlaces
        Normal = 0
        High = 1
    End Enum
    ''' <summary>The value is the number of points computed on each involute flank.</summary>
    Public Enum InvolutePrecision
        ''' <summary>
        ''' Elliptical.PartCAD uses the value minus one as the last point index, with a floor of
        ''' three points. Low (5) samples each flank at r0 + (rt − r0)·i/4 for i = 0 to 4.
        ''' </summary>
        Low = 5
        Medium = 10
        High = 20
        Very_High = 40
    End Enum
    Public Enum PlanetMode
        NotPlanet = 0
        Figure_1 = 1
        Figure_2 = 2
        Figure_30 = 30
    End Enum

    ''' <summary>
    ''' A new Options starts at Normal decimals and Medium precision, which is 10 points per flank.
    ''' </summary>
    Private m_DecimalPlaces As enmDecimalPlaces = enmDecimalPlaces.Normal
    Private m_InvolutePrecision As InvolutePrecision = InvolutePrecision.Medium
    ''' <summary>
    ''' Each template path backs two properties below, so a value set through either name is read
    ''' back through both.
    ''' </summary>
    Private m_strTemplateFileAssembly As String = ""
    Private m_strTemplateFilePart As String = ""

    ''' <summary>
    ''' The Category attribute groups this property under an Options heading in the grid.
    ''' </summary>
    <Category("Options")>
    Public Property Decimal_Places As enmDecimalPlaces
        Get
            Return m_DecimalPlaces
        End Get
        Set(ByVal value As enmDecimalPlaces)
            m_DecimalPlaces = value
        End Set
    End Property
    <Category("Options")>
    Public Property Involute_Precision As InvolutePrecision
        Get
            Return m_InvolutePrecision
        End Get
        Set(ByVal value As InvolutePrecision)
            m_InvolutePrecision = value
        End Set
    End Property
    ''' <summary>The grid's name for strTemplateFileAssembly: both read and set one value.</summary>
    <Category("CAD")>
    Public Property Template_File_for_Assembly As String
        Get
            Return m_strTemplateFileAssembly
        End Get
        Set(ByVal value As String)
            m_strTemplateFileAssembly = value
        End Set
    End Property
    ''' <summary>
    ''' Browsable(False) hides this name from the grid, so the grid shows only
    ''' Template_File_for_Assembly for this value.
    ''' </summary>
    <Browsable(False)>
    Public Property strTemplateFileAssembly As String
        Get
            Return m_strTemplateFileAssembly
        End Get
        Set(ByVal value As String)
            m_strTemplateFileAssembly = value
        End Set
    End Property
    ''' <summary>The grid's name for strTemplateFilePart: both read and set one value.</summary>
    <Category("CAD")>
    Public Property Template_File_for_Component As String
        Get
            Return m_strTemplateFilePart
        End Get
        Set(ByVal value As String)
            m_strTemplateFilePart = value
        End Set
    End Property
    <Browsable(False)>
    Public Property strTemplateFilePart As String
        Get
            Return m_strTemplateFilePart
        End Get
        Set(ByVal value As String)
            m_strTemplateFilePart = value
        End Set
    End Property
End Class
