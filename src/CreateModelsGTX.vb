' Drives Solid Edge from the gear data: it writes tooth cut sketch entities into an open part,
' builds the part file or files for one selected component, or builds every component of the gear
' assembly and then places and mates them in a new assembly document. Each entry point first
' checks frmRegistration.OK_to_Run and disables the main form when it is False. After that check,
' each sets frmGearTrax.blnCreatingModel while parts are being built. CreateAll makes three passes
' over objAssemblyGearTeq.colAssyPositions: it creates the part files, then adds an occurrence for
' each, then adds the mates. The later passes find the parts by file paths and occurrence names,
' so these must match the suffixes chosen in the first pass, and every coordinate is multiplied by
' a CAD scaling factor.
Imports SolidEdgePart
Imports SolidEdgeConstants
Imports SolidEdgeFrameworkSupport
Imports System.Math
Imports SolidEdgeGeometry
Imports SolidEdgeFramework
Imports SolidEdgeDraft
Imports SolidEdgeAssembly
Imports System.IO

''' <summary>
''' Holds state shared by the entry points: option flags read here, and the running bevel rotation
''' that CreateAll carries from one placed bevel gear to the next.
''' </summary>
Module CreateModelsGTX

    Public blnCreateModelsAndAssembly As Boolean
    Public blnCreateActiveModel As Boolean
    ''' <summary>
    ''' When True, CreateAll checks for open CAD files before it builds anything, and stops if it
    ''' finds any.
    ''' </summary>
    Public blnCreateAll As Boolean
    ''' <summary>
    ''' Extra Z rotation in radians for the next bevel gear placed. CreateAll resets it to 0 at the
    ''' start and adds Pi after each bevel, so neighbouring bevels differ by half a turn.
    ''' </summary>
    Private myBevelAngleSE As Double
    Public blnCreateAllModels As Boolean = False
    Public m_strCadFileLocation As String = "C:\TEMP"


    ''' <summary>
    ''' Writes the tooth cut entities for one assembly position into the active CAD sketch, then
    ''' reports the numeric status from CreateToothEntitiesOnly in a message box. Spur gears get
    ''' extra handling for shrinkage and crowning, and every other component type takes one plain
    ''' call.
    ''' </summary>
    Public Sub CreateToothOnly(ByVal objAP As AssyPosition)

        ' Holds the status code from the most recent CreateToothEntitiesOnly call. The Select at
        ' the end turns it into a message.
        Dim shtStatus As Short

        ' When the registration check fails, the main form is disabled and nothing is written to
        ' the CAD document.
        If frmRegistration.OK_to_Run = False Then

            frmGearTrax.EnableGearTrax(False)
            Exit Sub

        End If

        If TypeOf objAP.objComponent Is Spur Then
            With DirectCast(objAP.objComponent, Spur)

                ' A positive shrinkage rate offers a shrink-compensated cut. A rate of zero or
                ' below goes to the crowning branch instead.
                Select Case .sngShrinkageRate
                    Case Is > 0

                        If MessageBox.Show("The shrinkage rate is greater than 0." _
                        & vbCrLf & "Should the tooth cut be created with consideration of the " _
                        & "shrinkage rate?", "GearTraxSE", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then


                            MessageBox.Show("GearTraxSE does not adjust the major diameter of the CAD model." _
                            & "  You will need to be adjusted manually.", "GearTraxSE", MessageBoxButtons.OK)

                            ' The nominal values are saved here because the spur object is edited
                            ' in place for the cut. Anything that reads the gear during the call
                            ' sees the shrunk values until the restore below.
                            Dim ShrinkDiametralPitch As Double = .dblDiametralPitch
                            Dim ShrinkPressureAngle As Double = .dblPressureAngle
                            Dim ShrinkMajorDiameter As Double = .dblMajorDiameter
                            Dim ShrinkAddendum As Double = .dblAddendum
                            Dim ShrinkGear_Standard As Spur.Standards = .Gear_Standard
                            Dim ShrinkName As String = .strName
                            ' The cut is labelled with the rate to four decimals; for example,
                            ' "Pinion" at 0.01 becomes "Pinion-0.0100". The assembly position's
                            ' component name is changed to match, and both names are put back
                            ' after the cut.
                            .strName = ShrinkName & "-" _
                                     & Format(.sngShrinkageRate, "0.0000")
                            objAP.strComponentName = .strName
                            ' The gear standard is set to Free_Form only for the length of the
                            ' cut, and the saved standard is restored right after the call.
                            .Gear_Standard = Spur.Standards.Free_Form
                            ' Worked example: a 20° pressure angle at rate 0.01 gives ArcCos(cos
                            ' 20° × 1.01) = ArcCos(0.9491), which is about 18.35°. Multiplying by
                            ' Deg2Rad feeds Cos in radians, and dividing by it turns the ArcCos
                            ' result back into degrees.
                            .dblPressureAngle = ArcCos(Cos(.dblPressureAngle * Deg2Rad) _
                                                     * (1 + .sngShrinkageRate)) / Deg2Rad

                            ' Continuing the example: diametral pitch 10 becomes 9.9, major
                            ' diameter 2.2 becomes 2.222, and the addendum grows by 2.2 × 0.01 =
                            ' 0.022.
                            .dblDiametralPitch = ShrinkDiametralPitch * (1 - .sngShrinkageRate)
                            .dblMajorDiameter = ShrinkMajorDiameter * (1 + .sngShrinkageRate)

                            .dblAddendum = .dblAddendum + ShrinkMajorDiameter _
                                         * .sngShrinkageRate

                            ' The restore steps come straight after this call, so the shrunk
                            ' geometry lasts only for this one cut when the call returns normally.
                            shtStatus = CreateToothEntitiesOnly(objAP, 0, "", False, True)
                            .Gear_Standard = ShrinkGear_Standard
                            .dblDiametralPitch = ShrinkDiametralPitch
                            .dblPressureAngle = ShrinkPressureAngle
                            .dblMajorDiameter = ShrinkMajorDiameter
                            .dblAddendum = ShrinkAddendum
                            .strName = ShrinkName
                            objAP.strComponentName = .strName

                        Else

                            ' If the user declines, the cut is made from the nominal geometry,
                            ' with the same arguments as the plain case.
                            shtStatus = CreateToothEntitiesOnly(objAP, 0, "", False, True)

                        End If


                    Case Else


                        ' An uncrowned gear needs one sketch, so it is called with pair index 0
                        ' and the crowning flag False.
                        If .Crowning_Type = CrowningType.None Then

                            shtStatus = CreateToothEntitiesOnly(objAP, 0, "", False, True)

                        Else

                            ' A crowned gear gets one call per sketch, with index 1 to
                            ' intNumOfSketches and the flag True. Each call overwrites shtStatus,
                            ' so only the result of the last sketch reaches the message below.
                            Dim intPairIndex As Short
                            For intPairIndex = 1 To .intNumOfSketches
                                shtStatus = CreateToothEntitiesOnly(objAP, intPairIndex, "", True, True)
                            Next

                        End If

                End Select


            End With
        Else
            ' Non-spur components get the same single call as an uncrowned spur.
            ' CreateToothEntitiesOnly reports status 3 when it cannot cut the type.
            shtStatus = CreateToothEntitiesOnly(objAP, 0, "", False, True)

        End If

        ' Status codes 0 to 5 map to fixed messages. Code 91 is passed over without a message, and
        ' any other value is reported as an unknown error.
        Select Case shtStatus

            Case 0

                MessageBox.Show("The tooth cut entities were created.", "GearTraxSE", MessageBoxButtons.OK)
            Case 1

                MessageBox.Show("The CAD document must have an active sketch to create the tooth cut entities.", "GearTraxSE", MessageBoxButtons.OK)
            Case 2

                MessageBox.Show("The active CAD document is not a part document.", "GearTraxSE", MessageBoxButtons.OK)
            Case 3

                MessageBox.Show("The active GearTraxSE component is not a spur gear.", "GearTraxSE", MessageBoxButtons.OK)
            Case 4

                MessageBox.Show("The CAD document has a configuration with the GearTeq component name.  Delete the configuration or rename the component.", "GearTraxSE", MessageBoxButtons.OK)
            Case 5


                MessageBox.Show("The CAD program is not running.", "GearTraxSE", MessageBoxButtons.OK)

            Case 91

            Case Else


                MessageBox.Show("An unknown error occured creating the tooth sketch.", "GearTraxSE", MessageBoxButtons.OK)


        End Select

    End Sub

    ''' <summary>
    ''' Builds the part file or files for one component, with no assembly, and returns True when
    ''' every checked creation call succeeds. The type of objC chooses the parts: a worm set gives a
    ''' wheel and/or a worm, an ACME set a nut and a screw, a cycloidal set lobes and/or pins, and
    ''' anything else one part named strName. frmGearTrax.blnCreatingModel is raised after the
    ''' registration check and cleared again before each return past that point.
    ''' </summary>
    Public Function CreateActiveComponent(ByVal objC As Object, ByVal myAP As AssyPosition, ByVal strName As String) As Boolean

        If frmRegistration.OK_to_Run = False Then

            frmGearTrax.EnableGearTrax(False)
            Return False

        End If

        ' Raised before any CAD work. Every exit below lowers it again, the successful one
        ' included.
        frmGearTrax.blnCreatingModel = True


        ' The wheel is made for Both_models_only, Both_models_and_assembly or Wheel_only. The worm
        ' test below uses the matching set with Worm_only, so either Both option builds the wheel
        ' first, then the worm.
        If TypeOf objC Is WormGearSet Then
            With DirectCast(objC, WormGearSet)
                If .Create_Worm_and_or_Wheel = WormGearSet.CreateWormWheel.Both_models_only Or .Create_Worm_and_or_Wheel = WormGearSet.CreateWormWheel.Both_models_and_assembly Or .Create_Worm_and_or_Wheel = WormGearSet.CreateWormWheel.Wheel_only Then
                    If .Wheel_Cut_Method = WormGearSet.CutMethod.Cavity Then
                        ' Cavity-cut wheels are built by CreateAdvanceWormGearRev1 from the
                        ' application's startup folder. Its outcome is not checked, so this path
                        ' cannot make the function return False.
                        CreateAdvanceWormGearRev1(DirectCast(objC, WormGearSet), myAP, "", System.Windows.Forms.Application.StartupPath)
                    Else
                        ' A failure here returns before the worm is tried, so a Both option can
                        ' leave just a failed wheel.
                        If CreatePartInCad(objC, myAP, "", enumPartNumber.GEARNUMBER) = False Then
                            frmGearTrax.blnCreatingModel = False
                            Return False
                        End If
                    End If

                End If
                If .Create_Worm_and_or_Wheel = WormGearSet.CreateWormWheel.Both_models_and_assembly Or .Create_Worm_and_or_Wheel = WormGearSet.CreateWormWheel.Both_models_only Or .Create_Worm_and_or_Wheel = WormGearSet.CreateWormWheel.Worm_only Then
                    ' Part-type 2 is the value both CreatePartInCad call sites in this module use
                    ' for the worm of a worm set.
                    If CreatePartInCad(objC, myAP, "", 2) = False Then
                        frmGearTrax.blnCreatingModel = False
                        Return False
                    End If
                End If
            End With

        ElseIf TypeOf objC Is ACMEScrewThreadSet Then

            ' The nut is built before the screw. A failure at the nut shows the message and
            ' returns, so the screw is not attempted.
            If CreatePartInCad(objC, myAP, "", IPartType.Nut) = False Then
                MessageBox.Show(objC.strName & " was not created or saved in CAD.", "GearTraxSE", MessageBoxButtons.OK)

                frmGearTrax.blnCreatingModel = False
                Return False
            End If

            If CreatePartInCad(objC, myAP, "", IPartType.Screw) = False Then
                MessageBox.Show(objC.strName & " was not created or saved in CAD.", "GearTraxSE", MessageBoxButtons.OK)

                frmGearTrax.blnCreatingModel = False
                Return False
            End If

        ElseIf TypeOf objC Is CycloidalSet Then

            With DirectCast(objC, CycloidalSet)


                ' Both_Pin_and_Lobe builds the lobes, then the pins. The Lobe_Model and Pin_Model
                ' tests that follow are separate Ifs, so they add nothing when Both was chosen.
                If .Create_Lobes_and_or_Pins = CycloidalCreation.Both_Pin_and_Lobe Then

                    If CreatePartInCad(objC, myAP, "", IPartType.CycloidalLobes) = False Then
                        MessageBox.Show(objC.strName & " was not created or saved in CAD.", "GearTraxSE", MessageBoxButtons.OK)

                        frmGearTrax.blnCreatingModel = False
                        Return False
                    End If

                    If CreatePartInCad(objC, myAP, "", IPartType.CycloidalPins) = False Then
                        MessageBox.Show(objC.strName & " was not created or saved in CAD.", "GearTraxSE", MessageBoxButtons.OK)

                        frmGearTrax.blnCreatingModel = False
                        Return False
                    End If

                End If

                If .Create_Lobes_and_or_Pins = CycloidalCreation.Lobe_Model Then

                    If CreatePartInCad(objC, myAP, "", IPartType.CycloidalLobes) = False Then
                        MessageBox.Show(objC.strName & " was not created or saved in CAD.", "GearTraxSE", MessageBoxButtons.OK)

                        frmGearTrax.blnCreatingModel = False
                        Return False
                    End If

                ElseIf .Create_Lobes_and_or_Pins = CycloidalCreation.Pin_Model Then


                    If CreatePartInCad(objC, myAP, "", IPartType.CycloidalPins) = False Then
                        MessageBox.Show(objC.strName & " was not created or saved in CAD.", "GearTraxSE", MessageBoxButtons.OK)

                        frmGearTrax.blnCreatingModel = False
                        Return False
                    End If

                End If
            End With

        Else
            ' Every other component type becomes a single part, using the caller's name and part
            ' type 0.
            If CreatePartInCad(objC, myAP, strName, 0) = False Then
                frmGearTrax.blnCreatingModel = False
                Return False
            End If
        End If
        frmGearTrax.blnCreatingModel = False
        ' objBaseModel is cleared only on the successful path. The early returns leave it as
        ' CreatePartInCad left it.
        objBaseModel = Nothing
        Return True

    End Function


    ''' <summary>
    ''' Creates the part or assembly files for the GearTeq model.
    ''' </summary>
    Public Sub CreateAll(ByVal strPath As String, ByVal strAssyName As String)

        ' sngAngle is shared by the whole call. The None-mate pass sets it from the worm thread
        ' count and hands it to the worm mates.
        Dim sngAngle As Single
        Dim objC As Object
        ' Records each component name as the first pass reaches it, so a component used at several
        ' positions is given one part file.
        Dim colObjectCreated As New Collection
        Dim blnObjectCreated As Boolean
        ' Reset here so that the first bevel placed in every run starts at 0 rotation, whatever
        ' the last run left behind.
        myBevelAngleSE = 0.0#

        If frmRegistration.OK_to_Run = False Then

            frmGearTrax.EnableGearTrax(False)
            Exit Sub

        End If


        ' An empty folder, or one that does not exist, falls back to the user's Documents folder.
        If strPath = "" Then
            strPath = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        ElseIf Formulas.DetermineIfDirectoryExists(strPath) = False Then
            strPath = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        End If
        Dim strModelpath As String
        ' Makes sure the path ends in a backslash so that file names can be appended directly; for
        ' example, "D:\Gears" becomes "D:\Gears\".
        If Right(strPath, 1) = "\" Then
            strModelpath = strPath
        Else
            strModelpath = strPath & "\"
        End If



        ' Stays 1.0 until GetCadScaling sets it from the component units. Every coordinate, center
        ' distance and offset sent to the CAD is multiplied by it.
        Dim dblCadScaling As Double = 1.0#
        Dim strBasePartString As String = ""

        ' A missing assembly template stops the run before any part is built and before the
        ' creating flag is raised.
        If objOptions.strTemplateFileAssembly = "" Then MessageBox.Show("Template for the assembly is empty. Specify a template in the GearTeq menu item CAD>Assembly template file...", "GearTraxSE", MessageBoxButtons.OK) : Exit Sub

        Dim app As SolidEdgeFramework.Application
        Dim strRingFiles(100) As String
        app = GetCAD()

        frmGearTrax.blnCreatingModel = True

        ' Recalculated first, so the coordinates, tooth counts and distances read by all three
        ' passes are the updated values.
        RecalculateALL()

        'Collect the file names to see if any are open, if so they need to be closed

        If blnCreateAll = True Then

            Dim blnFirstLine As Boolean = False

            Dim strNames As String = ""

            For Each objC In colGears

                If blnFirstLine = True Then
                    strNames += strModelpath & objC.strName & strPartExtension & vbCrLf

                End If
            Next

            ' Any collected name stops the run before any file is written, and the creating flag
            ' is lowered.
            If strNames <> "" Then
                MessageBox.Show("The following CAD files are open:" _
                    & vbCrLf & strNames _
                    & vbCrLf & "Close the files and try again.", "GearTraxSE", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
                frmGearTrax.blnCreatingModel = False
                Exit Sub

            End If

        End If

        ' With no positions there is nothing to build or place, so the run ends here.
        If objAssemblyGearTeq.colAssyPositions.Count = 0 Then
            frmGearTrax.blnCreatingModel = False
            Exit Sub
        Else
            ' The compensation angles of the first two positions are zeroed before building. The
            ' placement pass uses these angles as Z rotations, and the gear mates receive them
            ' too, so these two positions go in unrotated.
            CType(objAssemblyGearTeq.colAssyPositions.Item(1), AssyPosition).sngMateCompensateAngle = 0.0#
            If objAssemblyGearTeq.colAssyPositions.Count > 1 Then
                CType(objAssemblyGearTeq.colAssyPositions.Item(2), AssyPosition).sngMateCompensateAngle = 0.0#
            End If
        End If


        ' First pass: build and save one part file per distinct component, in the folder prepared
        ' above.
        For Each myAssyPosition As AssyPosition In objAssemblyGearTeq.colAssyPositions
            objC = myAssyPosition.objComponent
            blnObjectCreated = False
            For Each strName As String In colObjectCreated
                If strName = objC.strname Then
                    blnObjectCreated = True
                    Exit For
                End If
            Next
            If Not blnObjectCreated Then
                ' The name is recorded before the carrier and mate-type tests. A component is
                ' therefore judged by the first position that holds it, and later positions with
                ' other mate types do not reconsider it.
                colObjectCreated.Add(objC.strname)

                ' Planet carriers get no part file in this pass.
                If TypeOf objC Is PlanetCarrier Then
                    Continue For
                Else

                    ' Only None, Gear, Shaft and Belt_or_Chain positions produce a file. Any other
                    ' mate type, such as the joined-part sides or Bore, moves on to the next
                    ' position.
                    Select Case myAssyPosition.Mate_Type
                        Case MateType.None

                        Case MateType.Gear

                        Case MateType.Shaft

                        Case MateType.Belt_or_Chain

                        Case Else
                            Continue For

                    End Select

                    frmGearTrax.blnCreatingModel = True

                    ' The file suffixes chosen here ("_wheel", "_worm", "_nut", "_screw", "Lobes",
                    ' "Pins", or none) must match the paths and occurrence names rebuilt in the
                    ' placement and mate passes.
                    If TypeOf objC Is WormGearSet Then
                        With DirectCast(objC, WormGearSet)
                            If .Create_Worm_and_or_Wheel = WormGearSet.CreateWormWheel.Both_models_and_assembly Or .Create_Worm_and_or_Wheel = WormGearSet.CreateWormWheel.Both_models_only Or .Create_Worm_and_or_Wheel = WormGearSet.CreateWormWheel.Wheel_only Then
                                strBasePartString = strModelpath & objC.strName & "_wheel" & strPartExtension
                                If .Wheel_Cut_Method = WormGearSet.CutMethod.Cavity Then
                                    ' The cavity routine takes the base name without the
                                    ' extension, plus the folder, and builds the wheel file
                                    ' itself. Its result is not checked.
                                    CreateAdvanceWormGearRev1(DirectCast(objC, WormGearSet), myAssyPosition, objC.strName & "_wheel", strModelpath)
                                Else

                                    If CreatePartInCad(objC, myAssyPosition, strBasePartString, enumPartNumber.GEARNUMBER) = False Then
                                        MessageBox.Show(objC.strName & "_wheel" & strPartExtension & " was not created and/or saved in CAD.", "GearTraxSE", MessageBoxButtons.OK)
                                        frmGearTrax.blnCreatingModel = False
                                        Exit Sub
                                    End If
                                End If
                            End If

                            If .Create_Worm_and_or_Wheel = WormGearSet.CreateWormWheel.Both_models_and_assembly Or .Create_Worm_and_or_Wheel = WormGearSet.CreateWormWheel.Both_models_only Or .Create_Worm_and_or_Wheel = WormGearSet.CreateWormWheel.Worm_only Then
                                strBasePartString = strModelpath & objC.strName & "_worm" & strPartExtension
                                If CreatePartInCad(objC, myAssyPosition, strBasePartString, 2) = False Then
                                    MessageBox.Show(objC.strName & "_worm" & strPartExtension & " was not created and/or saved in CAD.", "GearTraxSE", MessageBoxButtons.OK)
                                    frmGearTrax.blnCreatingModel = False
                                    Exit Sub
                                End If
                            End If
                        End With
                    ElseIf TypeOf objC Is ACMEScrewThreadSet Then
                        ' The nut is built before the screw. Either failure ends the whole run
                        ' with no assembly made.
                        strBasePartString = strModelpath & objC.strName & "_nut" & strPartExtension

                        If CreatePartInCad(objC, myAssyPosition, strBasePartString, IPartType.Nut) = False Then
                            MessageBox.Show(objC.strName & "_nut" & strPartExtension & " was not created and/or saved in CAD.", "GearTraxSE", MessageBoxButtons.OK)
                            frmGearTrax.blnCreatingModel = False
                            Exit Sub
                        End If

                        strBasePartString = strModelpath & objC.strName & "_screw" & strPartExtension

                        If CreatePartInCad(objC, myAssyPosition, strBasePartString, IPartType.Screw) = False Then
                            MessageBox.Show(objC.strName & "_screw" & strPartExtension & " was not created and/or saved in CAD.", "GearTraxSE", MessageBoxButtons.OK)
                            frmGearTrax.blnCreatingModel = False
                            Exit Sub
                        End If


                    ElseIf TypeOf objC Is CycloidalSet Then

                        ' Cycloidal sets always get both lobe and pin files here, whatever their
                        ' creation option.
                        strBasePartString = strModelpath & objC.strName & "Lobes" & strPartExtension

                        If CreatePartInCad(objC, myAssyPosition, strBasePartString, IPartType.CycloidalLobes) = False Then
                            MessageBox.Show(objC.strName & " was not created or saved in CAD.", "GearTraxSE", MessageBoxButtons.OK)
                            frmGearTrax.blnCreatingModel = False
                            Exit Sub
                        End If

                        strBasePartString = strModelpath & objC.strName & "Pins" & strPartExtension
                        If CreatePartInCad(objC, myAssyPosition, strBasePartString, IPartType.CycloidalPins) = False Then
                            MessageBox.Show(objC.strName & " was not created or saved in CAD.", "GearTraxSE", MessageBoxButtons.OK)
                            frmGearTrax.blnCreatingModel = False
                            Exit Sub
                        End If

                    Else

                        strBasePartString = strModelpath & objC.strName & strPartExtension
                        If CreatePartInCad(objC, myAssyPosition, strBasePartString, 0) = False Then
                            MessageBox.Show(objC.strname & " was not created and/or saved in CAD.", "GearTraxSE", MessageBoxButtons.OK)
                            frmGearTrax.blnCreatingModel = False
                            Exit Sub
                        End If

                    End If
                    ' Lowered after each component, so the flag is False between components and
                    ' once the loop ends.
                    frmGearTrax.blnCreatingModel = False
                End If
            End If
        Next

        'Done creating parts

        If Formulas.DetermineIfDirectoryExists(strPath) = False Then
            ' The folder is checked again after the parts are written. If it has vanished, the run
            ' stops without starting an assembly.
            MessageBox.Show("The folder no longer exists.  Save the GearTeq assembly in a new folder.", "GearTraxSE", MessageBoxButtons.OK)
            Exit Sub
        End If


        For Each objC In colGears

            If TypeOf objC Is PlanetCarrier Then
                Continue For


            End If

            If m_strCadFileLocation = "" Then
            End If

        Next

        Dim objNewAssy As Object = Nothing
        Dim objOccurrence As Object = Nothing
        Dim strC As String = ""
        Dim strFilePath As String = ""
        Dim dblSpacing As Double

        ' objC is the component left by the loop over colGears. Its LengthUnits set the units of
        ' the new assembly, and below they set the scaling factor.
        objCadAssy = StartNewAssembly(app, objC.LengthUnits.ToString)

        ' If the assembly cannot be started, the flag is lowered and the saved parts are left
        ' without an assembly.
        If objCadAssy Is Nothing Then
            MsgBox("GearTraxSE was not able to start the assembly.", MsgBoxStyle.Information)
            frmGearTrax.blnCreatingModel = False
            Exit Sub
        End If

        ' The scaling factor comes from the same component that chose the assembly units, so the
        ' coordinates below match those units.
        dblCadScaling = GetCadScaling(objC)

        If Not objNewAssy Is Nothing Then
            Dim objParentAP As AssyPosition = objAssemblyGearTeq.apPlanet_Carrier
            Dim objPlanetCarrier As PlanetCarrier = Nothing
            If Not objParentAP Is Nothing Then
                objPlanetCarrier = objParentAP.objComponent
            End If
            If Not objPlanetCarrier Is Nothing Then
                'Cad Add carrier plate
                objNewAssy = AddCarrierPlate(app, objCadAssy, objParentAP, objPlanetCarrier, 0, dblCadScaling, strModelpath & strC & strPartExtension)
            End If

        End If

        ' This is the placement pass. Occurrence names follow <part>-<instance>@<assembly>, and
        ' the unfix and mate calls below build names in that form, except the cycloidal mates,
        ' which find the occurrences by the CAD's own names, <file>.par:<instance>.
        For Each myAssyPosition As AssyPosition In objAssemblyGearTeq.colAssyPositions
            ' Second pass: add an occurrence for every position, including repeats of the same
            ' component, at its scaled X, Y and Z.
            objC = myAssyPosition.objComponent

            If TypeOf objC Is WormGearSet Then

                ' worm gear sets always have different number of teeth between the wheel and worm don't follow planet - just as they would in a transmission

                strFilePath = strModelpath & objC.strName & "_wheel" & strPartExtension 'constructed line of text for cad file location and name
                With DirectCast(objC, WormGearSet)
                    If .Create_Worm_and_or_Wheel = WormGearSet.CreateWormWheel.Both_models_and_assembly Or .Create_Worm_and_or_Wheel = WormGearSet.CreateWormWheel.Both_models_only Or .Create_Worm_and_or_Wheel = WormGearSet.CreateWormWheel.Wheel_only Then

                        ' The wheel goes at the position's coordinates, turned about Z by the
                        ' compensation angle.
                        objOccurrence = AddToAssemblyComponentSE(app, objCadAssy, strFilePath, "Default" _
                        , myAssyPosition.dblX * dblCadScaling _
                        , myAssyPosition.dblY * dblCadScaling _
                        , myAssyPosition.dblZ * dblCadScaling _
                        , 0, 0, 0, myAssyPosition.sngMateCompensateAngle, "Z"c)

                        If objOccurrence Is Nothing Then
                            MessageBox.Show(strFilePath & "  add is nothing")
                        End If

                        ' The wheel is freed by the name "_wheel-1", which assumes one wheel
                        ' occurrence per worm set.
                        UnfixPartCad(objCadAssy, objC.strname & "_wheel-1@" & strAssyName)
                    End If

                    strFilePath = strModelpath & objC.strName & "_worm" & strPartExtension
                    If .Create_Worm_and_or_Wheel = WormGearSet.CreateWormWheel.Both_models_and_assembly Or .Create_Worm_and_or_Wheel = WormGearSet.CreateWormWheel.Both_models_only Or .Create_Worm_and_or_Wheel = WormGearSet.CreateWormWheel.Worm_only Then


                        ' The worm is moved along Y by the center distance from the position's Y.
                        ' PiOver2 in the second rotation slot turns its axis across the wheel's.
                        ' For example, with Y = 0 and a center distance of 1.5, the worm sits at
                        ' 1.5 × scaling.
                        dblSpacing = .dblCenterDistance

                        objOccurrence = AddToAssemblyComponentSE(app, objCadAssy, strFilePath, "Default" _
                        , myAssyPosition.dblX * dblCadScaling _
                        , (dblSpacing + myAssyPosition.dblY) * dblCadScaling _
                        , myAssyPosition.dblZ * dblCadScaling _
                        , 0, PiOver2, 0, 0, "Z"c)

                        If objOccurrence Is Nothing Then
                            MessageBox.Show(strFilePath & "  add is nothing")
                        End If

                        UnfixPartCad(objCadAssy, objC.strName & "_worm-1@" & strAssyName)
                    End If

                End With

            ElseIf TypeOf objC Is ACMEScrewThreadSet Then

                strFilePath = strModelpath & objC.strName & "_nut" & strPartExtension


                objOccurrence = AddToAssemblyComponentSE(app, objCadAssy, strFilePath, "Default" _
                , myAssyPosition.dblX * dblCadScaling _
                , myAssyPosition.dblY * dblCadScaling _
                , myAssyPosition.dblZ * dblCadScaling _
                , 0, 0, 0, myAssyPosition.sngMateCompensateAngle, "Z"c)

                If objOccurrence Is Nothing Then
                    MessageBox.Show(strFilePath & "  add is nothing")
                End If

                UnfixPartCad(objCadAssy, objC.strName & "_nut-1@" & strAssyName)

                strFilePath = strModelpath & objC.strName & "_screw" & strPartExtension


                ' The screw shares the nut's origin but is turned Pi about Z, instead of by the
                ' compensation angle.
                objOccurrence = AddToAssemblyComponentSE(app, objCadAssy, strFilePath, "Default" _
                , myAssyPosition.dblX * dblCadScaling _
                , myAssyPosition.dblY * dblCadScaling _
                , myAssyPosition.dblZ * dblCadScaling _
                , 0, 0, 0, Pi, "Z"c)

                If objOccurrence Is Nothing Then
                    MessageBox.Show(strFilePath & "  add is nothing")
                End If

                UnfixPartCad(objCadAssy, objC.strName & "_screw-1@" & strAssyName)

            ElseIf TypeOf objC Is CycloidalSet Then


                strFilePath = strModelpath & objC.strName & "Pins" & strPartExtension

                ' The pins take the compensation angle, and the lobes, placed next, are turned Pi
                ' about Z.
                objOccurrence = AddToAssemblyComponentSE(app, objCadAssy, strFilePath _
                    , "Default", myAssyPosition.dblX * dblCadScaling _
                    , myAssyPosition.dblY * dblCadScaling _
                    , myAssyPosition.dblZ * dblCadScaling _
                    , 0, 0, 0, myAssyPosition.sngMateCompensateAngle, "Z"c)

                If objOccurrence Is Nothing Then
                    MessageBox.Show(strFilePath & "  add is nothing")
                End If

                strFilePath = strModelpath & objC.strName & "Lobes" & strPartExtension

                objOccurrence = AddToAssemblyComponentSE(app, objCadAssy, strFilePath _
                    , "Default", myAssyPosition.dblX * dblCadScaling _
                    , myAssyPosition.dblY * dblCadScaling _
                    , myAssyPosition.dblZ * dblCadScaling _
                    , 0, 0, 0, Pi, "Z"c)


                If objOccurrence Is Nothing Then
                    MessageBox.Show(strFilePath & "  add is nothing")
                End If

                ' The pins stay fixed and the lobes are freed, so the cycloidal mates move the
                ' lobes against the pins.
                FixPartCad(objCadAssy, objC.strName & "Pins-1@" & strAssyName)

                UnfixPartCad(objCadAssy, objC.strName & "Lobes-1@" & strAssyName)

            ElseIf TypeOf objC Is Elliptical Then


                strFilePath = strModelpath & objC.strName & strPartExtension

                objOccurrence = AddToAssemblyComponentSE(app, objCadAssy, strFilePath _
                    , "Default", myAssyPosition.dblX * dblCadScaling _
                    , myAssyPosition.dblY * dblCadScaling _
                    , myAssyPosition.dblZ * dblCadScaling _
                    , 0, 0, 0, myAssyPosition.sngMateCompensateAngle, "Z"c)

                If objOccurrence Is Nothing Then
                    MessageBox.Show(strFilePath & "  add is nothing")
                End If

                UnfixPartCad(objCadAssy, objC.strName & "-1@" & strAssyName)


            Else
                ' Extra Z rotation, non-zero only for internal splines. It is added to the
                ' compensation angle in both non-bevel add calls.
                Dim dblRotAngle As Double = 0

                If Right(objC.strName, 4) = ".par" Then

                    strFilePath = strModelpath & objC.strName
                Else
                    strFilePath = strModelpath & objC.strName & strPartExtension
                End If
                If TypeOf objC Is Bevel Then

                    ' Bevel gears use their own add routine. It receives the running bevel angle
                    ' plus the compensation angle, and the shaft angle converted from degrees to
                    ' radians.
                    objOccurrence = AddToAssemblyBevelSE(app, objCadAssy _
                                                , strModelpath _
                                                & objC.strName & strPartExtension _
                                                , objC.strName, myAssyPosition.dblX * dblCadScaling _
                                                , myAssyPosition.dblY * dblCadScaling _
                                                , myAssyPosition.dblZ * dblCadScaling _
                                                , myBevelAngleSE + myAssyPosition.sngMateCompensateAngle _
                                                , myAssyPosition.dblBevelShaftAngle * Deg2Rad _
                                                , 0, "Z"c)

                    ' The first bevel gets 0, the second Pi, the third 2Pi, and so on, so each
                    ' bevel is half a turn from the one before.
                    myBevelAngleSE += Pi

                ElseIf TypeOf objC Is SplineInternal Then

                    ' This is half a tooth pitch: 24 teeth give Pi / 24 ≈ 0.131 rad, which is
                    ' 7.5°.
                    dblRotAngle = Pi / DirectCast(objC, SplineInternal).intNumberOfTeeth
                    ' Internal splines at a Bore position are not added in this pass.
                    If myAssyPosition.Mate_Type <> MateType.Bore Then

                        objOccurrence = AddToAssemblyComponentSE(app, objCadAssy _
                            , strModelpath & objC.strName & strPartExtension, objC.strName, myAssyPosition.dblX * dblCadScaling _
                            , myAssyPosition.dblY * dblCadScaling _
                            , myAssyPosition.dblZ * dblCadScaling _
                            , 0, 0, 0, myAssyPosition.sngMateCompensateAngle + dblRotAngle, "Z"c)

                    End If

                Else

                    objOccurrence = AddToAssemblyComponentSE(app, objCadAssy _
                        , strModelpath & objC.strName & strPartExtension, objC.strName, myAssyPosition.dblX * dblCadScaling _
                        , myAssyPosition.dblY * dblCadScaling _
                        , myAssyPosition.dblZ * dblCadScaling _
                        , 0, 0, 0, myAssyPosition.sngMateCompensateAngle + dblRotAngle, "Z"c)

                End If

                ' A failed add here ends the run at once, with no mates added and the assembly not
                ' saved.
                If objOccurrence Is Nothing Then
                    MessageBox.Show("Could not add " & strModelpath & objC.strName & strPartExtension & "  to the assembly.")

                    Exit Sub
                End If

                ' Each single part is freed by the name "<name>-1", so later mates can move it.
                UnfixPartCad(objCadAssy, objC.strName & "-1@" & strAssyName)

            End If


        Next

        ' Third pass: add mates for each position. The mate type chooses the kind of mate, the
        ' component type chooses the routine, and the parent position's component is the partner.
        For Each myAssyPosition As AssyPosition In objAssemblyGearTeq.colAssyPositions
            objC = myAssyPosition.objComponent
            Dim objParent As Object = Nothing

            ' Top-level positions keep objParent as Nothing, and most branches below test for that
            ' before using it.
            If Not myAssyPosition.objParentAssyPosition Is Nothing Then
                If Not myAssyPosition.objParentAssyPosition.objComponent Is Nothing Then
                    objParent = myAssyPosition.objParentAssyPosition.objComponent
                End If
            End If

            Select Case myAssyPosition.intMateType


                Case MateType.Belt_or_Chain


                    ' A belt or chain mate uses both tooth counts and this position's coordinates.
                    ' Both occurrences are named as instance 1.
                    AddCadBeltOrChainMates(objCadAssy _
                   , objC.intNumberOfTeeth, objParent.intNumberOfTeeth _
                   , myAssyPosition.dblX * dblCadScaling _
                   , myAssyPosition.dblY * dblCadScaling _
                   , myAssyPosition.dblZ * dblCadScaling _
                   , objC.strName, "-1@" & strAssyName _
                   , objParent.strName, "-1@" & strAssyName)

                Case MateType.Gear

                    If TypeOf objC Is Bevel Then
                        Dim objBevel As Bevel = DirectCast(objC, Bevel)
                        Dim objParentBevel As Bevel = Nothing
                        If TypeOf objParent Is Bevel Then
                            objParentBevel = DirectCast(objParent, Bevel)
                        End If

                        ' Only a bevel meshing with a bevel parent gets mates. The occurrence
                        ' names use each position's own intInstance, and the pitch-angle sum sets
                        ' the geometry.
                        If objBevel IsNot Nothing And objParentBevel IsNot Nothing Then

                            AddCadBevelGearMates(objCadAssy _
                            , objBevel.intNumberOfTeeth, objParentBevel.intNumberOfTeeth, myAssyPosition.dblSumofPitchAngles _
                            , objBevel.strName & "-" & myAssyPosition.intInstance.ToString & "@" & strAssyName _
                            , objParentBevel.strName & "-" & myAssyPosition.objParentAssyPosition.intInstance.ToString & "@" & strAssyName, "", "")


                        End If

                    ElseIf TypeOf objC Is Spur Then

                        Dim objSpur As Spur = DirectCast(objC, Spur)
                        ' For a rack, the arc in the parent gear's auxiliary sketch and the
                        ' parent's pitch diameter locate the mesh. Half the rack's circular pitch
                        ' is passed as an offset; a circular pitch of 0.314 gives 0.157 before
                        ' scaling.
                        If objSpur.External_Internal_Rack = Spur.ExternalInternalRack.Rack Then

                            If Not objParent Is Nothing Then
                                If myAssyPosition.intMateType = MateType.Gear Then
                                    Dim strPartName As String
                                    Dim dblDiameter As Double
                                    If objSpur.External_Internal_Rack = Spur.ExternalInternalRack.Rack Then
                                        strPartName = "Arc1@AuxiliarySketch" + objParent.strName
                                        dblDiameter = objParent.dblpitchdiameter
                                    Else
                                        dblDiameter = objSpur.dblPitchDiameter
                                        strPartName = "Arc1@AuxiliarySketch" & objSpur.strName
                                    End If

                                    AddCadRackToGearMates(objCadAssy, dblDiameter _
                                                    , (myAssyPosition.dblCenterDistanceActual) * dblCadScaling _
                                                    , myAssyPosition.dblZ * dblCadScaling _
                                                    , (objSpur.dblCirclePitch / 2) * dblCadScaling _
                                                    , objSpur.strName & "-1@" & strAssyName _
                                                    , objParent.strName & "-1@" & strAssyName _
                                                     , strPartName)
                                End If

                            End If
                        Else
                            If Not objParent Is Nothing Then

                                Dim strUnfixedCadGearParent As String = ""
                                Dim strFixedCadGearParent As String = ""

                                ' When the parent position is one side of a joined part and has
                                ' its own parent, the mate uses that position's objComponentParent
                                ' as the fixed partner and its component as the unfixed one.
                                ' Otherwise both strings stay empty and the plain gear mate is
                                ' used.
                                If myAssyPosition.objParentAssyPosition.Mate_Type = MateType.Joined_Part_Side_1 Or
                                        myAssyPosition.objParentAssyPosition.Mate_Type = MateType.Joined_Part_Side_2 Then
                                    If Not myAssyPosition.objParentAssyPosition.objParentAssyPosition Is Nothing Then
                                        strFixedCadGearParent = myAssyPosition.objParentAssyPosition.objComponentParent.strname
                                        strUnfixedCadGearParent = myAssyPosition.objParentAssyPosition.objComponent.strname
                                    End If
                                End If

                                If TypeOf objParent Is WormGearSet Then ' mate where worm and gear intersect
                                    Dim objWorm As WormGearSet = CType(objParent, WormGearSet)
                                    Dim dblGearAngle As Double
                                    If objSpur.Crowning_Type = CrowningType.None Then
                                        ' For an uncrowned gear, this is the axial lead across
                                        ' half the face width, turned into an angle at the worm
                                        ' pitch radius. With a 5° helix, face width 1 and pitch
                                        ' diameter 4: tan 5° × 0.5 = 0.0437, and atan(0.0437 / 2)
                                        ' ≈ 0.0219 rad.
                                        dblGearAngle = Math.Tan(objWorm.dblWormHelixAngle * Deg2Rad) * objWorm.dblGearFaceWidth / 2
                                        dblGearAngle = Math.Atan(dblGearAngle / (objWorm.dblPitchDiameter / 2))
                                    Else
                                        ' A crowned gear uses half a tooth pitch on the worm set's
                                        ' tooth count instead; for example, 30 teeth give Pi / 30
                                        ' ≈ 0.105 rad.
                                        dblGearAngle = Pi / objWorm.intNumberOfTeeth
                                    End If

                                    Dim blnReverseDirection As Boolean = False
                                    ' A right-hand worm set reverses the mate direction.
                                    If objWorm.Direction_Gear = WormGearSet.Direction.Right_Hand Then blnReverseDirection = True

                                    AddCadHelicalToWormMates(objCadAssy, objSpur.intNumberOfTeeth, objWorm.intThreads,
                                                     (myAssyPosition.dblY) * dblCadScaling, dblGearAngle,
                                                     objSpur.strName, myAssyPosition.intInstance _
                                                                   , objParent.strName + "_worm", myAssyPosition.objParentAssyPosition.intInstance _
                                                                   , "", strAssyName, blnReverseDirection)


                                ElseIf myAssyPosition.dblSpurShaftAngle = 0 Then

                                    ' For parallel shafts, the Z offset is the parent's Z minus
                                    ' this Z; a parent at 0.5 and a gear at 0.2 give 0.3 before
                                    ' scaling.
                                    If strUnfixedCadGearParent = "" Then
                                        AddCadGearMates(objCadAssy, objSpur.intNumberOfTeeth, objParent.intNumberOfTeeth _
                                                                       , myAssyPosition.dblX * dblCadScaling _
                                                                       , myAssyPosition.dblY * dblCadScaling _
                                                                       , (myAssyPosition.objParentAssyPosition.dblZ - myAssyPosition.dblZ) _
                                                                       * dblCadScaling, myAssyPosition.sngMateCompensateAngle _
                                                                       , objSpur.strName, myAssyPosition.intInstance _
                                                                       , objParent.strName, myAssyPosition.objParentAssyPosition.intInstance _
                                                                       , "", strAssyName)
                                    Else

                                        ' The joined-part variant passes the fixed part as the
                                        ' partner and the unfixed part in the slot that is left
                                        ' empty above.
                                        AddCadGearMates(objCadAssy, objSpur.intNumberOfTeeth, objParent.intNumberOfTeeth _
                                                                     , myAssyPosition.dblX * dblCadScaling _
                                                                     , myAssyPosition.dblY * dblCadScaling _
                                                                     , (myAssyPosition.objParentAssyPosition.dblZ - myAssyPosition.dblZ) _
                                                                       * dblCadScaling, myAssyPosition.sngMateCompensateAngle _
                                                                       , objSpur.strName, myAssyPosition.intInstance _
                                                                       , strFixedCadGearParent, myAssyPosition.objParentAssyPosition.intInstance _
                                                                       , strUnfixedCadGearParent, strAssyName)
                                    End If


                                Else

                                    ' A non-zero shaft angle switches to face-gear mates, which
                                    ' take X and Z, but not Y.
                                    AddCadFaceGearMates(objCadAssy, objSpur.intNumberOfTeeth, objParent.intNumberOfTeeth _
                                                , myAssyPosition.dblX * dblCadScaling _
                                                , myAssyPosition.dblZ * dblCadScaling, 0, myAssyPosition.sngMateCompensateAngle, objSpur.strName, myAssyPosition.intInstance _
                                                , objParent.strName, myAssyPosition.objParentAssyPosition.intInstance, strAssyName)

                                End If
                            End If
                        End If

                    ElseIf TypeOf objC Is WormGearSet Then

                        ' Under a Gear mate, the worm is anchored at the position's Z before the
                        ' worm-to-wheel mates are added.
                        AddCadNoneMate(objCadAssy, myAssyPosition.dblZ * dblCadScaling, objC.strName,
                                   "_worm-1@" & strAssyName)

                        With DirectCast(objC, WormGearSet)
                            ' This is the wheel rotation for half the worm length. Length 2, gear
                            ' lead 0.5 and 40 teeth give 2 / 40 × 2Pi ≈ 0.314 rad.
                            Dim sngAngleIncrement As Single = (.dblWormLength / 2 / .dblGearLead + 0) _
                            / .intNumberOfTeeth * Pi * 2

                            AddCadWormsMates(objCadAssy, .intNumberOfTeeth, .intThreads,
                                .Direction_Gear, .dblCenterDistance * dblCadScaling, sngAngleIncrement _
                                , objC.strName & "_wheel-1@" & strAssyName, objC.strName & "_worm-1@" & strAssyName)

                        End With

                    ElseIf TypeOf objC Is ACMEScrewThreadSet Then

                        With DirectCast(objC, ACMEScrewThreadSet)
                            AddCadAcmeNutMates(objCadAssy, objC, .strName & "_screw-1@" & strAssyName, .strName & "_nut-1@" & strAssyName)

                        End With

                    ElseIf TypeOf objC Is CycloidalSet Then

                        With DirectCast(objC, CycloidalSet)
                            AddCadCycloidalMates(objCadAssy, DirectCast(objC, CycloidalSet), .strName & "Lobes.par:1", .strName & "Pins.par:1", .intLobes + 1 _
                                                , .intLobes, .dblEccentricRadius)
                        End With

                    ElseIf TypeOf objC Is Elliptical Then
                        If objParent IsNot Nothing Then
                            Dim intInstance As Short = 1
                            ' When the partner is the same elliptical part, this occurrence is
                            ' taken as instance 2, and the parent as instance 1.
                            If objC.strName = objParent.strName Then intInstance = 2

                            AddCadGearMates(objCadAssy _
                                    , objC.intNumberOfTeeth, objParent.intNumberOfTeeth _
                            , myAssyPosition.dblX * dblCadScaling _
                            , myAssyPosition.dblY * dblCadScaling _
                            , myAssyPosition.dblZ * dblCadScaling, myAssyPosition.sngMateCompensateAngle _
                            , objC.strName, intInstance _
                        , objParent.strName, 1 _
                        , "", strAssyName)

                        End If

                    Else

                        If objParent IsNot Nothing Then

                            ' Any other gear type is mated as instance 1 against the parent's
                            ' instance 1.
                            AddCadGearMates(objCadAssy, objC.intNumberOfTeeth, objParent.intNumberOfTeeth _
                            , myAssyPosition.dblX * dblCadScaling _
                            , myAssyPosition.dblY * dblCadScaling _
                            , myAssyPosition.dblZ * dblCadScaling, myAssyPosition.sngMateCompensateAngle _
                            , objC.strName, 1 _
                        , objParent.strName, 1 _
                        , "", strAssyName)

                        End If

                    End If

                Case MateType.None
                    ' A None mate anchors the position at its scaled Z. Spur gears use their
                    ' position's instance number in the occurrence name.
                    If TypeOf objC Is Spur Then

                        Dim objSpur = DirectCast(objC, Spur)
                        AddCadNoneMate(objCadAssy, myAssyPosition.dblZ * dblCadScaling _
                        , objC.strName, "-" & myAssyPosition.intInstance.ToString & "@" & strAssyName)

                    ElseIf TypeOf objC Is WormGearSet Then

                        AddCadNoneMate(objCadAssy, myAssyPosition.dblZ * dblCadScaling, objC.strName,
                                   "_worm-1@" & strAssyName)

                        With DirectCast(objC, WormGearSet)
                            Dim intTeeth_Per_Thread As Short = .dblWormLength / 2 / .dblWormLead + 1
                            ' sngAngle is declared once for the whole call. A worm with more than
                            ' 10 threads keeps the angle set for the previous worm, or 0 if there
                            ' was none.
                            Select Case .intThreads
                                Case 1
                                    sngAngle = PiOver2
                                Case 2
                                    sngAngle = Pi * 2
                                Case 3
                                    sngAngle = PiOver2
                                Case 4
                                    sngAngle = Pi / 4
                                Case 5
                                    sngAngle = PiOver2
                                Case 6
                                    sngAngle = 0
                                Case 7
                                    sngAngle = PiOver2
                                Case 8
                                    sngAngle = Pi / 8
                                Case 9
                                    sngAngle = PiOver2
                                Case 10
                                    sngAngle = 0
                            End Select

                            ' Worm-to-wheel mates are added only when both parts exist in the
                            ' assembly. Worm_only and Wheel_only sets get just the anchoring mate
                            ' above.
                            If .Create_Worm_and_or_Wheel = WormGearSet.CreateWormWheel.Both_models_and_assembly Or .Create_Worm_and_or_Wheel = WormGearSet.CreateWormWheel.Both_models_only Then


                                AddCadWormsMates(objCadAssy, .intNumberOfTeeth, .intThreads,
                                   .Direction_Gear, .dblCenterDistance * dblCadScaling, sngAngle _
                                   , objC.strName & "_wheel-1@" & strAssyName, objC.strName & "_worm-1@" & strAssyName)

                            End If

                        End With
                    ElseIf TypeOf objC Is ACMEScrewThreadSet Then

                        With DirectCast(objC, ACMEScrewThreadSet)
                            ' The screw is anchored at the position's Z, and the nut is then mated
                            ' to it.
                            AddCadNoneMate(objCadAssy, myAssyPosition.dblZ * dblCadScaling, .strName, "_screw-1@" & strAssyName)

                            AddCadAcmeNutMates(objCadAssy, objC, .strName & "_screw-1@" & strAssyName, .strName & "_nut-1@" & strAssyName)

                        End With

                    ElseIf TypeOf objC Is CycloidalSet Then

                        With DirectCast(objC, CycloidalSet)
                            AddCadCycloidalMates(objCadAssy, DirectCast(objC, CycloidalSet), .strName & "Lobes.par:1", .strName _
                            & "Pins.par:1", .intLobes + 1 _
                            , .intLobes, .dblEccentricRadius)


                        End With

                    ElseIf TypeOf objC Is PlanetCarrier Then
                        ' Planet carriers get no mate in this pass.
                        Continue For
                    Else


                        ' Every other component type is anchored at its Z under its own instance
                        ' number.
                        AddCadNoneMate(objCadAssy, myAssyPosition.dblZ * dblCadScaling, objC.strName, "-" & myAssyPosition.intInstance.ToString & "@" & strAssyName)

                    End If

                Case MateType.Shaft

                    If TypeOf objC Is Spur Then
                        Dim objSpur = DirectCast(objC, Spur)

                        ' Except in the half planetary carrier and ring mode, follower gears are
                        ' copied around the carrier. Index 0 is the occurrence already placed in
                        ' the second pass. Indices 1 to intPlanets − 1 each add a new occurrence,
                        ' named as instance index + 1.
                        If myAssyPosition.Gear_Type = Spur.GearType.Follower And objAssemblyGearTeq.Mode_Planet <> PlanetCarrierMode.Half_Planetary_Carrier_and_ring Then
                            Dim intIndex As Integer
                            Dim strFollower As String = ""

                            For intIndex = 0 To objAssemblyGearTeq.intPlanets - 1
                                strFollower = (intIndex + 1).ToString

                                strFollower.Replace(" ", "")
                                strFollower = "-" & strFollower & "@"

                                If intIndex > 0 Then
                                    ' Each copy sits at radius dblX, at dblPlanetPosition(index)
                                    ' degrees. A radius of 2 at 120° gives X = −1, Y ≈ 1.732
                                    ' before scaling, at the position's Z and with no rotation.
                                    Dim X As Double = myAssyPosition.dblX * dblCadScaling * Cos(objAssemblyGearTeq.dblPlanetPosition(intIndex) * Deg2Rad)
                                    Dim Y As Double = myAssyPosition.dblX * dblCadScaling * Sin(objAssemblyGearTeq.dblPlanetPosition(intIndex) * Deg2Rad)

                                    objOccurrence = AddToAssemblyComponentSE(app, objCadAssy, strModelpath & objC.strName & strPartExtension _
                                        , "Default", X _
                                        , Y _
                                        , myAssyPosition.dblZ * dblCadScaling _
                                        , 0, 0, 0, 0, "Z"c)
                                    If objOccurrence Is Nothing Then
                                        MessageBox.Show(strModelpath & objC.strName & strPartExtension & "  add is nothing")
                                    End If

                                    UnfixPartCad(objCadAssy, objC.strname & strFollower & strAssyName)

                                End If


                            Next

                        ElseIf objParent IsNot Nothing Then

                            ' A follower in the half-planetary mode, or any spur with a parent, is
                            ' shaft-mated to the parent's instance 1, with the last flag False.
                            AddCadShaftMate(objCadAssy, 1, 1, myAssyPosition.dblCenterDistanceActual * dblCadScaling _
                                    , myAssyPosition.dblZ * dblCadScaling, objC.strName _
                                    , "-" & myAssyPosition.intInstance.ToString & "@" & strAssyName _
                                    , objParent.strName, "-1@" & strAssyName, False)
                        Else

                            ' A spur with no parent on a shaft position is only anchored at its Z.
                            AddCadNoneMate(objCadAssy, myAssyPosition.dblZ * dblCadScaling, objC.strName, "-" & myAssyPosition.intInstance.ToString & "@" & strAssyName)
                        End If
                    Else

                        If TypeOf objC Is SplineInternal Or TypeOf objC Is SplineExternal Then

                            Try
                                ' Both tooth-count arguments are the spline's own count. Any
                                ' exception is caught and ignored, so the remaining mates and the
                                ' save still run.
                                AddCadSplineMate(objCadAssy, objC.intNumberOfTeeth, objC.intNumberOfTeeth _
                                  , myAssyPosition.dblCenterDistanceActual * dblCadScaling _
                                  , myAssyPosition.dblZ * dblCadScaling, objC.strName _
                                  , "-" & myAssyPosition.intInstance.ToString & "@" & strAssyName _
                                  , objParent.strName, "-1@" & strAssyName)
                            Catch ex As Exception

                            End Try
                        Else
                            If objParent IsNot Nothing Then
                                ' Other shaft components are mated to the parent's own instance
                                ' number, with the last flag True.
                                AddCadShaftMate(objCadAssy, 1, 1, myAssyPosition.dblCenterDistanceActual * dblCadScaling _
                                        , myAssyPosition.dblZ * dblCadScaling, objC.strName _
                                        , "-" & myAssyPosition.intInstance.ToString & "@" & strAssyName _
                                        , objParent.strName, "-" & myAssyPosition.objParentAssyPosition.intInstance.ToString & "@" & strAssyName, True)
                            End If
                        End If
                    End If

                ' Joined-part sides get no mate in this pass.
                Case MateType.Joined_Part_Side_1
                Case MateType.Joined_Part_Side_2
                Case Else


            End Select
        Next

        Try
            ' The assembly is saved under the model folder and the assembly name. A False result
            ' shows a message, and exceptions are ignored, so the run ends without an error
            ' dialog.
            If SaveCadAssembly(objCadAssy, strModelpath & strAssyName) = False Then
                MessageBox.Show(strAssyName & " was not saved in CAD.", "GearTraxSE", MessageBoxButtons.OK)
            End If
        Catch ex As Exception

        End Try

    End Sub

End Module
