' Drives Solid Edge through COM for a gear-modelling module. It starts new assembly and part
' documents from templates named in objOptions and sets the first unit of measure on each. It adds
' sketch profiles on reference planes, applies 2D relations and dimensions to those profiles, and
' builds a lofted cutout from a Collection of them. Callers pass late-bound Objects, which the
' routines cast to Solid Edge types where needed. Profiles returned by InsertNewSketch are the
' type that the dimension routines cast mySketch to and that InsertLoftSE expects in its
' Collection. Most failures become a Nothing return or are swallowed rather than raised.
Imports System.Drawing
Imports System.Math
Imports SolidEdgeAssembly
Imports SolidEdgePart
Imports SolidEdgeGeometry
Imports SolidEdgeFramework
Imports SolidEdgeFrameworkSupport

Partial Module CadRoutines

#Region "Starting"

    ''' <summary>
    ''' Returns the new AssemblyDocument, or Nothing in three cases: the template option is empty or
    ''' the file is missing (each after a message box), or Documents.Add throws (silently). The unit
    ''' settings are applied only after the document exists.
    ''' </summary>
    Public Function StartNewAssembly(ByVal objCAD As Object, ByVal myUnits As String) As Object
        ' strTemplateFileAssembly and Template_File_for_Assembly are one option; the template it
        ' names must also exist.
        If objOptions.strTemplateFileAssembly = "" Then
            Dim msg As String = "Template for the assembly is empty. Specify a template in the GearTrax Options tab."
            System.Windows.Forms.MessageBox.Show(msg, "GearTraxSE", MessageBoxButtons.OK)
            Return Nothing
        End If
        Dim strBaseName As String = objOptions.strTemplateFileAssembly

        Dim myTemplate As String = objOptions.Template_File_for_Assembly
        If myTemplate = "" Then
            System.Windows.Forms.MessageBox.Show("A new assembly could not be started. A template file must be specified in the Options menu.", "GearTraxSE", MessageBoxButtons.OK)
            Return Nothing
        ElseIf DetermineIfFileExists(myTemplate) = False Then
            System.Windows.Forms.MessageBox.Show("A new assembly could not be started. A valid template file must be specified in the Options menu.", "GearTraxSE", MessageBoxButtons.OK)
            Return Nothing
        End If
        Try
            Dim objAssy As SolidEdgeAssembly.AssemblyDocument
            ' The Documents collection is cast from the late-bound objCAD to the typed interface
            ' so that Add returns an AssemblyDocument directly.
            objAssy = CType(objCAD.Documents, SolidEdgeFramework.Documents).Add("SolidEdge.AssemblyDocument", myTemplate)

            ' A failure while setting units is swallowed here, so the assembly is still returned
            ' with the template's own units.
            Try
                Dim myUOMS As SolidEdgeFramework.UnitsOfMeasure = Nothing
                myUOMS = objAssy.UnitsOfMeasure
                ' The match is case-sensitive: only "in" or "IN" gets code 0 with precision 5.
                ' "In", "mm" or an empty string all fall to the Else branch, which sets code 17
                ' with precision 4.
                Select Case myUnits
                    Case "in", "IN"
                        myUOMS.Item(1).Units = 0
                        myUOMS.Item(1).Precision = 5
                    Case Else
                        myUOMS.Item(1).Units = 17
                        myUOMS.Item(1).Precision = 4
                End Select
            Catch ex As Exception
            End Try
            Return objAssy
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    Private Sub SetPlaneNames(objAnyThing As Object, blnAssy As Boolean)
    End Sub
    ''' <summary>
    ''' When the part template option is empty, a fixed default path is written back into
    ''' objOptions, so it persists for later calls. The document is returned with its units set by
    ''' the same "in"/"IN" rule as StartNewAssembly.
    ''' </summary>
    Private Function StartNewPart(ByVal objCAD As Object, ByVal myUnits As String) As Object
        Dim objPartDocument As SolidEdgePart.PartDocument
        If objOptions.strTemplateFilePart = "" Then objOptions.strTemplateFilePart = _
                    "C:\Program Files\Solid Edge ST4\Template\iso part.par"

        ' Template_File_for_Component reads the same option as strTemplateFilePart, so after the
        ' default above it is not empty.
        If objOptions.Template_File_for_Component <> "" Then

            Try
                ' The result of Add is replaced on the next line by ActiveDocument. The returned
                ' part is whatever Solid Edge reports as active after the add.
                objPartDocument = objCAD.Documents.Add("SolidEdge.PartDocument", objOptions.strTemplateFilePart)
                objPartDocument = objCAD.ActiveDocument
                objCAD.Visible = True
                Dim uoms As SolidEdgeFramework.UnitsOfMeasure
                uoms = objPartDocument.UnitsOfMeasure
                ' Unlike StartNewAssembly, there is no inner Try here. A units failure jumps to
                ' the outer Catch and returns Nothing, even though the part document has already
                ' been created.
                Select Case myUnits
                    Case "in", "IN"
                        uoms.Item(1).Units = 0
                        uoms.Item(1).Precision = 5
                    Case Else
                        uoms.Item(1).Units = 17
                        uoms.Item(1).Precision = 4
                End Select
            Catch ex As Exception
                Return Nothing
            End Try
            Return objPartDocument
        Else
            Dim msg As String = "A new part could not be started. The template file must be specified in the CAD menu."
            System.Windows.Forms.MessageBox.Show(msg, "GearTraxSE", MessageBoxButtons.OK)
            Return Nothing
        End If

    End Function

#End Region

#Region "NEW SKETCH"

    ''' <summary>
    ''' Each call adds a new Sketch and one Profile to the part. If objPlane is supplied, Plane is
    ''' ignored and the profile goes on objPlane. Otherwise Front uses RefPlanes.Item(3), Right uses
    ''' Item(2) and Top uses Item(1). A Plane value not listed in the Select Case leaves objSketch
    ''' unset, and the function returns Nothing.
    ''' </summary>
    Private Function InsertNewSketch(ByVal objPart As Object, ByVal Plane As PartFeaturesALL.PlanesCI, _
        ByVal objPlane As Object) As SolidEdgePart.Profile
        Dim objSketch As SolidEdgePart.Profile
        Dim partDoc = CType(objPart, SolidEdgePart.PartDocument)
        If objPlane Is Nothing Then
            Select Case Plane
                Case PartFeaturesALL.PlanesCI.Front
                    objSketch = objPart.Sketches.Add().Profiles.Add(pRefPlaneDisp:=partDoc.RefPlanes.Item(3))
                    Return objSketch
                Case PartFeaturesALL.PlanesCI.Right
                    objSketch = objPart.Sketches.Add().Profiles.Add(pRefPlaneDisp:=partDoc.RefPlanes.Item(2))
                    Return objSketch
                Case PartFeaturesALL.PlanesCI.Top
                    objSketch = objPart.Sketches.Add().Profiles.Add(pRefPlaneDisp:=partDoc.RefPlanes.Item(1))
                    Return objSketch
                Case PartFeaturesALL.PlanesCI.WormGearTooth
                    objSketch = objPart.Sketches.Add().Profiles.Add(pRefPlaneDisp:=objPlane)
                    Return objSketch
                Case PartFeaturesALL.PlanesCI.HelicalPlane
                    objSketch = objPart.Sketches.Add().Profiles.Add(pRefPlaneDisp:=objPlane)
                    Return objSketch
                Case PartFeaturesALL.PlanesCI.Origin
                    objSketch = objPart.Sketches.Add().Profiles.Add(pRefPlaneDisp:=objPlane)
                    Return objSketch
            End Select
        Else
            ' This branch uses the typed partDoc rather than the late-bound objPart, and passes
            ' the plane positionally.
            objSketch = partDoc.Sketches.Add().Profiles.Add(objPlane)
        End If
        Return objSketch

    End Function

    Private Function DeactivateSketch(ByVal objCadPart As Object) As Boolean
        Return (True)
    End Function


#End Region

#Region "New Loft"

    ''' <summary>
    ''' Builds one lofted cutout from the profiles in objCol, taken in collection order. Returns the
    ''' LoftedCutout, or Nothing if the automatic loft fails and the user then creates none.
    ''' </summary>
    Private Function InsertLoftSE(ByVal objCadPart As Object, ByVal objCol As Collection,
                                  ByVal OriginArray As Object(), ByVal Name As String, ByVal IsCut As Boolean) As Object

        Dim objLoftCutout As SolidEdgePart.LoftedCutout = Nothing
        Dim partDoc = CType(objCadPart, SolidEdgePart.PartDocument)

        ' VP and objArrayProfiles are sized to exactly objCol.Count elements, one section type per
        ' profile.
        Dim VP(objCol.Count - 1) As Long
        For i As Short = 0 To objCol.Count - 1
            VP(i) = SolidEdgePart.FeaturePropertyConstants.igProfileBasedCrossSection
        Next

        Dim objModel As SolidEdgePart.Model = objCadPart.Models(1)
        Dim objLoftCutouts As SolidEdgePart.LoftedCutouts = objModel.LoftedCutouts
        ' A VB Collection is 1-based while these arrays are 0-based. For three profiles, array
        ' slots 0, 1 and 2 receive objCol(1), objCol(2) and objCol(3).
        Dim objArrayProfiles(objCol.Count - 1) As SolidEdgePart.Profile
        For i As Short = 0 To objCol.Count - 1
            objArrayProfiles(i) = CType(objCol(i + 1), SolidEdgePart.Profile)
        Next
        Try
            ' The profile count, profiles, section types and OriginArray are passed in matching
            ' order, with igInside and two igNone options.
            objLoftCutout = objLoftCutouts.AddSimple(objCol.Count, objArrayProfiles, VP, OriginArray,
                                              SolidEdgePart.FeaturePropertyConstants.igInside,
                                              SolidEdgePart.FeaturePropertyConstants.igNone,
                                              SolidEdgePart.FeaturePropertyConstants.igNone)
        Catch ex As Exception
            ' When AddSimple throws, the user is asked to make the loft by hand, and the code
            ' waits on this message box before looking for it.
            Dim msg = "Please cut the loft manually and then click OK. GearTraxSE will create a pattern of the tooth cut. Visit our media page for a video on how to do this."
            System.Windows.Forms.MessageBox.Show(msg, "MANUAL INTERVENTION REQUIRED!", MessageBoxButtons.OK)
            Dim objLoftCuts As SolidEdgePart.LoftedCutouts = objModel.LoftedCutouts
            If (objLoftCuts.Count() = 0) Then
                Return Nothing
            End If
            ' Item(1) is the first lofted cutout in the model. It is the hand-made one only when
            ' the model had none before this call.
            objLoftCutout = objLoftCuts.Item(1)
        End Try

        If objLoftCutout IsNot Nothing Then
            ' The source profiles are hidden only once a cutout has been obtained, whether by the
            ' automatic or the manual route. objProfile is late-bound here.
            For Each objProfile In objCol
                objProfile.visible = False
            Next objProfile

            ' If the name is rejected, the exception is swallowed and the cutout keeps its default
            ' name but is still returned.
            Try
                objLoftCutout.Name = Name
            Catch ex As Exception

            End Try

        End If
        Return objLoftCutout
    End Function


    Private Function GetLastSWFeature(objPart As Object) As String
        Return ""
    End Function

    ''' <summary>
    ''' Maps Index 1, 2 and 3 to "Front", "Top" and "Right", and any other value to Nothing. This
    ''' numbering differs from the RefPlanes indices in InsertNewSketch, where Top is item 1 and
    ''' Front is item 3.
    ''' </summary>
    Private Function strPlane(ByVal objPart As Object, ByVal Index As Short) As String
        Dim strLastPart(7) As String

        Select Case Index
            Case 1
                Return "Front"
            Case 2
                Return "Top"
            Case 3
                Return "Right"
            Case Else
                Return Nothing
        End Select

    End Function


#End Region

#Region "Constraints and Relations"

    ''' <summary>
    ''' Each relation routine casts the sketch's late-bound Relations2d to the typed interface and
    ''' returns quietly when an entity is Nothing. Exceptions from AddVertical, AddHorizontal,
    ''' AddFix, AddColinear, AddParallel and AddTangent reach the caller; only the concentric and
    ''' perpendicular routines swallow them.
    ''' </summary>
    Private Sub ConstraintVerticalCI(objPart As Object, objSketchAISE As Object, objLine As Object)
        If objLine Is Nothing Then Exit Sub
        CType(objSketchAISE.Relations2d, SolidEdgeFrameworkSupport.Relations2d).AddVertical(objLine)
    End Sub
    Private Sub ConstraintHorizontalCI(objPart As Object, objSketchAI As Object, objLine As Object)
        If objLine Is Nothing Then Exit Sub
        CType(objSketchAI.Relations2d, SolidEdgeFrameworkSupport.Relations2d).AddHorizontal(objLine)
    End Sub

    Public Sub ConstraintFixedCI(objPart As Object, objSketchAI As Object, objLine As Object)
        If objLine Is Nothing Then Exit Sub
        CType(objSketchAI.Relations2d, SolidEdgeFrameworkSupport.Relations2d).AddFix(objLine)
    End Sub

    Public Sub ConstraintMergePointsCI(objPoint1 As Object, objPoint2 As Object)

    End Sub
    Public Sub ConstraintCoincidentCI(objPart As Object, objSketchAI As Object, objEntity1 As Object, objEntity2 As Object)


    End Sub

    Private Sub ConstraintColinearCI(objPart As Object, objSketchAI As Object, objEntity1 As Object, objEntity2 As Object)
        If objEntity1 Is Nothing Or objEntity2 Is Nothing Then Exit Sub
        CType(objSketchAI.Relations2d, SolidEdgeFrameworkSupport.Relations2d).AddColinear(objEntity1, objEntity2)
    End Sub
    Private Sub ConstraintEqualCI(objPart As Object, objSketchAI As Object, objEntity1 As Object, objEntity2 As Object)

    End Sub
    Private Sub ConstraintParallelCI(objPart As Object, objSketchAI As Object, objEntity1 As Object, objEntity2 As Object)

        If objEntity1 Is Nothing Or objEntity2 Is Nothing Then Exit Sub
        CType(objSketchAI.Relations2d, SolidEdgeFrameworkSupport.Relations2d).AddParallel(objEntity1, objEntity2)
    End Sub
    Private Sub ConstraintTangentCI(objPart As Object, objSketchAI As Object, objEntity1 As Object, objEntity2 As Object)
        If objEntity1 Is Nothing Or objEntity2 Is Nothing Then Exit Sub
        CType(objSketchAI.Relations2d, SolidEdgeFrameworkSupport.Relations2d).AddTangent(objEntity1, objEntity2)

    End Sub

    ''' <summary>
    ''' A failed AddConcentric is ignored, so the sketch is left without the relation and the caller
    ''' goes on.
    ''' </summary>
    Public Sub ConstraintConcentricCI(objPart As Object, mySketch As Object, objEntity1 As Object, objEntity2 As Object, blnEntity2IsCircle As Boolean)
        If objEntity1 Is Nothing Or objEntity2 Is Nothing Then Exit Sub
        Dim rels As SolidEdgeFrameworkSupport.Relations2d = mySketch.Relations2d
        Try
            rels.AddConcentric(objEntity1, objEntity2)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' This routine takes a typed Profile, so Relations2d is reached without a late-bound cast, and
    ''' a failed AddPerpendicular is ignored.
    ''' </summary>
    Private Sub ConstraintPerpendicularCI(objPart As Object, objSE_Profile As SolidEdgePart.Profile, objEntity1 As Object, objEntity2 As Object)
        If objEntity1 Is Nothing Or objEntity2 Is Nothing Then Exit Sub
        Try
            objSE_Profile.Relations2d.AddPerpendicular(objEntity1, objEntity2)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub ConstraintMiddleCI(objPart As Object, objSketchAI As Object, objEntity1 As Object, objEntity2 As Object)

    End Sub

    Private Sub ConstraintPierceCI(objPart As Object, objSketchAI As Object, objEntity1 As Object, objEntity2 As Object)

    End Sub

#End Region

#Region "Dimensions"
    Public Sub ciAddDimensionAtAngle(ByVal objPart As Object, ByVal mySketch As Object, _
                ByVal objEntity1 As Object, objEntity2 As Object, blnEntity2IsLine As Boolean, X As Double, Y As Double, Z As Double, strName As String)
        If objEntity1 Is Nothing Then Exit Sub

    End Sub
    Public Sub ciAddDimensionTwoLineAngle(ByVal objPart As Object, ByVal mySketch As Object, _
           ByVal objEntity1 As Object, objEntity2 As Object, X As Double, Y As Double, Z As Double, strName As String)

    End Sub
    Public Sub ciAddDiameterDimension(ByVal objPart As Object, ByVal mySketch As Object, _
                ByVal objEntity1 As Object, X As Double, Y As Double, Z As Double, strName As String)

    End Sub
    ''' <summary>
    ''' Adds a dimension only when objEntity1 is a Line2d and objEntity2 is a RefAxis. It uses
    ''' AddDistanceBetweenObjects with zero coordinates and False flags for both objects. Any other
    ''' type pair returns without adding anything, and errors inside are swallowed. X, Y, z and
    ''' strName do not affect the result.
    ''' </summary>
    Public Sub ciAddHorizontalDimension(ByVal objPart As Object, ByVal mySketch As Object, _
        ByVal objEntity1 As Object, objEntity2 As Object, blnEntity2IsLine As Boolean, X As Double, Y As Double, _
        z As Double, strName As String)
        If (objEntity1 Is Nothing Or objEntity2 Is Nothing) Then Exit Sub

        ' The cast to Profile sits outside the Try, so a sketch that is not a Profile raises an
        ' InvalidCastException to the caller.
        Dim Dims As SolidEdgeFrameworkSupport.Dimensions = CType(CType(mySketch, SolidEdgePart.Profile).Dimensions, SolidEdgeFrameworkSupport.Dimensions)

        Try
            If TypeOf (objEntity1) Is SolidEdgeFrameworkSupport.Line2d Then
                Dim L As SolidEdgeFrameworkSupport.Line2d = CType(objEntity1, SolidEdgeFrameworkSupport.Line2d)
                Try
                    If TypeOf (objEntity2) Is SolidEdgeFrameworkSupport.Line2d Then
                        Dim L2 As SolidEdgeFrameworkSupport.Line2d = CType(objEntity2, SolidEdgeFrameworkSupport.Line2d)
                    ElseIf TypeOf (objEntity2) Is SolidEdgePart.RefAxis Then
                        Dims.AddDistanceBetweenObjects(objEntity1, 0, 0, 0, False, objEntity2, 0, 0, 0, False)
                    End If
                Catch ex As Exception
                End Try

            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Adds a length dimension on one entity and applies strName through ExposeName. There is no
    ''' Try, so a non-Profile sketch or a failing AddLength raises to the caller. X, Y and z are not
    ''' read.
    ''' </summary>
    Public Sub ciAddFreeLengthHorizontalDimension(ByVal objPart As Object, ByVal mySketch As Object, _
        ByVal objEntity As Object, X As Double, Y As Double, _
        z As Double, strName As String)
        If objEntity Is Nothing Then Exit Sub

        Dim oProfile As SolidEdgePart.Profile = CType(mySketch, SolidEdgePart.Profile)
        Dim oDimension As SolidEdgeFrameworkSupport.Dimension = CType(oProfile.Dimensions, SolidEdgeFrameworkSupport.Dimensions).AddLength(objEntity)
        oDimension.ExposeName = strName
    End Sub


    ''' <summary>
    ''' Adds a distance dimension only when both entities are Line2d, passing zero coordinates and
    ''' False flags, so a RefAxis second entity adds nothing here. Errors after the Profile cast are
    ''' swallowed.
    ''' </summary>
    Public Sub ciAddVerticalDimension(ByVal objPart As Object, ByVal mySketch As Object, _
   ByVal objEntity1 As Object, objEntity2 As Object, blnEntity2IsLine As Boolean, X As Double, Y As Double, _
       z As Double, strName As String)
        If (objEntity1 Is Nothing Or objEntity2 Is Nothing) Then Exit Sub
        Dim Dims As SolidEdgeFrameworkSupport.Dimensions = CType(CType(mySketch, SolidEdgePart.Profile).Dimensions, SolidEdgeFrameworkSupport.Dimensions)
        Try
            If TypeOf (objEntity1) Is SolidEdgeFrameworkSupport.Line2d Then
                Dim L As SolidEdgeFrameworkSupport.Line2d = CType(objEntity1, SolidEdgeFrameworkSupport.Line2d)
                If TypeOf (objEntity2) Is SolidEdgeFrameworkSupport.Line2d Then
                    Dim L2 As SolidEdgeFrameworkSupport.Line2d = CType(objEntity2, SolidEdgeFrameworkSupport.Line2d)
                    Dims.AddDistanceBetweenObjects(objEntity1, 0, 0, 0, False, objEntity2, 0, 0, 0, False)
                End If

            End If
        Catch ex As Exception
        End Try
    End Sub

    Public Sub ciAddFreeLengthVerticalDimension(ByVal objPart As Object, ByVal mySketch As Object, _
        ByVal objEntity As Object, X As Double, Y As Double, _
        z As Double, strName As String)
        If objEntity Is Nothing Then Exit Sub

        Dim oProfile As SolidEdgePart.Profile = CType(mySketch, SolidEdgePart.Profile)
        Dim Dims As SolidEdgeFrameworkSupport.Dimensions = CType(oProfile.Dimensions, SolidEdgeFrameworkSupport.Dimensions)
        Dim L As SolidEdgeFrameworkSupport.Line2d = CType(objEntity, SolidEdgeFrameworkSupport.Line2d)

    End Sub

#End Region

#Region "Dimension property changes"

    Public Sub ciChangeDimensionName(ByVal objDimension As Object, strName As String)


    End Sub

#End Region
#Region "Mating Parts"
    Public Function MateCoincident(ByVal objPart As Object, ByVal objAssy As Object, strAssyName As String, strPlaneName1 As String, strPlaneName2 As String, dblDistance As Double, ByRef Pass As Boolean) As Object
        Return Nothing
    End Function

#End Region

#Region "Save and Restore Feature States"

    Public Sub SaveStates(ByVal objCAD As Object, ByVal objCadPart As Object, ByRef Pass As Boolean)
        ' Pass always comes back True, so callers that test it always continue.
        Pass = True
    End Sub

    Public Sub ReBuildPart(ByVal objCAD As Object, ByVal objCadPart As Object)

    End Sub
    Public Sub RestoreStates(ByVal objCAD As Object, ByVal objCadPart As Object)

    End Sub

#End Region

    Public Function GetOrigin(objPart As Object) As Object

        Return Nothing

    End Function
    Private Sub ChangePartColor(ByVal objPart As Object, ByVal mColor As Color)

    End Sub
    Public Sub AddCadBeltOrChainMates(objAssy As Object, ByVal dblTeeth1 As Double, ByVal dblTeeth2 As Double, ByVal dblXm As Double, ByVal dblYm As Double,
                                      ByVal PlaneDistanceMeters As Double, ByVal strPart1 As String, ByVal strTrailer1 As String,
                                      ByVal strPart2 As String, ByVal strTrailer2 As String)
    End Sub
    Public Sub AddCadWormsMates(ByVal objAssy As Object, intTeeth As Integer, intThreads As Integer, enumDirection As WormGearSet.Direction,
                                CDMeters As Double, RotateWormRads As Single, strPart1 As String, strPart2 As String)
        ' Posts a status message on the main form before returning.
        frmGearTrax.DrawStatusText("Adding worm mates")
    End Sub
End Module
