' Inserts gear and assembly design notes into the active Solid Edge draft, either as a bordered
' text box on the active sheet or as a two-column table. Each insert routine gets the application
' from GetCAD, keeps it in the shared objCAD, and stops unless the active document is a
' DraftDocument. The gear and planet assembly routines save objOptions.Decimal_Places, switch it
' to Normal while the note text is built, and then restore it. InsertAnnotations takes the
' property names quoted inside a component's annotation string and looks up their values in the
' custom properties of the first model linked to the draft. Option Strict Off is needed because
' the property sets and model links are reached through late-bound Object calls.
Option Strict Off
Option Explicit On

Imports System
Imports System.Windows.Forms
Imports System.Convert
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Runtime.Serialization.Formatters.Binary
Imports SolidEdgeFramework
Imports SolidEdgePart
Imports SolidEdgeAssembly
Imports SolidEdgeConstants
Imports SolidEdgeGeometry
Imports SolidEdgeFrameworkSupport
Imports SolidEdgeDraft

Partial Module CadRoutines

    ''' <summary>
    ''' Compares Action case-insensitively through UCase; any value other than SAVE adds strName
    ''' with strValue to the part's Custom property set.
    ''' </summary>
    Public Sub SetCustomInfo(ByVal objCadPart As Object, _
                             ByVal strName As String, _
                             ByVal InfoType As String, _
                             ByVal strValue As String, _
                             ByVal dblValue As Double, _
                             ByVal Action As String)

        ' Late-bound call, so objCadPart must expose a Properties collection indexed by "Custom"
        ' or a run-time error is raised here.
        Dim objProps As Object = objCadPart.Properties("Custom")

        If UCase(Action) = "SAVE" Then

        Else
            objProps.Add(strName, strValue)
        End If

    End Sub

    Public Sub GetCustomInfoByActiveConfig(ByVal objCadPart As Object, ByVal strName As String, ByRef strValOut As String, ByRef strResolvedValOut As String)
    End Sub

    ''' <summary>
    ''' Places the planet assembly note from objActivePosition as a text box. It does nothing when
    ''' there is no active position, and it shows a message instead when AsText is False.
    ''' </summary>
    Public Sub InsertAnnotationsPlanetAssemblyNote(ByVal AsText As Boolean)

        ' Saved so the user's precision is put back after the note text is built at Normal
        ' precision.
        Dim intDecPlcs As Options.enmDecimalPlaces = objOptions.Decimal_Places

        Dim objAssy As AssyPosition = objActivePosition
        Dim strCurString As String = ""

        If objAssy Is Nothing Then
            Exit Sub
        Else
            ' The note text is built at Normal precision.
            objOptions.Decimal_Places = Options.enmDecimalPlaces.Normal
            Dim strNote() As String = objAssy.GetPlanetAssemblyNoteText()
            ' Restored right after the note is built, so every early exit below leaves the option
            ' as the user had it.
            objOptions.Decimal_Places = intDecPlcs

            ' The module-level objCAD is shared by every insert routine and is overwritten on each
            ' call; DirectCast throws if GetCAD does not return a Solid Edge Application.
            objCAD = DirectCast(CadRoutines.GetCAD(), SolidEdgeFramework.Application)
            Dim objDraft As DraftDocument
            Dim objActiveDoc As SolidEdgeDocument = Nothing
            ' With no usable active document the cast fails and the routine exits without a
            ' message.
            Try
                objActiveDoc = DirectCast(objCAD.ActiveDocument, SolidEdgeDocument)
            Catch Ex As Exception
                Exit Sub
            End Try

            ' Part, assembly and other document types are refused with a message, because only a
            ' draft has sheets to annotate.
            If Not (TypeOf (objActiveDoc) Is DraftDocument) Then
                MsgBox("Active Solid Edge document must be a draft.", MsgBoxStyle.OkOnly)
                Exit Sub
            End If


            objDraft = DirectCast(objActiveDoc, DraftDocument)

            Dim objSheet As Sheet = objDraft.ActiveSheet

            ' Select Case takes the first matching Case, so Figure_1, Figure_2 and Figure_30 are
            ' handled by their own Case. Other modes below 9 fall to Case < 9, modes 9 to 12 fall to
            ' Case < 13, and any other mode inserts nothing.
            Select Case objAssemblyGearTeq.Mode_Planet

                Case Options.PlanetMode.NotPlanet
                    MessageBox.Show("The active GearTeq assembly is not a planet system.", "GearTraxSE", MessageBoxButtons.OK)
                    objOptions.Decimal_Places = intDecPlcs
                    Exit Sub

                Case Options.PlanetMode.Figure_1, Options.PlanetMode.Figure_2, Options.PlanetMode.Figure_30
                    If AsText = True Then

                        Dim intJ As Short
                        ' Every line is followed by vbCrLf, so {"A", "B"} becomes "A" CRLF "B"
                        ' CRLF, with a trailing break.
                        For intJ = 0 To strNote.Length - 1
                            strCurString = strCurString & strNote(intJ) & vbCrLf
                        Next intJ

                        ' The text box is always created at the same fixed spot, with corners
                        ' (0.1, 0.1) and (0.16, 0.125) on the active sheet, and its rectangular
                        ' border is offset by 0.005.
                        Dim objTxtBox As SolidEdgeFrameworkSupport.TextBox = DirectCast(objSheet.TextBoxes, TextBoxes).AddByTwoPoints(0.1, 0.1, 0, 0.16, 0.125, 0)
                        objTxtBox.BorderType = SolidEdgeFrameworkSupport.TextBorderTypeConstants.igTextBorderRectangle
                        objTxtBox.BorderOffset = 0.005
                        objTxtBox.Text = strCurString

                    Else
                        MessageBox.Show("Sorry, this function is not available for the Solid Edge" & _
                                        " version at this time.", "GearTraxSE", MessageBoxButtons.OK)
                    End If

                Case < 9
                    If AsText = True Then
                        Dim intJ As Short
                        For intJ = 0 To strNote.Length - 1
                            strCurString = strCurString & strNote(intJ) & vbCrLf
                        Next intJ

                        Dim objTxtBox As SolidEdgeFrameworkSupport.TextBox = DirectCast(objSheet.TextBoxes, TextBoxes).AddByTwoPoints(0.1, 0.1, 0, 0.16, 0.125, 0)
                        objTxtBox.BorderType = SolidEdgeFrameworkSupport.TextBorderTypeConstants.igTextBorderRectangle
                        objTxtBox.BorderOffset = 0.005
                        objTxtBox.Text = strCurString
                    Else
                        MessageBox.Show("Sorry, this function is not available for the Solid Edge" & _
                                        " version at this time.", "GearTraxSE", MessageBoxButtons.OK)
                    End If

                Case < 13
                    If AsText = True Then
                        Dim intJ As Short
                        For intJ = 0 To strNote.Length - 1
                            strCurString = strCurString & strNote(intJ) & vbCrLf
                        Next intJ

                        Dim objTxtBox As SolidEdgeFrameworkSupport.TextBox = DirectCast(objSheet.TextBoxes, TextBoxes).AddByTwoPoints(0.1, 0.1, 0, 0.16, 0.125, 0)
                        objTxtBox.BorderType = SolidEdgeFrameworkSupport.TextBorderTypeConstants.igTextBorderRectangle
                        objTxtBox.BorderOffset = 0.005
                        objTxtBox.Text = strCurString
                    Else
                        MessageBox.Show("Sorry, this function is not available for the Solid Edge" & _
                                        " version at this time.", "GearTraxSE", MessageBoxButtons.OK)
                    End If


            End Select


            ' Reached on every path through the Select, including modes that match no Case, so the
            ' saved precision is always restored here.
            objOptions.Decimal_Places = intDecPlcs
        End If

    End Sub

    ''' <summary>
    ''' Places the gear assembly note as a text box on the active sheet, using the same save, Normal
    ''' and restore precision steps as the planet note.
    ''' </summary>
    Public Sub InsertAnnotationsGearAssemblyNote(ByVal AsText As Boolean)
        Dim intDecPlcs As Options.enmDecimalPlaces = objOptions.Decimal_Places

        Dim objActiveAssy As AssyPosition = objActivePosition
        Dim strCurString As String = ""

        If objActiveAssy Is Nothing Then Exit Sub
        ' The note text is built at Normal precision.
        objOptions.Decimal_Places = Options.enmDecimalPlaces.Normal
        Dim strNote() As String = objActiveAssy.GetAssemblyNoteText()
        objOptions.Decimal_Places = intDecPlcs
        ' A note with zero or one line is treated as having no spur component with a gear mate,
        ' and the routine stops before Solid Edge is contacted.
        If strNote.Length <= 1 Then
            MessageBox.Show("The active assembly position does not contain a spur component " & _
                            "with a gear mate.", "GearTraxSE", MessageBoxButtons.OK)
            objOptions.Decimal_Places = intDecPlcs
            Exit Sub
        End If

        objCAD = DirectCast(CadRoutines.GetCAD(), SolidEdgeFramework.Application)
        Dim objDraft As DraftDocument
        Dim objActiveDoc As SolidEdgeDocument = Nothing
        Try
            objActiveDoc = DirectCast(objCAD.ActiveDocument, SolidEdgeDocument)
        Catch Ex As Exception
            Exit Sub
        End Try

        If Not (TypeOf (objActiveDoc) Is DraftDocument) Then
            MsgBox("Active Solid Edge document must be a draft.", MsgBoxStyle.OkOnly)
            Exit Sub
        End If


        objDraft = DirectCast(objActiveDoc, DraftDocument)

        If AsText = True Then

            Dim objSheet As Sheet = objDraft.ActiveSheet
            ' A draft with no active sheet ends the routine silently.
            If objSheet Is Nothing Then Exit Sub

            Dim intJ As Short
            For intJ = 0 To strNote.Length - 1
                strCurString = strCurString & strNote(intJ) & vbCrLf
            Next intJ

            Dim objTxtBox As SolidEdgeFrameworkSupport.TextBox = DirectCast(objSheet.TextBoxes, TextBoxes).AddByTwoPoints(0.1, 0.1, 0, 0.16, 0.125, 0)
            objTxtBox.BorderType = SolidEdgeFrameworkSupport.TextBorderTypeConstants.igTextBorderRectangle
            objTxtBox.BorderOffset = 0.005
            objTxtBox.Text = strCurString

        Else
            MessageBox.Show("Sorry, this function is not available for the Solid Edge" & _
                          " version at this time.", "GearTraxSE", MessageBoxButtons.OK)
        End If

        objOptions.Decimal_Places = intDecPlcs


    End Sub

    ''' <summary>
    ''' Places the spline assembly note as a text box. Unlike the gear and planet notes, it builds
    ''' the text at the current Decimal_Places setting.
    ''' </summary>
    Public Sub InsertAnnotationsSplineAssembly(ByVal AsText As Boolean)
        Dim objActiveAssy As AssyPosition = objActivePosition
        Dim strCurString As String = ""

        If objActiveAssy Is Nothing Then Exit Sub
        Dim strNote() As String = objActiveAssy.GetSplineAssemblyNoteText()
        ' Uses the same one-line threshold and the same spur message as the gear assembly note.
        If strNote.Length <= 1 Then
            MessageBox.Show("The active assembly position does not contain a spur component " & _
                            "with a gear mate.", "GearTraxSE", MessageBoxButtons.OK)
            Exit Sub
        End If

        objCAD = DirectCast(CadRoutines.GetCAD(), SolidEdgeFramework.Application)
        Dim objDraft As DraftDocument
        Dim objActiveDoc As SolidEdgeDocument = Nothing
        Try
            objActiveDoc = DirectCast(objCAD.ActiveDocument, SolidEdgeDocument)
        Catch Ex As Exception
            Exit Sub
        End Try

        If Not (TypeOf (objActiveDoc) Is DraftDocument) Then
            MsgBox("Active Solid Edge document must be a draft.", MsgBoxStyle.OkOnly)
            Exit Sub
        End If


        objDraft = DirectCast(objActiveDoc, DraftDocument)

        If AsText = True Then

            Dim objSheet As Sheet = objDraft.ActiveSheet
            If objSheet Is Nothing Then Exit Sub

            Dim intJ As Short
            For intJ = 0 To strNote.Length - 1
                strCurString = strCurString & strNote(intJ) & vbCrLf
            Next intJ

            Dim objTxtBox As SolidEdgeFrameworkSupport.TextBox = DirectCast(objSheet.TextBoxes, TextBoxes).AddByTwoPoints(0.1, 0.1, 0, 0.16, 0.125, 0)
            objTxtBox.BorderType = SolidEdgeFrameworkSupport.TextBorderTypeConstants.igTextBorderRectangle
            objTxtBox.BorderOffset = 0.005
            objTxtBox.Text = strCurString

        Else
            MessageBox.Show("Sorry, this function is not available for the Solid Edge" & _
                            " version at this time.", "GearTraxSE", MessageBoxButtons.OK)
        End If


    End Sub

    ''' <summary>
    ''' Builds an annotation from the design object that matches myComp's type, then writes the
    ''' linked model's custom property values for it as a text box (AsText) or as a table. myComp is
    ''' used only for its type; the text comes from the matching module-level object.
    ''' </summary>
    Public Sub InsertAnnotations(ByVal AsText As Boolean, ByVal myComp As Object, ByVal blnHelical As Boolean, ByVal blnLegacyGearTrax As Boolean)
        Dim strCurString As String = ""

        objCAD = DirectCast(CadRoutines.GetCAD(), SolidEdgeFramework.Application)
        Dim objDraft As DraftDocument
        Dim objActiveDoc As SolidEdgeDocument = Nothing
        Try
            objActiveDoc = DirectCast(objCAD.ActiveDocument, SolidEdgeDocument)
        Catch Ex As Exception
            Exit Sub
        End Try

        If Not (TypeOf (objActiveDoc) Is DraftDocument) Then
            MsgBox("Active Solid Edge document must be a draft.", MsgBoxStyle.OkOnly)
            Exit Sub
        End If

        objDraft = DirectCast(objActiveDoc, DraftDocument)

        Dim strSEAnno As String = ""

        ' Branch order is the order of the type checks. An ACMEScrewThreadSet, or a type that
        ' matches no branch, leaves strSEAnno empty, so no names are parsed below.
        If TypeOf myComp Is Spur Then
            With objSpurGear
                strSEAnno = .Annotation.CreateAnnotationString(strCurString, blnHelical, .External_Internal_Rack, blnLegacyGearTrax)
            End With
        ElseIf TypeOf myComp Is Bevel Then
            With objBevel01
                strSEAnno = .Annotation.CreateAnnotationString(strCurString)
            End With
        ElseIf TypeOf myComp Is Sprocket Then
            With objSprocket01
                strSEAnno = .Annotation.CreateAnnotationString(strCurString)
            End With
        ElseIf TypeOf myComp Is BeltPulley Then
            With objPulley01
                strSEAnno = .Annotation.CreateAnnotationString(strCurString)
            End With
        ElseIf TypeOf myComp Is GearBelt Then
            With objGearBelt01
                strSEAnno = .Annotation.CreateAnnotationString(strCurString)
            End With
        ElseIf TypeOf myComp Is WormGearSet Then
            With objWorm01
                strSEAnno = .Annotation.CreateAnnotationString(strCurString)
            End With
        ElseIf TypeOf myComp Is SplineExternal Then
            With objSplineEXT
                strSEAnno = .Annotation.CreateAnnotationStringEXT(strCurString, blnLegacyGearTrax)
            End With
        ElseIf TypeOf myComp Is SplineInternal Then
            With objSplineINT
                strSEAnno = .Annotation.CreateAnnotationStringINT(strCurString, blnLegacyGearTrax)
            End With
        ElseIf TypeOf myComp Is ACMEScrewThreadSet Then

        ElseIf TypeOf myComp Is Elliptical Then
            With objEllipticalGear
                strSEAnno = .Annotation.CreateAnnotationString(strCurString)
            End With
        End If

        ' Values come from the first model linked to the draft; a draft with no model link makes
        ' Item(1) throw, and the routine exits silently.
        Dim objModelLink As Object = Nothing
        Try
            objModelLink = objDraft.ModelLinks.Item(1)
        Catch Ex As Exception
            Exit Sub
        End Try
        Dim objCustProps As Object = objModelLink.ModelDocument.Properties("Custom")

        Dim strCurValue As String = ""

        ' Index 0 starts as an empty entry, and every quote pair found adds one more slot, so the
        ' array always holds one more entry than the number of pairs.
        Dim arrValueNames() As String = {""}
        Dim intLastQuote As Short
        ' Position of the final double quote, or 0 when there is none, in which case the loop
        ' below never runs.
        intLastQuote = InStrRev(strSEAnno, """", -1, CompareMethod.Binary)

        Dim i As Short = 0
        Dim x As Short = 0
        Dim j As Short = 0
        Dim strTName As String

        ' x finds the next opening quote after i, and i finds its closing quote. For a "TEETH" b
        ' "PITCH" the quotes are at 3, 9, 13 and 19, so the loop stores TEETH, then PITCH, and
        ' stops when i reaches 20, giving {"", "TEETH", "PITCH"}.
        Do While (i + 1) < intLastQuote
            x = InStr(i + 1, strSEAnno, """", CompareMethod.Binary)
            i = InStr(x + 1, strSEAnno, """", CompareMethod.Binary)
            ' The array grows before the i = 0 check, so an opening quote with no closing quote
            ' still adds a slot that stays empty.
            ReDim Preserve arrValueNames(arrValueNames.Length)
            If i = 0 Then
                Exit Do
            Else
                ' An empty pair of quotes gives a length of 0, which also leaves its slot empty.
                If (i - x) - 1 >= 0 Then
                    strTName = Mid$(strSEAnno, x + 1, (i - x) - 1)
                    If strTName <> "" Then
                        arrValueNames(arrValueNames.Length - 1) = strTName
                    End If
                End If
            End If
            ' Steps past the closing quote so it is not read as the next opening quote.
            i = i + 1
        Loop

        Dim objActiveSheet As Sheet = objDraft.ActiveSheet

        If AsText = True Then
            Dim strCurPropName As String = ""
            ' Each label with its colon is padded to 37 characters, so every value starts at
            ' character 38 of its line.
            Dim intGap As Short = 37
            Dim intS As Short
            For intS = 0 To arrValueNames.Length - 1

                ' A CR separator is added only once the text is longer than 5 characters, so
                ' leading skipped entries add nothing, while later skipped entries still leave a
                ' separator.
                If strCurString.Length > 5 Then strCurString = strCurString & Chr(13)
                Try
                    strCurPropName = arrValueNames(intS)
                    ' Names of two characters or fewer, including the empty slots, are skipped. A
                    ' name with no matching custom property throws, and the catch below drops it.
                    If strCurPropName.Length > 2 Then
                        Dim objCurProp As Object = objCustProps.Item(strCurPropName)
                        Dim objCurValue As String = CStr(objCurProp.Value)
                        strCurString = strCurString & CadCase((strCurPropName & ":").PadRight(intGap)) & objCurValue
                    End If
                Catch ex As Exception
                End Try
            Next intS

            Dim objTxtBox As SolidEdgeFrameworkSupport.TextBox = DirectCast(objActiveSheet.TextBoxes, TextBoxes).AddByTwoPoints(0.1, 0.1, 0, 0.16, 0.125, 0)
            objTxtBox.BorderType = SolidEdgeFrameworkSupport.TextBorderTypeConstants.igTextBorderRectangle
            objTxtBox.BorderOffset = 0.005
            objTxtBox.Text = strCurString


        Else


            ' The new table is taken as the last item of Tables, the one Add just appended.
            objDraft.Tables.Add()

            Dim objTable As SolidEdgeDraft.Table = objDraft.Tables.Item(objDraft.Tables.Count)
            Dim objColCol As SolidEdgeDraft.TableColumns = objTable.Columns
            ' Two columns are added, for the description and the value.
            objColCol.Add(1, True)
            objColCol.Add(1, True)

            Dim objColumn1 As SolidEdgeDraft.TableColumn = objColCol.Item(1)
            Dim objColumn2 As SolidEdgeDraft.TableColumn = objColCol.Item(2)
            objTable.ShowColumnHeader = True
            objColumn1.Header = "DESCRIPTION"
            objColumn2.Header = "VALUE"
            objColumn1.DataAlignment = SolidEdgeFrameworkSupport.TextHorizontalAlignmentConstants.igTextHzAlignLeft
            objColumn2.DataAlignment = SolidEdgeFrameworkSupport.TextHorizontalAlignmentConstants.igTextHzAlignLeft
            Dim strCurPropName As String
            Dim intCurRow As Short = 1

            Dim intTitPlaceStart As Short
            Dim intTitPlaceEnd As Short
            Dim strTitle As String
            Dim str As String
            ' First one row is added for every array entry, including the empty slots.
            For Each str In arrValueNames
                objTable.Rows.Add(1, True)
            Next
            ' intCurRow moves on only after a successful lookup, so filled rows stay packed from
            ' the top. Each failure deletes the last row, so with three entries and one failure
            ' the table ends with two rows.
            For Each strCurPropName In arrValueNames

                Try
                    Dim objCurProp As Object = objCustProps.Item(strCurPropName)
                    Dim objCurValue As String = objCurProp.Value.ToString()

                    'Add data to new table on drawing sheet

                    objTable.Cell(intCurRow, 1).value = strCurPropName
                    objTable.Cell(intCurRow, 2).value = objCurValue

                    intCurRow = intCurRow + 1

                Catch ex As Exception
                    objTable.Rows.Item(objTable.Rows.Count).Delete()
                End Try
            Next
            ' The table is anchored at a fixed origin of (0.1, 0.2) on the sheet.
            objTable.SetOrigin(0.1, 0.2)

            Dim objTableTitles As SolidEdgeDraft.TableTitles = objTable.Titles
            objTable.Margin = 0.001
            ' Adds one title and takes it as item 1 to hold the component name.
            objTable.Titles.Add()
            Dim objTt As SolidEdgeDraft.TableTitle = objTableTitles.Item(1)

            ' The title uses objActiveComponent, not myComp, and keeps the text after the first
            ' dot of the full type name. For "Ns.Spur" the dot is at 3 and the length is 7, so
            ' Right takes 4 characters to give "SPUR DATA"; for "A.B.Spur" it gives "B.SPUR DATA".
            intTitPlaceStart = InStr(objActiveComponent.GetType.ToString, ".", CompareMethod.Binary)
            intTitPlaceEnd = objActiveComponent.GetType.ToString.Length
            strTitle = Right(objActiveComponent.GetType.ToString, intTitPlaceEnd - intTitPlaceStart)

            objTt.Value = strTitle.ToUpper & " DATA"
            objTt.Position = SolidEdgeDraft.TitlePosition.seTitlePositionCenter

        End If
    End Sub


    ''' <summary>
    ''' Returns True only when objIN is one of the ten annotation classes tested; any other object,
    ''' or Nothing, falls through every test to False.
    ''' </summary>
    Public Function AnnotationType(ByVal objIN As Object) As Boolean
        If Not TypeOf objIN Is AnnotationBeltPulley Then
            If Not TypeOf objIN Is AnnotationBevel Then
                If Not TypeOf objIN Is AnnotationGearBelt Then
                    If Not TypeOf objIN Is AnnotationSplineExternal Then
                        If Not TypeOf objIN Is AnnotationSplineInternal Then
                            If Not TypeOf objIN Is AnnotationSprocket Then
                                If Not TypeOf objIN Is AnnotationSpur Then
                                    If Not TypeOf objIN Is AnnotationWorm Then
                                        If Not TypeOf objIN Is AnnotationACME Then
                                            If Not TypeOf objIN Is AnnotationElliptical Then
                                                Return False
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Returns 0 for any argument, and its objCAD parameter hides the module-level objCAD inside
    ''' this function.
    ''' </summary>
    Public Function swRevisionNumber(ByVal objCAD As Object) As Integer
        Return 0
    End Function

    Private Sub dummy()
    End Sub

    Public Enum swUserPreferenceStringValue_e As Integer
        swDefaultTemplatePart = 8
    End Enum

End Module
