''' <summary>
''' Shows the worm's pin diameter and measurement over three pins from DefaultGTX.objWorm01,
''' refreshing both boxes on load, after Enter commits an edited pin diameter, and after a reset
''' that sets blnUseAutoPin to True.
''' </summary>
Public Class frmWormInspection
    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub frmWormInspection_Load(sender As Object, e As EventArgs) Handles Me.Load
        UpdateTextBoxes()
    End Sub


    Private Sub UpdateTextBoxes()

        txtMOWPinDiameter.Text = DefaultGTX.objWorm01.Pin_Diameter
        txtMOWOver3Pins.Text = DefaultGTX.objWorm01.Worm_Measurement_Over_3_Pins

    End Sub

    Private Sub txtMOWPinDiameter_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtMOWPinDiameter.KeyPress

        ' Only Enter in an editable box writes the text back to the object; other keys are ignored
        ' here.
        If e.KeyChar = ChrW(Keys.Enter) AndAlso sender.readonly = False Then
            DefaultGTX.objWorm01.Pin_Diameter = sender.text
            UpdateTextBoxes()
        Else : Exit Sub
        End If
    End Sub

    Private Sub txtMOWPinDiameter_TextChanged(sender As Object, e As EventArgs) Handles txtMOWPinDiameter.TextChanged

    End Sub

    Private Sub btnResetMOW_Click(sender As Object, e As EventArgs) Handles btnResetMOW.Click
        DefaultGTX.objWorm01.blnUseAutoPin = True
        UpdateTextBoxes()
    End Sub
End Class
