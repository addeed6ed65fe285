<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmWormInspection
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmWormInspection))
        Me.boxWormMeasurementOver3Pins = New System.Windows.Forms.GroupBox()
        Me.btnResetMOW = New System.Windows.Forms.Button()
        Me.txtMOWOver3Pins = New System.Windows.Forms.TextBox()
        Me.lblOverPins = New System.Windows.Forms.Label()
        Me.txtMOWPinDiameter = New System.Windows.Forms.TextBox()
        Me.lblPinDiameter = New System.Windows.Forms.Label()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.boxWormMeasurementOver3Pins.SuspendLayout()
        Me.SuspendLayout()
        '
        'boxWormMeasurementOver3Pins
        '
        resources.ApplyResources(Me.boxWormMeasurementOver3Pins, "boxWormMeasurementOver3Pins")
        Me.boxWormMeasurementOver3Pins.Controls.Add(Me.btnResetMOW)
        Me.boxWormMeasurementOver3Pins.Controls.Add(Me.txtMOWOver3Pins)
        Me.boxWormMeasurementOver3Pins.Controls.Add(Me.lblOverPins)
        Me.boxWormMeasurementOver3Pins.Controls.Add(Me.txtMOWPinDiameter)
        Me.boxWormMeasurementOver3Pins.Controls.Add(Me.lblPinDiameter)
        Me.boxWormMeasurementOver3Pins.Name = "boxWormMeasurementOver3Pins"
        Me.boxWormMeasurementOver3Pins.TabStop = False
        Me.ToolTip1.SetToolTip(Me.boxWormMeasurementOver3Pins, resources.GetString("boxWormMeasurementOver3Pins.ToolTip"))
        '
        'btnResetMOW
        '
        resources.ApplyResources(Me.btnResetMOW, "btnResetMOW")
        Me.btnResetMOW.Name = "btnResetMOW"
        Me.ToolTip1.SetToolTip(Me.btnResetMOW, resources.GetString("btnResetMOW.ToolTip"))
        Me.btnResetMOW.UseVisualStyleBackColor = True
        '
        'txtMOWOver3Pins
        '
        resources.ApplyResources(Me.txtMOWOver3Pins, "txtMOWOver3Pins")
        Me.txtMOWOver3Pins.Name = "txtMOWOver3Pins"
        Me.txtMOWOver3Pins.ReadOnly = True
        Me.ToolTip1.SetToolTip(Me.txtMOWOver3Pins, resources.GetString("txtMOWOver3Pins.ToolTip"))
        '
        'lblOverPins
        '
        resources.ApplyResources(Me.lblOverPins, "lblOverPins")
        Me.lblOverPins.Name = "lblOverPins"
        Me.ToolTip1.SetToolTip(Me.lblOverPins, resources.GetString("lblOverPins.ToolTip"))
        '
        'txtMOWPinDiameter
        '
        resources.ApplyResources(Me.txtMOWPinDiameter, "txtMOWPinDiameter")
        Me.txtMOWPinDiameter.Name = "txtMOWPinDiameter"
        Me.ToolTip1.SetToolTip(Me.txtMOWPinDiameter, resources.GetString("txtMOWPinDiameter.ToolTip"))
        '
        'lblPinDiameter
        '
        resources.ApplyResources(Me.lblPinDiameter, "lblPinDiameter")
        Me.lblPinDiameter.Name = "lblPinDiameter"
        Me.ToolTip1.SetToolTip(Me.lblPinDiameter, resources.GetString("lblPinDiameter.ToolTip"))
        '
        'btnClose
        '
        resources.ApplyResources(Me.btnClose, "btnClose")
        Me.btnClose.Name = "btnClose"
        Me.ToolTip1.SetToolTip(Me.btnClose, resources.GetString("btnClose.ToolTip"))
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'frmWormInspection
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.boxWormMeasurementOver3Pins)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmWormInspection"
        Me.ToolTip1.SetToolTip(Me, resources.GetString("$this.ToolTip"))
        Me.boxWormMeasurementOver3Pins.ResumeLayout(False)
        Me.boxWormMeasurementOver3Pins.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents boxWormMeasurementOver3Pins As System.Windows.Forms.GroupBox
    Friend WithEvents txtMOWOver3Pins As System.Windows.Forms.TextBox
    Friend WithEvents lblOverPins As System.Windows.Forms.Label
    Friend WithEvents txtMOWPinDiameter As System.Windows.Forms.TextBox
    Friend WithEvents lblPinDiameter As System.Windows.Forms.Label
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnResetMOW As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
End Class
