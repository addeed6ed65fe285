Imports System.Text.RegularExpressions
Imports System.Windows.Forms

''' <summary>Update CAD on the edit screen changes the active part's model, as Tools > Edit CAD models runs it.</summary>
Public Class EditModelsTests
    Private Shared Function Saved(ByVal objDoc As Object) As String
        Dim strFile As String = NewPath("part.txt")
        objDoc.SaveAs(strFile)
        Return File.ReadAllText(strFile)
    End Function

    ' The elements of the named sketch (numbers left out, the axis of revolution on x = 0 too), sorted.
    Private Shared Function Shape(ByVal s As String, ByVal strSketch As String) As String
        Dim blk As String = Regex.Match(s, "Sketch \d+ """ & Regex.Escape(strSketch) & """ on[^\n]*\n((?:  [^\n]*\n)*)").Groups(1).Value
        Return String.Join("|", Regex.Matches(blk, "(?m)^  [A-Za-z0-9]+2d \d+ (.*)$").Cast(Of Match).Select(Function(m) m.Groups(1).Value.Trim).
            Where(Function(e) Not e.StartsWith("(0, ") OrElse Not e.Contains(" - (0, ")).OrderBy(Function(e) e))
    End Function

    ' Builds objBuilt's part and leaves it active, opens the screen on objC, runs change and presses Update CAD.
    ' Returns the part's listing before and after, and what the screen said.
    Private Shared Function Update(ByVal objBuilt As Object, ByVal objC As Object, ByVal change As Action, ByRef colSaid As List(Of String)) As String()
        Dim frm As New frmCadEditModels
        Try
            Assert.True(CreatePartInCad(objBuilt, Nothing, "", 0))
            Dim objPart As Object = GetCAD().ActiveDocument, strBefore As String = Saved(objPart)
            objActiveComponent = objC
            frm.Show()
            change()
            colSaid = Answering("", DialogResult.OK, Sub() frm.btnUpdateCAD.PerformClick())
            Return {strBefore, Saved(objPart)}
        Finally
            objActiveComponent = Nothing
            frm.Dispose()
        End Try
    End Function

    ' Each kind the screen updates: the part built with strInput = dblFrom, then Update CAD with dblTo gives
    ' the part that dblTo builds: its sketches, pattern and properties.
    <Theory>
    <InlineData("Pinion", "intNumberOfTeeth", 19, 26)>
    <InlineData("Gear", "intNumberOfTeeth", 40, 33)>
    <InlineData("Bevel Pinion", "intNumberOfTeeth", 18, 22)>
    <InlineData("Bevel Gear", "intNumberOfTeeth", 240, 300)>
    <InlineData("Sprocket", "intNumberOfTeeth", 20, 26)>
    <InlineData("Belt Pulley", "dblPitchDiameter", 4, 5)>
    <InlineData("Timing Pulley", "intNumberOfTeeth", 24, 30)>
    <InlineData("External Spline", "Number_of_Teeth", 24, 30)>
    <InlineData("Internal Spline", "Number_of_Teeth", 24, 30)>
    Public Sub UpdateCadRedrawsThePartAsTheNewInputBuildsIt(ByVal strName As String, ByVal strInput As String, ByVal dblFrom As Double, ByVal dblTo As Double)
        Dim objC As Object = colGears.Cast(Of Object).First(Function(c) c.strName = strName)
        Dim dblSaved As Double = CallByName(objC, strInput, CallType.Get)
        ' The gear is made helical.
        If objC Is objSpurGear Then objSpurGear.dblHelicalAngle = 15
        Try
            CallByName(objC, strInput, CallType.Let, dblFrom)
            Dim colSaid As List(Of String) = Nothing
            Dim s() As String = Update(objC, objC, Sub() CallByName(objC, strInput, CallType.Let, dblTo), colSaid)
            Assert.Empty(colSaid)
            Dim strNew As String = PartListing(objC)
            Assert.NotEqual(Shape(s(0), "SketchRevolve" & strName), Shape(s(1), "SketchRevolve" & strName))
            For Each m As Match In Regex.Matches(strNew, "(?m)^Sketch \d+ ""([^""]+)""")
                Assert.Equal(Shape(strNew, m.Groups(1).Value), Shape(s(1), m.Groups(1).Value))
            Next
            ' The features and planes too (the bevel's loft keeps the start points it was made with).
            For Each m As Match In Regex.Matches(strNew, "(?m)^(Feature (?!.*LoftedCutout)|RefPlane ).*$")
                Assert.Contains(m.Value, s(1))
            Next
            Dim strPattern As String = "Pattern ""Pattern" & strName & """ .* (circular .*)"
            Assert.Equal(Regex.Match(strNew, strPattern).Groups(1).Value, Regex.Match(s(1), strPattern).Groups(1).Value)
            If strInput <> "dblPitchDiameter" Then Assert.Matches(strPattern.Replace("(circular ", "(circular count=" & dblTo & " "), s(1))
            For Each strProp As String In strNew.Substring(strNew.IndexOf("Properties """)).Split(vbLf).Except(s(0).Split(vbLf))
                Assert.Contains(vbLf & strProp & vbLf, s(1))
            Next
        Finally
            CallByName(objC, strInput, CallType.Let, dblSaved)
            objSpurGear.dblHelicalAngle = 0
        End Try
    End Sub

    <Fact>
    Public Sub ReloadGivesTheSplineBackItsSavedTeeth()
        Dim frm As New frmCadEditModels
        Try
            objActiveComponent = objSplineINT
            frm.Show()
            objSplineINT.Number_of_Teeth = 30
            frm.btnReload.PerformClick()
            Assert.Equal(24, objSplineINT.Number_of_Teeth)
        Finally
            objSplineINT.Number_of_Teeth = 24
            objActiveComponent = Nothing
            frm.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub PartBuiltForAnotherComponentIsNamedMissingAndLeftAlone()
        Dim colSaid As List(Of String) = Nothing
        Dim s() As String = Update(objSpurPinion, objSpurGear, Sub() objSpurGear.intNumberOfTeeth = 41, colSaid)
        objSpurGear.intNumberOfTeeth = 40
        Assert.Contains("SketchRevolveGear was not found", colSaid.Single)
        Assert.Equal(s(0).Substring(s(0).IndexOf(vbLf)), s(1).Substring(s(1).IndexOf(vbLf)))
    End Sub
End Class
