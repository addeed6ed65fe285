Imports System.Drawing

Public Class StartupTests
    <Fact>
    Public Sub StartsWithEachKindAndTheSpurPairMeshed()
        ' The startup collection is expected to hold thirteen components, and the spur gear's
        ' position to be gear-mated to the pinion's.
        Assert.Equal(13, colGears.Count)
        Dim apGear As AssyPosition = objAPSpurGear
        Assert.Same(objSpurGear, apGear.objComponent)
        Assert.Same(objSpurPinion, apGear.objComponentParent)
        Assert.Equal(MateType.Gear, apGear.Mate_Type)
        ' 20 and 40 teeth at 10 diametral pitch: pitch diameters 2 and 4, centre distance 3.
        Assert.Equal(3.0, apGear.dblX - apGear.objParentAssyPosition.dblX, 6)
    End Sub

    ''' <summary>The main picture as painted: true where a pixel is dark.</summary>
    Private Function Painted(ByVal frm As frmGearTrax) As Boolean()
        Using bmp As New Bitmap(frm.picScreen.Width, frm.picScreen.Height)
            frm.picScreen.DrawToBitmap(bmp, New Rectangle(0, 0, bmp.Width, bmp.Height))
            ' Rows are read top to bottom and pixels left to right, so two captures of the same
            ' picture box compare pixel by pixel; brightness below 0.5 counts as dark.
            Return (From y In Enumerable.Range(0, bmp.Height) From x In Enumerable.Range(0, bmp.Width) Select bmp.GetPixel(x, y).GetBrightness < 0.5).ToArray
        End Using
    End Function

    <Fact>
    Public Sub PicturePaintsThePickedComponentsTeethAndNothingForTheOptions()
        Dim frm As frmGearTrax = objGearTeq
        Try
            frm.Show()
            frm.lstComponents.SelectedIndex = 0
            Dim blnBefore() As Boolean = Painted(frm)
            Assert.Contains(True, blnBefore)
            objSpurPinion.intNumberOfTeeth = 26
            ' Changing the pinion's tooth count must change the painted picture.
            Assert.False(blnBefore.SequenceEqual(Painted(frm)))
            ' The entry just after the last component is expected to paint nothing at all.
            frm.lstComponents.SelectedIndex = colGears.Count
            Assert.DoesNotContain(True, Painted(frm))
        Finally
            ' The pinion, active component and main form are shared with other tests, so they are
            ' restored even when an assertion fails.
            objSpurPinion.intNumberOfTeeth = 20
            objActiveComponent = Nothing
            frm.Dispose()
        End Try
    End Sub
End Class
