''' <summary>
''' Lets the user pick the AGMA quality class and the tooth thickness code for either the pinion or
''' the gear spur, and shows that spur's tolerance values. Load fills the class combo from the AGMA
''' enum and points mySpur at the spur chosen by the radio buttons. Each change (radio switch, class
''' pick, code pick) writes into mySpur where needed and then goes through UpdateTextBoxes.
''' UpdateTextBoxes enables the group box for the class family, selects the matching combo item and
''' reloads every text box from mySpur. Class and code changes also redraw the main form's picture.
''' The clipboard button copies an image of this window into m_Image and puts it on the clipboard.
''' </summary>
Public Class frmToleranceANSI

    '--- global variables
    Dim mySpur As Spur
    ''' <summary>
    ''' Items of cboAGMAClass are values of this enum. The 2015 classes sit 100 above their number
    ''' (A5 = 105), so their values never clash with the Q3 to Q13 range; none = 0 means no class is
    ''' set.
    ''' </summary>
    Public Enum AGMA As Integer
        none = 0

        'AGMA's up to year 2000
        AGMA_Q3 = 3
        AGMA_Q4 = 4
        AGMA_Q5 = 5
        AGMA_Q6 = 6
        AGMA_Q7 = 7
        AGMA_Q8 = 8
        AGMA_Q9 = 9
        AGMA_Q10 = 10
        AGMA_Q11 = 11
        AGMA_Q12 = 12
        AGMA_Q13 = 13

        ' ANSI/AGMA 2015-1-A01
        AGMA_2015_A2 = 102
        AGMA_2015_A3 = 103
        AGMA_2015_A4 = 104
        AGMA_2015_A5 = 105
        AGMA_2015_A6 = 106
        AGMA_2015_A7 = 107
        AGMA_2015_A8 = 108
        AGMA_2015_A9 = 109
        AGMA_2015_A10 = 110
        AGMA_2015_A11 = 111
    End Enum

    '------------------------------------------------------------------------
    '  Name:         frmToleranceANSI_Load
    '  Inputs:       None
    '  Returns:      Nothing
    '  
    '------------------------------------------------------------------------
    Private Sub frmToleranceANSI_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

        ' Load Combo Boxes
        cboAGMAClass.Items.Clear()
        ' GetValues returns members in order of value, so the list runs none, Q3 to Q13, then A2
        ' to A11. Each item is a boxed enum value and shows by its member name.
        For Each ANSI As Object In System.Enum.GetValues(GetType(AGMA))
            cboAGMAClass.Items.Add(ANSI)
        Next

        ' set mySpur to be currently selected spur
        If radPinion.Checked = True Then
            ' mySpur must be set before UpdateTextBoxes runs, because every line there reads from
            ' it.
            mySpur = DefaultGTX.objSpurPinion
        Else
            mySpur = DefaultGTX.objSpurGear
        End If
        ' Update Form
        UpdateTextBoxes()
    End Sub

    '------------------------------------------------------------------------
    '  Name:         cboAGMAClass_SelectedIndexChanged
    '  Inputs:       None
    '  Returns:      Nothing
    '  
    '------------------------------------------------------------------------
    Private Sub cboAGMAClass_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cboAGMAClass.SelectedIndexChanged
        ' SelectedItem is a boxed value of this form's AGMA enum. Assigning it converts by
        ' underlying integer, so picking Q7 (7) stores whichever Spur.AGMA member has value 7.
        mySpur.AGMA_Class = cboAGMAClass.SelectedItem
        ' Update Form
        UpdateTextBoxes()
        ' The main form's picture is redrawn so it reflects the new class at once.
        frmGearTrax.picScreen.Refresh()
    End Sub

    '------------------------------------------------------------------------
    '  Name:         UpdateTextBoxes
    '  Inputs:       None
    '  Returns:      Nothing
    '  
    '------------------------------------------------------------------------
    Private Sub UpdateTextBoxes()
        ' disable the group box if the standard is not guiding
        Dim aValue As Spur.AGMA

        ' With class none, both standard group boxes are disabled.
        If mySpur.AGMA_Class = Spur.AGMA.none Then
            boxANSIAGMA20151A01.Enabled = False
            boxANSIAGMA2000A88.Enabled = False
        Else
            aValue = mySpur.AGMA_Class
            ' The family is chosen by the member name's first nine characters. AGMA_2015_A5 gives
            ' "AGMA_2015" and enables the 2015 box. AGMA_Q7 has only seven characters, so Left
            ' returns all of "AGMA_Q7", which fails the match and enables the 2000 box.
            If Strings.Left(aValue.ToString(), 9) = "AGMA_2015" Then
                boxANSIAGMA20151A01.Enabled = True
                boxANSIAGMA2000A88.Enabled = False
            Else
                boxANSIAGMA20151A01.Enabled = False
                boxANSIAGMA2000A88.Enabled = True
            End If
        End If


        ' assign combo box
        aValue = mySpur.AGMA_Class
        ' This maps Spur.AGMA to this form's AGMA by member name, so SelectedItem gets an object
        ' equal to a list item. A Spur value with no case here leaves the selection as it was.
        ' When a radio switch changes the selection, SelectedIndexChanged fires and writes the
        ' same class back into mySpur.
        Select Case aValue
            Case Spur.AGMA.AGMA_Q3
                cboAGMAClass.SelectedItem = AGMA.AGMA_Q3
            Case Spur.AGMA.AGMA_Q4
                cboAGMAClass.SelectedItem = AGMA.AGMA_Q4
            Case Spur.AGMA.AGMA_Q5
                cboAGMAClass.SelectedItem = AGMA.AGMA_Q5
            Case Spur.AGMA.AGMA_Q6
                cboAGMAClass.SelectedItem = AGMA.AGMA_Q6
            Case Spur.AGMA.AGMA_Q7
                cboAGMAClass.SelectedItem = AGMA.AGMA_Q7
            Case Spur.AGMA.AGMA_Q8
                cboAGMAClass.SelectedItem = AGMA.AGMA_Q8
            Case Spur.AGMA.AGMA_Q9
                cboAGMAClass.SelectedItem = AGMA.AGMA_Q9
            Case Spur.AGMA.AGMA_Q10
                cboAGMAClass.SelectedItem = AGMA.AGMA_Q10
            Case Spur.AGMA.AGMA_Q11
                cboAGMAClass.SelectedItem = AGMA.AGMA_Q11
            Case Spur.AGMA.AGMA_Q12
                cboAGMAClass.SelectedItem = AGMA.AGMA_Q12
            Case Spur.AGMA.AGMA_Q13
                cboAGMAClass.SelectedItem = AGMA.AGMA_Q13
            Case Spur.AGMA.AGMA_2015_A2
                cboAGMAClass.SelectedItem = AGMA.AGMA_2015_A2
            Case Spur.AGMA.AGMA_2015_A3
                cboAGMAClass.SelectedItem = AGMA.AGMA_2015_A3
            Case Spur.AGMA.AGMA_2015_A4
                cboAGMAClass.SelectedItem = AGMA.AGMA_2015_A4
            Case Spur.AGMA.AGMA_2015_A5
                cboAGMAClass.SelectedItem = AGMA.AGMA_2015_A5
            Case Spur.AGMA.AGMA_2015_A6
                cboAGMAClass.SelectedItem = AGMA.AGMA_2015_A6
            Case Spur.AGMA.AGMA_2015_A7
                cboAGMAClass.SelectedItem = AGMA.AGMA_2015_A7
            Case Spur.AGMA.AGMA_2015_A8
                cboAGMAClass.SelectedItem = AGMA.AGMA_2015_A8
            Case Spur.AGMA.AGMA_2015_A9
                cboAGMAClass.SelectedItem = AGMA.AGMA_2015_A9
            Case Spur.AGMA.AGMA_2015_A10
                cboAGMAClass.SelectedItem = AGMA.AGMA_2015_A10
            Case Spur.AGMA.AGMA_2015_A11
                cboAGMAClass.SelectedItem = AGMA.AGMA_2015_A11
            Case Spur.AGMA.none
                cboAGMAClass.SelectedItem = AGMA.none
        End Select

        ' Load textboxes
        txtCumuPitchDeviationTol.Text = mySpur.Cumulative_Pitch_Deviation_Tolerance
        txtDiameterTolerance.Text = mySpur.Diameter_Tolerance
        txtProfileFormTolerance.Text = mySpur.Profile_Form_Tolerance
        txtHelixFormTolerance.Text = mySpur.Helix_Form_Tolerance
        txtHelixSlopeTolerance.Text = mySpur.Helix_Slope_Tolerance
        txtHelixToleranceTotal.Text = mySpur.Helix_Tolerance_Total
        txtPitchVariation.Text = mySpur.Pitch_Variation
        txtProfile.Text = mySpur.Profile
        txtProfileSlopeTolerance.Text = mySpur.Profile_Slope_Tolerance
        txtProfileToleranceTotal.Text = mySpur.Profile_Tolerance_Total
        txtRadialRunout.Text = mySpur.Radial_Runout
        txtSingleFlankCompTolT2T.Text = mySpur.Single_Flank_Composite_Tolerance_T2T
        txtSingleFlankCompTolTotal.Text = mySpur.Single_Flank_Composite_Tolerance_Total
        txtSingleFlankDeviationTol.Text = mySpur.Single_Pitch_Deviation_Tolerance
        txtToleranceToothThickness.Text = mySpur.Tolerance_Tooth_Thickness
        txtToothAlignment.Text = mySpur.Tooth_Alignment
        txtTotalComposite.Text = mySpur.Total_Composite
        txtToothToToothComposite.Text = mySpur.Tooth_to_Tooth_Composite
        ' Shows the code's member name, for example "B", which is the same text the code handler
        ' matches on.
        cboToothThicknessToleranceCode.Text = mySpur.Code_Tooth_Thickness.ToString
    End Sub

    '------------------------------------------------------------------------
    '  Name:         radPinion_CheckedChanged
    '  Inputs:       None
    '  Returns:      Nothing
    '  
    '------------------------------------------------------------------------
    Private Sub radPinion_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles radGear.CheckedChanged,
                                                                                                 radPinion.CheckedChanged
        ' This handler is wired to both radios, so one switch raises it twice: once for the radio
        ' that clears and once for the one that sets. Both runs read radPinion, so they end with
        ' the same spur.
        If radPinion.Checked = True Then
            mySpur = DefaultGTX.objSpurPinion
        Else
            mySpur = DefaultGTX.objSpurGear
        End If

        ' refresh main form
        Call UpdateTextBoxes()

    End Sub

    '------------------------------------------------------------------------
    '  Name:         btnClipboard_Click
    '  Inputs:       None
    '  Returns:      Nothing
    '  
    '------------------------------------------------------------------------
    Private Sub btnClipboard_Click(sender As System.Object, e As System.EventArgs) Handles btnClipboard.Click

        ' The capture must finish before m_Image is handed to the clipboard.
        CaptureForm1()
        ' Copy Image captured from Form1 to the clipboard
        Clipboard.SetDataObject(m_Image)
        MessageBox.Show("The image was saved to the clipboard.", "GearTraxSE - Capture to clipboard")

    End Sub
    ''' <summary>
    ''' Holds the latest capture between CaptureForm1 and the clipboard call. Each new capture
    ''' disposes the previous bitmap before replacing it.
    ''' </summary>
    Private m_Image As Bitmap
    Private Sub CaptureForm1()

        exitFlag = False
        ' The 500 ms pause comes before any drawing is read from the window.
        Pause(500)

        ' Create graphic of form window
        Dim frmGraphic As Graphics = Me.CreateGraphics()

        ' Set image address; the clipboard takes the new image in place of the last one
        If m_Image IsNot Nothing Then m_Image.Dispose()
        ' The bitmap is sized to the whole window, and its resolution is taken from the form's
        ' Graphics.
        m_Image = New Bitmap(Me.Width, Me.Height, frmGraphic)

        ' Copy Graphic from Form1
        Dim memoryGraphic As Graphics = Graphics.FromImage(m_Image)

        ' Get device contexts
        Dim dc1 As IntPtr = frmGraphic.GetHdc
        ' While a Graphics holds its device context from GetHdc, it cannot be drawn with. Both
        ' contexts are taken just for the BitBlt copy and released right after it.
        Dim dc2 As IntPtr = memoryGraphic.GetHdc

        ' Transfer Graphic. Cropped
        GDI32.BitBlt(dc2, 0, 0, Me.Width, Me.Height, dc1, -3, -21, GDI32.SRCCOPY)

        'Release the device context
        frmGraphic.ReleaseHdc(dc1)
        ' Each context is released before its Graphics is disposed, keeping the GetHdc/ReleaseHdc
        ' pairs matched.
        memoryGraphic.ReleaseHdc(dc2)
        frmGraphic.Dispose()
        memoryGraphic.Dispose()

    End Sub

    '------------------------------------------------------------------------
    '  Name:         btnClose_Click
    '  Inputs:       None
    '  Returns:      Nothing
    '  
    '------------------------------------------------------------------------
    Private Sub btnClose_Click(sender As System.Object, e As System.EventArgs) Handles btnClose.Click
        ' Closing the form leaves mySpur's changes in the shared spur objects, since they were
        ' written there directly.
        Me.Close()
    End Sub
    Private Sub lblCodeToothThickness_Click(sender As System.Object, e As System.EventArgs)

    End Sub

    Private Sub cboCodeToothThickness_SelectedIndexChanged(sender As System.Object, e As System.EventArgs)

    End Sub
    ''' <summary>
    ''' The body is empty, so typing a tooth thickness tolerance does not change mySpur.
    ''' </summary>
    Private Sub txtToleranceToothThickness_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtToleranceToothThickness.TextChanged

    End Sub

    Private Sub cboToothThicknessToleranceCode_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cboToothThicknessToleranceCode.SelectedIndexChanged
        ' The handler can be raised before Load has assigned mySpur; the check skips that case.
        If Not mySpur Is Nothing Then
            ' The text is read late-bound from sender. Text other than A to D leaves the code
            ' unchanged, but the form and main picture are still refreshed.
            Select Case sender.text
                Case "A"
                    mySpur.Code_Tooth_Thickness = Spur.ToothThicknessCode.A
                Case "B"
                    mySpur.Code_Tooth_Thickness = Spur.ToothThicknessCode.B
                Case "C"
                    mySpur.Code_Tooth_Thickness = Spur.ToothThicknessCode.C
                Case "D"
                    mySpur.Code_Tooth_Thickness = Spur.ToothThicknessCode.D
            End Select
            ' UpdateTextBoxes rereads every tolerance from mySpur after the code change and sets
            ' the combo text back to the stored code.
            UpdateTextBoxes()
            frmGearTrax.picScreen.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' The body is empty, so edits to the diameter tolerance box are not stored in mySpur.
    ''' </summary>
    Private Sub txtDiameterTolerance_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtDiameterTolerance.TextChanged

    End Sub
End Class
