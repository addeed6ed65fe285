Public Class StartupTests
    <Fact>
    Public Sub StartsWithEachKindAndTheSpurPairMeshed()
        Assert.Equal(13, colGears.Count)
        Dim apGear As AssyPosition = objAPSpurGear
        Assert.Same(objSpurGear, apGear.objComponent)
        Assert.Same(objSpurPinion, apGear.objComponentParent)
        Assert.Equal(MateType.Gear, apGear.Mate_Type)
        ' 20 and 40 teeth at 10 diametral pitch: pitch diameters 2 and 4, centre distance 3.
        Assert.Equal(3.0, apGear.dblX - apGear.objParentAssyPosition.dblX, 6)
    End Sub
End Class
