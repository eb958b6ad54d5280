''' <summary>
''' The helpers of the shared modules that the form does not call, on plain input.
''' </summary>
Public Class CommonTests

    ''' <summary>
    ''' pReplaceMoji2Moji replaces every match, not only the first; pGetCode gives ASCII for plain
    ''' ASCII text and code page 932 once the text holds kana.
    ''' </summary>
    <Fact>
    Public Sub TextHelpers_PadReplaceFormatAndDetectTheEncoding()
        Assert.Equal("abc  ", basComm.pAddRightSpace("abc", 5))
        Assert.Equal("aYYb", basComm.pReplaceMoji2Moji("aXXb", "X", "Y"))
        Assert.Equal("2026/12/16", basComm.pIn2Date(New Date(2026, 12, 16)))
        Assert.Equal(Text.Encoding.ASCII, basComm.pGetCode("abc"))
        Assert.Equal(932, basComm.pGetCode("あいう").CodePage)
    End Sub

    <Fact>
    Public Sub ComboText_MatchesAnItemExactlyOrIgnoringCaseWhenUpperCased()
        Using objCmb As New ComboBox
            objCmb.Items.AddRange({"abc", "Def"})
            objCmb.Text = "abc"
            Assert.Equal(basComm.eRetCode.ok, basCommForm.pChkCurrText2ComboBoxItems(objCmb))
            objCmb.Text = "ABC"
            ' With True as the second argument the upper-cased ABC still counts as a match for the
            ' item abc.
            Assert.Equal(basComm.eRetCode.ok, basCommForm.pChkCurrText2ComboBoxItems(objCmb, True))
        End Using
    End Sub

End Class
