' The text forms the edit dialogs rely on: entry numbers, and flag bytes as 8 binary digits each.
Public Class Module1Tests
    <Fact>
    Public Sub FlagBytesGoToEightBinaryDigitsAndBack()
        For b = 0 To 255
            ' Every byte value, padded to 8 digits, comes back unchanged from BinToDec.
            Dim s = Cijfer(DecToBin(CStr(b)), 8, "0")
            Assert.Equal(8, s.Length)
            Assert.Equal(CStr(b), BinToDec(s))
        Next
        Assert.Equal("101", DecToBin("5"))
        Assert.Equal("0", DecToBin("0"))
        Assert.Equal("0", BinToDec(""))
        ' Any digit other than 0 or 1 gives Nothing.
        Assert.Null(BinToDec("00000201"))
        Assert.Equal("00000101", Cijfer("101"))
        ' Cijfer pads short strings but never cuts longer ones.
        Assert.Equal("111111111", Cijfer("111111111"))
    End Sub

    <Fact>
    Public Sub IsCijferTakesDigitsOnly()
        Assert.True(IsCijfer("0"))
        Assert.True(IsCijfer("12"))
        Assert.False(IsCijfer(""))
        Assert.False(IsCijfer("1a"))
        Assert.False(IsCijfer("-1"))
        Assert.False(IsCijfer("1.5"))
        Assert.False(IsCijfer(" 1"))
    End Sub
End Class
