' Edits the active gear component in a property grid and carries the edits into the open CAD part
' by redrawing its named sketches and resetting its tooth cut, helix and pattern. On load the
' component is saved with SOAP to an XML file; Reload, or closing without keeping the changes,
' reads it back and copies its values into the same object through a Duplicate routine chosen by
' type. Update CAD runs a chain of stages for the component's type, each stage running only after
' the previous one returned "", then updates bore, hubs, keyway, auxiliary sketch and pattern.
' Messages from the stages are joined and shown once.
Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Formatters.Soap

''' <summary>
''' The component being edited is one object: objEditComponent and, after load, the grid's
''' SelectedObject refer to it, so each grid edit changes it directly and the Duplicate routines
''' restore it in place.
''' </summary>
Public Class frmCadEditModels
    Protected m_strConfigInternalIDs() As String
    ''' <summary>The suffix of the sketch and feature names: the component's name, or the one chosen in the list.</summary>
    Private m_strConfigName As String = ""
    ''' <summary>The mates ProcessCustomProperty takes for a bevel whose strName is "myBevelEdit01" or "myBevelEdit02"; this screen does not set them.</summary>
    Public myBevelEdit01 As Bevel
    Public myBevelEdit02 As Bevel
    ''' <summary>
    ''' RestoreOriginalComponent copies the saved settings into this object.
    ''' </summary>
    Private objEditComponent As Object
    ''' <summary>
    ''' The snapshot file: MakeDuplicate writes it on load, RestoreOriginalComponent reads it on
    ''' Reload or when the form closes with No, and FormClosing deletes it.
    ''' </summary>
    Private m_strFullPathName As String = Application.StartupPath & "\SaveForEdit.xml"
    ''' <summary>
    ''' Runs the blank, tooth sketch and tooth cut stages in that order, each only while the result
    ''' so far is "", so the first message stops the chain. With strName "Default" the sketches
    ''' looked for are "SketchRevolveDefault" and "SketchToothDefault"; the tooth cut is found by
    ''' the name PartCAD gives it, not by the suffix.
    ''' </summary>
    Public Function UpdateSplineInternal(ByVal objCad As Object, ByVal strName As String, _
                                         ByVal objCadPart As Object) As String
        Dim strTemp As String

        strTemp = ""

        ' The component is read from the grid rather than passed in; btnUpdate_Click calls this
        ' chain only when the grid holds a SplineInternal.
        strTemp = UpdateSplineInternalBase(objCad, objCadPart, grdEditModels.SelectedObject, "SketchRevolve" & strName)
        If strTemp = "" Then   'axial profile
            strTemp = UpdateSplineToothSketch(objCad, objCadPart, grdEditModels.SelectedObject, "SketchTooth" & strName)
        End If


        If strTemp = "" Then
            strTemp = UpdateSplineToothExtrusion(objCad, objCadPart, grdEditModels.SelectedObject)
        End If


        Return strTemp
    End Function

    ''' <summary>
    ''' Takes the same path as UpdateSplineExternalBase: both redraw the blank through
    ''' UpdateSpurBase, which reads the sketch description from objPartCI by late binding.
    ''' </summary>
    Public Function UpdateSplineInternalBase(ByVal objCad As Object, ByVal objCadPart As Object, _
                                             ByVal objPartCI As Object, _
                                         ByVal strSketchName As String) As String
        Dim dblModifyFaceWidth, dblBaseCircleRadius As Double
        Dim dblPlaneLocationX, PlaneLocationY, PlaneLocationZ As Double
        Dim dblFaceWidth As Double
        Dim dblCS() As Double
        Dim blnRackTooth As Boolean
        Dim objTeq As SolidEdgeFramework.Application

        Dim strResults As String

        Dim blnUseOverRide As Boolean

        ' The ring is revolved as a spur blank is.
        Return UpdateSpurBase(objCad, objCadPart, objPartCI, strSketchName)
    End Function

    ''' <summary>
    ''' Same stage order and stop rule as UpdateSplineInternal. The two spline chains differ only in
    ''' the object read from the grid; UpdateSketchWithSpline tells them apart by type when it
    ''' places the tooth.
    ''' </summary>
    Public Function UpdateSplineExternal(ByVal objCad As Object, ByVal strName As String, _
                                         ByVal objCadPart As Object) As String
        Dim strTemp As String

        strTemp = ""

        strTemp = UpdateSplineExternalBase(objCad, objCadPart, grdEditModels.SelectedObject, "SketchRevolve" & strName)
        If strTemp = "" Then   'axial profile
            strTemp = UpdateSplineToothSketch(objCad, objCadPart, grdEditModels.SelectedObject, "SketchTooth" & strName)
        End If


        If strTemp = "" Then
            strTemp = UpdateSplineToothExtrusion(objCad, objCadPart, grdEditModels.SelectedObject)
        End If


        Return strTemp
    End Function

    Public Function UpdateSplineExternalBase(ByVal objCad As Object, ByVal objCadPart As Object, _
                                             ByVal objPartCI As Object, _
                                         ByVal strSketchName As String) As String
        Return UpdateSpurBase(objCad, objCadPart, objPartCI, strSketchName)

    End Function
    ''' <summary>
    ''' Returns "" when the sketch was redrawn, a message when the sketch found holds no B-spline or
    ''' fewer than two arcs, or RedrawSketch's not-found message. Zero lines are required, so the
    ''' line count never fails the check.
    ''' </summary>
    Public Function UpdateSplineToothSketch(ByVal objCad As Object, ByVal objCadPart As Object, _
                                   ByVal objPartCI As Object, _
                               ByVal strSketchName As String) As String
        Dim dblModifyFaceWidth, dblBaseCircleRadius As Double
        Dim dblPlaneLocationX, dblPlaneLocationY, dblPlaneLocationZ As Double
        Dim dblFaceWidth As Double
        Dim dblCS() As Double
        Dim blnRackTooth As Boolean

        Dim strResults As String
        Dim blnUseOverRide As Boolean
        Dim objTeq As SolidEdgeFramework.Application

        ' A spline's tooth space closes each end of its two involutes with at least one arc.
        strResults = UpdateSketchWithSpline(objCadPart, objPartCI, strSketchName, 0, 2)
        Return strResults

    End Function
    ''' <summary>
    ''' The cut is looked up by the name stored in the component's SketchExtrudeTooth description
    ''' rather than by the configuration suffix, and UpdateToothCut sets its extents from that
    ''' description's two depths.
    ''' </summary>
    Public Function UpdateSplineToothExtrusion(ByVal objCad As Object, ByVal objCadPart As Object, _
                                               ByVal objPartCI As Object) As String
        Dim blnRackTooth As Boolean

        Dim strSketchName As String = CStr(objPartCI.PartCAD(Nothing, False).SketchExtrudeTooth.Name)
        Dim dblFaceWidth As Double = objPartCI.dblFaceWidth / 2      'half of face width for spline interference

        Return UpdateToothCut(objCadPart, objPartCI, objPartCI.PartCAD(Nothing, False).SketchExtrudeTooth)
    End Function

    ''' <summary>
    ''' Stage order is blank, tooth sketch, helical sketch, helix, tooth cut. For a straight spur
    ''' (helical angle 0) the tooth sketch is redrawn, both helical stages return at once and the
    ''' cut gets new extents; for a helical gear the tooth sketch and cut stages return "" and the
    ''' helical sketch and helix do the work. Only the blank, tooth sketch and cut results are
    ''' assigned to strTemp, so messages from the two helical stages are not collected.
    ''' </summary>
    Public Function UpdateSpur(ByVal objCad As Object, ByVal strName As String, _
                               ByVal objCadPart As Object, ByVal myAP As AssyPosition) As String
        Dim strTemp As String

        strTemp = ""

        strTemp = UpdateSpurBase(objCad, objCadPart, grdEditModels.SelectedObject, "SketchRevolve" & strName)
        If strTemp = "" Then   'axial profile
            strTemp = UpdateSpurToothSketch(objCad, objCadPart, CType(grdEditModels.SelectedObject, Spur), myAP, "SketchTooth" & strName)
        End If
        If strTemp = "" Then
            UpdateSpurHelicalSketch(objCad, objCadPart, grdEditModels.SelectedObject, "SketchHelix" & strName)
        End If
        If strTemp = "" Then   'helical geartrax
            UpdateSpurHelix(objCad, objCadPart, myAP, grdEditModels.SelectedObject, "GearHelix" & strName)
        End If

        If strTemp = "" Then
            strTemp = UpdateSpurToothExtrusion(objCad, objCadPart, CType(grdEditModels.SelectedObject, Spur), myAP)
        End If


        Return strTemp
    End Function

    ''' <summary>
    ''' Also serves both spline chains. The blank description comes from PartCAD(Nothing,
    ''' False).SketchRevolveBase, read by late binding, so any component whose PartCAD has that
    ''' member can pass through; blnLeaveAxis True keeps the sketch's axis of revolution line.
    ''' </summary>
    Public Function UpdateSpurBase(ByVal objCad As Object, ByVal objCadPart As Object, _
                                   ByVal objPartCI As Object, _
                               ByVal strSketchName As String) As String
        Dim dblModifyFaceWidth, dblBaseCircleRadius As Double
        Dim dblPlaneLocationX, PlaneLocationY, PlaneLocationZ As Double
        Dim dblFaceWidth As Double
        Dim dblCS() As Double
        Dim blnRackTooth As Boolean


        Dim strResults As String

        Dim blnUseOverRide As Boolean

        ' The blank is redrawn about the axis it was revolved on.
        strResults = RedrawSketch(objCadPart, objPartCI, objPartCI.PartCAD(Nothing, False).SketchRevolveBase.SketchCI, strSketchName, True)
        Return strResults

    End Function
    ''' <summary>
    ''' Returns "" for a straight gear. For a helical gear the tooth is redrawn from the
    ''' HelicalGearTooth description, and blnOrigin is True for every kind but External; a rack
    ''' never reaches here, as btnUpdate_Click stops racks first.
    ''' </summary>
    Public Function UpdateSpurHelicalSketch(ByVal objCad As Object, ByVal objCadPart As Object, _
                                   ByVal objPartCI As Object, _
                               ByVal strSketchName As String) As String
        Dim dblConversion As Double
        Dim dblGearTooth(,) As Double
        Dim dblBaseRadius As Double
        Dim dblBaseCircleRadius As Double
        Dim intDecimals As Integer
        Dim strResults As String
        Dim blnUseOverRide As Boolean


        ' The 0.001 threshold is the same one UpdateSpurToothSketch, UpdateSpurHelix and
        ' UpdateSpurToothExtrusion use, so an angle of 0.0005 is handled wholly as a straight gear
        ' and exactly one of the two tooth paths runs.
        If objPartCI.dblHelicalAngle > 0.001 Then   'helical gears
            dblConversion = 0.0254 / objPartCI.inch
            ' An internal gear's tooth is fixed where it lies, as CreatePartInCad drew it.
            strResults = RedrawSketch(objCadPart, objPartCI, objPartCI.PartCAD(Nothing, False).HelicalGearTooth.SketchCI, strSketchName, False,
                                      objPartCI.External_Internal_Rack <> Spur.ExternalInternalRack.External)
            Return strResults
        End If

        Return ""

    End Function

    ''' <summary>
    ''' Looks up the helix feature by strCutName ("GearHelix" plus the suffix) in the first model
    ''' and resets its length and lead in metres. Example with CadScale 0.0254 (an inch component):
    ''' a plane offset of 0.5 and a lead of 3 give a length of 1 x 0.0254 = 0.0254 m and a lead of
    ''' 0.0762 m. Returns "" for a straight gear without touching the part.
    ''' </summary>
    Public Function UpdateSpurHelix(ByVal objCad As Object, ByVal objCadPart As Object, _
                                     ByVal myAP As AssyPosition, _
                                   ByVal objPartCI As Object, ByVal strCutName As String) As String

        Dim dblConversion As Double
        Dim intDecimals As Integer
        Dim strResults As String
        Dim blnUseOverRide As Boolean

        If objPartCI.dblHelicalAngle > 0.001 Then   'helical gears
            ' The cut runs the face width (twice the tooth plane's offset), one turn per lead.
            Dim objHelix As HelixCI = objPartCI.PartCAD(myAP).HelicalGearTooth
            Dim objFeature As Object = FindFeature(objCadPart, strCutName)
            If objFeature Is Nothing Then Return "The helix " & strCutName & " was not found in the active part."
            dblConversion = CadScale(objPartCI, CadUnits.ciM)
            objFeature.ModifyHelix(objHelix.dblPlaneOffset * 2 * dblConversion, objHelix.dblWormLead * dblConversion)
        End If

        Return ""
    End Function

    ''' <summary>
    ''' Returns "" for a helical gear without touching the part; otherwise hands the cut description
    ''' to UpdateToothCut, which finds the feature by its stored name.
    ''' </summary>
    Public Function UpdateSpurToothExtrusion(ByVal objCad As Object, ByVal objCadPart As Object, ByVal objPartCI As Spur, ByVal myAP As AssyPosition) As String
        Dim blnRackTooth As Boolean
        Dim strSketchName As String = objPartCI.PartCAD(myAP).SketchExtrudeTooth.Name
        Dim dblFaceWidth As Double = objPartCI.dblFaceWidth / 2.0       'half of face width for spline interference

        ' A helical tooth is cut by the helix instead.
        If objPartCI.dblHelicalAngle > 0.001 Then Return ""
        Return UpdateToothCut(objCadPart, objPartCI, objPartCI.PartCAD(myAP).SketchExtrudeTooth)
    End Function

    ''' <summary>
    ''' Redraws the straight tooth from SketchExtrudeTooth without keeping any axis line. Unlike
    ''' UpdateSpurHelicalSketch, blnOrigin here is True only for Internal, so an external gear's
    ''' tooth is drawn with blnOrigin False.
    ''' </summary>
    Public Function UpdateSpurToothSketch(ByVal objCad As Object, ByVal objCadPart As Object, _
                                   ByVal objPartCI As Spur, ByVal myAP As AssyPosition, _
                               ByVal strSketchName As String) As String

        Dim dblModifyFaceWidth, dblBaseCircleRadius As Double
        Dim dblPlaneLocationX, dblPlaneLocationY, dblPlaneLocationZ As Double
        Dim dblFaceWidth As Double
        Dim dblCS() As Double
        Dim blnRackTooth As Boolean

        Dim strResults As String
        Dim blnUseOverRide As Boolean

        ' A helical tooth is in the helical sketch. An internal gear's tooth is fixed where it lies.
        If objPartCI.dblHelicalAngle > 0.001 Then Return ""
        strResults = RedrawSketch(objCadPart, objPartCI, objPartCI.PartCAD(myAP).SketchExtrudeTooth.SketchCI, strSketchName, False,
                                  objPartCI.External_Internal_Rack = Spur.ExternalInternalRack.Internal)
        Return strResults

    End Function

    ''' <summary>
    ''' Redraws the spline's tooth sketch, its involutes as B-splines. Only a sketch that holds
    ''' B-splines and at least intLineCheck lines and intArcCheck arcs is taken for it; an internal
    ''' spline's tooth is fixed where it lies, as CreatePartInCad drew it.
    ''' </summary>
    Private Function UpdateSketchWithSpline(ByVal objCadPart As Object, ByVal objPartCI As Object, _
                                            ByVal strSketchName As String, ByVal intLineCheck As Short, _
                                            ByVal intArcCheck As Short) As String
        Dim objSketch As Object = FindSketch(objCadPart, strSketchName)
        ' A sketch that is not found passes this test, and RedrawSketch then returns its not-found
        ' message. Example: a sketch with one B-spline, no lines and one arc, checked with
        ' intArcCheck 2, fails on 1 < 2 and nothing is deleted.
        If objSketch IsNot Nothing AndAlso (objSketch.BSplineCurves2d.Count = 0 OrElse objSketch.Lines2d.Count < intLineCheck OrElse objSketch.Arcs2d.Count < intArcCheck) Then
            Return "The sketch " & strSketchName & " is not a spline tooth sketch."
        End If
        ' The type test sets blnOrigin, so only a SplineInternal is drawn with it.
        Return RedrawSketch(objCadPart, objPartCI, objPartCI.PartCAD(Nothing, False).SketchExtrudeTooth.SketchCI, strSketchName, False, TypeOf objPartCI Is SplineInternal)
    End Function

    ''' <summary>The active part's sketch named strSketchName, or Nothing.</summary>
    Private Function FindSketch(ByVal objCadPart As Object, ByVal strSketchName As String) As Object
        Dim intIndex As Short
        For intIndex = 1 To objCadPart.Sketches.Count
            If GetSketchName(objCadPart, intIndex) = strSketchName Then Return objCadPart.Sketches.Item(intIndex).Profiles.Item(1)
        Next
        Return Nothing
    End Function

    ''' <summary>The feature of the active part named strName, or Nothing.</summary>
    Private Function FindFeature(ByVal objCadPart As Object, ByVal strName As String) As Object
        If objCadPart.Models.Count = 0 Then Return Nothing
        For Each objFeature As Object In objCadPart.Models.Item(1).Features
            If objFeature.Name = strName Then Return objFeature
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Clears the active part's sketch named strSketchName (keeping its axis when blnLeaveAxis) and
    ''' draws sc in it as CreatePartInCad drew it; the features made from it follow. Returns a message
    ''' naming the sketch when the part has none of that name.
    ''' </summary>
    Private Function RedrawSketch(ByVal objCadPart As Object, ByVal objPartCI As Object, ByVal sc As SketchCI, ByVal strSketchName As String,
                                  ByVal blnLeaveAxis As Boolean, Optional ByVal blnOrigin As Boolean = False) As String
        Dim objSketch As Object = FindSketch(objCadPart, strSketchName)
        If objSketch Is Nothing Then Return "The sketch " & strSketchName & " was not found in the active part."
        ' Deleting before drawing makes the new geometry replace the old rather than lie on top of
        ' it; with blnLeaveAxis True the axis line survives for the revolve.
        DeleteSketchEntities(objCadPart, objSketch, blnLeaveAxis)
        ' The entities are scaled by CadScale with ciM, metres per component unit, for example
        ' 0.0254 for an inch component.
        DrawSketch(objCadPart, sc.Entities, sc.Plane, objSketch, Nothing, strSketchName, Nothing, CadScale(objPartCI, CadUnits.ciM), 0, blnOrigin)
        Return ""
    End Function

    ''' <summary>Sets the extent of the tooth cut objCut names from its depths, as ExtrudeSketchCI made it.</summary>
    Private Function UpdateToothCut(ByVal objCadPart As Object, ByVal objPartCI As Object, ByVal objCut As ExtrudeCI) As String
        Dim objFeature As Object = FindFeature(objCadPart, objCut.Name)
        Dim dblScale As Double = CadScale(objPartCI, CadUnits.ciM)
        If objFeature Is Nothing Then Return "The tooth cut " & objCut.Name & " was not found in the active part."
        If objCut.Depth1 = objCut.Depth2 Then
            objFeature.ApplyDirection1Extent(SolidEdgePart.FeaturePropertyConstants.igFinite, SolidEdgePart.FeaturePropertyConstants.igSymmetric, (objCut.Depth1 + objCut.Depth2) * dblScale)
        Else
            objFeature.ApplyDirection1Extent(SolidEdgePart.FeaturePropertyConstants.igFinite, SolidEdgePart.FeaturePropertyConstants.igRight, objCut.Depth1 * dblScale)
            objFeature.ApplyDirection2Extent(SolidEdgePart.FeaturePropertyConstants.igFinite, SolidEdgePart.FeaturePropertyConstants.igLeft, objCut.Depth2 * dblScale)
        End If
        Return ""
    End Function


    ''' <summary>
    ''' Stage order is blank, tooth sketch, tooth cut, with the same stop-at-first-message rule as
    ''' the other chains.
    ''' </summary>
    Public Function UpdateSprocket(ByVal objCad As Object, ByVal strName As String, _
                                   ByVal objCadPart As Object, ByVal myAP As AssyPosition) As String
        Dim strTemp As String

        strTemp = ""

        ' UpdateSprocketBase returns "" for any object that is not a Sprocket, so the chain would
        ' carry on; btnUpdate_Click calls this chain only for a Sprocket.
        strTemp = UpdateSprocketBase(objCad, objCadPart, grdEditModels.SelectedObject, myAP, "SketchRevolve" & strName)
        If strTemp = "" Then   'axial profile
            strTemp = UpdateSprocketToothSketch(objCad, objCadPart, CType(grdEditModels.SelectedObject, Sprocket), myAP, "SketchTooth" & strName)
        End If
        If strTemp = "" Then

            strTemp = UpdateSprocketToothExtrusion(objCad, objCadPart, CType(grdEditModels.SelectedObject, Sprocket), myAP)
        End If


        Return strTemp
    End Function

    Public Function UpdateSprocketToothExtrusion(ByVal objCad As Object, ByVal objCadPart As Object, ByVal objPartCI As Sprocket, ByVal myAP As AssyPosition) As String
        Dim dblToothFace As Double = objPartCI.dblSprocketThickness
        Dim strSketchName As String = objPartCI.PartCAD(myAP).SketchExtrudeTooth.Name

        ' The cut runs through every strand, as the part was built.
        Return UpdateToothCut(objCadPart, objPartCI, objPartCI.PartCAD(myAP).SketchExtrudeTooth)
    End Function

    ''' <summary>
    ''' A pulley has only its grooved blank to redraw: there is no tooth sketch or tooth cut stage,
    ''' and myAP is passed as Nothing.
    ''' </summary>
    Public Function UpdateBeltPulley(ByVal objCad As Object, ByVal strName As String, _
                                   ByVal objCadPart As Object) As String

        Return UpdateBeltPulleyBase(objCad, objCadPart, grdEditModels.SelectedObject, Nothing, "SketchRevolve" & strName)
    End Function

    ''' <summary>
    ''' The groove profile for the belt section and groove count is whatever PartCAD puts in
    ''' SketchRevolveBase; this routine only clears and redraws the sketch, keeping its axis.
    ''' </summary>
    Public Function UpdateBeltPulleyBase(ByVal objCad As Object, ByVal objCadPart As Object, _
                                         ByVal objPartCI As BeltPulley, ByVal myAP As AssyPosition, _
                               ByVal strSketchName As String) As String
        Dim strResults As String = ""

        Dim dblBeltStart As Double
        Dim blnUseOverRide As Boolean

        With objPartCI

            Select Case .Belt_Section
                Case Is < 10

            End Select

            ' PartCAD draws one groove or several in the one sheave sketch.
            Select Case .intNumberOfGrooves
                Case 1

                Case Else
                    'multi-belt
            End Select

            strResults = RedrawSketch(objCadPart, objPartCI, .PartCAD(myAP).SketchRevolveBase.SketchCI, strSketchName, True)
        End With

        Return strResults
    End Function

    ''' <summary>
    ''' Redraws the blank, then tooth sketches 1 to 8 in turn. Once any step returns a message the
    ''' remaining indexes are skipped and that message is returned. Tooth sketches are named
    ''' "ToothSketch" plus the index, with no configuration suffix.
    ''' </summary>
    Public Function UpdateBevel(ByVal objCad As Object, ByVal strName As String, _
                                   ByVal objCadPart As Object, ByVal myAP As AssyPosition) As String

        Dim objBev1 As Bevel = grdEditModels.SelectedObject
        Dim intIndex As Short
        Dim strResults As String = ""


        strResults = UpdateBevelBase(objCad, objCadPart, objBev1, myAP, "SketchRevolve" & strName)
        ' Eight is the most sections tried; an index with no section description returns "" from
        ' UpdateBevelToothSketch and changes nothing.
        For intIndex = 1 To 8
            If strResults = "" Then
                strResults = UpdateBevelToothSketch(objCad, objCadPart, objBev1, myAP, intIndex)
            End If
        Next intIndex

        Return strResults
    End Function

    ''' <summary>
    ''' Moves the plane of tooth sketch n to where the fresh PartCAD places section n, at index n -
    ''' 1 of its zero-based arrays. A swept part gets a plane through three points; a lofted part
    ''' keeps its parallel plane and only its distance and side change. Example for an inch loft:
    ''' dblXc(0) = -1.2 gives a distance of 1.2 x 0.0254 = 0.03048 m, on the reverse side when
    ''' blnPlaneDirection(0) is True.
    ''' </summary>
    Public Function UpdateBevelToothSketchGetDefinition(ByVal objCad As Object, ByVal objCadPart As Object, _
                                                   ByVal objPartCI As Bevel, ByVal myAP As AssyPosition, _
                                                   ByVal intIndex As Integer) As String

        Dim strSketchName As String = "ToothSketch" & intIndex.ToString
        ' The plane the sketch lies on goes where the new PartCAD places the section, as CreatePartInCad placed it.
        Dim sk As PartFeaturesALL = objPartCI.PartCAD(myAP)
        Dim objSketch As Object = FindSketch(objCadPart, strSketchName)
        If objSketch Is Nothing Then Return "The sketch " & strSketchName & " was not found in the active part."
        ' A non-empty sweep name marks a swept tooth; UpdateBevelToothSketch uses the same test to
        ' pick the section, so both routines read the same description.
        If sk.Sweep.Name <> "" Then Return Edit3PointPlane(objCad, objCadPart, objPartCI, sk.Sweep.SketchesCI(intIndex - 1).dblPlanePoints, strSketchName, objSketch.Plane.Name)
        objSketch.Plane.ModifyParallelDistance(Math.Abs(sk.SketchLoftTooth.dblXc(intIndex - 1)) * CadScale(objPartCI, CadUnits.ciM), If(sk.SketchLoftTooth.blnPlaneDirection(intIndex - 1), SolidEdgePart.ReferenceElementConstants.igReverseNormalSide, SolidEdgePart.ReferenceElementConstants.igNormalSide))
        Return ""

    End Function

    ''' <summary>
    ''' The plane is moved before the sketch is redrawn, and a failure there returns its message
    ''' without clearing the sketch.
    ''' </summary>
    Public Function UpdateBevelToothSketch(ByVal objCad As Object, ByVal objCadPart As Object, _
                                                   ByVal objPartCI As Bevel, ByVal myAP As AssyPosition, _
                                                   ByVal intIndex As Integer) As String
        Dim strSketchName As String = "ToothSketch" & intIndex.ToString
        ' The part has a tooth sketch for each loft or sweep section (2 or 5); the others are skipped.
        Dim sk As PartFeaturesALL = objPartCI.PartCAD(myAP)
        Dim sc As SketchCI = If(sk.Sweep.Name <> "", sk.Sweep.SketchesCI(intIndex - 1), sk.SketchLoftTooth.Sketch(intIndex - 1))
        ' A missing section description returns "" so the caller's loop goes on to the next index.
        If sc Is Nothing Then Return ""
        Dim strResults As String = UpdateBevelToothSketchGetDefinition(objCad, objCadPart, objPartCI, myAP, intIndex)
        If strResults <> "" Then Return strResults
        Return RedrawSketch(objCadPart, objPartCI, sc, strSketchName, False)
    End Function 'UpdateBevelToothSketch


    ''' <summary>
    ''' Builds the nine-number array ModifyBy3Points takes, three coordinates per point in metres.
    ''' Example with inch units: the point (1, 2, 3) becomes (0.0254, 0.0762, -0.0508). A plane not
    ''' found by name returns a message and the plane is left as it is.
    ''' </summary>
    Public Function Edit3PointPlane(ByVal objCad As Object, ByVal objCadPart As Object, ByVal objPartCI As Object, ByVal dblPoints(,) As Double, ByVal str3DSketchName As String, ByVal strPlaneName As String) As String
        ' Metres per unit of the component: 0.0254 for inches, 0.001 for millimetres.
        Dim dblConversion As Double = CadScale(objPartCI, CadUnits.ciM)
        Dim objPlane As Object = GetPlaneObjectByName(objCadPart, strPlaneName)
        If objPlane Is Nothing Then Return "The plane " & strPlaneName & " of " & str3DSketchName & " was not found in the active part."
        ' Each row is a point (x, y, z), placed as CreatePlaneBy3Points places it: (x, z, -y).
        Dim dblXYZ(8) As Double
        For intIndex As Integer = 0 To 2
            dblXYZ(3 * intIndex) = dblPoints(intIndex, 0) * dblConversion
            dblXYZ(3 * intIndex + 1) = dblPoints(intIndex, 2) * dblConversion
            dblXYZ(3 * intIndex + 2) = -dblPoints(intIndex, 1) * dblConversion
        Next
        objPlane.ModifyBy3Points(dblXYZ, False)
        Return ""
    End Function

    ''' <summary>
    ''' objPartCI is assigned to a Bevel variable, so an argument of another kind fails the
    ''' conversion before anything is drawn; the blank is redrawn keeping its axis.
    ''' </summary>
    Public Function UpdateBevelBase(ByVal objCad As Object, ByVal objCadPart As Object, _
                                         ByVal objPartCI As Object, ByVal myAP As AssyPosition, _
                               ByVal strSketchName As String) As String

        Dim objPart As Bevel = objPartCI

        Return RedrawSketch(objCadPart, objPart, objPart.PartCAD(myAP).SketchRevolveBase.SketchCI, strSketchName, True)
    End Function

    ''' <summary>
    ''' Stage order is body, tooth sketch, tooth cut. The body sketch name carries the suffix, while
    ''' the tooth sketch and cut are found by the names stored in PartCAD.
    ''' </summary>
    Public Function UpdateGearBelt(ByVal objCad As Object, ByVal strName As String, _
                               ByVal objCadPart As Object, ByVal myAP As AssyPosition) As String
        Dim strTemp As String

        strTemp = ""

        strTemp = UpdateGearBeltBase(objCad, objCadPart, grdEditModels.SelectedObject, myAP, "SketchRevolve" & strName)

        If strTemp = "" Then   'axial profile
            strTemp = UpdateGearBeltToothSketch(objCad, objCadPart, CType(grdEditModels.SelectedObject, GearBelt), myAP)
        End If

        If strTemp = "" Then
            strTemp = UpdateGearBeltToothExtrusion(objCad, objCadPart, CType(grdEditModels.SelectedObject, GearBelt), myAP)
        End If


        Return strTemp
    End Function
    Public Function UpdateGearBeltToothExtrusion(ByVal objCad As Object, ByVal objCadPart As Object, ByVal objPartCI As GearBelt, ByVal myAP As AssyPosition) As String

        Dim blnRackTooth As Boolean


        Dim strSketchName As String = objPartCI.PartCAD(myAP).SketchExtrudeTooth.Name
        Dim dblFaceWidth As Double = objPartCI.dblToothWidth / 2     'half of face width for spline interference

        ' A single cast flange puts the toothed face off centre, so both depths are kept.
        Return UpdateToothCut(objCadPart, objPartCI, objPartCI.PartCAD(myAP).SketchExtrudeTooth)
    End Function

    ''' <summary>
    ''' The sketch name comes from the description itself, so the configuration suffix plays no part
    ''' in finding it.
    ''' </summary>
    Public Function UpdateGearBeltToothSketch(ByVal objCad As Object, ByVal objCadPart As Object, _
                                   ByVal objPartCI As GearBelt, ByVal myAP As AssyPosition) As String

        Dim objCS() As Double

        Dim strSketchName As String = objPartCI.PartCAD(myAP).SketchExtrudeTooth.SketchCI.SketchName

        Return RedrawSketch(objCadPart, objPartCI, objPartCI.PartCAD(myAP).SketchExtrudeTooth.SketchCI, strSketchName, False)

    End Function

    Public Function UpdateGearBeltBase(ByVal objCad As Object, ByVal objCadPart As Object, _
                                         ByVal objPartCI As Object, ByVal myAP As AssyPosition, ByVal _
                                       strSketchName As String) As String

        Dim dblModifyFaceWidth, dblBaseCircleRadius As Double
        Dim dblPlaneLocationX, PlaneLocationY, PlaneLocationZ As Double
        Dim dblFaceWidth As Double
        Dim dblCS() As Double
        Dim blnRackTooth As Boolean

        Dim strResults As String

        Dim blnUseOverRide As Boolean

        If TypeOf objPartCI Is GearBelt Then

        Else
            Return False
        End If

        ' PartCAD draws each flange option into the one body sketch.
        Select Case CType(objPartCI, GearBelt).Flange_Creation
            Case GearBelt.FlangeCreation.No_Flange

            Case GearBelt.FlangeCreation.Standard_Flange

            Case GearBelt.FlangeCreation.Cast_Flange

            Case GearBelt.FlangeCreation.Single_Cast_Flange

        End Select

        strResults = RedrawSketch(objCadPart, objPartCI, objPartCI.PartCAD(myAP).SketchRevolveBase.SketchCI, strSketchName, True)
        Return strResults
    End Function

    ''' <summary>Deletes every element of the sketch, but its axis of revolution when blnLeaveAxis.</summary>
    Public Function DeleteSketchEntities(ByVal objCadPart As Object, ByVal objSketch As Object, ByVal blnLeaveAxis As Boolean) As Boolean
        ' From the last to the first, so the elements not yet reached keep their numbers.
        For Each objElements As Object In New Object() {objSketch.Lines2d, objSketch.Arcs2d, objSketch.Circles2d, objSketch.BSplineCurves2d}
            For intIndex As Integer = objElements.Count To 1 Step -1
                ' The axis test is applied only to lines, so with blnLeaveAxis False, and for
                ' every arc, circle and B-spline, each element is deleted.
                If Not (blnLeaveAxis AndAlso objElements Is objSketch.Lines2d AndAlso objElements.Item(intIndex).IsAxisOfRevolution) Then objElements.Item(intIndex).Delete()
            Next
        Next

        Return True
    End Function

    ''' <summary>
    ''' Returns "" for an object that is not a Sprocket, so the sprocket chain goes on; otherwise
    ''' redraws the blank keeping its axis.
    ''' </summary>
    Public Function UpdateSprocketBase(ByVal objCad As Object, ByVal objCadPart As Object, _
                                       ByVal objPartCI As Object, ByVal myAP As AssyPosition, ByVal _
                                     strSketchName As String) As String

        Dim strResults As String
        If TypeOf objPartCI Is Sprocket Then

        Else
            Return ""
        End If

        Dim objCS() As Double
        Dim blnUseOverRide As Boolean

        Dim objPart As Sprocket = objPartCI

        strResults = RedrawSketch(objCadPart, objPart, objPart.PartCAD(myAP).SketchRevolveBase.SketchCI, strSketchName, True)
        Return strResults
    End Function

    Public Function UpdateSprocketToothSketch(ByVal objCad As Object, ByVal objCadPart As Object, _
                                   ByVal objPartCI As Sprocket, ByVal myAP As AssyPosition, _
                               ByVal strSketchName As String) As String
        ' The tooth sketch, named by strSketchName ("SketchTooth" plus the suffix), is redrawn
        ' without keeping an axis line.
        Return RedrawSketch(objCadPart, objPartCI, objPartCI.PartCAD(myAP).SketchExtrudeTooth.SketchCI, strSketchName, False)
    End Function

    Public Function UpdateAllBore(ByVal objCad As Object, ByVal objCadPart As Object, ByVal objPartCI As Object, ByVal strSketchName As String, ByVal intEntityRef As Short) As String
        Dim objLine1 As LineCI

        Dim blnUseOverRide As Boolean


        ' The bore is left alone, with "", for a worm gear set and for a taper bore description
        ' with no entities or fewer than two; btnUpdate_Click exits for a worm gear set before
        ' reaching here.
        If TypeOf objPartCI Is WormGearSet Then
            Return ""
        ElseIf objPartCI.PartCAD(Nothing, False).TaperBoreRevolve.SketchCI.Entities Is Nothing Then
            Return ""
        ElseIf objPartCI.PartCAD(Nothing, False).TaperBoreRevolve.SketchCI.Entities.count < 2 Then
            Return ""
        End If

        objLine1 = objPartCI.PartCAD(Nothing, False).TaperBoreRevolve.SketchCI.Entities(intEntityRef)

        objLine1 = objPartCI.PartCAD(Nothing, False).TaperBoreRevolve.SketchCI.Entities(1)

        objLine1 = objPartCI.PartCAD(Nothing, False).TaperBoreRevolve.SketchCI.Entities(3)

        If Math.Abs(Math.Round(objLine1.Xs - objLine1.Xe, 4)) = Math.Round(objLine1.Ys - objLine1.Ye, 4) Then
            objLine1 = objPartCI.PartCAD(Nothing, False).TaperBoreRevolve.SketchCI.Entities(6)
        Else
            objLine1 = objPartCI.PartCAD(Nothing, False).TaperBoreRevolve.SketchCI.Entities(4)
        End If
        ' The bore is redrawn about the axis it was revolved on.
        Return RedrawSketch(objCadPart, objPartCI, objPartCI.PartCAD(Nothing, False).TaperBoreRevolve.SketchCI, strSketchName, True)
    End Function

    ''' <summary>
    ''' Only a circular pattern is changed: the feature named strPatternName gets the description's
    ''' TeethToPattern, RepeatIncrement and radius, the radius in metres (2 inches becomes 0.0508
    ''' m). Any other pattern type returns "" without looking for the feature.
    ''' </summary>
    Public Function UpdateAllPattern(ByVal objCad As Object, ByVal objCadPart As Object, ByVal objPartCI As Object, ByVal strPatternName As String) As String
        ' The teeth are patterned round the axis as CreatePartInCad patterned them; a kind without a
        ' circular pattern is skipped.
        Dim objPattern As PatternCI = objPartCI.PartCAD(Nothing, False).Pattern
        If objPattern.PatternType <> EntitiesCI.PatternType.Circular Then Return ""
        Dim objFeature As Object = FindFeature(objCadPart, strPatternName)
        If objFeature Is Nothing Then Return "The pattern " & strPatternName & " was not found in the active part."
        objFeature.ModifyCircular(objPattern.TeethToPattern, objPattern.RepeatIncrement, objPattern.dblPatternRadius * CadScale(objPartCI, CadUnits.ciM))
        Return ""

    End Function
    Private Function GetRevolutionName(ByVal objCadPart As Object, ByVal intIndex As Short) As String
        ' The name of the part's revolved protrusion number intIndex, or "" past the last.
        If objCadPart.Models.Count = 0 OrElse intIndex > objCadPart.Models.Item(1).RevolvedProtrusions.Count Then Return ""
        Return objCadPart.Models.Item(1).RevolvedProtrusions.Item(intIndex).Name

    End Function
    Private Function GetSketchName(ByVal objCadPart As Object, ByVal intIndex As Short) As String
        ' The name of the part's sketch number intIndex.
        Return objCadPart.Sketches.Item(intIndex).Profiles.Item(1).Name

    End Function

    Public Function UpdateAllAuxiliarySketch(ByVal objCad As Object, ByVal objCadPart As Object, ByVal objPartCI As Object, ByVal objAux As ExtrudeCI, ByVal strSketchName As String) As String
        ' Only the kinds that draw one have an auxiliary sketch.
        If objAux.SketchCI.Entities Is Nothing Then Return ""
        Return RedrawSketch(objCadPart, objPartCI, objAux.SketchCI, strSketchName, False)
    End Function

    ''' <summary>
    ''' Runs for Cancel, OK and the window's close box alike. With a component in the grid the user
    ''' is asked whether to keep the new settings: No restores the saved copy, Yes keeps the edits.
    ''' The snapshot file is deleted either way.
    ''' </summary>
    Private Sub frmCadEditModels_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If grdEditModels.SelectedObject Is Nothing Then
        Else
            If MessageBox.Show("Closing the form will restore the original settings.  Do you want to keep the new settings?", "GearTraxSE", MessageBoxButtons.YesNo) = DialogResult.No Then
                ' After the restore the grid is cleared, so the form no longer shows the component
                ' while it closes.
                RestoreOriginalComponent()
                grdEditModels.SelectedObject = Nothing
            End If
        End If
        ' File.Delete raises no error when the file does not exist.
        IO.File.Delete(m_strFullPathName)
    End Sub

    Private Sub frmCadEditModels_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim myPoint As Point

        myPoint.X = (150 + DefaultGTX.objGearTeq.Location.X)
        myPoint.Y = (5 + DefaultGTX.objGearTeq.Location.Y)

        Me.Location = myPoint
        objEditComponent = Default1.objActiveComponent
        grdEditModels.SelectedObject = objEditComponent
        ' The snapshot is taken before the user can change anything, so Reload and closing with No
        ' go back to the values held at load.
        MakeDuplicate(objEditComponent)
        UpdateAllConfigList()
    End Sub
    ''' <summary>
    ''' Lists the names the active part was built under (what follows "SketchRevolve" in its sketch
    ''' names) and chooses the component's own name when it is one of them. Until a name is chosen
    ''' the suffix is the component's name, so a part built for another component is left alone.
    ''' </summary>
    Private Sub UpdateAllConfigList()
        Dim objCad As Object = CadRoutines.GetCAD()
        Dim intIndex As Short

        cboConfigList.Items.Clear()
        m_strConfigName = grdEditModels.SelectedObject.strName
        If objCad IsNot Nothing AndAlso TypeOf objCad.ActiveDocument Is SolidEdgePart.PartDocument Then
            For intIndex = 1 To objCad.ActiveDocument.Sketches.Count
                ' Substring(13) drops the 13 characters of "SketchRevolve": a sketch named
                ' "SketchRevolveDefault" adds "Default" to the list. Names come from
                ' GetSketchName, each sketch's first profile.
                If GetSketchName(objCad.ActiveDocument, intIndex).StartsWith("SketchRevolve") Then cboConfigList.Items.Add(GetSketchName(objCad.ActiveDocument, intIndex).Substring(13))
            Next
        End If
        ' When the component's name is not in the list, no item is selected; SelectedIndexChanged
        ' ignores an index of -1, so m_strConfigName keeps the component's name.
        cboConfigList.SelectedItem = m_strConfigName
    End Sub

    ''' <summary>
    ''' Returns the value of the named entry of objCadPart as a string, or "0" when blnFromFile is
    ''' True or the lookup throws.
    ''' </summary>
    Public Function strCustomInfo(ByVal objCadPart As Object, ByVal strConfigName As String, ByVal blnFromFile As Boolean, ByVal InfoName As String) As String
        Dim strValue As String = "0"

        If Not blnFromFile Then
            Try
                strValue = CStr(objCadPart.Item(InfoName).Value)
            Catch ex As Exception
            End Try
        End If

        Return strValue
    End Function

    ''' <summary>
    ''' Order matters here: RestoreOriginalComponent picks its copy routine from the type of
    ''' SelectedObject, so the grid is reset to the restored component only after it.
    ''' </summary>
    Private Sub btnReload_Click(sender As Object, e As EventArgs) Handles btnReload.Click
        RestoreOriginalComponent()
        grdEditModels.SelectedObject = objEditComponent
        ' The list is rebuilt because the restored component may carry a different name, which
        ' becomes the suffix again.
        UpdateAllConfigList()
    End Sub

    Private Sub cboConfigList_Click(sender As Object, e As EventArgs) Handles cboConfigList.Click

    End Sub

    Private Sub cboConfigList_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboConfigList.SelectedIndexChanged
        ' The name chosen becomes the suffix that Update CAD looks for.
        If cboConfigList.SelectedIndex >= 0 Then m_strConfigName = cboConfigList.Text
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' While the update runs the main form's blnCreatingModel is True; each Exit Sub after it is
    ''' set, for racks, worm sets and stage messages, sets it False again, as does the normal end.
    ''' </summary>
    Private Sub btnUpdate_Click(sender As Object, e As EventArgs) Handles btnUpdateCAD.Click
        If grdEditModels.SelectedObject IsNot Nothing Then
            If Default1.ComponentActive() <> ComponentActiveType.ComponentActive Then
                MessageBox.Show("A component must be selected (active) in the GearTeq property grid.", "GearTraxSE", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
                Exit Sub
            End If

            My.Forms.frmGearTrax.blnCreatingModel = True

            Dim blnResult As Boolean
            Dim objCadPart As Object = Nothing
            Dim strConfigName As String = ""
            Dim strMsg As String = ""
            Dim strTemp As String
            ' The active document of the CAD session is taken as the part to change.
            Dim objCad As SolidEdgeFramework.Application = CType(CadRoutines.GetCAD(), SolidEdgeFramework.Application)
            objCadPart = objCad.ActiveDocument

            ' The configuration name becomes the suffix of each feature name. For example,
            ' "Default" gives "SketchRevolveDefault" and "PatternDefault". With no selection the
            ' component's own name is used.
            strConfigName = m_strConfigName
            ' myAP stays Nothing and is handed to every PartCAD(myAP) call in the chains.
            Dim myAP As AssyPosition = Nothing

            ' Spur racks and worm gear sets stop the update with a message. Any type without a
            ' branch here still falls through to the bore, hub, keyway, auxiliary sketch and pattern
            ' steps below.
            If TypeOf grdEditModels.SelectedObject Is Spur Then
                ' A rack stops the whole update here, before any sketch is touched.
                If CType(grdEditModels.SelectedObject, Spur).External_Internal_Rack = Spur.ExternalInternalRack.Rack Then
                    MessageBox.Show("Racks cannot be updated with this release of GearTraxSE", "GearTraxSE", MessageBoxButtons.OK)
                    blnResult = False
                    My.Forms.frmGearTrax.blnCreatingModel = False
                    Exit Sub
                End If
                ' Each stage's message is appended on its own line, and an empty string means no
                ' message. The collected text is shown once.
                strTemp = UpdateSpur(objCad, strConfigName, objCadPart, myAP)
                If strTemp <> "" Then
                    strMsg = strMsg & vbCrLf & strTemp
                End If
                strTemp = ""
            ElseIf TypeOf grdEditModels.SelectedObject Is Bevel Then
                CType(grdEditModels.SelectedObject, Bevel).Recalculate = True
                strTemp = UpdateBevel(objCad, strConfigName, objCadPart, myAP)
                If strTemp <> "" Then
                    strMsg = strMsg & vbCrLf & strTemp
                End If
                strTemp = ""
            ElseIf TypeOf grdEditModels.SelectedObject Is Sprocket Then
                strTemp = UpdateSprocket(objCad, strConfigName, objCadPart, myAP)
                If strTemp <> "" Then
                    strMsg = strMsg & vbCrLf & strTemp
                End If
                strTemp = ""
            ElseIf TypeOf grdEditModels.SelectedObject Is GearBelt Then
                strTemp = UpdateGearBelt(objCad, strConfigName, objCadPart, myAP)
                If strTemp <> "" Then
                    strMsg = strMsg & vbCrLf & strTemp
                End If
                strTemp = ""
            ElseIf TypeOf grdEditModels.SelectedObject Is BeltPulley Then
                strTemp = UpdateBeltPulley(objCad, strConfigName, objCadPart)
                If strTemp <> "" Then
                    strMsg = strMsg & vbCrLf & strTemp
                End If
                strTemp = ""
            ElseIf TypeOf grdEditModels.SelectedObject Is SplineExternal Then
                strTemp = UpdateSplineExternal(objCad, strConfigName, objCadPart)
                If strTemp <> "" Then
                    strMsg = strMsg & vbCrLf & strTemp
                End If
                strTemp = ""
            ElseIf TypeOf grdEditModels.SelectedObject Is SplineInternal Then
                strTemp = UpdateSplineInternal(objCad, strConfigName, objCadPart)
                If strTemp <> "" Then
                    strMsg = strMsg & vbCrLf & strTemp
                End If
                strTemp = ""
            ElseIf TypeOf grdEditModels.SelectedObject Is WormGearSet Then
                MessageBox.Show("Worm gears cannot be updated with this release of GearTraxSE", "GearTraxSE", MessageBoxButtons.OK)
                blnResult = False
                My.Forms.frmGearTrax.blnCreatingModel = False
                Exit Sub
            End If

            ' A part built for another component lacks the sketches named above: it is left as it is.
            If strMsg <> "" Then
                MessageBox.Show(strMsg, "GearTraxSE", MessageBoxButtons.OK, MessageBoxIcon.Information)
                My.Forms.frmGearTrax.blnCreatingModel = False
                Exit Sub
            End If

            ' The bore, hub and keyway sketches are found by a fixed or a stored name, with no
            ' configuration suffix. Messages from here on do not stop the later steps.
            strTemp = UpdateAllBore(objCad, objCadPart, grdEditModels.SelectedObject, "BoreRevolveSketch", 2)
            If strTemp <> "" Then
                strMsg = strMsg & vbCrLf & strTemp
            End If

            ' Side 1 is updated before side 2; each side's message is collected on its own, and a
            ' side with no hub description adds nothing.
            For Each blnSide1 As Boolean In {True, False}
                strTemp = UpdateHub(objCad, objCadPart, grdEditModels.SelectedObject, blnSide1)
                If strTemp <> "" Then
                    strMsg = strMsg & vbCrLf & strTemp
                End If
            Next

            strTemp = UpdateKeyway(objCad, objCadPart, grdEditModels.SelectedObject)
            If strTemp <> "" Then
                strMsg = strMsg & vbCrLf & strTemp
            End If
            strTemp = ""

            ' The auxiliary sketch and pattern names carry the suffix: "AuxiliarySketchDefault"
            ' and "PatternDefault" for "Default".
            strTemp = UpdateAllAuxiliarySketch(objCad, objCadPart, grdEditModels.SelectedObject, grdEditModels.SelectedObject.PartCAD(Nothing, False).AuxiliarySketch, "AuxiliarySketch" & strConfigName)
            If strTemp <> "" Then
                strMsg = strMsg & vbCrLf & strTemp
            End If
            strTemp = ""

            strTemp = UpdateAllPattern(objCad, objCadPart, grdEditModels.SelectedObject, "Pattern" & strConfigName)
            If strTemp <> "" Then
                strMsg = strMsg & vbCrLf & strTemp
            End If
            strTemp = ""

            ' Runs after all geometry steps, whether or not they returned messages, passing
            ' "UPDATE" and two empty strings; RestoreStates follows it.
            CadRoutines.ProcessCustomProperty(grdEditModels.SelectedObject, objCadPart, "", "", "UPDATE")
            CadRoutines.RestoreStates(objCad, objCadPart)

            ' Only messages from the bore through pattern steps can reach here, as earlier
            ' messages made the routine exit above.
            If strMsg <> "" Then
                MessageBox.Show(strMsg, "GearTraxSE", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

            My.Forms.frmGearTrax.blnCreatingModel = False
        End If
    End Sub

    ''' <summary>
    ''' Reads the side 1 or side 2 hub description from PartCAD(Nothing, False) and returns "" when
    ''' that side has no sketch entities.
    ''' </summary>
    Public Function UpdateHub(ByVal objCad As Object, ByVal objCadPart As Object, ByVal objPartCI As Object, ByVal blnSide1 As Boolean) As String
        ' A hub is redrawn about its axis where the part has its revolve; a side without one is skipped.
        Dim sk As PartFeaturesALL = objPartCI.PartCAD(Nothing, False)
        Dim objHub As RevolveCI = If(blnSide1, sk.HubRevolve1, sk.HubRevolve2)
        Dim intIndex As Short = 1
        If objHub.SketchCI.Entities Is Nothing Then Return ""
        ' Scans the first model's revolved protrusions from 1 until GetRevolutionName gives ""
        ' past the last; the sketch is redrawn only if one bears the hub's name. Example: with
        ' protrusions named A, B and the hub's name, the third pass redraws; with no match the
        ' loop ends and the not-found message is returned.
        Do While GetRevolutionName(objCadPart, intIndex) <> ""
            If GetRevolutionName(objCadPart, intIndex) = objHub.Name Then Return RedrawSketch(objCadPart, objPartCI, objHub.SketchCI, objHub.SketchCI.SketchName, True)
            intIndex += 1
        Loop
        Return "The hub " & objHub.Name & " was not found in the active part."
    End Function

    Public Function UpdateKeyway(ByVal objCad As Object, ByVal objCadPart As Object, ByVal objPartCI As Object) As String
        ' The keyway (or a sector gage's relief) is redrawn where the part was built with one.
        Dim objKeyway As ExtrudeCI = objPartCI.PartCAD(Nothing, False).Keyway
        ' A description with no entities returns "" without looking for the sketch.
        If objKeyway.SketchCI.Entities Is Nothing Then Return ""
        Return RedrawSketch(objCadPart, objPartCI, objKeyway.SketchCI, objKeyway.SketchCI.SketchName, False)
    End Function

    ''' <summary>
    ''' Button1 only repaints the main form's picScreen; the CAD part is not touched.
    ''' </summary>
    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles Button1.Click
        My.Forms.frmGearTrax.picScreen.Refresh()
    End Sub

    ''' <summary>
    ''' The whole object graph reachable from objSave is written, so every type in it must be
    ''' serializable or Serialize throws during load. FileMode.Create replaces any existing file of
    ''' that name.
    ''' </summary>
    Private Sub MakeDuplicate(ByVal objSave As Object)
        Dim myFormatter As New SoapFormatter(Nothing, New StreamingContext(StreamingContextStates.File))
        Dim myStream As New IO.FileStream(m_strFullPathName, IO.FileMode.Create)

        myFormatter.Serialize(myStream, objSave)
        ' Closing the stream releases the file, so RestoreOriginalComponent can later open it
        ' with FileMode.Open.
        myStream.Close()
    End Sub

    ''' <summary>
    ''' A file that cannot be opened makes the routine return silently, leaving the component as it
    ''' is; a file that opens but cannot be read shows the error and also returns. The copy routine
    ''' is chosen from the grid's current object, and the values go into objEditComponent rather
    ''' than replacing it.
    ''' </summary>
    Private Sub RestoreOriginalComponent()
        Dim myFormatter As New SoapFormatter(Nothing, New StreamingContext(StreamingContextStates.File))
        Dim objTemp As Object = Nothing

        Try
            Dim myStream As New IO.FileStream(m_strFullPathName, IO.FileMode.Open)
            Try
                objTemp = myFormatter.Deserialize(myStream)
            Catch ex As Exception
                MessageBox.Show("Error " & ex.Message & "occurred opening the file.", "GearTraxSE - Component Open")
                myStream.Close()
                Exit Sub
            End Try
            myStream.Close()
        Catch ex As Exception
            Exit Sub
        End Try

        grdEditModels.Refresh()

        ' Each kind the screen edits has its copy routine.
        If objTemp IsNot Nothing Then
            If TypeOf grdEditModels.SelectedObject Is Spur Then
                DuplicateSpur(CType(objTemp, Spur), objEditComponent)
            ElseIf TypeOf grdEditModels.SelectedObject Is Sprocket Then
                DuplicateSprocket(CType(objTemp, Sprocket), objEditComponent)
            ElseIf TypeOf grdEditModels.SelectedObject Is BeltPulley Then
                DuplicateBeltPulley(CType(objTemp, BeltPulley), objEditComponent)
            ElseIf TypeOf grdEditModels.SelectedObject Is WormGearSet Then
                DuplicateWormGearSet(CType(objTemp, WormGearSet), objEditComponent)
            ElseIf TypeOf grdEditModels.SelectedObject Is Bevel Then
                DuplicateBevel(CType(objTemp, Bevel), objEditComponent)
            ElseIf TypeOf grdEditModels.SelectedObject Is GearBelt Then
                DuplicateGearBelt(CType(objTemp, GearBelt), objEditComponent)
            ElseIf TypeOf grdEditModels.SelectedObject Is SplineExternal Then
                DuplicateSpline(CType(objTemp, SplineExternal), objEditComponent)
            ElseIf TypeOf grdEditModels.SelectedObject Is SplineInternal Then
                DuplicateSpline(CType(objTemp, SplineInternal), objEditComponent)
            End If
        End If

        My.Forms.frmGearTrax.picScreen.Refresh()
    End Sub

    ''' <summary>
    ''' Copies field by field into the existing object, so the grid and objEditComponent keep
    ''' referring to the same component. Unlike the other copy routines, each side's hub projection
    ''' is copied through dblHubProjectionSide.
    ''' </summary>
    Public Sub DuplicateBevel(ByVal sIn As Bevel, ByRef sOut As Bevel)
        With sIn
            sOut.AGMA_Class = .AGMA_Class
            sOut.dblAddendumCoef = .dblAddendumCoef
            sOut.dblAddModCoef = .dblAddModCoef
            sOut.dblBackAngle = .dblBackAngle
            sOut.dblBacklash = .dblBacklash
            sOut.dblClearanceCoef = .dblClearanceCoef
            sOut.dblFaceWidth = .dblFaceWidth
            sOut.dblFilletCoef = .dblFilletCoef
            sOut.dblDiametralPitch = .dblDiametralPitch
            sOut.dblFilletRadius = .dblFilletRadius
            sOut.dblKFactor = .dblKFactor
            sOut.dblPressureAngle = .dblPressureAngle
            sOut.dblSpiralAngle = .dblSpiralAngle
            sOut.dblToothThickness = .dblToothThickness
            sOut.dblWeb = .dblWeb
            sOut.intNumberOfTeeth = .intNumberOfTeeth
            sOut.Manufacturing_Method = .Manufacturing_Method
            sOut.strName = .strName
        End With

        sOut.Keyway_Position = sIn.Keyway_Position
        sOut.sngX = sIn.sngX
        sOut.sngY = sIn.sngY
        sOut.sngZ = sIn.sngZ
        sOut.dblBore(sOut) = sIn.dblBore(sIn)
        sOut.dblBoreChamfer = sIn.dblBoreChamfer
        sOut.dblHubDiameterSide(1) = sIn.dblHubDiameterSide(1)
        sOut.dblHubFilletSide(1) = sIn.dblHubFilletSide(1)
        sOut.dblHubProjectionSide(1) = sIn.dblHubProjectionSide(1)
        sOut.dblHubDiameterSide(2) = sIn.dblHubDiameterSide(2)
        sOut.dblHubFilletSide(2) = sIn.dblHubFilletSide(2)
        sOut.dblHubProjectionSide(2) = sIn.dblHubProjectionSide(2)
        sOut.Keyway = sIn.Keyway
    End Sub

    ''' <summary>
    ''' Copies both the gear and the worm settings of the set, then the bore, hub and keyway block.
    ''' Part_Color is copied by this routine alone.
    ''' </summary>
    Public Sub DuplicateWormGearSet(ByVal sIn As WormGearSet, ByRef sOut As WormGearSet)
        With sIn
            sOut.dblDiametralPitch = .dblDiametralPitch
            sOut.dblBoreChamfer = .dblBoreChamfer
            sOut.dblFilletRadius = .dblFilletRadius
            sOut.dblGearFaceWidth = .dblGearFaceWidth
            sOut.dblGearLead = .dblGearLead
            sOut.Gear_Standard = .Gear_Standard
            sOut.intNumberOfTeeth = .intNumberOfTeeth
            sOut.intThreads = .intThreads
            sOut.Direction_Gear = .Direction_Gear
            sOut.dblWormBore = .dblWormBore
            sOut.dblWormBoreChamfer = .dblWormBoreChamfer
            sOut.dblWormLength = .dblWormLength
            sOut.dblWormPitchDiameter = .dblWormPitchDiameter
            sOut.Diametral_Pitch = .Diametral_Pitch
            sOut.Keyway_Position = .Keyway_Position
            sOut.Keyway_Worm = .Keyway_Worm
            sOut.strName = .strName
            sOut.Part_Color = .Part_Color
        End With

        sOut.dblInvoluteTrochoidRadius(1) = sIn.dblInvoluteTrochoidRadius(1)
        sOut.dblInvoluteTrochoidRadius(0) = sIn.dblInvoluteTrochoidRadius(0)
        sOut.Keyway_Position = sIn.Keyway_Position
        sOut.dblBore(sOut) = sIn.dblBore(sIn)
        sOut.dblBoreChamfer = sIn.dblBoreChamfer
        sOut.dblHubDiameterSide(1) = sIn.dblHubDiameterSide(1)
        sOut.dblHubFilletSide(1) = sIn.dblHubFilletSide(1)
        sOut(1) = sIn(1)
        sOut.dblHubDiameterSide(2) = sIn.dblHubDiameterSide(2)
        sOut.dblHubFilletSide(2) = sIn.dblHubFilletSide(2)
        sOut(2) = sIn(2)
        sOut.Keyway = sIn.Keyway
    End Sub

    ''' <summary>
    ''' Copies the chain and tooth settings, then the bore, hub and keyway block.
    ''' </summary>
    Public Sub DuplicateSprocket(ByVal sIn As Sprocket, ByRef sOut As Sprocket)
        sOut.Chain_Number = sIn.Chain_Number
        sOut.Chain_Pitch = sIn.Chain_Pitch
        sOut.Chain_Series = sIn.Chain_Series
        sOut.dblRollerDiameter = sIn.dblRollerDiameter
        sOut.dblSprocketThickness = sIn.dblSprocketThickness
        sOut.Double_Pitch_Single_Duty = sIn.Double_Pitch_Single_Duty
        sOut.intNumberOfStrands = sIn.intNumberOfStrands
        sOut.intNumberofTeeth = sIn.intNumberofTeeth
        sOut.intSeries = sIn.intSeries
        sOut.strName = sIn.strName
        sOut.dblBore(sOut) = sIn.dblBore(sIn)
        sOut.dblBoreChamfer = sIn.dblBoreChamfer
        sOut.dblHubDiameterSide(1) = sIn.dblHubDiameterSide(1)
        sOut.dblHubFilletSide(1) = sIn.dblHubFilletSide(1)
        sOut(1) = sIn(1)
        sOut.dblHubDiameterSide(2) = sIn.dblHubDiameterSide(2)
        sOut.dblHubFilletSide(2) = sIn.dblHubFilletSide(2)
        sOut(2) = sIn(2)
        sOut.Keyway = sIn.Keyway
        sOut.Keyway_Position = sIn.Keyway_Position
    End Sub

    ''' <summary>
    ''' Copies the belt section, pitch diameter, groove settings and name, then the bore, hub and
    ''' keyway block.
    ''' </summary>
    Public Sub DuplicateBeltPulley(ByVal sIn As BeltPulley, ByRef sOut As BeltPulley)
        sOut.Belt_Section = sIn.Belt_Section
        sOut.dblPitchDiameter = sIn.dblPitchDiameter
        sOut.Deep_Groove = sIn.Deep_Groove
        sOut.intNumberOfGrooves = sIn.intNumberOfGrooves
        sOut.strName = sIn.strName
        sOut.dblBore(sOut) = sIn.dblBore(sIn)
        sOut.dblBoreChamfer = sIn.dblBoreChamfer
        sOut.dblHubDiameterSide(1) = sIn.dblHubDiameterSide(1)
        sOut.dblHubFilletSide(1) = sIn.dblHubFilletSide(1)
        sOut(1) = sIn(1)
        sOut.dblHubDiameterSide(2) = sIn.dblHubDiameterSide(2)
        sOut.dblHubFilletSide(2) = sIn.dblHubFilletSide(2)
        sOut(2) = sIn(2)
        sOut.Keyway = sIn.Keyway
        sOut.Keyway_Position = sIn.Keyway_Position
    End Sub

    ''' <summary>
    ''' Shares the bore, hub and keyway block through DuplicateHubBore, whose parameters are typed
    ''' HubBore.
    ''' </summary>
    Public Sub DuplicateGearBelt(ByVal sIn As GearBelt, ByRef sOut As GearBelt)
        sOut.Units = sIn.Units
        sOut.Belt_Pitch = sIn.Belt_Pitch
        sOut.Belt_Width = sIn.Belt_Width
        sOut.Flange_Creation = sIn.Flange_Creation
        sOut.intNumberOfTeeth = sIn.intNumberOfTeeth
        sOut.strName = sIn.strName
        DuplicateHubBore(sIn, sOut)
    End Sub

    ''' <summary>
    ''' For an external or an internal spline. The reference and blank diameters follow the teeth
    ''' until they are typed, so they are copied only where they differ from what the teeth give.
    ''' </summary>
    Public Sub DuplicateSpline(ByVal sIn As Spline, ByRef sOut As Spline)
        sOut.Standard = sIn.Standard
        sOut.Root_and_Fit = sIn.Root_and_Fit
        sOut.Tolerance_Class = sIn.Tolerance_Class
        sOut.Spline_Fit_Class = sIn.Spline_Fit_Class
        sOut.Tolerance_Class_JIS = sIn.Tolerance_Class_JIS
        sOut.Spline_Fit_Class_JIS = sIn.Spline_Fit_Class_JIS
        sOut.Tolerance_Grade = sIn.Tolerance_Grade
        sOut.Manufacturing_Method_DIN = sIn.Manufacturing_Method_DIN
        sOut.Number_of_Teeth = sIn.Number_of_Teeth
        sOut.Face_Width = sIn.Face_Width
        sOut.Pitch_Diametral = sIn.Pitch_Diametral
        sOut.Pitch_Diametral_Stub = sIn.Pitch_Diametral_Stub
        If sOut.Reference_Diameter <> sIn.Reference_Diameter Then sOut.Reference_Diameter = sIn.Reference_Diameter
        ' Deviation is reached through CObj, so the property is resolved on each object's runtime
        ' type when this line runs.
        CObj(sOut).Deviation = CObj(sIn).Deviation
        ' The branch follows sIn's type and casts sOut the same way; RestoreOriginalComponent
        ' passes the saved copy and the component under edit, both cast to the grid object's type.
        If TypeOf sIn Is SplineExternal Then
            CType(sOut, SplineExternal).Spline_Gages_EXT = CType(sIn, SplineExternal).Spline_Gages_EXT
        Else
            CType(sOut, SplineInternal).Spline_Gages_INT = CType(sIn, SplineInternal).Spline_Gages_INT
            If CObj(sOut).Blank_Diameter <> CObj(sIn).Blank_Diameter Then CObj(sOut).Blank_Diameter = CObj(sIn).Blank_Diameter
        End If
        sOut.strName = sIn.strName
        DuplicateHubBore(sIn, sOut)
    End Sub

    ''' <summary>The bore, both hubs and keyway, as the copy routines above copy them.</summary>
    Private Sub DuplicateHubBore(ByVal sIn As HubBore, ByVal sOut As HubBore)
        sOut.dblBore(sOut) = sIn.dblBore(sIn)
        sOut.dblBoreChamfer = sIn.dblBoreChamfer
        sOut.dblHubDiameterSide(1) = sIn.dblHubDiameterSide(1)
        sOut.dblHubFilletSide(1) = sIn.dblHubFilletSide(1)
        sOut(1) = sIn(1)
        sOut.dblHubDiameterSide(2) = sIn.dblHubDiameterSide(2)
        sOut.dblHubFilletSide(2) = sIn.dblHubFilletSide(2)
        sOut(2) = sIn(2)
        sOut.Keyway = sIn.Keyway
        sOut.Keyway_Position = sIn.Keyway_Position
    End Sub

    ''' <summary>
    ''' Copies the tooth form, helix, bore, hub and keyway settings of a spur into the existing
    ''' object; External_Internal_Rack is among them, so a restored gear keeps its kind.
    ''' </summary>
    Public Sub DuplicateSpur(ByVal sIn As Spur, ByRef sOut As Spur)
        sOut.dblNormalPitch = sIn.dblNormalPitch
        sOut.dblPitchDepthRack = sIn.dblPitchDepthRack
        sOut.dblFaceWidth = sIn.dblFaceWidth
        sOut.dblPinDiameter = sIn.dblPinDiameter
        sOut.dblToppingAdjustment = sIn.dblToppingAdjustment
        sOut.dblBacklash = sIn.dblBacklash
        sOut.AGMA_Class = sIn.AGMA_Class
        sOut.dblAddendumCoef = sIn.dblAddendumCoef
        sOut.dblClearanceCoef = sIn.dblClearanceCoef
        sOut.dblClearanceAdditional = sIn.dblClearanceAdditional
        sOut.dblFilletCoef = sIn.dblFilletCoef
        sOut.intNumberOfTeeth = sIn.intNumberOfTeeth
        sOut.intPlanets = sIn.intPlanets
        sOut.External_Internal_Rack = sIn.External_Internal_Rack
        sOut.dblNormalPitch = sIn.dblNormalPitch
        sOut.dblNormalPressureAngle = sIn.dblNormalPressureAngle
        sOut.dblInvoluteTrochoidRadius(1) = sIn.dblInvoluteTrochoidRadius(1)
        sOut.dblInvoluteTrochoidRadius(0) = sIn.dblInvoluteTrochoidRadius(0)
        sOut.dblHelicalAngle = sIn.dblHelicalAngle
        sOut.Helix_Direction = sIn.Helix_Direction
        sOut.Gear_Standard = sIn.Gear_Standard
        sOut.dblAddModCoef = sIn.dblAddModCoef
        sOut.dblAddendum = sIn.dblAddendum
        sOut.dblDedendum = sIn.dblDedendum
        sOut.dblFilletRadius = sIn.dblFilletRadius
        sOut.dblToothThickness = sIn.dblToothThickness
        sOut.Manufacturing_Method = sIn.Manufacturing_Method
        sOut.Keyway_Position = sIn.Keyway_Position
        sOut.dblBore(sOut) = sIn.dblBore(sIn)
        sOut.dblBoreChamfer = sIn.dblBoreChamfer
        sOut.dblHubDiameterSide(1) = sIn.dblHubDiameterSide(1)
        sOut.dblHubFilletSide(1) = sIn.dblHubFilletSide(1)
        sOut(1) = sIn(1)
        sOut.dblHubDiameterSide(2) = sIn.dblHubDiameterSide(2)
        sOut.dblHubFilletSide(2) = sIn.dblHubFilletSide(2)
        sOut(2) = sIn(2)
        sOut.Keyway = sIn.Keyway
    End Sub

    ''' <summary>
    ''' Every grid edit repaints the grid and the main picture and then recalculates through
    ''' Default1.RecalculateALL; the CAD part changes only when Update CAD is pressed.
    ''' </summary>
    Private Sub grdEditModels_PropertyValueChanged(s As Object, e As PropertyValueChangedEventArgs) Handles grdEditModels.PropertyValueChanged
        grdEditModels.Refresh()
        My.Forms.frmGearTrax.picScreen.Refresh()
        Default1.RecalculateALL()
    End Sub

    Private Sub dummy()

    End Sub

    ''' <summary>
    ''' Closes the same way as Cancel, so FormClosing still asks whether to keep the new settings.
    ''' </summary>
    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Me.Close()
    End Sub

    Private Sub StatusStrip1_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles StatusStrip1.ItemClicked

    End Sub

End Class
