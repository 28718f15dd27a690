''' <summary>
''' Checks that modConst's Echo and CancelSend flags both start out False.
''' </summary>
Public Class ModConstTests

    <Fact>
    Public Sub FlagsStartFalseSoEchoBeginsOff()
        Assert.False(Vbterm.modConst.Echo)
        Assert.False(Vbterm.modConst.CancelSend)
    End Sub

End Class
