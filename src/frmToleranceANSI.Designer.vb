<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmToleranceANSI
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmToleranceANSI))
        Me.boxANSIAGMA20151A01 = New System.Windows.Forms.GroupBox()
        Me.txtSingleFlankDeviationTol = New System.Windows.Forms.TextBox()
        Me.txtSingleFlankCompTolTotal = New System.Windows.Forms.TextBox()
        Me.txtSingleFlankCompTolT2T = New System.Windows.Forms.TextBox()
        Me.txtProfileToleranceTotal = New System.Windows.Forms.TextBox()
        Me.lblSingleFlankDeviationTol = New System.Windows.Forms.Label()
        Me.lblSingleFlankCompTolTotal = New System.Windows.Forms.Label()
        Me.lblSingleFlankCompTolT2T = New System.Windows.Forms.Label()
        Me.lblProfileToleranceTotal = New System.Windows.Forms.Label()
        Me.txtProfileSlopeTolerance = New System.Windows.Forms.TextBox()
        Me.txtProfileFormTolerance = New System.Windows.Forms.TextBox()
        Me.txtHelixToleranceTotal = New System.Windows.Forms.TextBox()
        Me.txtHelixSlopeTolerance = New System.Windows.Forms.TextBox()
        Me.txtHelixFormTolerance = New System.Windows.Forms.TextBox()
        Me.txtDiameterTolerance = New System.Windows.Forms.TextBox()
        Me.txtCumuPitchDeviationTol = New System.Windows.Forms.TextBox()
        Me.lblProfileSlopeTolerance = New System.Windows.Forms.Label()
        Me.lblProfileFormTolerance = New System.Windows.Forms.Label()
        Me.lblHelixToleranceTotal = New System.Windows.Forms.Label()
        Me.lblHelixSlopeTolerance = New System.Windows.Forms.Label()
        Me.lblHelixFormTolerance = New System.Windows.Forms.Label()
        Me.lblDiameterTolerance = New System.Windows.Forms.Label()
        Me.lblCumuPitchDeviationTol = New System.Windows.Forms.Label()
        Me.boxANSIAGMA2000A88 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cboToothThicknessToleranceCode = New System.Windows.Forms.ComboBox()
        Me.txtToleranceToothThickness = New System.Windows.Forms.TextBox()
        Me.txtToothToToothComposite = New System.Windows.Forms.TextBox()
        Me.txtTotalComposite = New System.Windows.Forms.TextBox()
        Me.txtToothAlignment = New System.Windows.Forms.TextBox()
        Me.txtProfile = New System.Windows.Forms.TextBox()
        Me.txtPitchVariation = New System.Windows.Forms.TextBox()
        Me.txtRadialRunout = New System.Windows.Forms.TextBox()
        Me.lblToleranceToothThickness = New System.Windows.Forms.Label()
        Me.lblToothtoToothComposite = New System.Windows.Forms.Label()
        Me.lblTotalComposite = New System.Windows.Forms.Label()
        Me.lblToothAlignment = New System.Windows.Forms.Label()
        Me.lblProfile = New System.Windows.Forms.Label()
        Me.lblPitchVariation = New System.Windows.Forms.Label()
        Me.lblRadialRunout = New System.Windows.Forms.Label()
        Me.boxTolerancesANSIAGMA = New System.Windows.Forms.GroupBox()
        Me.radGear = New System.Windows.Forms.RadioButton()
        Me.radPinion = New System.Windows.Forms.RadioButton()
        Me.cboAGMAClass = New System.Windows.Forms.ComboBox()
        Me.btnClipboard = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.boxANSIAGMA20151A01.SuspendLayout()
        Me.boxANSIAGMA2000A88.SuspendLayout()
        Me.boxTolerancesANSIAGMA.SuspendLayout()
        Me.SuspendLayout()
        '
        'boxANSIAGMA20151A01
        '
        Me.boxANSIAGMA20151A01.Controls.Add(Me.txtSingleFlankDeviationTol)
        Me.boxANSIAGMA20151A01.Controls.Add(Me.txtSingleFlankCompTolTotal)
        Me.boxANSIAGMA20151A01.Controls.Add(Me.txtSingleFlankCompTolT2T)
        Me.boxANSIAGMA20151A01.Controls.Add(Me.txtProfileToleranceTotal)
        Me.boxANSIAGMA20151A01.Controls.Add(Me.lblSingleFlankDeviationTol)
        Me.boxANSIAGMA20151A01.Controls.Add(Me.lblSingleFlankCompTolTotal)
        Me.boxANSIAGMA20151A01.Controls.Add(Me.lblSingleFlankCompTolT2T)
        Me.boxANSIAGMA20151A01.Controls.Add(Me.lblProfileToleranceTotal)
        Me.boxANSIAGMA20151A01.Controls.Add(Me.txtProfileSlopeTolerance)
        Me.boxANSIAGMA20151A01.Controls.Add(Me.txtProfileFormTolerance)
        Me.boxANSIAGMA20151A01.Controls.Add(Me.txtHelixToleranceTotal)
        Me.boxANSIAGMA20151A01.Controls.Add(Me.txtHelixSlopeTolerance)
        Me.boxANSIAGMA20151A01.Controls.Add(Me.txtHelixFormTolerance)
        Me.boxANSIAGMA20151A01.Controls.Add(Me.txtDiameterTolerance)
        Me.boxANSIAGMA20151A01.Controls.Add(Me.txtCumuPitchDeviationTol)
        Me.boxANSIAGMA20151A01.Controls.Add(Me.lblProfileSlopeTolerance)
        Me.boxANSIAGMA20151A01.Controls.Add(Me.lblProfileFormTolerance)
        Me.boxANSIAGMA20151A01.Controls.Add(Me.lblHelixToleranceTotal)
        Me.boxANSIAGMA20151A01.Controls.Add(Me.lblHelixSlopeTolerance)
        Me.boxANSIAGMA20151A01.Controls.Add(Me.lblHelixFormTolerance)
        Me.boxANSIAGMA20151A01.Controls.Add(Me.lblDiameterTolerance)
        Me.boxANSIAGMA20151A01.Controls.Add(Me.lblCumuPitchDeviationTol)
        resources.ApplyResources(Me.boxANSIAGMA20151A01, "boxANSIAGMA20151A01")
        Me.boxANSIAGMA20151A01.Name = "boxANSIAGMA20151A01"
        Me.boxANSIAGMA20151A01.TabStop = False
        '
        'txtSingleFlankDeviationTol
        '
        resources.ApplyResources(Me.txtSingleFlankDeviationTol, "txtSingleFlankDeviationTol")
        Me.txtSingleFlankDeviationTol.Name = "txtSingleFlankDeviationTol"
        Me.txtSingleFlankDeviationTol.ReadOnly = True
        '
        'txtSingleFlankCompTolTotal
        '
        resources.ApplyResources(Me.txtSingleFlankCompTolTotal, "txtSingleFlankCompTolTotal")
        Me.txtSingleFlankCompTolTotal.Name = "txtSingleFlankCompTolTotal"
        Me.txtSingleFlankCompTolTotal.ReadOnly = True
        '
        'txtSingleFlankCompTolT2T
        '
        resources.ApplyResources(Me.txtSingleFlankCompTolT2T, "txtSingleFlankCompTolT2T")
        Me.txtSingleFlankCompTolT2T.Name = "txtSingleFlankCompTolT2T"
        Me.txtSingleFlankCompTolT2T.ReadOnly = True
        '
        'txtProfileToleranceTotal
        '
        resources.ApplyResources(Me.txtProfileToleranceTotal, "txtProfileToleranceTotal")
        Me.txtProfileToleranceTotal.Name = "txtProfileToleranceTotal"
        Me.txtProfileToleranceTotal.ReadOnly = True
        '
        'lblSingleFlankDeviationTol
        '
        resources.ApplyResources(Me.lblSingleFlankDeviationTol, "lblSingleFlankDeviationTol")
        Me.lblSingleFlankDeviationTol.Name = "lblSingleFlankDeviationTol"
        '
        'lblSingleFlankCompTolTotal
        '
        resources.ApplyResources(Me.lblSingleFlankCompTolTotal, "lblSingleFlankCompTolTotal")
        Me.lblSingleFlankCompTolTotal.Name = "lblSingleFlankCompTolTotal"
        '
        'lblSingleFlankCompTolT2T
        '
        resources.ApplyResources(Me.lblSingleFlankCompTolT2T, "lblSingleFlankCompTolT2T")
        Me.lblSingleFlankCompTolT2T.Name = "lblSingleFlankCompTolT2T"
        '
        'lblProfileToleranceTotal
        '
        resources.ApplyResources(Me.lblProfileToleranceTotal, "lblProfileToleranceTotal")
        Me.lblProfileToleranceTotal.Name = "lblProfileToleranceTotal"
        '
        'txtProfileSlopeTolerance
        '
        resources.ApplyResources(Me.txtProfileSlopeTolerance, "txtProfileSlopeTolerance")
        Me.txtProfileSlopeTolerance.Name = "txtProfileSlopeTolerance"
        Me.txtProfileSlopeTolerance.ReadOnly = True
        '
        'txtProfileFormTolerance
        '
        resources.ApplyResources(Me.txtProfileFormTolerance, "txtProfileFormTolerance")
        Me.txtProfileFormTolerance.Name = "txtProfileFormTolerance"
        Me.txtProfileFormTolerance.ReadOnly = True
        '
        'txtHelixToleranceTotal
        '
        resources.ApplyResources(Me.txtHelixToleranceTotal, "txtHelixToleranceTotal")
        Me.txtHelixToleranceTotal.Name = "txtHelixToleranceTotal"
        Me.txtHelixToleranceTotal.ReadOnly = True
        '
        'txtHelixSlopeTolerance
        '
        resources.ApplyResources(Me.txtHelixSlopeTolerance, "txtHelixSlopeTolerance")
        Me.txtHelixSlopeTolerance.Name = "txtHelixSlopeTolerance"
        Me.txtHelixSlopeTolerance.ReadOnly = True
        '
        'txtHelixFormTolerance
        '
        resources.ApplyResources(Me.txtHelixFormTolerance, "txtHelixFormTolerance")
        Me.txtHelixFormTolerance.Name = "txtHelixFormTolerance"
        Me.txtHelixFormTolerance.ReadOnly = True
        '
        'txtDiameterTolerance
        '
        resources.ApplyResources(Me.txtDiameterTolerance, "txtDiameterTolerance")
        Me.txtDiameterTolerance.Name = "txtDiameterTolerance"
        Me.txtDiameterTolerance.ReadOnly = True
        '
        'txtCumuPitchDeviationTol
        '
        resources.ApplyResources(Me.txtCumuPitchDeviationTol, "txtCumuPitchDeviationTol")
        Me.txtCumuPitchDeviationTol.Name = "txtCumuPitchDeviationTol"
        Me.txtCumuPitchDeviationTol.ReadOnly = True
        '
        'lblProfileSlopeTolerance
        '
        resources.ApplyResources(Me.lblProfileSlopeTolerance, "lblProfileSlopeTolerance")
        Me.lblProfileSlopeTolerance.Name = "lblProfileSlopeTolerance"
        '
        'lblProfileFormTolerance
        '
        resources.ApplyResources(Me.lblProfileFormTolerance, "lblProfileFormTolerance")
        Me.lblProfileFormTolerance.Name = "lblProfileFormTolerance"
        '
        'lblHelixToleranceTotal
        '
        resources.ApplyResources(Me.lblHelixToleranceTotal, "lblHelixToleranceTotal")
        Me.lblHelixToleranceTotal.Name = "lblHelixToleranceTotal"
        '
        'lblHelixSlopeTolerance
        '
        resources.ApplyResources(Me.lblHelixSlopeTolerance, "lblHelixSlopeTolerance")
        Me.lblHelixSlopeTolerance.Name = "lblHelixSlopeTolerance"
        '
        'lblHelixFormTolerance
        '
        resources.ApplyResources(Me.lblHelixFormTolerance, "lblHelixFormTolerance")
        Me.lblHelixFormTolerance.Name = "lblHelixFormTolerance"
        '
        'lblDiameterTolerance
        '
        resources.ApplyResources(Me.lblDiameterTolerance, "lblDiameterTolerance")
        Me.lblDiameterTolerance.Name = "lblDiameterTolerance"
        '
        'lblCumuPitchDeviationTol
        '
        resources.ApplyResources(Me.lblCumuPitchDeviationTol, "lblCumuPitchDeviationTol")
        Me.lblCumuPitchDeviationTol.Name = "lblCumuPitchDeviationTol"
        '
        'boxANSIAGMA2000A88
        '
        Me.boxANSIAGMA2000A88.Controls.Add(Me.Label1)
        Me.boxANSIAGMA2000A88.Controls.Add(Me.cboToothThicknessToleranceCode)
        Me.boxANSIAGMA2000A88.Controls.Add(Me.txtToleranceToothThickness)
        Me.boxANSIAGMA2000A88.Controls.Add(Me.txtToothToToothComposite)
        Me.boxANSIAGMA2000A88.Controls.Add(Me.txtTotalComposite)
        Me.boxANSIAGMA2000A88.Controls.Add(Me.txtToothAlignment)
        Me.boxANSIAGMA2000A88.Controls.Add(Me.txtProfile)
        Me.boxANSIAGMA2000A88.Controls.Add(Me.txtPitchVariation)
        Me.boxANSIAGMA2000A88.Controls.Add(Me.txtRadialRunout)
        Me.boxANSIAGMA2000A88.Controls.Add(Me.lblToleranceToothThickness)
        Me.boxANSIAGMA2000A88.Controls.Add(Me.lblToothtoToothComposite)
        Me.boxANSIAGMA2000A88.Controls.Add(Me.lblTotalComposite)
        Me.boxANSIAGMA2000A88.Controls.Add(Me.lblToothAlignment)
        Me.boxANSIAGMA2000A88.Controls.Add(Me.lblProfile)
        Me.boxANSIAGMA2000A88.Controls.Add(Me.lblPitchVariation)
        Me.boxANSIAGMA2000A88.Controls.Add(Me.lblRadialRunout)
        resources.ApplyResources(Me.boxANSIAGMA2000A88, "boxANSIAGMA2000A88")
        Me.boxANSIAGMA2000A88.Name = "boxANSIAGMA2000A88"
        Me.boxANSIAGMA2000A88.TabStop = False
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'cboToothThicknessToleranceCode
        '
        Me.cboToothThicknessToleranceCode.FormattingEnabled = True
        Me.cboToothThicknessToleranceCode.Items.AddRange(New Object() {resources.GetString("cboToothThicknessToleranceCode.Items"), resources.GetString("cboToothThicknessToleranceCode.Items1"), resources.GetString("cboToothThicknessToleranceCode.Items2"), resources.GetString("cboToothThicknessToleranceCode.Items3")})
        resources.ApplyResources(Me.cboToothThicknessToleranceCode, "cboToothThicknessToleranceCode")
        Me.cboToothThicknessToleranceCode.Name = "cboToothThicknessToleranceCode"
        '
        'txtToleranceToothThickness
        '
        resources.ApplyResources(Me.txtToleranceToothThickness, "txtToleranceToothThickness")
        Me.txtToleranceToothThickness.Name = "txtToleranceToothThickness"
        Me.txtToleranceToothThickness.ReadOnly = True
        '
        'txtToothToToothComposite
        '
        resources.ApplyResources(Me.txtToothToToothComposite, "txtToothToToothComposite")
        Me.txtToothToToothComposite.Name = "txtToothToToothComposite"
        Me.txtToothToToothComposite.ReadOnly = True
        '
        'txtTotalComposite
        '
        resources.ApplyResources(Me.txtTotalComposite, "txtTotalComposite")
        Me.txtTotalComposite.Name = "txtTotalComposite"
        Me.txtTotalComposite.ReadOnly = True
        '
        'txtToothAlignment
        '
        resources.ApplyResources(Me.txtToothAlignment, "txtToothAlignment")
        Me.txtToothAlignment.Name = "txtToothAlignment"
        Me.txtToothAlignment.ReadOnly = True
        '
        'txtProfile
        '
        resources.ApplyResources(Me.txtProfile, "txtProfile")
        Me.txtProfile.Name = "txtProfile"
        Me.txtProfile.ReadOnly = True
        '
        'txtPitchVariation
        '
        resources.ApplyResources(Me.txtPitchVariation, "txtPitchVariation")
        Me.txtPitchVariation.Name = "txtPitchVariation"
        Me.txtPitchVariation.ReadOnly = True
        '
        'txtRadialRunout
        '
        resources.ApplyResources(Me.txtRadialRunout, "txtRadialRunout")
        Me.txtRadialRunout.Name = "txtRadialRunout"
        Me.txtRadialRunout.ReadOnly = True
        '
        'lblToleranceToothThickness
        '
        resources.ApplyResources(Me.lblToleranceToothThickness, "lblToleranceToothThickness")
        Me.lblToleranceToothThickness.Name = "lblToleranceToothThickness"
        '
        'lblToothtoToothComposite
        '
        resources.ApplyResources(Me.lblToothtoToothComposite, "lblToothtoToothComposite")
        Me.lblToothtoToothComposite.Name = "lblToothtoToothComposite"
        '
        'lblTotalComposite
        '
        resources.ApplyResources(Me.lblTotalComposite, "lblTotalComposite")
        Me.lblTotalComposite.Name = "lblTotalComposite"
        '
        'lblToothAlignment
        '
        resources.ApplyResources(Me.lblToothAlignment, "lblToothAlignment")
        Me.lblToothAlignment.Name = "lblToothAlignment"
        '
        'lblProfile
        '
        resources.ApplyResources(Me.lblProfile, "lblProfile")
        Me.lblProfile.Name = "lblProfile"
        '
        'lblPitchVariation
        '
        resources.ApplyResources(Me.lblPitchVariation, "lblPitchVariation")
        Me.lblPitchVariation.Name = "lblPitchVariation"
        '
        'lblRadialRunout
        '
        resources.ApplyResources(Me.lblRadialRunout, "lblRadialRunout")
        Me.lblRadialRunout.Name = "lblRadialRunout"
        '
        'boxTolerancesANSIAGMA
        '
        Me.boxTolerancesANSIAGMA.Controls.Add(Me.radGear)
        Me.boxTolerancesANSIAGMA.Controls.Add(Me.radPinion)
        Me.boxTolerancesANSIAGMA.Controls.Add(Me.cboAGMAClass)
        resources.ApplyResources(Me.boxTolerancesANSIAGMA, "boxTolerancesANSIAGMA")
        Me.boxTolerancesANSIAGMA.Name = "boxTolerancesANSIAGMA"
        Me.boxTolerancesANSIAGMA.TabStop = False
        '
        'radGear
        '
        resources.ApplyResources(Me.radGear, "radGear")
        Me.radGear.Name = "radGear"
        Me.radGear.UseVisualStyleBackColor = True
        '
        'radPinion
        '
        resources.ApplyResources(Me.radPinion, "radPinion")
        Me.radPinion.Checked = True
        Me.radPinion.Name = "radPinion"
        Me.radPinion.TabStop = True
        Me.radPinion.UseVisualStyleBackColor = True
        '
        'cboAGMAClass
        '
        Me.cboAGMAClass.FormattingEnabled = True
        resources.ApplyResources(Me.cboAGMAClass, "cboAGMAClass")
        Me.cboAGMAClass.Name = "cboAGMAClass"
        '
        'btnClipboard
        '
        resources.ApplyResources(Me.btnClipboard, "btnClipboard")
        Me.btnClipboard.Name = "btnClipboard"
        Me.ToolTip1.SetToolTip(Me.btnClipboard, resources.GetString("btnClipboard.ToolTip"))
        Me.btnClipboard.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        resources.ApplyResources(Me.btnClose, "btnClose")
        Me.btnClose.Name = "btnClose"
        Me.ToolTip1.SetToolTip(Me.btnClose, resources.GetString("btnClose.ToolTip"))
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'frmToleranceANSI
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnClipboard)
        Me.Controls.Add(Me.boxTolerancesANSIAGMA)
        Me.Controls.Add(Me.boxANSIAGMA2000A88)
        Me.Controls.Add(Me.boxANSIAGMA20151A01)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmToleranceANSI"
        Me.boxANSIAGMA20151A01.ResumeLayout(False)
        Me.boxANSIAGMA20151A01.PerformLayout()
        Me.boxANSIAGMA2000A88.ResumeLayout(False)
        Me.boxANSIAGMA2000A88.PerformLayout()
        Me.boxTolerancesANSIAGMA.ResumeLayout(False)
        Me.boxTolerancesANSIAGMA.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents boxANSIAGMA20151A01 As System.Windows.Forms.GroupBox
    Friend WithEvents boxANSIAGMA2000A88 As System.Windows.Forms.GroupBox
    Friend WithEvents boxTolerancesANSIAGMA As System.Windows.Forms.GroupBox
    Friend WithEvents cboAGMAClass As System.Windows.Forms.ComboBox
    Friend WithEvents txtToleranceToothThickness As System.Windows.Forms.TextBox
    Friend WithEvents txtToothToToothComposite As System.Windows.Forms.TextBox
    Friend WithEvents txtTotalComposite As System.Windows.Forms.TextBox
    Friend WithEvents txtToothAlignment As System.Windows.Forms.TextBox
    Friend WithEvents txtProfile As System.Windows.Forms.TextBox
    Friend WithEvents txtPitchVariation As System.Windows.Forms.TextBox
    Friend WithEvents txtRadialRunout As System.Windows.Forms.TextBox
    Friend WithEvents lblToleranceToothThickness As System.Windows.Forms.Label
    Friend WithEvents lblToothtoToothComposite As System.Windows.Forms.Label
    Friend WithEvents lblTotalComposite As System.Windows.Forms.Label
    Friend WithEvents lblToothAlignment As System.Windows.Forms.Label
    Friend WithEvents lblProfile As System.Windows.Forms.Label
    Friend WithEvents lblPitchVariation As System.Windows.Forms.Label
    Friend WithEvents lblRadialRunout As System.Windows.Forms.Label
    Friend WithEvents txtSingleFlankDeviationTol As System.Windows.Forms.TextBox
    Friend WithEvents txtSingleFlankCompTolTotal As System.Windows.Forms.TextBox
    Friend WithEvents txtSingleFlankCompTolT2T As System.Windows.Forms.TextBox
    Friend WithEvents txtProfileToleranceTotal As System.Windows.Forms.TextBox
    Friend WithEvents lblSingleFlankDeviationTol As System.Windows.Forms.Label
    Friend WithEvents lblSingleFlankCompTolTotal As System.Windows.Forms.Label
    Friend WithEvents lblSingleFlankCompTolT2T As System.Windows.Forms.Label
    Friend WithEvents lblProfileToleranceTotal As System.Windows.Forms.Label
    Friend WithEvents txtProfileSlopeTolerance As System.Windows.Forms.TextBox
    Friend WithEvents txtProfileFormTolerance As System.Windows.Forms.TextBox
    Friend WithEvents txtHelixToleranceTotal As System.Windows.Forms.TextBox
    Friend WithEvents txtHelixSlopeTolerance As System.Windows.Forms.TextBox
    Friend WithEvents txtHelixFormTolerance As System.Windows.Forms.TextBox
    Friend WithEvents txtDiameterTolerance As System.Windows.Forms.TextBox
    Friend WithEvents txtCumuPitchDeviationTol As System.Windows.Forms.TextBox
    Friend WithEvents lblProfileSlopeTolerance As System.Windows.Forms.Label
    Friend WithEvents lblProfileFormTolerance As System.Windows.Forms.Label
    Friend WithEvents lblHelixToleranceTotal As System.Windows.Forms.Label
    Friend WithEvents lblHelixSlopeTolerance As System.Windows.Forms.Label
    Friend WithEvents lblHelixFormTolerance As System.Windows.Forms.Label
    Friend WithEvents lblDiameterTolerance As System.Windows.Forms.Label
    Friend WithEvents lblCumuPitchDeviationTol As System.Windows.Forms.Label
    Friend WithEvents btnClipboard As System.Windows.Forms.Button
    Friend WithEvents radGear As System.Windows.Forms.RadioButton
    Friend WithEvents radPinion As System.Windows.Forms.RadioButton
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cboToothThicknessToleranceCode As System.Windows.Forms.ComboBox
End Class
