Imports System.Windows.Forms

''' <summary>The edit screen, the drawing notes, the DXF export and the assembly pieces, as the main window runs them.</summary>
Public Class EditNotesDxfAssemblyTests
    ''' <summary>
    ''' The application is fetched through CadRoutines.GetCAD on every read rather than kept in a
    ''' field, so the tests reach CAD through the same routine the program's code calls.
    ''' </summary>
    Private Shared ReadOnly Property Cad As SolidEdgeFramework.Application
        Get
            Return CadRoutines.GetCAD()
        End Get
    End Property

    ''' <summary>
    ''' Note routines write into the CAD's active document, and a document just added becomes that
    ''' target; the note tests rely on this when they search the saved draft for the lines a menu
    ''' click inserted.
    ''' </summary>
    Private Shared Function NewDraft() As SolidEdgeDraft.DraftDocument
        Return Cad.Documents.Add("SolidEdge.DraftDocument")
    End Function

    ''' <summary>
    ''' Saving to a fresh path and reading the file back gives the document as plain text, which the
    ''' assertions search for note lines, table text, text boxes and mates.
    ''' </summary>
    Private Shared Function Saved(ByVal objDoc As Object) As String
        Dim strFile As String = NewPath("doc.txt")
        objDoc.SaveAs(strFile)
        Return File.ReadAllText(strFile)
    End Function

    <Fact>
    Public Sub EditScreenUpdatesTheActivePartAndReloadAndCancelRestore()
        Dim frm As New frmCadEditModels
        Try
            ' The user's open part: the pinion, left active and unsaved.
            Assert.True(CreatePartInCad(objSpurPinion, Nothing, "", 0))
            Dim objPart As Object = Cad.ActiveDocument
            objActiveComponent = objSpurPinion
            frm.Show()
            ' Shown with a component active, the screen's property grid holds that very object,
            ' not a copy.
            Assert.Same(objSpurPinion, frm.grdEditModels.SelectedObject)
            objSpurPinion.intNumberOfTeeth = 21
            Answering("", DialogResult.OK, Sub() frm.btnUpdateCAD.PerformClick())
            ' Update CAD writes the new count into the open part's Custom properties, where it is
            ' stored as text.
            Assert.Equal("21", objPart.Properties("Custom").Item("Number of Teeth").Value)
            frm.btnReload.PerformClick()
            ' Reload brings back 20, the count the pinion had when the screen opened, even though
            ' the part already carries 21; the grid keeps the same object.
            Assert.Equal(20, objSpurPinion.intNumberOfTeeth)
            Assert.Same(objSpurPinion, frm.grdEditModels.SelectedObject)
            objSpurPinion.intNumberOfTeeth = 22
            ' Cancel asks about restoring the original settings; even with the answer No the count
            ' is back at 20 afterwards.
            Dim colAsked = Answering("", DialogResult.No, Sub() frm.btnCancel.PerformClick())
            Assert.Contains("restore the original settings", colAsked.Single)
            Assert.Equal(20, objSpurPinion.intNumberOfTeeth)
        Finally
            ' The pinion and the active component are shared by the other tests, so both are reset
            ' however the test ends.
            objSpurPinion.intNumberOfTeeth = 20
            objActiveComponent = Nothing
            frm.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub EditScreenUpdateNeedsAnActiveComponent()
        Dim frm As New frmCadEditModels
        Try
            objActiveComponent = objSpurGear
            frm.Show()
            ' The screen opened on a component, but the active component is cleared before the
            ' click; Update CAD must then refuse, and blnCreatingModel staying False shows no
            ' model build was left running.
            objActiveComponent = Nothing
            Dim colSaid = Answering("", DialogResult.OK, Sub() frm.btnUpdateCAD.PerformClick())
            Assert.Contains("A component must be selected", colSaid.Single)
            Assert.False(objGearTeq.blnCreatingModel)
        Finally
            objActiveComponent = Nothing
            frm.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub GearPlanetAndSplineNotesLandOnTheDraft()
        Dim frm As frmGearTrax = objGearTeq
        Try
            Dim objDraft = NewDraft()
            objActiveComponent = objSpurGear
            objActivePosition = objAPSpurGear
            ' The note is written at Normal precision whatever the user's setting, which it keeps.
            objOptions.Decimal_Places = Options.enmDecimalPlaces.High
            frm.mnuNoteGear.PerformClick()
            Assert.Equal(Options.enmDecimalPlaces.High, objOptions.Decimal_Places)
            ' 20 and 40 teeth at 10 diametral pitch: (2 + 4) / 2 = 3.
            Assert.Contains("| OPERATING CENTER DISTANCE: 3.0000 in", Saved(objDraft))

            ' Mode_Planet is NotPlanet here, so the planet note refuses with a message instead of
            ' inserting anything.
            Assert.Contains("not a planet system", Answering("", DialogResult.OK, Sub() frm.mnuNotePlanet.PerformClick()).Single)
            objAssemblyGearTeq.Mode_Planet = Options.PlanetMode.Figure_1
            objAssemblyGearTeq.intPlanets = 3
            frm.mnuNotePlanet.PerformClick()
            Dim strDraft As String = Saved(objDraft)
            Assert.Contains("| NUMBER OF PLANETS: 3", strDraft)
            ' With three planets spaced 360 / 3 = 120° apart and the first at 0°, planet 3 sits at
            ' 2 × 120 = 240°.
            Assert.Contains("| PLANET 3 POSITION: 240.00°", strDraft)

            objActiveComponent = objSplineINT
            objActivePosition = PositionOf(objSplineINT)
            frm.mnuNoteSpline.PerformClick()
            Assert.Contains("| INTERNAL: " & objSplineINT.Designation, Saved(objDraft))
        Finally
            ' These shared options and positions are put back to the values the other tests start
            ' from.
            objOptions.Decimal_Places = Options.enmDecimalPlaces.Normal
            objAssemblyGearTeq.Mode_Planet = Options.PlanetMode.NotPlanet
            objAssemblyGearTeq.intPlanets = 0
            objActiveComponent = Nothing
            objActivePosition = Nothing
        End Try
    End Sub

    <Fact>
    Public Sub NotesRefuseWithoutADraftOrAMate()
        Try
            ' With a part document active, the gear assembly note reports that the document must
            ' be a draft.
            Cad.Documents.Add("SolidEdge.PartDocument")
            objActivePosition = objAPSpurGear
            Assert.Contains("must be a draft", Answering("", DialogResult.OK, Sub() InsertAnnotationsGearAssemblyNote(True)).Single)
            NewDraft()
            ' A sprocket's own position has no gear mate, so its note has only its heading line.
            objActivePosition = PositionOf(objSprocket01)
            Assert.Contains("does not contain a spur component", Answering("", DialogResult.OK, Sub() InsertAnnotationsGearAssemblyNote(True)).Single)
            ' With no position active, the gear and spline notes insert nothing.
            objActivePosition = Nothing
            Dim objDraft = NewDraft()
            InsertAnnotationsGearAssemblyNote(True)
            InsertAnnotationsSplineAssembly(True)
            ' No TextBox in the saved draft means neither note inserted anything.
            Assert.DoesNotContain("TextBox", Saved(objDraft))
        Finally
            objActivePosition = Nothing
        End Try
    End Sub

    <Fact>
    Public Sub ComponentNoteReadsTheLinkedPartAsTextAndAsTable()
        Dim strPart As String = NewPath("pinion.par")
        Try
            Assert.True(CreatePartInCad(objSpurPinion, Nothing, strPart, 0))
            Dim objDraft = NewDraft()
            ' The draft links the saved pinion part, and both the menu click and the direct
            ' InsertAnnotations call read their values from that link.
            objDraft.ModelLinks.Add(strPart)
            objActiveComponent = objSpurPinion
            objGearTeq.mnuNoteComponent.PerformClick()
            InsertAnnotations(False, objSpurPinion, False, False)
            Dim strDraft As String = Saved(objDraft)
            Assert.Matches("\| NUMBER OF TEETH: +20", strDraft)
            Assert.Contains("SPUR DATA", strDraft)
            ' The table form is checked only in the text after "Table 1", so a match from the text
            ' note above it cannot satisfy the assertion.
            Assert.Contains("Number of Teeth", strDraft.Substring(strDraft.IndexOf("Table 1")))
        Finally
            objActiveComponent = Nothing
        End Try
    End Sub

    <Fact>
    Public Sub DxfOfAllTeethTurnsTheToothOutlineByOneToothPitch()
        Dim strTeeth As String = NewPath("teeth.dxf"), strSketch As String = NewPath("tooth.dxf")
        Try
            objActiveComponent = objSpurPinion
            objActivePosition = PositionOf(objSpurPinion)
            ' Each export is given its file path through the dialog answer; the teeth file holds
            ' all 20 teeth and the sketch file a single tooth outline.
            Answering(strTeeth, DialogResult.No, Sub() objGearTeq.mnuDxfTeeth.PerformClick())
            Answering(strSketch, DialogResult.No, Sub() objGearTeq.mnuDxfSketch.PerformClick())
            Dim sk As SketchCI = objSpurPinion.PartCAD(Nothing, False).SketchExtrudeTooth.SketchCI
            Dim colLines = sk.Entities.OfType(Of LineCI).ToList
            Dim strTeethDxf() As String = File.ReadAllLines(strTeeth), strSketchDxf() As String = File.ReadAllLines(strSketch)
            ' The teeth file must hold 20 copies of every line and arc in the pinion's tooth
            ' sketch, and the sketch file one copy of each line.
            Assert.Equal(20 * colLines.Count, strTeethDxf.Count(Function(s) s = "LINE"))
            Assert.Equal(20 * sk.Entities.OfType(Of ArcByCSECI).Count, strTeethDxf.Count(Function(s) s = "ARC"))
            Assert.Equal(colLines.Count, strSketchDxf.Count(Function(s) s = "LINE"))
            ' The first line of the second tooth is the first line of the first turned by 360 / 20 degrees.
            Dim x As Double = colLines(0).Xs, y As Double = colLines(0).Ys
            ' One tooth pitch for 20 teeth is 360 / 20 = 18°, converted to radians.
            Dim a As Double = 18 * Math.PI / 180
            ' Skipping one tooth's worth of LINE markers lands on the first line of the second
            ' tooth; taking the DXF as alternating group-code and value lines, k + 4 and k + 6
            ' hold the values compared as its start x and y.
            Dim k As Integer = Enumerable.Range(0, strTeethDxf.Length).Where(Function(j) strTeethDxf(j) = "LINE").Skip(colLines.Count).First
            ' The sketch line's start (x, y), turned by a about the origin, gives x cos a − y sin
            ' a and x sin a + y cos a, compared to five decimals.
            Assert.Equal(x * Math.Cos(a) - y * Math.Sin(a), Val(strTeethDxf(k + 4)), 5)
            Assert.Equal(x * Math.Sin(a) + y * Math.Cos(a), Val(strTeethDxf(k + 6)), 5)
        Finally
            objActiveComponent = Nothing
            objActivePosition = Nothing
        End Try
    End Sub

    <Fact>
    Public Sub SpurPairAssemblesAtTheCentreDistanceWithAGearMate()
        Dim strDir As String = Path.GetDirectoryName(NewPath("x")) & "/"
        Dim strTemplate As String = NewPath("template.asm")
        File.WriteAllText(strTemplate, "")
        ' The user's template setting is kept so the finally block can restore it after the empty
        ' test template replaces it.
        Dim strSaved As String = objOptions.Template_File_for_Assembly
        Try
            ' CreateAll stops at the licence check, and the window is disabled.
            CreateAll(strDir, "Assy")
            Assert.False(objGearTeq.Enabled)
            objGearTeq.Enabled = True
            ' Its pieces, in its order, for the meshed pair.
            objOptions.Template_File_for_Assembly = strTemplate
            ' The pinion's position is the parent of the gear's position, and each part is built
            ' at its own position.
            Dim apPinion As AssyPosition = objAPSpurGear.objParentAssyPosition
            Assert.True(CreatePartInCad(objSpurPinion, apPinion, strDir & "Pinion.par", 0))
            Assert.True(CreatePartInCad(objSpurGear, objAPSpurGear, strDir & "Gear.par", 0))
            objCadAssy = StartNewAssembly(Cad, objSpurPinion.LengthUnits)
            ' Positions are in the component's length units; multiplying by dblScale gives the
            ' values passed to the assembly.
            Dim dblScale As Double = GetCadScaling(objSpurPinion)
            For Each ap As AssyPosition In {apPinion, objAPSpurGear}
                Assert.NotNull(AddToAssemblyComponentSE(Cad, objCadAssy, strDir & ap.objComponent.strName & ".par", ap.objComponent.strName,
                    ap.dblX * dblScale, ap.dblY * dblScale, ap.dblZ * dblScale, 0, 0, 0, ap.sngMateCompensateAngle, "Z"c))
                ' Each occurrence is unfixed once placed, so the mates added next can move it.
                UnfixPartCad(objCadAssy, ap.objComponent.strName & "-1@Assy")
            Next
            AddCadNoneMate(objCadAssy, 0, "Pinion", "-1@Assy")
            ' The gear mate carries the 40:20 tooth ratio and the gear's X offset as the centre
            ' distance.
            AddCadGearMates(objCadAssy, 40, 20, objAPSpurGear.dblX * dblScale, 0, 0, 0, "Gear", 1, "Pinion", 1, "", "Assy")
            Assert.True(SaveCadAssembly(objCadAssy, strDir & "Assy"))
            Dim strAssy As String = File.ReadAllText(strDir & "Assy.asm")
            Assert.Equal(2, Text.RegularExpressions.Regex.Matches(strAssy, "(?m)^Occurrence ").Count)
            ' Two occurrences and no ground relation show the pair is held only by the mates.
            Assert.DoesNotContain("GroundRelation3d", strAssy)
            ' 3 in between the axes, 0.0762 m.
            Assert.Contains("origin=(0.0762, 0, 0)", strAssy)
            Assert.Matches("Relation3d 2 Gear .*ratio=40:20", strAssy)
            ' Each mate routine finds a second gear by its own instance number; in an empty assembly no part is found.
            AddToAssemblyComponentSE(Cad, objCadAssy, strDir & "Gear.par", "Gear", 0, 0.1, 0, 0, 0, 0, 0, "Z"c)
            For intEmpty As Integer = 0 To 1
                AddCadGearMates(objCadAssy, 20, 40, 0, 0, 0, 0, "Pinion", 1, "Gear", 2, "", "Assy")
                AddCadFaceGearMates(objCadAssy, 20, 40, 0, 0, 0, 0, "Pinion", 1, "Gear", 2, "Assy")
                AddCadHelicalToWormMates(objCadAssy, 20, 40, 0, 0, "Pinion", 1, "Gear", 2, "", "Assy", False)
                If intEmpty = 1 Then Exit For
                Assert.True(SaveCadAssembly(objCadAssy, strDir & "Assy"))
                Dim colMates = Text.RegularExpressions.Regex.Matches(File.ReadAllText(strDir & "Assy.asm"), "(?m)^Relation3d (\d+) \w+ Occurrence ""Pinion.par:1"" .*$")
                ' The three routines add four relations, numbered 4 to 7 after the pair's earlier
                ' ones, and every one must join Pinion.par:1 to Gear.par:2.
                Assert.Equal({"4", "5", "6", "7"}, colMates.Cast(Of Text.RegularExpressions.Match).Select(Function(m) m.Groups(1).Value))
                Assert.All(colMates.Cast(Of Text.RegularExpressions.Match), Sub(m) Assert.Contains("Occurrence ""Gear.par:2""", m.Value))
                ' A fresh empty assembly replaces the saved one, so the second pass calls the same
                ' routines where neither part exists, and it leaves the loop before saving.
                objCadAssy = StartNewAssembly(Cad, objSpurPinion.LengthUnits)
            Next
            ' With no parts to find, none of the three routines adds a relation.
            Assert.Equal(0, objCadAssy.Relations3d.Count)
        Finally
            ' The template option, the assembly reference and the window's enabled state are
            ' restored for the other tests.
            objOptions.Template_File_for_Assembly = strSaved
            objCadAssy = Nothing
            objGearTeq.Enabled = True
        End Try
    End Sub
End Class
