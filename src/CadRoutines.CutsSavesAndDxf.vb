' Builds CAD geometry and writes DXF files from gear data. CreateAdvanceWormGearRev1 creates the
' wheel and cutter parts first, then starts an interim Solid Edge assembly kept in
' Default1.objCadAssy, places the wheel, cuts it with the cutter, and closes the interim
' documents. The SaveCad and AddToAssembly helpers wrap Solid Edge save and occurrence placement,
' while CreateBevelToothCut builds lofted tooth cuts from sweep sketches. The DXF routines ask for
' a path through DefaultGTX.objGearTeq.SaveFileDialog1 and then write a single ENTITIES section of
' LINE and ARC records. Each DXF file is closed before the user is offered to open it.
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Soap
Imports SolidEdgeConstants

Partial Module CadRoutines

#Region "Variables"

#End Region

    Public Sub DrawSpurToothLegacySW(Part As SldWorks.PartDoc)

    End Sub

    Public Function RetStrCustomInfo(blnFromFile As Boolean, InfoName As String, objCadPart As Object) As String

        Return 0

    End Function

    ''' <summary>
    ''' When blnFromFile is False, the value is read late-bound through
    ''' objCadPart.Item(InfoName).Value, and any failure, such as a missing item or a non-numeric
    ''' value, gives 0. When blnFromFile is True, the result is always 0.
    ''' </summary>
    Public Function RetIntCustomInfo(blnFromFile As Boolean, InfoName As String, objCadPart As Object) As Integer

        If blnFromFile = False Then
            Try
                Return objCadPart.Item(InfoName).Value
            Catch ex As Exception
                Return 0
            End Try
        End If

        Return 0

    End Function

    Public Function GetLinearValueCustomInfo(blnFromFile As Boolean, InfoName As String, objCadPart As Object) As Double

        Dim dblVal As Double

    End Function

    Public Function GetDegreeValueCustomInfo(blnFromFile As Boolean, InfoName As String, objCadPart As Object) As Double


        Return 0

    End Function

    Public Function GetYesNoCustomInfo(blnFromFile As Boolean, InfoName As String, objCadPart As Object) As Boolean


        Return False

    End Function

    Public Function GetSimpleValueCustomInfo(blnFromFile As Boolean, InfoName As String, objCadPart As Object) As Double


        Return 0

    End Function

    Public Function LinkGTX() As String

    End Function

    Public Function LinkLegacyGTX(blnFromFile As Boolean) As String

    End Function

    ''' <summary>
    ''' Runs in a fixed order: wheel part, then cutter part, then interim assembly, then placement,
    ''' cut and closing. Each failure before the assembly exists shows a message, clears
    ''' frmGearTrax.blnCreatingModel and returns. Every path returns Nothing, so callers learn of
    ''' failure only through those messages and the flag.
    ''' </summary>
    Public Function CreateAdvanceWormGearRev1(objC As WormGearSet, myAP As AssyPosition, strName As String, strPath As String)

        Dim strAssemblyName As String
        Dim strCutterName As String
        Dim dblWheelLead As Double
        Dim insGear As Double
        Dim intInvolutePrecision As Short
        Dim strPathName As String
        Dim strCutterPathName As String
        Dim dblScale As Double
        Dim dblDiameterPitch As Double
        Dim dblCenterDistance As Double
        Dim strPathAssy As String

        frmGearTrax.DrawStatusText("Creating worm wheel")

        ' SaveCadAssembly appends ".asm", so this name must match the "InterimAssy.asm" document
        ' closed after the cut.
        strAssemblyName = "InterimAssy"
        ' An empty name falls back to the default wheel name, which is used both in the file path
        ' and in the messages.
        If strName = "" Then
            strName = "Worm01_wheel"
        End If

        ' Adds a separator only when strPath lacks a trailing backslash, so "C:\Gears\" and
        ' "C:\Gears" both give "C:\Gears\Worm01_wheel" plus the part extension.
        If Microsoft.VisualBasic.Right(strPath, 1) = "\" Then
            strPathName = strPath & strName & Default1.strPartExtension
        Else
            strPathName = strPath & "\" & strName & Default1.strPartExtension
        End If
        ' The cutter and assembly paths start with a backslash and do not include strPath. Later
        ' closes refer to the cutter by its bare document name, "Cutter" plus the extension.
        strCutterName = "\Cutter" & Default1.strPartExtension
        strPathAssy = "\" & strAssemblyName

        'Create the worm gear model
        If CreatePartInCad(objC, myAP, strPathName, enumPartNumber.GEARNUMBER) = False Then
            MessageBox.Show(strName & " was Not created Or saved in CAD.", "GearTraxSE", MessageBoxButtons.OK)
            frmGearTrax.blnCreatingModel = False
            Return Nothing
        End If

        'Create the model which will be used to cut the worm wheel
        'also used in the creation of the gear body
        If CreatePartInCad(objC, myAP, strCutterName, enumPartNumber.Cutter) = False Then
            ' Stop here because the cut below needs the cutter part, as it needs the wheel part
            ' above; the creating-model flag is cleared so the form is not left busy.
            MessageBox.Show(objC.strName & " was Not created Or saved in CAD.", "GearTraxSE", MessageBoxButtons.OK)
            frmGearTrax.blnCreatingModel = False
            Return Nothing
        End If

        'Create the assembly for the block
        Default1.objCadAssy = StartNewAssembly(objCAD, objC.LengthUnits.ToString)
        If Default1.objCadAssy Is Nothing Then
            MsgBox("GearTraxSE was Not able to start the assembly.", vbInformation)
            ' The cutter document is already open at this point, so it is closed before returning
            ' to avoid leaving it behind.
            Call CloseCadDoc(objCAD, "Cutter" & Default1.strPartExtension)
            frmGearTrax.blnCreatingModel = False
            Return Nothing
        End If

        ' The Boolean result is ignored and any exception, such as a failed cast inside
        ' SaveCadAssembly, is swallowed. The wheel is still placed and cut in an assembly that may
        ' not be saved.
        Try
            SaveCadAssembly(Default1.objCadAssy, strPathAssy)
        Catch ex As Exception
        End Try


        dblScale = GetCadScaling(objC) ' metres per inch; GetCadScaling always returns 0.0254

        ' The wheel is placed at the origin with every angle set to zero, so only the fixed 90°
        ' turn about X inside AddToAssemblyComponentSE applies. A failed placement only shows a
        ' message, and the cut still runs.
        If AddToAssemblyComponentSE(objCAD, Default1.objCadAssy, strPathName, "Default", 0, 0, 0, 0, 0, 0, 0, "Z"c) Is Nothing Then
            MessageBox.Show(strName & "  add Is nothing")
        End If

        ' The cutter size is the gear lead times the scale times a factor chosen by tooth count.
        ' For example, a lead of 10, a scale of 0.0254 and 40 teeth give 10 * 0.0254 * 1.5 = 0.381.
        With objC
            ' The factor is 1.25 below 15 teeth, 1.35 from 15 to 36, 1.5 from 37 to 119 and 2 from
            ' 120 up. For example, 12 teeth with a lead of 10 and a scale of 0.0254 give 10 *
            ' 0.0254 * 1.25 = 0.3175.
            Select Case .intNumberOfTeeth
                Case Is < 15
                    dblWheelLead = .dblGearLead * dblScale * 1.25
                Case Is < 20
                    dblWheelLead = .dblGearLead * dblScale * 1.35
                Case Is < 30
                    dblWheelLead = .dblGearLead * dblScale * 1.35
                Case Is < 37
                    dblWheelLead = .dblGearLead * dblScale * 1.35
                Case Is < 45
                    dblWheelLead = .dblGearLead * dblScale * 1.5
                Case Is < 50
                    dblWheelLead = .dblGearLead * dblScale * 1.5
                Case Is < 60
                    dblWheelLead = .dblGearLead * dblScale * 1.5
                Case Is < 70
                    dblWheelLead = .dblGearLead * dblScale * 1.5
                Case Is < 80
                    dblWheelLead = .dblGearLead * dblScale * 1.5
                Case Is < 90
                    dblWheelLead = .dblGearLead * dblScale * 1.5
                Case Is < 120
                    dblWheelLead = .dblGearLead * dblScale * 1.5
                Case Is < 180
                    dblWheelLead = .dblGearLead * dblScale * 2
                Case Else
                    dblWheelLead = .dblGearLead * dblScale * 2
            End Select

            ' Below 18° pressure angle the size is doubled, so the 0.381 above becomes 0.762.
            If .dblPressureAngle < 18 Then
                dblWheelLead = dblWheelLead * 2
            End If

            ' The value 15 stays in place if the option matches none of the four listed levels.
            intInvolutePrecision = 15
            Select Case Default1.objOptions.Involute_Precision
                Case Options.InvolutePrecision.Very_High
                    intInvolutePrecision = 25
                Case Options.InvolutePrecision.High
                    intInvolutePrecision = 20
                Case Options.InvolutePrecision.Medium
                    intInvolutePrecision = 15
                Case Options.InvolutePrecision.Low
                    intInvolutePrecision = 10
            End Select

            ' Centre distance and pitch diameter are scaled the same way as the lead. The cut is
            ' made while the interim assembly and the cutter are still open, which is why both are
            ' closed only afterwards; the wheel document is not closed here.
            Call CavityCutTheWheelRev1(Default1.objCadAssy, .dblCenterDistance * dblScale, .dblPitchDiameter * dblScale, intInvolutePrecision, dblWheelLead, strName, "Cutter", .intNumberOfTeeth, .intThreads, .dblAdvancedTweek, .Direction_Gear)

            Call CloseCadDoc(objCAD, "InterimAssy.asm")
            Call CloseCadDoc(objCAD, "Cutter" & Default1.strPartExtension)
        End With
        Return Nothing

    End Function

    ''' <summary>
    ''' Appends ".asm" to strName. An existing file is deleted first and a failed delete is ignored,
    ''' so SaveAs may then throw and the function returns False. A failed cast of objCadAssy to an
    ''' AssemblyDocument is not caught here.
    ''' </summary>
    Public Function SaveCadAssembly(objCadAssy As Object, strName As String) As Boolean

        Dim objDoc As SolidEdgeAssembly.AssemblyDocument

        objDoc = objCadAssy
        If File.Exists(strName & ".asm") Then
            Try
                File.Delete(strName & ".asm")
            Catch ex As Exception

            End Try
        End If
        Try
            objDoc.SaveAs(strName & ".asm")
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

    Public Sub AddCommentToCADPart(objCadPart As Object, objCompCI As Object, blnRevise As Boolean)

    End Sub

    Private Sub SetToIsometricView()

    End Sub

    ''' <summary>
    ''' Builds the bevel part description with PartCAD and takes the SOLIDWORKS active document.
    ''' Only a PartDoc goes on to the tooth cut, which uses a scale in metres. The collection passed
    ''' in is local, so the loft it receives is not used further here.
    ''' </summary>
    Public Sub CreateBevelToothCut(myBevel As Bevel, myAPBevel As AssyPosition)

        Dim objBevelPart As PartFeaturesALL
        objBevelPart = myBevel.PartCAD(myAPBevel, False)

        Dim objCadPart As Object
        objCadPart = DirectCast(GetCAD, SldWorks.SldWorks).ActiveDoc

        If TypeOf (objCadPart) Is SldWorks.PartDoc Then
            Dim mUnits As Double
            mUnits = CadScale(myBevel, CadUnits.ciM)
            Dim colObjectsToPattern As New Collection
            Call CreateCompleteBevelToothCut(objBevelPart, objCadPart, mUnits, colObjectsToPattern)

        Else
            MessageBox.Show("The active file in SOLIDWORKS Is Not a part document.", "GearTraxSE", MessageBoxButtons.OK)
        End If


    End Sub

    ''' <summary>
    ''' Does nothing beyond the null check unless the sweep has a non-empty name. The caller's
    ''' collection is cleared and then holds only the new loft, which is what the caller sees
    ''' through ByRef.
    ''' </summary>
    Public Sub CreateCompleteBevelToothCut(objPartCI As PartFeaturesALL, objCadPart As Object, mUnits As Double, ByRef colObjectsToPattern As Collection)

        If objCadPart Is Nothing = True Then
            MessageBox.Show("There Is Not a part document open in SOLIDWORKS to add the tooth cut.", "GearTraxSE", MessageBoxButtons.OK)
            Exit Sub
        End If

        If objPartCI.Sweep.Name <> "" Then
            Dim objSketchCI As New SketchCI
            ' The array is sized to intSketches. With zero sketches the array is empty, the loop
            ' never runs, and the loft is requested with an empty profile collection.
            Dim objStartPoints(objPartCI.Sweep.intSketches - 1) As Object
            Dim colProfiles As New Collection
            Dim Q As Short

            For Q = 0 To objPartCI.Sweep.intSketches - 1
                objSketchCI = objPartCI.Sweep.SketchesCI(Q)
                Dim objPlane As SolidEdgePart.RefPlane
                ' Each sketch gets its own plane from its three stored points, named bPlane1,
                ' bPlane2 and so on, scaled by mUnits.
                objPlane = CreatePlaneBy3Points(objCadPart, objSketchCI.dblPlanePoints, "bPlane" & (Q + 1).ToString, mUnits)

                Dim dblXS As Double, dblYs As Double
                Dim Profile2 As SolidEdgePart.Profile = DrawSketch(objCadPart, objSketchCI.Entities, -99, objPlane, Nothing, objSketchCI.SketchName, Nothing, mUnits, 0, False)
                ' COM collections are 1-based. Each profile's first line start point is stored at
                ' the same position as the profile in colProfiles (slot Q for item Q + 1), so both lists must stay in step.
                Profile2.Lines2d.Item(1).GetStartPoint(dblXS, dblYs) 'start point
                objStartPoints(Q) = New Double() {dblXS, dblYs}
                colProfiles.Add(Profile2)
            Next

            ' The profiles and start points are passed in sketch order, so the loft links the
            ' sections in that order.
            Dim objLoft2 = InsertLoftSE(objCadPart, colProfiles, objStartPoints, objPartCI.Sweep.Name, True)

            colObjectsToPattern.Clear()
            colObjectsToPattern.Add(objLoft2)

        End If


    End Sub

    Private Sub SetToHiddenEdgeRendering()

    End Sub

    ''' <summary>
    ''' Moves the occurrence first and then turns it about axes through the global origin: about Y
    ''' by sngRotationRAD, then about X by the shaft angle. Because the move comes first, the
    ''' rotations also swing the moved position around the origin.
    ''' </summary>
    Public Function AddToAssemblyBevelSE(myCad As Object, myAssy As Object, strName As String, strText As String, X As Double, Y As Double, Z As Double, sngRotationRAD As Single, sngShaftAngleRAD As Single, sngNotUsedAngleZRAD As Single, chrAxis As Char)

        Dim objOccs As SolidEdgeAssembly.Occurrences = Nothing

        objOccs = myAssy.Occurrences
        If Not objOccs Is Nothing Then
            Dim objOcc As SolidEdgeAssembly.Occurrence
            ' Adds the part file by path as a new occurrence in myAssy.
            objOcc = objOccs.AddByFilename(strName)

            objOcc.Move(X, Y, Z)

            objOcc.Rotate(0, 0, 0, 0, 1, 0, sngRotationRAD)
            objOcc.Rotate(0, 0, 0, 1, 0, 0, sngShaftAngleRAD)

            Return objOcc
        Else
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' The order matters because rotations do not commute. The part is turned 90° about X and by
    ''' the mate angle about Z while still at the origin, then moved, then turned about Y, X and Z
    ''' axes that pass through the new position. With every angle and offset at zero, only the 90°
    ''' turn changes the part.
    ''' </summary>
    Public Function AddToAssemblyComponentSE(myCad As Object, myAssy As SolidEdgeAssembly.AssemblyDocument, strName As String, strText As String, X As Double, Y As Double, Z As Double, sngAboutXRotationRAD As Single, sngAboutYRotationRAD As Single, sngAboutZRotationRAD As Single, sngMateCompRotationRAD As Single, chrAxis As Char)

        Dim objOccs As SolidEdgeAssembly.Occurrences = Nothing

        objOccs = myAssy.Occurrences
        If Not objOccs Is Nothing Then
            Dim objOcc As SolidEdgeAssembly.Occurrence
            objOcc = objOccs.AddByFilename(strName)

            'rotate up by 90º
            objOcc.Rotate(0, 0, 0, 1, 0, 0, Math.PI / 2)

            'rotate about Z to what ever is needed so the rotation desired matches the solid edge rotation (derived from gearteq drow)
            objOcc.Rotate(0, 0, 0, 0, 0, 1, sngMateCompRotationRAD)

            'Move to X, Y, Z
            objOcc.Move(X, Y, Z)

            'Rotate about X & Y to place to correct orientation (0,0,0) of gearteq
            objOcc.Rotate(X, 0, Z, X, 1, Z, sngAboutYRotationRAD)
            ' Each rotation axis is given as two points one unit apart along the axis. Here the X
            ' axis runs through (0, Y, Z).
            objOcc.Rotate(0, Y, Z, 1, Y, Z, sngAboutXRotationRAD)

            objOcc.Rotate(X, Y, 0, X, Y, 1, sngAboutZRotationRAD)
            Return objOcc
        Else
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Sets the component name and saves only when strName contains a slash or backslash. A bare
    ''' name returns False without saving. An existing file is deleted first, and any failure in the
    ''' delete or save returns False.
    ''' </summary>
    Private Function SaveCadPart(objCadPart As Object, strName As String) As Boolean
        Dim objDoc As SolidEdgePart.PartDocument

        objDoc = objCadPart

        objDoc.ComponentName = strName

        If InStr(strName, "/") Or InStr(strName, "\") Then
            Try
                If File.Exists(strName) Then
                    File.Delete(strName)
                End If
                objDoc.SaveAs(strName)
                Return True
            Catch ex As Exception
                Return False
            End Try
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Writes every line and arc of the sketch once per tooth, each copy rotated about the origin
    ''' by a multiple of 360 / intNumberOfTeeth. Line coordinates are rounded to 6 decimals, while
    ''' arc coordinates are written unrounded.
    ''' </summary>
    Public Sub DrawTeethDXF(ByVal mySketch As SketchCI, ByVal intNumberOfTeeth As Short)
        Dim strFilePath As String
        Dim mySW As TextWriter
        Dim myEntities As Collection
        Dim myEntity As Object
        Dim dblXS As Double
        Dim dblYs As Double
        Dim dblXE As Double
        Dim dblYE As Double
        Dim dblXC As Double
        Dim dblYC As Double
        Dim sngRightEdge As Single
        Dim sngStep As Single
        Dim sngAngle As Single

        strFilePath = ""
        DefaultGTX.objGearTeq.SaveFileDialog1.FileName = strFilePath
        DefaultGTX.objGearTeq.SaveFileDialog1.CheckFileExists = False
        DefaultGTX.objGearTeq.SaveFileDialog1.Filter = "GearTraxSE DXF Files *.DXF|*.DXF"
        DefaultGTX.objGearTeq.SaveFileDialog1.FilterIndex = 2

        ' Nothing is written if the dialog is cancelled.
        If DefaultGTX.objGearTeq.SaveFileDialog1.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            strFilePath = DefaultGTX.objGearTeq.SaveFileDialog1.FileName

            'this portion will overwrite an existing file
            mySW = Nothing
            Try
                ' CreateText overwrites an existing file. If it cannot be opened, the user is told
                ' and the routine returns before any DXF text is written.
                mySW = File.CreateText(strFilePath)
            Catch ex As Exception
                MessageBox.Show("The DXF file Is Not available for writing.", "GearTraxSE", MessageBoxButtons.OK)
                Exit Sub
            End Try
            ' CRLF line endings are set before the first group code is written.
            mySW.NewLine = vbCrLf

            ' Group code 0 opens the section and group code 2 names it ENTITIES. Every entity
            ' written below belongs to this one section.
            mySW.WriteLine(" 0")
            mySW.WriteLine("SECTION")
            mySW.WriteLine(" 2")
            mySW.WriteLine("ENTITIES")

            myEntities = mySketch.Entities

            ' With 4 teeth the step is 90 and the limit is 270.0001, so the angles are 0, 90, 180
            ' and 270. The extra 0.0001 keeps the last angle inside the limit despite Single
            ' rounding, without admitting a repeat at 360.
            sngRightEdge = 360.0001 - (360 / intNumberOfTeeth)
            sngStep = 360 / intNumberOfTeeth
            For sngAngle = 0 To sngRightEdge Step sngStep
                For Each myEntity In myEntities
                    If TypeOf (myEntity) Is LineCI Then
                        With DirectCast(myEntity, LineCI)
                            dblXS = .Xs
                            dblYs = .Ys
                            dblXE = .Xe
                            dblYE = .Ye
                            RotatePointDBL(dblXS, dblYs, 0, 0, sngAngle)
                            RotatePointDBL(dblXE, dblYE, 0, 0, sngAngle)
                            DrawDxfLine(Math.Round(dblXS, 6), Math.Round(dblYs, 6), Math.Round(dblXE, 6), Math.Round(dblYE, 6), "Tooth", mySW)
                        End With
                    ElseIf TypeOf (myEntity) Is ArcByCSECI Then
                        With DirectCast(myEntity, ArcByCSECI)
                            dblXS = .Xs
                            dblYs = .Ys
                            dblXE = .Xe
                            dblYE = .Ye
                            dblXC = .Xc
                            dblYC = .Yc
                            RotatePointDBL(dblXS, dblYs, 0, 0, sngAngle)
                            RotatePointDBL(dblXE, dblYE, 0, 0, sngAngle)
                            RotatePointDBL(dblXC, dblYC, 0, 0, sngAngle)
                            ' DXF arcs run counterclockwise from the start angle to the end angle.
                            ' When Direction is not 1, the rotated end point is passed as the
                            ' start and the start point as the end.
                            If .Direction = 1 Then
                                DrawDxfArc(dblXC, dblYC, dblXS, dblYs, dblXE, dblYE, "Tooth", mySW)
                            Else
                                DrawDxfArc(dblXC, dblYC, dblXE, dblYE, dblXS, dblYs, "Tooth", mySW)
                            End If
                        End With
                    End If

                Next
            Next

            ' ENDSEC closes the ENTITIES section and EOF ends the file; a blank line follows.
            mySW.WriteLine(" 0")
            mySW.WriteLine("ENDSEC")
            mySW.WriteLine(" 0")
            mySW.WriteLine("EOF")

            mySW.WriteLine("")

            ' The writer is flushed and closed before the prompt, so the opening program reads a
            ' complete file.
            mySW.Flush()
            mySW.Close()

            If MessageBox.Show(strFilePath & " was created.  Would you Like to open the file in the default DXF program?", "GearTraxSE", MessageBoxButtons.YesNo) = System.Windows.Forms.DialogResult.Yes Then
                Try
                    ' Opens the file with the program associated with its extension. Any failure
                    ' to launch is ignored.
                    Call System.Diagnostics.Process.Start(strFilePath)
                Catch ex As Exception
                End Try
            End If
        End If

    End Sub

    ''' <summary>
    ''' Follows the same dialog, header and footer steps as DrawTeethDXF, but writes the sketch once
    ''' with no rotation. Lines are rounded to 6 decimals and arcs are not.
    ''' </summary>
    Public Sub DrawSketchDXF(ByVal mySketch As SketchCI)
        Dim strFilePath As String
        Dim mySW As TextWriter
        Dim myEntities As Collection
        Dim myEntity As Object

        strFilePath = ""
        DefaultGTX.objGearTeq.SaveFileDialog1.FileName = strFilePath
        DefaultGTX.objGearTeq.SaveFileDialog1.CheckFileExists = False
        DefaultGTX.objGearTeq.SaveFileDialog1.Filter = "GearTraxSE DXF Files *.DXF|*.DXF"
        DefaultGTX.objGearTeq.SaveFileDialog1.FilterIndex = 2

        If DefaultGTX.objGearTeq.SaveFileDialog1.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            strFilePath = DefaultGTX.objGearTeq.SaveFileDialog1.FileName

            'this portion will overwrite an existing file
            mySW = Nothing
            Try
                mySW = File.CreateText(strFilePath)
            Catch ex As Exception
                MessageBox.Show("The DXF file Is Not available for writing.", "GearTraxSE", MessageBoxButtons.OK)
                Exit Sub
            End Try
            mySW.NewLine = vbCrLf

            mySW.WriteLine(" 0")
            mySW.WriteLine("SECTION")
            mySW.WriteLine(" 2")
            mySW.WriteLine("ENTITIES")

            myEntities = mySketch.Entities

            For Each myEntity In myEntities
                If TypeOf (myEntity) Is LineCI Then
                    With DirectCast(myEntity, LineCI)
                        DrawDxfLine(Math.Round(.Xs, 6), Math.Round(.Ys, 6), Math.Round(.Xe, 6), Math.Round(.Ye, 6), "Tooth", mySW)
                    End With
                ElseIf TypeOf (myEntity) Is ArcByCSECI Then
                    With DirectCast(myEntity, ArcByCSECI)
                        If .Direction = 1 Then
                            DrawDxfArc(.Xc, .Yc, .Xs, .Ys, .Xe, .Ye, "Tooth", mySW)
                        Else
                            DrawDxfArc(.Xc, .Yc, .Xe, .Ye, .Xs, .Ys, "Tooth", mySW)
                        End If
                    End With
                End If

            Next


            mySW.WriteLine(" 0")
            mySW.WriteLine("ENDSEC")
            mySW.WriteLine(" 0")
            mySW.WriteLine("EOF")

            mySW.WriteLine("")

            mySW.Flush()
            mySW.Close()

            If MessageBox.Show(strFilePath & " was created.  Would you Like to open the file in the default DXF program?", "GearTraxSE", MessageBoxButtons.YesNo) = System.Windows.Forms.DialogResult.Yes Then
                Try
                    Call System.Diagnostics.Process.Start(strFilePath)
                Catch ex As Exception
                End Try
            End If
        End If

    End Sub
    ''' <summary>
    ''' Group code 8 carries the layer, 10/20 the start X and Y, and 11/21 the end X and Y.
    ''' Double.ToString follows the current culture, so commas are turned into periods for the DXF
    ''' reader.
    ''' </summary>
    Public Sub DrawDxfLine(X1 As Double, Y1 As Double, X2 As Double, Y2 As Double, Layer As String, mySW As TextWriter)

        mySW.WriteLine(" 0")
        mySW.WriteLine("LINE")
        mySW.WriteLine("8")
        mySW.WriteLine(Layer)
        mySW.WriteLine("10")
        mySW.WriteLine(" " & Replace(X1.ToString, ",", "."))
        mySW.WriteLine("20")
        mySW.WriteLine(" " & Replace(Y1.ToString, ",", "."))
        mySW.WriteLine("11")
        mySW.WriteLine(" " & Replace(X2.ToString, ",", "."))
        mySW.WriteLine("21")
        mySW.WriteLine(" " & Replace(Y2.ToString, ",", "."))

    End Sub

    ''' <summary>
    ''' Str always uses a period and puts a leading space before non-negative numbers. A positive
    ''' value is therefore written after two spaces.
    ''' </summary>
    Public Sub DrawDxfCircle(ByVal X As Double, ByVal Y As Double, ByVal Radius As Double, ByVal Layer As String, ByVal mySW As TextWriter)

        mySW.WriteLine(" 0")
        mySW.WriteLine("CIRCLE")
        mySW.WriteLine("8")
        mySW.WriteLine(Layer)
        mySW.WriteLine("10")
        mySW.WriteLine(" " & Replace(Str(X), ",", "."))
        mySW.WriteLine("20")
        mySW.WriteLine(" " & Replace(Str(Y), ",", "."))
        mySW.WriteLine("40")
        mySW.WriteLine(" " & Replace(Str(Radius), ",", "."))

    End Sub

    ''' <summary>
    ''' The radius comes from the centre and the start point only; the end point contributes only
    ''' the end angle. For example, centre (0,0) and start (3,4) give a radius of 5. The 100/AcDbArc
    ''' subclass marker comes before angles 50 and 51, which DXF reads in degrees.
    ''' </summary>
    Public Sub DrawDxfArc(ByVal Xc As Double, ByVal Yc As Double, ByVal Xs As Double, ByVal Ys As Double, ByVal Xe As Double, ByVal Ye As Double, ByVal Layer As String, ByVal mySW As TextWriter)
        Dim dblRadius As Double
        Dim dblStartAngle As Double
        Dim dblEndAngle As Double

        dblRadius = Math.Sqrt((Xc - Xs) ^ 2 + (Yc - Ys) ^ 2)

        mySW.WriteLine(" 0")
        mySW.WriteLine("ARC")
        mySW.WriteLine("8")
        mySW.WriteLine(Layer)
        mySW.WriteLine("10")
        mySW.WriteLine(" " & Replace(Str(Xc), ",", "."))
        mySW.WriteLine("20")
        mySW.WriteLine(" " & Replace(Str(Yc), ",", "."))

        mySW.WriteLine("40")
        mySW.WriteLine(" " & Replace(Str(dblRadius), ",", "."))
        mySW.WriteLine("100")
        mySW.WriteLine("AcDbArc")
        mySW.WriteLine("50")
        dblStartAngle = CalculateLineAngle(Xc, Yc, Xs, Ys)
        mySW.WriteLine(" " & Replace(Str(dblStartAngle), ",", "."))
        mySW.WriteLine("51")
        dblEndAngle = CalculateLineAngle(Xc, Yc, Xe, Ye)
        mySW.WriteLine(" " & Replace(Str(dblEndAngle), ",", "."))

    End Sub

    ''' <summary>
    ''' The name is set late-bound, only when a sketch object is given and the name is not empty.
    ''' </summary>
    Private Sub SetName(objSketch As Object, strName As String)

        If Not objSketch Is Nothing And strName <> "" Then
            objSketch.name = strName
        End If

    End Sub


End Module
