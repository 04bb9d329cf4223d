Imports Xunit

''' <summary>
''' Each function of IFont, reached as the report designer reaches it: the class is created by its
''' ProgId and bound through IFont. Expected glyphs come from the symbology rules and the worked
''' examples in Font.vb's comments. Code 128 glyphs: 192 is value 0, 197 code C, 198 code B, 199
''' code A, 200 FNC1, 201 to 203 start A, B and C, 204 stop.
''' </summary>
Public Class FontTests
    Private ReadOnly F As IFont = CType(CreateObject("CRUFLOneD.Font"), IFont)

    <Fact>
    Public Sub Code39WrapsInStarsWithMod43Check()
        ' A = 10, B = 11, sum 21 is "L".
        Assert.Equal("*ABL*", F.Code39("AB", True))
        Assert.Equal("*A~B*", F.Code39("A B", False))
        ' $ = 39, / = 40, + = 41, % = 42, sum 162 Mod 43 = 33 is "X".
        Assert.Equal("*$/+%X*", F.Code39("$/+%", True))
    End Sub

    <Fact>
    Public Sub Code128AutoSwitchesToSetCForDigitPairs()
        ' 104 + 33 + 34*2 + 99*3 + 12*4 = 550, Mod 103 = 35.
        Assert.Equal(ChrW(202) & "AB" & ChrW(197) & "," & "C" & ChrW(204), F.Code128Auto("AB12"))
    End Sub

    <Fact>
    Public Sub Code128AutoStartsInSetAOnAControlCharacter()
        ' Tab is value 73; 103 + 73 + 100*2 + 33*3 = 475, Mod 103 = 63.
        Assert.Equal(ChrW(201) & "i" & ChrW(198) & "A_" & ChrW(204), F.Code128Auto(vbTab & "A"))
    End Sub

    <Fact>
    Public Sub Code128AutoReturnsEmptyForEmptySource()
        Assert.Equal(String.Empty, F.Code128Auto(""))
    End Sub

    <Fact>
    Public Sub UCCEAN128StartsInSetCWithFNC1()
        ' 105 + 102 + 12*2 + 34*3 = 333, Mod 103 = 24.
        Assert.Equal(ChrW(203) & ChrW(200) & ",B8" & ChrW(204), F.UCCEAN128("1234"))
    End Sub

    <Fact>
    Public Sub GS1_128TurnsParenthesesIntoFNC1()
        ' Start C, FNC1, 00, 12, code B, "3", check value 17.
        Assert.Equal(ChrW(203) & ChrW(200) & ChrW(192) & "," & ChrW(198) & "31" & ChrW(204), F.GS1_128("(00)123"))
    End Sub

    <Fact>
    Public Sub Code128AEncodesControlCharacters()
        ' 103 + 33 + 73*2 = 282, Mod 103 = 76.
        Assert.Equal(ChrW(201) & "Ail" & ChrW(204), F.Code128A("A" & vbTab))
    End Sub

    <Fact>
    Public Sub Code128BEncodesLowerCase()
        ' 104 + 65 + 66*2 = 301, Mod 103 = 95.
        Assert.Equal(ChrW(202) & "ab" & ChrW(193) & ChrW(204), F.Code128B("ab"))
    End Sub

    <Fact>
    Public Sub Code128CEndsAnOddLengthInSetB()
        ' 105 + 12 + 34*2 + 100*3 + 21*4 = 569, Mod 103 = 54.
        Assert.Equal(ChrW(203) & ",B" & ChrW(198) & "5V" & ChrW(204), F.Code128C("12345"))
    End Sub

    <Fact>
    Public Sub Code128SetsFallBackToAutoOnACharacterTheyCannotEncode()
        ' "a" in set B: 104 + 65 = 169, Mod 103 = 66.
        Assert.Equal(ChrW(202) & "ab" & ChrW(204), F.Code128A("a"))
        ' Tab in set A: 103 + 73 = 176, Mod 103 = 73.
        Assert.Equal(ChrW(201) & "ii" & ChrW(204), F.Code128B(vbTab))
        ' "1A" in set B: 104 + 17 + 33*2 = 187, Mod 103 = 84.
        Assert.Equal(ChrW(202) & "1At" & ChrW(204), F.Code128C("1A"))
    End Sub

    <Fact>
    Public Sub EAN13UsesFirstDigitParityAndCheckDigit()
        ' First digit 1 selects LLGLGG; check digit 8.
        Assert.Equal(ChrW(193) & ChrW(202) & "23U5WX*IJABCI" & ChrW(205), F.EAN13("123456789012"))
    End Sub

    <Fact>
    Public Sub EAN13PadsAndCutsToTwelveDigits()
        ' "100000000000" has check digit 9.
        Assert.Equal(ChrW(193) & ChrW(202) & "00Q0QQ*AAAAAJ" & ChrW(205), F.EAN13("1"))
        ' A thirteenth digit is dropped and the check digit recomputed.
        Assert.Equal(ChrW(193) & ChrW(202) & "23U5WX*IJABCI" & ChrW(205), F.EAN13("1234567890129"))
    End Sub

    <Fact>
    Public Sub EAN8SplitsFourAndFour()
        Assert.Equal(ChrW(202) & "1234*FGHA" & ChrW(205), F.EAN8("1234567"))
    End Sub

    <Fact>
    Public Sub JAN13EncodesAsEAN13()
        ' First digit 4 selects LGLLGG; check digit 4.
        Assert.Equal(ChrW(196) & ChrW(202) & "9Q12TU*FGHIJE" & ChrW(205), F.JAN13("490123456789"))
    End Sub

    <Fact>
    Public Sub JAN8EncodesAsEAN8()
        Assert.Equal(ChrW(202) & "4912*DEFG" & ChrW(205), F.JAN8("4912345"))
    End Sub

    <Fact>
    Public Sub JANRefusesAValueNotStartingWith49()
        Assert.Equal(String.Empty, F.JAN13("123456789012"))
        Assert.Equal(String.Empty, F.JAN8("1234567"))
    End Sub

    <Fact>
    Public Sub UPCAPrintsCheckDigitInBarsAndAfter()
        ' 03600029145 has check digit 2.
        Assert.Equal(ChrW(192) & ChrW(202) & "a36000*CJBEFs" & ChrW(205) & ChrW(194), F.UPCA("03600029145"))
    End Sub

    <Fact>
    Public Sub UPCEChoosesParityByCheckDigitOfItsExpansion()
        ' Last digit 0 to 2: 01200000345, check 5.
        Assert.Equal(ChrW(192) & ChrW(202) & "R23UV0&" & ChrW(197), F.UPCE("123450"))
        ' Last digit 3: 01230000045, check 1.
        Assert.Equal(ChrW(192) & ChrW(202) & "RS3U53&" & ChrW(193), F.UPCE("123453"))
        ' Last digit 4: 01234000005, check 3.
        Assert.Equal(ChrW(192) & ChrW(202) & "RS345U&" & ChrW(195), F.UPCE("123454"))
        ' Last digit 5 to 9: 01234500006, check 5.
        Assert.Equal(ChrW(192) & ChrW(202) & "R23UV6&" & ChrW(197), F.UPCE("123456"))
    End Sub

    <Fact>
    Public Sub Interleaved2Of5AppendsCheckDigit()
        ' "123" gets check 6, pairs 12 and 36.
        Assert.Equal(ChrW(198) & "-E" & ChrW(199), F.Interleaved2Of5("123", True))
    End Sub

    <Fact>
    Public Sub Interleaved2Of5PadsAnOddLengthWithALeadingZero()
        ' "0995": pairs 09 and 95, the latter above 93.
        Assert.Equal(ChrW(198) & "*" & ChrW(193) & ChrW(199), F.Interleaved2Of5("995", False))
        ' "12" plus check 3 is odd: "0123", pairs 01 and 23.
        Assert.Equal(ChrW(198) & """8" & ChrW(199), F.Interleaved2Of5("12", True))
    End Sub

    <Fact>
    Public Sub POSTNETPLANETAppendsDigitSumCheck()
        Assert.Equal("*123455*", F.POSTNETPLANET("12345"))
    End Sub

    <Fact>
    Public Sub SCC14HandsBackFourteenDigitsAfter01()
        Dim HRStr As String = String.Empty
        ' 105 + 102 + 1*2 + 12*3 + 34*4 + 56*5 + 78*6 + 90*7 + 12*8 + 31*9 = 2134, Mod 103 = 74.
        Assert.Equal(ChrW(203) & ChrW(200) & "!,BXnz,?j" & ChrW(204), F.SCC14("1234567890123", HRStr))
        Assert.Equal("(01)12345678901231", HRStr)
        F.SCC14("12345", HRStr)
        Assert.Equal("(01)00000000123457", HRStr)
    End Sub

    <Fact>
    Public Sub SSCC18PadsToSeventeenDigitsAndAppendsCheck()
        Dim HRStr As String = String.Empty
        ' Eight zero pairs, then 12*10 + 36*11; 105 + 102 + 516 = 723, Mod 103 = 2.
        Assert.Equal(ChrW(203) & ChrW(200) & New String(ChrW(192), 8) & ",D""" & ChrW(204), F.SSCC18("123", HRStr))
        Assert.Equal("(00)000000000000001236", HRStr)
    End Sub
End Class
