''' <summary>
''' An internal involute spline (hub), or one of its plug gages. Its space width runs up from the basic
''' (minimum effective) width; it also serves as the splined bore of another part (PartFeaturesALL.objBore).
''' </summary>
<Serializable>
Public Class SplineInternal
    Inherits Spline

    ''' <summary>What PartCAD makes: the spline, or a plug gage (external teeth) for it.</summary>
    Public Enum CADCreatingGoNoGo
        Creating_Model
        Go_Composite_Plug_Gage
        NotGo_Composite_Plug_Gage
        NotGo_Sector_Plug_Gage
    End Enum
    ''' <summary>DIN 5480 hub deviations (ISO 286 hole letters).</summary>
    Public Enum Deviations
        H
        G
        F
    End Enum

    ''' <summary>Outside diameter of the hub blank; never less than the major diameter plus four modules.</summary>
    Private dblBlankDiameter As Double = 2
    Public Property Spline_Gages_INT As CADCreatingGoNoGo = CADCreatingGoNoGo.Creating_Model
    Public Property Deviation As Deviations = Deviations.H
    Public ReadOnly Property Annotation As New AnnotationSplineInternal

    Public Sub New()
        Manufacturing_Method_DIN = ManufacturingMethods.Broaching
    End Sub

    Public Property Blank_Diameter As Double
        Get
            Return Rd(Math.Max(dblBlankDiameter, D(6) + 4 * Mn))
        End Get
        Set(ByVal value As Double)
            dblBlankDiameter = value
        End Set
    End Property
    ''' <summary>The deviation Ae (EI) of the minimum effective space width from basic: 0 but for DIN 5480 G and F.</summary>
    Public ReadOnly Property Ae As Double
        Get
            Return Rd(Ei)
        End Get
    End Property
    Private ReadOnly Property Ei As Double
        Get
            If Standard <> Standards.DIN_5480 Then Return 0
            Return Math.Round(-Iso286(LCase(Deviation.ToString), Dp)) / 1000
        End Get
    End Property
    ''' <summary>Diameters with the external limits taken at es = 0 (the plug gages are drawn on them).</summary>
    Private ReadOnly Property D As Double()
        Get
            Return Dims(0)
        End Get
    End Property
    Public ReadOnly Property Diameter_Major_Minimum As Double
        Get
            Return Rd(D(5))
        End Get
    End Property
    Public ReadOnly Property Diameter_Major_Maximum As Double
        Get
            Return Rd(D(6))
        End Get
    End Property
    Public ReadOnly Property Diameter_Minor_Minimum As Double
        Get
            Return Rd(D(7))
        End Get
    End Property
    Public ReadOnly Property Diameter_Minor_Maximum As Double
        Get
            Return Rd(D(8))
        End Get
    End Property
    ''' <summary>The minor diameter the model is drawn with, the mean of its limits.</summary>
    Public ReadOnly Property dblMinorDiameter As Double
        Get
            Return (D(7) + D(8)) / 2
        End Get
    End Property
    ''' <summary>The internal form diameter D_Fi: the involute reaches at least this far out.</summary>
    Public ReadOnly Property Diameter_True_Involute_Form As Double
        Get
            Return Rd(D(9))
        End Get
    End Property
    Public ReadOnly Property Space_Width_Basic As Double
        Get
            Return Rd(Basic())
        End Get
    End Property
    Private ReadOnly Property E(ByVal i As Integer) As Double
        Get
            Dim t As Double() = Tol(), ev As Double = Basic() + Ei
            Return {ev, ev + t(1), ev + t(0) - t(1), ev + t(0)}(i)
        End Get
    End Property
    Public ReadOnly Property Space_Width_Effective_Minimum As Double
        Get
            Return Rd(E(0))
        End Get
    End Property
    Public ReadOnly Property Space_Width_Actual_Minimum As Double
        Get
            Return Rd(E(1))
        End Get
    End Property
    Public ReadOnly Property Space_Width_Effective_Maximum As Double
        Get
            Return Rd(E(2))
        End Get
    End Property
    Public ReadOnly Property Space_Width_Actual_Maximum As Double
        Get
            Return Rd(E(3))
        End Get
    End Property
    Public ReadOnly Property Pin_Diameter As Double
        Get
            Return Pin(False)
        End Get
    End Property
    Public ReadOnly Property Measurement_Between_Pins_Act_Max As Double
        Get
            Return Rd(PinMeasure(False, E(3), Pin(False)))
        End Get
    End Property
    Public ReadOnly Property Measurement_Between_Pins_Act_Min As Double
        Get
            Return Rd(PinMeasure(False, E(1), Pin(False)))
        End Get
    End Property
    Public ReadOnly Property Measurement_Between_Pins_Eff_Min As Double
        Get
            Return Rd(PinMeasure(False, E(0), Pin(False)))
        End Get
    End Property
    ''' <summary>Span over the spaces at the maximum / minimum actual space width.</summary>
    Public ReadOnly Property Chordal_Measurement As String
        Get
            Return Chordal(False, E(3), E(1))
        End Get
    End Property
    Public ReadOnly Property Chordal_Measurement_Teeth_to_Gage_Over As Integer
        Get
            Return SpanTeeth(False, (E(1) + E(3)) / 2)
        End Get
    End Property
    ''' <summary>B92.1 major diameter fit corner clearance at the major diameter, maximum 0.20/P, minimum 0.12/P; none for side fits.</summary>
    Public ReadOnly Property strMaxSplineCornerClearance As String
        Get
            Return If(MajorFit, F(0.2 * Mn) & "/", "")
        End Get
    End Property
    Public ReadOnly Property strMinSplineCornerClearance As String
        Get
            Return If(MajorFit, F(0.12 * Mn) & " " & LengthUnits, "")
        End Get
    End Property
    Public ReadOnly Property Designation As String
        Get
            Select Case Standard
                Case Standards.ANSI_B92_1 : Return DesignationAnsi(False)
                Case Standards.DIN_5480 : Return "DIN 5480 - N " & Num(Reference_Diameter) & " x " & Num(Mn) & " x " & N & " x " & CInt(Tolerance_Grade) & Deviation.ToString
            End Select
            Return DesignationIso(False)
        End Get
    End Property

    ' ---- plug gages: the mating external spline's diameters with the gage's tooth thickness ----
    ''' <summary>A plug gage's tooth thickness: the minimum (GO) or maximum (NOT GO) effective, or the maximum actual (sector), space width.</summary>
    Private ReadOnly Property GageWidth As Double
        Get
            Return E({0, 0, 2, 3}(Spline_Gages_INT))
        End Get
    End Property
    Public ReadOnly Property Pin_Diameter_GoNoGo As Double
        Get
            Return Pin(True)
        End Get
    End Property
    Public ReadOnly Property Measurement_Over_Pins_Go_Composite_Plug As Double
        Get
            Return Rd(PinMeasure(True, E(0), Pin(True)))
        End Get
    End Property
    Public ReadOnly Property Measurement_Over_Pins_NotGo_Composite_Plug As Double
        Get
            Return Rd(PinMeasure(True, E(2), Pin(True)))
        End Get
    End Property
    Public ReadOnly Property Measurement_Over_Pins_NotGo_Sector_Plug As Double
        Get
            Return Rd(PinMeasure(True, E(3), Pin(True)))
        End Get
    End Property

    ''' <summary>
    ''' The hub (a revolved ring from the minor to the blank diameter with the spaces cut to the major
    ''' diameter, drawn at the mean limits) or the chosen plug gage. As a bore the tooth sketch and the
    ''' pattern are what the other part cuts.
    ''' </summary>
    Public Function PartCAD(ByVal myAP As AssyPosition, Optional ByVal blnFlag As Boolean = False) As PartFeaturesALL
        Dim sk As New PartFeaturesALL, r As Double() = D
        If Spline_Gages_INT = CADCreatingGoNoGo.Creating_Model Then
            sk.PartName = strName
            Dim ri As Double = dblMinorDiameter / 2
            Dim tooth As SketchCI = GapSketch(False, (E(1) + E(3)) / 2, ri - Mn / 2, ri - Mn / 2, r(9) / 2, (r(5) + r(6)) / 4, RootFillet)
            FillPart(sk, myAP, ri, Blank_Diameter / 2, tooth, 0, 0, 0)
        Else
            sk.PartName = strName & Spline_Gages_INT.ToString
            Dim sector As Integer = If(Spline_Gages_INT = CADCreatingGoNoGo.NotGo_Sector_Plug_Gage, SectorTeeth, 0)
            Dim tooth As SketchCI = GapSketch(True, GageWidth, r(2) / 2, r(4) / 2, r(0) / 2 + Mn / 2, r(0) / 2 + Mn / 2, RootFillet)
            FillPart(sk, myAP, 0, r(0) / 2, tooth, sector, r(3) / 2, r(0) / 2 + Mn)
        End If
        sk.SketchRevolveBase.Axis = New LineCI(0, -dblFaceWidth, 0, dblFaceWidth)
        Return sk
    End Function
End Class
