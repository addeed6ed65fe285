<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmGearTrax
    Inherits System.Windows.Forms.Form

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.mnuCreate = New System.Windows.Forms.ToolStripMenuItem("&Create")
        Me.mnuCreateActive = New System.Windows.Forms.ToolStripMenuItem("Active &part")
        Me.mnuCreateTooth = New System.Windows.Forms.ToolStripMenuItem("&Tooth sketch")
        Me.mnuCreateAll = New System.Windows.Forms.ToolStripMenuItem("&Models and assembly")
        Me.mnuTools = New System.Windows.Forms.ToolStripMenuItem("&Tools")
        Me.mnuEditModels = New System.Windows.Forms.ToolStripMenuItem("&Edit CAD models...")
        Me.mnuTolerance = New System.Windows.Forms.ToolStripMenuItem("&Tolerances...")
        Me.mnuWormInspection = New System.Windows.Forms.ToolStripMenuItem("&Worm inspection...")
        Me.mnuDXF = New System.Windows.Forms.ToolStripMenuItem("&DXF")
        Me.mnuDxfTeeth = New System.Windows.Forms.ToolStripMenuItem("All &teeth...")
        Me.mnuDxfSketch = New System.Windows.Forms.ToolStripMenuItem("Tooth &sketch...")
        Me.mnuNotes = New System.Windows.Forms.ToolStripMenuItem("&Notes")
        Me.mnuNoteComponent = New System.Windows.Forms.ToolStripMenuItem("&Component note")
        Me.mnuNoteGear = New System.Windows.Forms.ToolStripMenuItem("&Gear assembly note")
        Me.mnuNotePlanet = New System.Windows.Forms.ToolStripMenuItem("&Planet assembly note")
        Me.mnuNoteSpline = New System.Windows.Forms.ToolStripMenuItem("&Spline assembly note")
        Me.lstComponents = New System.Windows.Forms.ListBox()
        Me.grdComponent = New System.Windows.Forms.PropertyGrid()
        Me.picScreen = New System.Windows.Forms.PictureBox()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.lblStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.mnuCreate.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuCreateActive, Me.mnuCreateTooth, Me.mnuCreateAll})
        Me.mnuTools.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuEditModels, Me.mnuTolerance, Me.mnuWormInspection})
        Me.mnuDXF.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuDxfTeeth, Me.mnuDxfSketch})
        Me.mnuNotes.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuNoteComponent, Me.mnuNoteGear, Me.mnuNotePlanet, Me.mnuNoteSpline})
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuCreate, Me.mnuTools, Me.mnuDXF, Me.mnuNotes})
        Me.lstComponents.Location = New System.Drawing.Point(8, 32)
        Me.lstComponents.Size = New System.Drawing.Size(200, 420)
        Me.lstComponents.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left
        Me.grdComponent.Location = New System.Drawing.Point(216, 32)
        Me.grdComponent.Size = New System.Drawing.Size(420, 420)
        Me.grdComponent.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        Me.picScreen.Location = New System.Drawing.Point(644, 32)
        Me.picScreen.Size = New System.Drawing.Size(140, 140)
        Me.picScreen.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        Me.StatusStrip1.Items.Add(Me.lblStatus)
        Me.lblStatus.Text = "Ready"
        Me.ClientSize = New System.Drawing.Size(792, 484)
        Me.Controls.Add(Me.lstComponents)
        Me.Controls.Add(Me.grdComponent)
        Me.Controls.Add(Me.picScreen)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Text = "GearTraxSE"
    End Sub

    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuCreate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCreateActive As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCreateTooth As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCreateAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTools As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEditModels As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTolerance As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuWormInspection As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDXF As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDxfTeeth As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDxfSketch As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuNotes As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuNoteComponent As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuNoteGear As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuNotePlanet As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuNoteSpline As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lstComponents As System.Windows.Forms.ListBox
    Friend WithEvents grdComponent As System.Windows.Forms.PropertyGrid
    Friend WithEvents picScreen As System.Windows.Forms.PictureBox
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents lblStatus As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
End Class
