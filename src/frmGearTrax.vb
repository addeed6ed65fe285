''' <summary>
''' The main window: the components in a list, the one picked (or the options) in a property grid,
''' and a menu with each job the program offers on the active component.
''' </summary>
Public Class frmGearTrax
    ''' <summary>True while a CAD model is being built.</summary>
    Public blnCreatingModel As Boolean

    ''' <summary>
    ''' The selection handler never compares against this text; any list index at or past
    ''' colGears.Count shows the options, so this entry must stay last.
    ''' </summary>
    Private Const strOptionsItem As String = "Options"

    ''' <summary>
    ''' The list is filled in collection order, so list index i maps to colGears item i + 1. Setting
    ''' SelectedIndex to 0 raises SelectedIndexChanged, which picks the first component, or the
    ''' options when colGears is empty.
    ''' </summary>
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
        ' Refreshing repaints the strip straight away instead of waiting for the message loop,
        ' which a long job on the UI thread would not reach.
        StatusStrip1.Refresh()
    End Sub

    Public Sub EnableGearTrax(ByVal blnEnable As Boolean)
        Me.Enabled = blnEnable
    End Sub

    Private Sub lstComponents_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstComponents.SelectedIndexChanged
        ' SelectedIndex is -1 when nothing is selected; the active component and the grid are then
        ' left as they were.
        If lstComponents.SelectedIndex < 0 Then Exit Sub
        If lstComponents.SelectedIndex < colGears.Count Then
            ' The list is 0-based and the collection 1-based, so list entry 2 reads colGears(3).
            objActiveComponent = colGears(lstComponents.SelectedIndex + 1)
            ' The position is looked up with the component, so the PartCAD and create calls below
            ' always get a matching pair.
            objActivePosition = PositionOf(objActiveComponent)
            grdComponent.SelectedObject = objActiveComponent
        Else
            ' With both cleared, the paint handler leaves the box blank.
            objActiveComponent = Nothing
            objActivePosition = Nothing
            grdComponent.SelectedObject = objOptions
        End If
        ' Forces picScreen_Paint to redraw for the new selection.
        picScreen.Refresh()
    End Sub

    ''' <summary>
    ''' Paints the active component's tooth sketch (the one the DXF export writes), turned round the centre
    ''' once per tooth that the part patterns, as DrawTeethDXF turns it, scaled to fit the box. Blank with the
    ''' options picked, for the ACME set (no PartCAD) and for the kinds without that sketch.
    ''' </summary>
    Private Sub picScreen_Paint(sender As Object, e As PaintEventArgs) Handles picScreen.Paint
        If objActiveComponent Is Nothing OrElse TypeOf objActiveComponent Is ACMEScrewThreadSet Then Exit Sub
        Dim sk As PartFeaturesALL = objActiveComponent.PartCAD(objActivePosition, False)
        Dim colEntities As Collection = sk.SketchExtrudeTooth.SketchCI.Entities
        ' Nothing is drawn when the sketch has no entity collection.
        If colEntities Is Nothing Then Exit Sub
        Dim colPaths As New List(Of PointF())
        For Each objEntity As Object In colEntities
            If TypeOf objEntity Is LineCI Then
                colPaths.Add({New PointF(objEntity.Xs, objEntity.Ys), New PointF(objEntity.Xe, objEntity.Ye)})
            ElseIf TypeOf objEntity Is ArcByCSECI Then
                ' DXF arcs run counterclockwise from start to end; Direction 1 is that way, else the other.
                Dim dblR As Double = Math.Sqrt((objEntity.Xs - objEntity.Xc) ^ 2 + (objEntity.Ys - objEntity.Yc) ^ 2)
                ' Atan2 returns angles in (-π, π], so the raw sweep lies in (-2π, 2π). For
                ' example, a start at 170° and an end at -170° give -340°. Direction 1 turns that
                ' into +20°; any other direction keeps -340°. Equal start and end points give a
                ' full circle either way.
                Dim dblA0 As Double = Math.Atan2(objEntity.Ys - objEntity.Yc, objEntity.Xs - objEntity.Xc)
                Dim dblSweep As Double = Math.Atan2(objEntity.Ye - objEntity.Yc, objEntity.Xe - objEntity.Xc) - dblA0
                If objEntity.Direction = 1 Then
                    If dblSweep <= 0 Then dblSweep += 2 * Math.PI
                ElseIf dblSweep >= 0 Then
                    dblSweep -= 2 * Math.PI
                End If
                ' Each arc becomes 8 chords through 9 points, from i = 0 (the start) to i = 8 (the
                ' end).
                colPaths.Add(Enumerable.Range(0, 9).Select(Function(i) New PointF(objEntity.Xc + dblR * Math.Cos(dblA0 + dblSweep * i / 8),
                                                                                  objEntity.Yc + dblR * Math.Sin(dblA0 + dblSweep * i / 8))).ToArray)
            End If
        Next
        ' This is the largest distance of any point from the origin. DefaultIfEmpty(0) stops Max
        ' from throwing when there are no lines or arcs.
        Dim sngMax As Single = colPaths.SelectMany(Function(p) p).Select(Function(p) CSng(Math.Sqrt(p.X * p.X + p.Y * p.Y))).DefaultIfEmpty(0).Max
        ' The value is zero with no points, or with every point at the origin; exiting here avoids
        ' a division by zero.
        If sngMax = 0 Then Exit Sub
        ' The largest radius is fitted into half the shorter side, less 2 pixels. For example, a
        ' 200×150 box and sngMax 50 give (75 − 2) / 50 = 1.46 pixels per unit.
        Dim sngScale As Single = (Math.Min(picScreen.Width, picScreen.Height) / 2 - 2) / sngMax
        e.Graphics.TranslateTransform(picScreen.Width / 2, picScreen.Height / 2)
        ' The negative Y scale flips the screen axis, so the sketch's Y points up.
        e.Graphics.ScaleTransform(sngScale, -sngScale)
        ' A width of 0 draws one pixel wide whatever the scale transform.
        Using penTooth As New Pen(Color.Black, 0)
            ' At least one copy is drawn, even when the pattern count is zero or negative.
            Dim intCopies As Integer = Math.Max(1, sk.Pattern.TeethToPattern)
            For intTooth As Integer = 1 To intCopies
                For Each pts As PointF() In colPaths
                    e.Graphics.DrawLines(penTooth, pts)
                Next
                ' Rotations accumulate about the sketch origin, now at the box centre. With 24
                ' copies, each one turns a further 15°.
                e.Graphics.RotateTransform(360 / intCopies)
            Next
        End Using
    End Sub

    Private Sub grdComponent_PropertyValueChanged(s As Object, e As PropertyValueChangedEventArgs) Handles grdComponent.PropertyValueChanged
        ' Every edit recalculates all components, then the grid is refreshed so that changed
        ' derived values show.
        RecalculateALL()
        grdComponent.Refresh()
        picScreen.Refresh()
    End Sub

    ''' <summary>False, with a message, when no component is active.</summary>
    Private Function HaveComponent() As Boolean
        ' Menu jobs that need a component call this first and do nothing once the message is
        ' shown.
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
        ' Passes the component's tooth count together with the tooth sketch.
        If HaveComponent() Then DrawTeethDXF(objActiveComponent.PartCAD(objActivePosition, False).SketchExtrudeTooth.SketchCI, objActiveComponent.intNumberOfTeeth)
    End Sub

    Private Sub mnuDxfSketch_Click(sender As Object, e As EventArgs) Handles mnuDxfSketch.Click
        If HaveComponent() Then DrawSketchDXF(objActiveComponent.PartCAD(objActivePosition, False).SketchExtrudeTooth.SketchCI)
    End Sub

    Private Sub mnuNoteComponent_Click(sender As Object, e As EventArgs) Handles mnuNoteComponent.Click
        If HaveComponent() Then
            ' AndAlso reads dblHelicalAngle only on a Spur. Any other kind, or a zero angle,
            ' passes False.
            Dim blnHelical As Boolean = TypeOf objActiveComponent Is Spur AndAlso objActiveComponent.dblHelicalAngle <> 0
            InsertAnnotations(True, objActiveComponent, blnHelical, False)
        End If
    End Sub

    Private Sub mnuNoteGear_Click(sender As Object, e As EventArgs) Handles mnuNoteGear.Click
        ' This assembly note takes no component argument; the check only requires one to be
        ' picked.
        If HaveComponent() Then InsertAnnotationsGearAssemblyNote(True)
    End Sub

    Private Sub mnuNotePlanet_Click(sender As Object, e As EventArgs) Handles mnuNotePlanet.Click
        If HaveComponent() Then InsertAnnotationsPlanetAssemblyNote(True)
    End Sub

    Private Sub mnuNoteSpline_Click(sender As Object, e As EventArgs) Handles mnuNoteSpline.Click
        If HaveComponent() Then InsertAnnotationsSplineAssembly(True)
    End Sub
End Class
