''' <summary>
''' The main window: the components in a list, the one picked (or the options) in a property grid,
''' and a menu with each job the program offers on the active component.
''' </summary>
Public Class frmGearTrax
    ''' <summary>True while a CAD model is being built.</summary>
    Public blnCreatingModel As Boolean

    Private Const strOptionsItem As String = "Options"

    Private Sub frmGearTrax_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        For Each objC As Object In colGears
            lstComponents.Items.Add(objC.strName)
        Next
        lstComponents.Items.Add(strOptionsItem)
        lstComponents.SelectedIndex = 0
    End Sub

    ''' <summary>Shows strText in the status line at once.</summary>
    Public Sub DrawStatusText(ByVal strText As String)
        lblStatus.Text = strText
        StatusStrip1.Refresh()
    End Sub

    Public Sub EnableGearTrax(ByVal blnEnable As Boolean)
        Me.Enabled = blnEnable
    End Sub

    Private Sub lstComponents_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstComponents.SelectedIndexChanged
        If lstComponents.SelectedIndex < 0 Then Exit Sub
        If lstComponents.SelectedIndex < colGears.Count Then
            objActiveComponent = colGears(lstComponents.SelectedIndex + 1)
            objActivePosition = PositionOf(objActiveComponent)
            grdComponent.SelectedObject = objActiveComponent
        Else
            objActiveComponent = Nothing
            objActivePosition = Nothing
            grdComponent.SelectedObject = objOptions
        End If
    End Sub

    Private Sub grdComponent_PropertyValueChanged(s As Object, e As PropertyValueChangedEventArgs) Handles grdComponent.PropertyValueChanged
        RecalculateALL()
        grdComponent.Refresh()
    End Sub

    ''' <summary>False, with a message, when no component is active.</summary>
    Private Function HaveComponent() As Boolean
        If ComponentActive() = ComponentActiveType.ComponentActive Then Return True
        MessageBox.Show("Select a component in the list first.", "GearTraxSE", MessageBoxButtons.OK)
        Return False
    End Function

    Private Sub mnuCreateActive_Click(sender As Object, e As EventArgs) Handles mnuCreateActive.Click
        If HaveComponent() Then CreateActiveComponent(objActiveComponent, objActivePosition, objActiveComponent.strName)
    End Sub

    Private Sub mnuCreateTooth_Click(sender As Object, e As EventArgs) Handles mnuCreateTooth.Click
        If HaveComponent() Then CreateToothOnly(objActivePosition)
    End Sub

    Private Sub mnuCreateAll_Click(sender As Object, e As EventArgs) Handles mnuCreateAll.Click
        CreateAll(m_strCadFileLocation, "GearTraxAssembly")
    End Sub

    Private Sub mnuEditModels_Click(sender As Object, e As EventArgs) Handles mnuEditModels.Click
        If HaveComponent() Then My.Forms.frmCadEditModels.Show()
    End Sub

    Private Sub mnuTolerance_Click(sender As Object, e As EventArgs) Handles mnuTolerance.Click
        My.Forms.frmToleranceANSI.Show()
    End Sub

    Private Sub mnuWormInspection_Click(sender As Object, e As EventArgs) Handles mnuWormInspection.Click
        My.Forms.frmWormInspection.Show()
    End Sub

    Private Sub mnuDxfTeeth_Click(sender As Object, e As EventArgs) Handles mnuDxfTeeth.Click
        If HaveComponent() Then DrawTeethDXF(objActiveComponent.PartCAD(objActivePosition, False).SketchExtrudeTooth.SketchCI, objActiveComponent.intNumberOfTeeth)
    End Sub

    Private Sub mnuDxfSketch_Click(sender As Object, e As EventArgs) Handles mnuDxfSketch.Click
        If HaveComponent() Then DrawSketchDXF(objActiveComponent.PartCAD(objActivePosition, False).SketchExtrudeTooth.SketchCI)
    End Sub

    Private Sub mnuNoteComponent_Click(sender As Object, e As EventArgs) Handles mnuNoteComponent.Click
        If HaveComponent() Then
            Dim blnHelical As Boolean = TypeOf objActiveComponent Is Spur AndAlso objActiveComponent.dblHelicalAngle <> 0
            InsertAnnotations(True, objActiveComponent, blnHelical, False)
        End If
    End Sub

    Private Sub mnuNoteGear_Click(sender As Object, e As EventArgs) Handles mnuNoteGear.Click
        If HaveComponent() Then InsertAnnotationsGearAssemblyNote(True)
    End Sub

    Private Sub mnuNotePlanet_Click(sender As Object, e As EventArgs) Handles mnuNotePlanet.Click
        If HaveComponent() Then InsertAnnotationsPlanetAssemblyNote(True)
    End Sub

    Private Sub mnuNoteSpline_Click(sender As Object, e As EventArgs) Handles mnuNoteSpline.Click
        If HaveComponent() Then InsertAnnotationsSplineAssembly(True)
    End Sub
End Class
