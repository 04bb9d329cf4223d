''' <summary>
''' Turns input text into strings of font characters for barcode symbologies: Code 39, Code 128 in
''' sets A, B, C and automatic mode, GS1-128, EAN/JAN/UPC, Interleaved 2 of 5 and a
''' POSTNET/PLANET-style digit string. Each public method computes the symbology's check value and
''' maps code values onto characters of the target font; for Code 128, value 0 becomes Chr(192),
''' values 1 to 94 become the value plus 32, and higher values become the value plus 98. Code128Auto
''' and UCCEAN128 set up the start character, checksum and weight, then hand off to Code128Parse for
''' set switching, the checksum and the stop character. The fixed-set Code 128 methods fall back to
''' Code128Auto when a character does not fit their set, and SCC14 and SSCC18 build a bracketed
''' string for GS1_128. Every method builds its result in shared instance fields such as Code128Str,
''' CheckSum, Pos and cdWeight, so one instance must not run two encodings at once.
''' </summary>
<Runtime.InteropServices.ComVisible(True)> _
<Runtime.InteropServices.ClassInterface(Runtime.InteropServices.ClassInterfaceType.None)> _
<Runtime.InteropServices.Guid("87520C65-77CF-4c96-9FA2-3EAA87860760")> _
Public Class Font
    Implements IFont

    ''' <summary>
    ''' Scratch state shared by the encoders: Pos and Src_Len drive the character loops, and EANSrc
    ''' holds the normalized EAN/UPC digits.
    ''' </summary>
    Private Pos As Integer, Src_Len As Integer, EANSrc As String
    ''' <summary>
    ''' CheckSum accumulates the weighted check value, and PrevMODE records the active Code 128 set
    ''' (1 = A, 2 = B, 3 = C) so that switch characters are emitted only on a change; ByteY and
    ''' ByteX hold the current and next character codes.
    ''' </summary>
    Private CheckSum As Integer, PrevMODE As Integer, ByteY As Integer, ByteX As Integer
    ''' <summary>
    ''' Code128Str collects the output for every symbology, not only Code 128; cdWeight is the
    ''' weight of the next symbol position, and cdSums is ccDigit's working total.
    ''' </summary>
    Private Code128Str As String, cdWeight As Integer, cdSums As Integer
    ''' <summary>
    ''' EANLeft holds a six-letter X/O pattern for the left-half digits; CheckValue keeps the UPC
    ''' check digit because it is written more than once.
    ''' </summary>
    Private EANLeft As String, CheckValue As Integer

    Public Function Code39(ByVal Src As String, ByVal CheckDigit As Boolean) As String _
    Implements IFont.Code39
        ' Any runtime error, such as Asc on an empty string, jumps to ErrHandler, which returns an
        ' empty string.
        On Error GoTo ErrHandler
        Src_Len = Len(Src)
        Dim CharCode As Integer
        Dim Code39Str As String = String.Empty
        ' Copies the input character for character, except that each space becomes a tilde.
        For Pos = 1 To Src_Len
            CharCode = Asc(Mid(Src, Pos, 1))
            If CharCode = 32 Then
                Code39Str = Code39Str + "~"
            Else
                Code39Str = Code39Str + Chr(CharCode)
            End If
        Next
        ' Code128Str is reused as the output buffer, opened with the start asterisk.
        Code128Str = "*" + Code39Str
        If CheckDigit Then
            Src_Len = Len(Src)
            CheckSum = 0
            ' Modulo 43 check: digits count 0 to 9, uppercase letters 10 to 35, and the listed
            ' symbols the values below; any other character, including lowercase, adds nothing.
            ' For example, "AB1" gives 10 + 11 + 1 = 22, so the check character is "M".
            For Pos = 1 To Src_Len
                CharCode = Asc(Mid(Src, Pos, 1))
                If CharCode >= 48 And CharCode <= 57 Then
                    CheckSum = CheckSum + CharCode - 48
                ElseIf CharCode >= 65 And CharCode <= 90 Then
                    CheckSum = CheckSum + CharCode - 65 + 10
                ElseIf CharCode = 45 Then
                    CheckSum = CheckSum + 36
                ElseIf CharCode = 46 Then
                    CheckSum = CheckSum + 37
                ElseIf CharCode = 32 Then
                    CheckSum = CheckSum + 38
                ElseIf CharCode = 61 Then
                    CheckSum = CheckSum + 38
                ElseIf CharCode = 42 Then
                    CheckSum = CheckSum + 39
                ElseIf CharCode = 36 Then
                    CheckSum = CheckSum + 39
                ElseIf CharCode = 47 Then
                    CheckSum = CheckSum + 40
                ElseIf CharCode = 43 Then
                    CheckSum = CheckSum + 41
                ElseIf CharCode = 37 Then
                    CheckSum = CheckSum + 42
                End If
            Next
            CheckSum = CheckSum Mod 43
            ' Values 0 to 35 map back to digits and uppercase letters; 36 to 42 map to the
            ' characters listed below.
            If CheckSum >= 0 And CheckSum <= 9 Then
                Code128Str = Code128Str + Chr(CheckSum + 48)
            ElseIf CheckSum >= 10 And CheckSum <= 35 Then
                Code128Str = Code128Str + Chr(CheckSum - 10 + 65)
            ElseIf CheckSum = 36 Then
                Code128Str = Code128Str + "|"
            ElseIf CheckSum = 37 Then
                Code128Str = Code128Str + "$"
            ElseIf CheckSum = 38 Then
                Code128Str = Code128Str + "~"
            ElseIf CheckSum = 39 Then
                Code128Str = Code128Str + "*"
            ElseIf CheckSum = 40 Then
                Code128Str = Code128Str + "+"
            ElseIf CheckSum = 41 Then
                Code128Str = Code128Str + "{"
            ElseIf CheckSum = 42 Then
                Code128Str = Code128Str + "&"
            End If
        End If
        ' Closing asterisk, so "AB1" without a check digit returns "*AB1*".
        Code128Str = Code128Str + "*"
        Return Code128Str
ErrHandler:
        Return String.Empty
    End Function

    ''' <summary>
    ''' Starts in set B (start value 104, glyph Chr(202)), or in set A (103, Chr(201)) when the
    ''' first character is a control code, and then lets Code128Parse switch sets as needed.
    ''' </summary>
    Public Function Code128Auto(ByVal Src As String) As String _
    Implements IFont.Code128Auto
        On Error GoTo ErrHandler
        Src_Len = Len(Src)
        CheckSum = 104
        PrevMODE = 2
        Code128Str = Chr(202)
        ' With empty input, Asc fails here, so the result is an empty string.
        ByteY = Asc(Mid(Src, 1, 1))
        If ByteY <= 31 And ByteY >= 0 Then
            PrevMODE = 1
            Code128Str = Chr(201)
            CheckSum = 103
        End If
        ' The start value is added unweighted, so data weights begin at 1.
        cdWeight = 1
        Code128Parse(Src)
        Return Code128Str

ErrHandler:
        Return String.Empty
    End Function

    ''' <summary>
    ''' Puts a start C and an FNC1 (value 102, glyph Chr(200)) in front of the data, without parsing
    ''' any bracketed application identifiers.
    ''' </summary>
    Public Function UCCEAN128(ByVal Src As String) As String _
    Implements IFont.UCCEAN128
        On Error GoTo ErrHandler

        Src_Len = Len(Src)
        CheckSum = 105
        PrevMODE = 3
        Code128Str = Chr(203) & Chr(200)
        ' The FNC1 sits at weight 1, so the first data character gets weight 2. For example, "12"
        ' gives 105 + 102 + 2*12 = 231; 231 mod 103 = 25, so the check glyph is Chr(57) "9".
        CheckSum += 102
        cdWeight = 2
        Code128Parse(Src)
        Return Code128Str

ErrHandler:
        Return String.Empty
    End Function

    ''' <summary>
    ''' Encodes text in which application identifiers are written in parentheses, starting in set C;
    ''' each "(" becomes an FNC1, and the matching ")" is dropped.
    ''' </summary>
    Public Function GS1_128(ByVal Src As String) As String Implements IFont.GS1_128
        Dim inpar As Boolean
        On Error GoTo ErrHandler

        Src_Len = Len(Src)
        CheckSum = 105
        cdWeight = 1
        PrevMODE = 3
        Code128Str = Chr(203)
        Pos = 1
        Dim cDouble As Integer
        Dim cDoubleProceed As Boolean
        ' The loop mirrors Code128Parse, with extra handling for the brackets.
        Do While Pos <= Src_Len
            ByteY = Asc(Mid(Src, Pos, 1))
            cDoubleProceed = False
            If Pos + 1 <= Src_Len Then
                ByteX = Asc(Mid(Src, Pos + 1, 1))
                ' Two consecutive digits are packed into one set C value from 0 to 99, switching
                ' to C first if needed; the switch character takes a weight position itself, hence
                ' the extra increment.
                If ByteY >= 48 And ByteY <= 57 And ByteX >= 48 And ByteX <= 57 Then
                    cDouble = (ByteY - 48) * 10 + (ByteX - 48)
                    If PrevMODE <> 3 Then
                        Code128Str = Code128Str + Chr(197)
                        CheckSum = CheckSum + cdWeight * 99
                        cdWeight += 1
                        PrevMODE = 3
                    End If
                    ' Value 0 becomes Chr(192), 1 to 94 become the value plus 32, and 95 to 99
                    ' become the value plus 98 (Chr(193) to Chr(197)).
                    If cDouble = 0 Then
                        Code128Str = Code128Str + Chr(192)
                    ElseIf cDouble > 0 And cDouble < 95 Then
                        Code128Str = Code128Str + Chr(cDouble + 32)
                    Else
                        Code128Str = Code128Str + Chr(cDouble + 98)
                    End If
                    CheckSum = CheckSum + cdWeight * cDouble
                    Pos = (Pos + 2)
                    cDoubleProceed = True
                End If
            End If
            ' An opening bracket emits an FNC1 (value 102) and consumes one symbol position like
            ' any data character.
            If ByteY = 40 And Not cDoubleProceed Then
                Code128Str = Code128Str + Chr(200)
                CheckSum = CheckSum + cdWeight * 102
                inpar = True
                Pos += 1
                cDoubleProceed = True
            End If
            ' A closing bracket after an opening one produces nothing: decrementing cdWeight
            ' cancels the increment at the end of the loop, so no position is used. A ")" without
            ' a preceding "(" is encoded as an ordinary set B character.
            If ByteY = 41 And inpar And Not cDoubleProceed Then
                inpar = False
                Pos += 1
                cdWeight -= 1
                cDoubleProceed = True
            End If
            If Not cDoubleProceed Then
                ' Control codes 0 to 31 need set A, where the value is the code plus 64 and the
                ' glyph is the code plus 96; code 31 has value 95 and therefore uses Chr(193).
                If ByteY >= 0 And ByteY <= 31 Then
                    If PrevMODE <> 1 Then
                        Code128Str = Code128Str + Chr(199)
                        CheckSum = CheckSum + cdWeight * 101
                        cdWeight += 1
                        PrevMODE = 1
                    End If
                    If ByteY = 31 Then
                        Code128Str = Code128Str + Chr(193)
                        CheckSum = CheckSum + cdWeight * 95
                    Else
                        Code128Str = Code128Str + Chr(ByteY + 96)
                        CheckSum = CheckSum + cdWeight * (ByteY + 64)
                    End If
                Else
                    If PrevMODE <> 2 Then
                        Code128Str = Code128Str + Chr(198)
                        CheckSum = CheckSum + cdWeight * 100
                        cdWeight += 1
                        PrevMODE = 2
                    End If
                    ' Space has value 0, so it emits Chr(192) but adds nothing to the checksum;
                    ' DEL (127) has value 95.
                    If ByteY = 32 Then
                        Code128Str = Code128Str + Chr(192)
                    ElseIf ByteY = 127 Then
                        Code128Str = Code128Str + Chr(193)
                        CheckSum = CheckSum + cdWeight * 95
                    ElseIf ByteY < 127 And ByteY > 32 Then
                        Code128Str = Code128Str + Chr(ByteY)
                        CheckSum = CheckSum + cdWeight * (ByteY - 32)
                    End If
                End If
                Pos += 1
            End If
            cdWeight += 1
        Loop
        ' Example: "(01)12" gives 105 + 1*102 + 2*1 + 3*12 = 245; 245 mod 103 = 39, so the check
        ' glyph is Chr(71) "G" and the output is Chr(203) Chr(200) "!,G" Chr(204).
        CheckSum = CheckSum Mod 103
        If CheckSum = 0 Then
            Code128Str = Code128Str + Chr(192)
        ElseIf CheckSum <= 94 Then
            Code128Str = Code128Str + Chr(CheckSum + 32)
        Else
            Code128Str = Code128Str + Chr(CheckSum + 98)
        End If
        ' Chr(204) ends each Code 128 result in this class.
        Code128Str = Code128Str + Chr(204)
        Return Code128Str

ErrHandler:
        Return String.Empty
    End Function

    ''' <summary>
    ''' Shared body for Code128Auto and UCCEAN128. Callers must first set Src_Len, CheckSum,
    ''' PrevMODE, cdWeight and Code128Str (with its start characters), because this routine only
    ''' continues them.
    ''' </summary>
    Private Sub Code128Parse(ByVal Src As String)
        Pos = 1
        Do While Pos <= Src_Len
            ByteY = Asc(Mid(Src, Pos, 1))
            Dim cDouble As Integer
            Dim cDoubleProceed As Boolean = False
            If Pos + 1 <= Src_Len Then
                ByteX = Asc(Mid(Src, Pos + 1, 1))
                ' Digit pairs take precedence over single characters, so any run of two or more
                ' digits goes to set C; a lone digit is encoded in set B.
                If ByteY >= 48 And ByteY <= 57 And ByteX >= 48 And ByteX <= 57 Then
                    cDouble = (ByteY - 48) * 10 + (ByteX - 48)
                    ' Example: Code128Auto("12") starts in B at 104, the switch to C at weight 1
                    ' adds 99 (203), and the pair 12 at weight 2 adds 24 (227); 227 mod 103 = 21,
                    ' giving check "5" and the output Chr(202) Chr(197) ",5" Chr(204).
                    If PrevMODE <> 3 Then
                        Code128Str = Code128Str + Chr(197)
                        CheckSum = CheckSum + cdWeight * 99
                        cdWeight = cdWeight + 1
                        PrevMODE = 3
                    End If
                    If cDouble = 0 Then
                        Code128Str = Code128Str + Chr(192)
                    ElseIf cDouble > 0 And cDouble < 95 Then
                        Code128Str = Code128Str + Chr(cDouble + 32)
                    Else
                        Code128Str = Code128Str + Chr(cDouble + 98)
                    End If
                    CheckSum = CheckSum + cdWeight * cDouble
                    Pos = (Pos + 2)
                    cDoubleProceed = True
                End If
            End If
            If Not cDoubleProceed Then
                ' Control codes force set A and everything else goes to set B, so set A is kept
                ' only while control codes continue.
                If ByteY >= 0 And ByteY <= 31 Then
                    If PrevMODE <> 1 Then
                        Code128Str = Code128Str + Chr(199)
                        CheckSum = CheckSum + cdWeight * 101
                        cdWeight = cdWeight + 1
                        PrevMODE = 1
                    End If
                    If ByteY = 31 Then
                        Code128Str = Code128Str + Chr(193)
                        CheckSum = CheckSum + cdWeight * 95
                    Else
                        Code128Str = Code128Str + Chr(ByteY + 96)
                        CheckSum = CheckSum + cdWeight * (ByteY + 64)
                    End If
                Else
                    If PrevMODE <> 2 Then
                        Code128Str = Code128Str + Chr(198)
                        CheckSum = CheckSum + cdWeight * 100
                        cdWeight = cdWeight + 1
                        PrevMODE = 2
                    End If
                    If ByteY = 32 Then
                        Code128Str = Code128Str + Chr(192)
                    ElseIf ByteY = 127 Then
                        Code128Str = Code128Str + Chr(193)
                        CheckSum = CheckSum + cdWeight * 95
                    ElseIf ByteY < 127 And ByteY > 32 Then
                        Code128Str = Code128Str + Chr(ByteY)
                        CheckSum = CheckSum + cdWeight * (ByteY - 32)
                    End If
                End If
                Pos += 1
            End If
            cdWeight += 1
        Loop
        ' The check value modulo 103 is mapped with the same value-to-glyph rule as the data.
        CheckSum = CheckSum Mod 103
        If CheckSum = 0 Then
            Code128Str = Code128Str + Chr(192)
        ElseIf CheckSum <= 94 Then
            Code128Str = Code128Str + Chr(CheckSum + 32)
        Else
            Code128Str = Code128Str + Chr(CheckSum + 98)
        End If
        Code128Str = Code128Str + Chr(204)
    End Sub

    ''' <summary>
    ''' Encodes entirely in set A (codes 0 to 95); if any character is outside that range, the whole
    ''' input is re-encoded by Code128Auto instead.
    ''' </summary>
    Public Function Code128A(ByVal Src As String) As String _
    Implements IFont.Code128A
        On Error GoTo ErrHandler
        Src_Len = Len(Src)
        CheckSum = 103
        Code128Str = Chr(201)
        cdWeight = 1
        For Pos = 1 To Src_Len
            ByteY = Asc(Mid(Src, Pos, 1))
            ' Space is value 0 and adds nothing to the checksum.
            If ByteY = 32 Then
                Code128Str = Code128Str + Chr(192)
            ElseIf ByteY = 31 Then
                Code128Str = Code128Str + Chr(193)
                CheckSum = CheckSum + cdWeight * 95
            ElseIf ByteY <= 95 And ByteY > 32 Then
                Code128Str = Code128Str + Chr(ByteY)
                CheckSum = CheckSum + cdWeight * (ByteY - 32)
            ElseIf ByteY >= 0 And ByteY <= 31 Then
                Code128Str = Code128Str + Chr(ByteY + 96)
                CheckSum = CheckSum + cdWeight * (ByteY + 64)
            Else
                ' Code128Auto resets all shared state, so the partial set A output is discarded.
                Code128Str = Code128Auto(Src)
                Return Code128Str
            End If
            cdWeight = cdWeight + 1
        Next
        CheckSum = CheckSum Mod 103
        If CheckSum = 0 Then
            Code128Str = Code128Str + Chr(192)
        ElseIf CheckSum <= 94 Then
            Code128Str = Code128Str + Chr(CheckSum + 32)
        Else
            Code128Str = Code128Str + Chr(CheckSum + 98)
        End If
        Code128Str = Code128Str + Chr(204)
        Return Code128Str

ErrHandler:
        Return String.Empty
    End Function

    ''' <summary>
    ''' Set B counterpart of Code128A: control codes and characters above 127 trigger the
    ''' Code128Auto fallback.
    ''' </summary>
    Public Function Code128B(ByVal Src As String) As String _
    Implements IFont.Code128B
        On Error GoTo ErrHandler
        Src_Len = Len(Src)
        CheckSum = 104
        Code128Str = Chr(202)
        cdWeight = 1
        For Pos = 1 To Src_Len
            ByteY = Asc(Mid(Src, Pos, 1))
            If ByteY = 32 Then
                Code128Str = Code128Str + Chr(192)
            ElseIf ByteY = 127 Then
                Code128Str = Code128Str + Chr(193)
                CheckSum = CheckSum + cdWeight * 95
            ElseIf ByteY < 127 And ByteY > 32 Then
                Code128Str = Code128Str + Chr(ByteY)
                CheckSum = CheckSum + cdWeight * (ByteY - 32)
            Else
                Code128Str = Code128Auto(Src)
                Return Code128Str
            End If
            cdWeight = cdWeight + 1
        Next
        CheckSum = CheckSum Mod 103
        If CheckSum = 0 Then
            Code128Str = Code128Str + Chr(192)
        ElseIf CheckSum <= 94 Then
            Code128Str = Code128Str + Chr(CheckSum + 32)
        Else
            Code128Str = Code128Str + Chr(CheckSum + 98)
        End If
        Code128Str = Code128Str + Chr(204)
        Return Code128Str

ErrHandler:
        Return String.Empty
    End Function

    ''' <summary>
    ''' Encodes digit pairs in set C. An odd trailing character is emitted after a switch to set B,
    ''' and any pair that is not two digits falls back to Code128Auto.
    ''' </summary>
    Public Function Code128C(ByVal Src As String) As String _
    Implements IFont.Code128C
        On Error GoTo ErrHandler
        Src_Len = Len(Src)
        CheckSum = 105
        Code128Str = Chr(203)
        cdWeight = 1
        Pos = 1
        Do While Pos <= Src_Len
            ByteY = Asc(Mid(Src, Pos, 1))
            Dim cDouble As Integer
            If Pos + 1 <= Src_Len Then
                ByteX = Asc(Mid(Src, Pos + 1, 1))
                If ByteY >= 48 And ByteY <= 57 And ByteX >= 48 And ByteX <= 57 Then
                    cDouble = (ByteY - 48) * 10 + (ByteX - 48)
                    If cDouble = 0 Then
                        Code128Str = Code128Str + Chr(192)
                    ElseIf cDouble > 0 And cDouble < 95 Then
                        Code128Str = Code128Str + Chr(cDouble + 32)
                    Else
                        Code128Str = Code128Str + Chr(cDouble + 98)
                    End If
                    CheckSum = CheckSum + cdWeight * cDouble
                    Pos = (Pos + 2)
                Else
                    Code128Str = Code128Auto(Src)
                    Return Code128Str
                End If
            Else
                ' Reached only for the last character of odd-length input; the switch to B costs
                ' one weight position. For example, "123" gives 105 + 1*12 + 2*100 + 3*19 = 374;
                ' 374 mod 103 = 65, giving check "a" and the output Chr(203) "," Chr(198) "3a"
                ' Chr(204).
                Code128Str = Code128Str + Chr(198)
                CheckSum = CheckSum + cdWeight * 100
                cdWeight = cdWeight + 1
                If ByteY = 32 Then
                    Code128Str = Code128Str + Chr(192)
                ElseIf ByteY = 127 Then
                    Code128Str = Code128Str + Chr(193)
                    CheckSum = CheckSum + cdWeight * 95
                ElseIf ByteY < 127 And ByteY > 32 Then
                    Code128Str = Code128Str + Chr(ByteY)
                    CheckSum = CheckSum + cdWeight * (ByteY - 32)
                Else
                    Code128Str = Code128Auto(Src)
                    Return Code128Str
                End If
                Pos = (Pos + 1)
            End If
            cdWeight = cdWeight + 1
        Loop
        CheckSum = CheckSum Mod 103
        If CheckSum = 0 Then
            Code128Str = Code128Str + Chr(192)
        ElseIf CheckSum <= 94 Then
            Code128Str = Code128Str + Chr(CheckSum + 32)
        Else
            Code128Str = Code128Str + Chr(CheckSum + 98)
        End If
        Code128Str = Code128Str + Chr(204)
        Return Code128Str

ErrHandler:
        Return String.Empty
    End Function

    ''' <summary>
    ''' Modulo 10 check digit for EAN and UPC: walking from the rightmost digit, odd positions weigh
    ''' 3 and even positions 1, and the result is the amount that brings the sum up to a multiple of
    ''' 10. For example, "12" gives 2*3 + 1 = 7, so the check is 3. It overwrites the shared Pos and
    ''' Src_Len, so it must not be called inside a loop over them.
    ''' </summary>
    Private Function ccDigit(ByVal EANSrc As String) As Integer
        Src_Len = Len(EANSrc)
        cdSums = 0
        For Pos = 1 To Src_Len
            If Pos Mod 2 = 1 Then
                cdSums = cdSums + (Asc(Mid(EANSrc, Src_Len - Pos + 1, 1)) - 48) * 3
            Else
                cdSums = cdSums + Asc(Mid(EANSrc, Src_Len - Pos + 1, 1)) - 48
            End If
        Next
        cdSums = cdSums Mod 10
        If cdSums <> 0 Then cdSums = (10 - cdSums)
        ccDigit = cdSums
    End Function

    ''' <summary>
    ''' The check digit is always computed from the first 12 digits, never taken from the input.
    ''' </summary>
    Public Function EAN13(ByVal Src As String) As String _
    Implements IFont.EAN13
        On Error GoTo ErrHandler
        EANSrc = Src
        Src_Len = Len(Src)
        ' Short input is padded with zeros on the right and long input is cut to 12, so "123"
        ' becomes "123000000000".
        If Src_Len < 12 Then
            Do While Len(EANSrc) < 12
                EANSrc = EANSrc + "0"
            Loop
        ElseIf Src_Len > 12 Then
            EANSrc = Left(EANSrc, 12)
        End If
        ' The first digit selects which of the six left-half digits are written in X form and
        ' which in O form.
        Select Case Asc(Mid(EANSrc, 1, 1)) - 48
            Case 0
                EANLeft = "XXXXXX"
            Case 1
                EANLeft = "XXOXOO"
            Case 2
                EANLeft = "XXOOXO"
            Case 3
                EANLeft = "XXOOOX"
            Case 4
                EANLeft = "XOXXOO"
            Case 5
                EANLeft = "XOOXXO"
            Case 6
                EANLeft = "XOOOXX"
            Case 7
                EANLeft = "XOXOXO"
            Case 8
                EANLeft = "XOXOOX"
            Case 9
                EANLeft = "XOOXOX"
        End Select

        ' The leading character is the first digit offset by 192, followed by Chr(202); the first
        ' digit is not repeated among the left-half digits.
        Code128Str = Chr(Asc(Mid(EANSrc, 1, 1)) - 48 + 192) & Chr(202)

        ' X digits are written as the digit itself; O digits are shifted by 81 from their value,
        ' so 0 becomes "Q" and 9 becomes "Z".
        For Pos = 2 To 7
            Select Case Mid(EANLeft, Pos - 1, 1)
                Case "X"
                    Code128Str = Code128Str + Mid(EANSrc, Pos, 1)
                Case "O"
                    Code128Str = Code128Str + Chr(Asc(Mid(EANSrc, Pos, 1)) - 48 + 81)
            End Select
        Next
        Code128Str = Code128Str + "*"
        ' Right-half digits are shifted to "A" through "J", the check digit follows in the same
        ' range, and Chr(205) ends the string.
        For Pos = 8 To 12
            Code128Str = Code128Str + Chr(Asc(Mid(EANSrc, Pos, 1)) - 48 + 65)
        Next
        Code128Str = Code128Str + Chr(ccDigit(EANSrc) + 65)

        Code128Str = Code128Str + Chr(205)
        Return Code128Str

ErrHandler:
        Return String.Empty
    End Function

    ''' <summary>
    ''' Same layout as EAN13 but for seven digits and without an X/O pattern. For example, "1234567"
    ''' has weighted sum 21 + 6 + 15 + 4 + 9 + 2 + 3 = 60, so the check is 0 and the output is
    ''' Chr(202) "1234*FGHA" Chr(205).
    ''' </summary>
    Public Function EAN8(ByVal Src As String) As String _
    Implements IFont.EAN8
        On Error GoTo ErrHandler
        Src_Len = Len(Src)
        EANSrc = Src
        If Src_Len < 7 Then
            Do While Len(EANSrc) < 7
                EANSrc = EANSrc + "0"
            Loop
        ElseIf Src_Len > 7 Then
            EANSrc = Left(EANSrc, 7)
        End If

        Code128Str = Chr(202)
        For Pos = 1 To 4
            Code128Str = Code128Str + Mid(EANSrc, Pos, 1)
        Next
        Code128Str = Code128Str + "*"
        For Pos = 5 To 7
            Code128Str = Code128Str + Chr(Asc(Mid(EANSrc, Pos, 1)) - 48 + 65)
        Next
        Code128Str = Code128Str + Chr(ccDigit(EANSrc) + 65)
        Code128Str = Code128Str + Chr(205)
        Return Code128Str

ErrHandler:
        Return String.Empty
    End Function

    ''' <summary>
    ''' Accepts only input starting with "49" and otherwise returns an empty string without
    ''' encoding; the rest is done by EAN13.
    ''' </summary>
    Public Function JAN13(ByVal Src As String) As String _
    Implements IFont.JAN13
        If Mid(Src, 1, 2) <> "49" Then
            Return String.Empty
        Else
            Return EAN13(Src)
        End If
    End Function

    Public Function JAN8(ByVal Src As String) As String _
    Implements IFont.JAN8
        If Mid(Src, 1, 2) <> "49" Then
            Return String.Empty
        Else
            Return EAN8(Src)
        End If
    End Function

    ''' <summary>
    ''' Builds the code from 11 digits, padded with zeros on the right or truncated, plus a computed
    ''' check digit.
    ''' </summary>
    Public Function UPCA(ByVal Src As String) As String _
    Implements IFont.UPCA
        On Error GoTo ErrHandler
        Src_Len = Len(Src)
        EANSrc = Src
        If Src_Len < 11 Then
            Do While Len(EANSrc) < 11
                EANSrc = EANSrc + "0"
            Loop
        ElseIf Src_Len > 11 Then
            EANSrc = Left(EANSrc, 11)
        End If
        ' The first digit appears twice: as a leading character offset by 192, and again offset by
        ' 97 ("a" to "j"); digits 2 to 6 follow as themselves.
        Code128Str = Chr(Asc(Mid(EANSrc, 1, 1)) - 48 + 192) & Chr(202)
        Code128Str = Code128Str + Chr(Asc(Mid(EANSrc, 1, 1)) - 48 + 97)
        For Pos = 2 To 6
            Code128Str = Code128Str + Mid(EANSrc, Pos, 1)
        Next
        Code128Str = Code128Str + "*"
        For Pos = 7 To 11
            Code128Str = Code128Str + Chr(Asc(Mid(EANSrc, Pos, 1)) - 48 + 65)
        Next
        ' The check digit is also written twice: offset by 113 ("q" to "z") before Chr(205), and
        ' offset by 192 after it. For example, "03600029145" sums to 58, so the check is 2,
        ' written as "s" and Chr(194).
        CheckValue = ccDigit(EANSrc)
        Code128Str = Code128Str + Chr(CheckValue + 113)

        Code128Str = Code128Str & Chr(205) & Chr(CheckValue + 192)

        Return Code128Str

ErrHandler:
        Return String.Empty
    End Function

    ''' <summary>
    ''' Encodes six digits with a leading number system 0; the check digit comes from the expanded
    ''' 11-digit form and selects the X/O pattern of the six digits.
    ''' </summary>
    Public Function UPCE(ByVal Src As String) As String _
    Implements IFont.UPCE
        On Error GoTo ErrHandler
        Src_Len = Len(Src)
        EANSrc = Src
        If Src_Len < 6 Then
            Do While Len(EANSrc) < 6
                EANSrc = EANSrc + "0"
            Loop
        ElseIf Src_Len > 6 Then
            EANSrc = Left(Src, 6)
        End If
        ' The prefixed "0" makes EANSrc seven characters, which ccE2A expects; positions 2 to 7
        ' hold the six data digits.
        EANSrc = "0" + EANSrc
        CheckValue = ccDigit(ccE2A(EANSrc))
        Select Case CheckValue
            Case 0
                EANLeft = "OOOXXX"
            Case 1
                EANLeft = "OOXOXX"
            Case 2
                EANLeft = "OOXXOX"
            Case 3
                EANLeft = "OOXXXO"
            Case 4
                EANLeft = "OXOOXX"
            Case 5
                EANLeft = "OXXOOX"
            Case 6
                EANLeft = "OXXXOO"
            Case 7
                EANLeft = "OXOXOX"
            Case 8
                EANLeft = "OXOXXO"
            Case 9
                EANLeft = "OXXOXO"
        End Select
        ' The number system 0 is written as Chr(192), and the check digit appears only as a
        ' trailing character offset by 192, after "&".
        Code128Str = Chr(192) & Chr(202)
        For Pos = 2 To 7
            Select Case Mid(EANLeft, Pos - 1, 1)
                Case "X"
                    Code128Str = Code128Str + Mid(EANSrc, Pos, 1)
                Case "O"
                    Code128Str = Code128Str + Chr(Asc(Mid(EANSrc, Pos, 1)) - 48 + 81)
            End Select
        Next
        Code128Str = Code128Str + "&" + Chr(CheckValue + 192)
        Return Code128Str

ErrHandler:
        Return String.Empty
    End Function

    ''' <summary>
    ''' Expands a seven-character string (number system plus six digits) to 11 digits, choosing
    ''' where to insert zeros by its last digit. For example, "0123450" ends in 0, giving "012" +
    ''' "0" + "0000" + "345" = "01200000345".
    ''' </summary>
    Private Function ccE2A(ByVal EANSrc As String) As String
        Select Case Mid(EANSrc, 7, 1)
            Case "0", "1", "2"
                ccE2A = Mid(EANSrc, 1, 3) + Mid(EANSrc, 7, 1) + "0000" + Mid(EANSrc, 4, 3)
            Case "3"
                ccE2A = Mid(EANSrc, 1, 4) + "00000" + Mid(EANSrc, 5, 2)
            Case "4"
                ccE2A = Mid(EANSrc, 1, 5) + "00000" + Mid(EANSrc, 6, 1)
            Case "5", "6", "7", "8", "9"
                ccE2A = Mid(EANSrc, 1, 6) + "0000" + Mid(EANSrc, 7, 1)
        End Select
    End Function

    ''' <summary>
    ''' Encodes digit pairs, optionally appending a modulo 10 check digit, and adds a leading zero
    ''' whenever needed to make the digit count even.
    ''' </summary>
    Public Function Interleaved2Of5(ByVal Src As String, ByVal CheckDigit As Boolean) As String _
    Implements IFont.Interleaved2Of5
        On Error GoTo ErrHandler
        Src_Len = Len(Src)
        Dim PaddedSrc As String
        If CheckDigit Then
            CheckSum = 0
            ' Weights alternate 3, 1, 3 starting from the rightmost digit; 4 - cdWeight toggles
            ' between the two.
            cdWeight = 3
            For Pos = 1 To Src_Len
                ByteY = Asc(Mid(Src, Src_Len + 1 - Pos, 1)) - 48
                CheckSum = CheckSum + ByteY * cdWeight
                cdWeight = 4 - cdWeight
            Next
            CheckSum = CheckSum Mod 10
            If CheckSum <> 0 Then CheckSum = (10 - CheckSum)
            ' Example: "1234" gives 4*3 + 3 + 2*3 + 1 = 22, so the check is 8; "12348" has odd
            ' length, so it becomes "012348".
            PaddedSrc = Src + Chr(CheckSum + 48)
            If Len(PaddedSrc) Mod 2 = 1 Then PaddedSrc = "0" + PaddedSrc
        Else
            If Src_Len Mod 2 = 1 Then
                PaddedSrc = "0" + Src
            Else
                PaddedSrc = Src
            End If
        End If
        Src_Len = Len(PaddedSrc)
        Code128Str = Chr(198)
        Pos = 1
        ' CheckSum is reused here for the pair value: 0 to 93 is written plus 33, and 94 to 99
        ' plus 98. "012348" gives pairs 1, 23 and 48, written as a double quote, "8" and "Q",
        ' framed by Chr(198) and Chr(199).
        Do While Pos < Src_Len
            CheckSum = Asc(Mid(PaddedSrc, Pos, 1)) - 48
            CheckSum = 10 * CheckSum + Asc(Mid(PaddedSrc, Pos + 1, 1)) - 48
            If CheckSum < 94 Then
                Code128Str = Code128Str + Chr(CheckSum + 33)
            Else
                Code128Str = Code128Str + Chr(CheckSum + 98)
            End If
            Pos = Pos + 2
        Loop
        Code128Str = Code128Str + Chr(199)
        Return Code128Str

ErrHandler:
        Return String.Empty
    End Function

    ''' <summary>
    ''' Wraps the digits in asterisks and adds a check digit that brings the plain digit sum to a
    ''' multiple of 10; "12345" sums to 15, so the result is "*123455*".
    ''' </summary>
    Public Function POSTNETPLANET(ByVal Src As String) As String _
    Implements IFont.POSTNETPLANET
        On Error GoTo ErrHandler
        Src_Len = Len(Src)
        CheckSum = 0
        Code128Str = "*" + Src
        For Pos = 1 To Src_Len
            CheckSum = CheckSum + Asc(Mid(Src, Pos, 1)) - 48
        Next
        CheckSum = CheckSum Mod 10
        If CheckSum <> 0 Then CheckSum = (10 - CheckSum)
        Code128Str = Code128Str + Chr(CheckSum + 48)
        Code128Str = Code128Str + "*"
        Return Code128Str

ErrHandler:
        Return String.Empty
    End Function

    ''' <summary>
    ''' Pads the input with zeros on the left or cuts it to 13 digits, then appends a GS1 check
    ''' digit. The bracketed "(01)" form is returned through HRStr as readable text and is also what
    ''' GS1_128 encodes.
    ''' </summary>
    Public Function SCC14(ByVal Src As String, ByRef HRStr As String) As String _
    Implements IFont.SCC14
        Dim SrcLeft As String
        SrcLeft = ccTrimOrAdd(Src, 13)
        SrcLeft += Chr(ccGS1Digit(SrcLeft) + 48)
        HRStr = "(01)" + SrcLeft
        Return GS1_128(HRStr)
    End Function

    ''' <summary>
    ''' Same as SCC14, but with 17 digits and the "(00)" prefix.
    ''' </summary>
    Public Function SSCC18(ByVal Src As String, ByRef HRStr As String) As String _
    Implements IFont.SSCC18
        Dim SrcLeft As String
        SrcLeft = ccTrimOrAdd(Src, 17)
        SrcLeft += Chr(ccGS1Digit(SrcLeft) + 48)
        HRStr = "(00)" + SrcLeft
        Return GS1_128(HRStr)
    End Function

    ''' <summary>
    ''' Unlike the EAN methods, this pads with zeros on the left, so "123" with LenNeeded 5 becomes
    ''' "00123"; longer input keeps its first LenNeeded characters.
    ''' </summary>
    Private Function ccTrimOrAdd(ByVal Src As String, ByVal LenNeeded As Integer) As String
        Dim TempStr As String
        Dim q As Integer
        Dim Srcx_Len As Integer
        Srcx_Len = Len(Src)
        If Srcx_Len = LenNeeded Then
            TempStr = Src
        ElseIf Srcx_Len > LenNeeded Then
            TempStr = Mid(Src, 1, LenNeeded)
        Else
            TempStr = Src
            For q = 1 To LenNeeded - Srcx_Len
                TempStr = "0" + TempStr
            Next
        End If
        Return TempStr
    End Function

    ''' <summary>
    ''' Same modulo 10 rule as ccDigit, with weight 3 applied as the digit plus twice the digit. It
    ''' uses only local variables, so the shared Pos and Src_Len stay intact. For example, "12"
    ''' gives 2 + 4 + 1 = 7, so the check is 3.
    ''' </summary>
    Private Function ccGS1Digit(ByVal Src As String) As Integer
        Dim SrcCheckSum As Integer
        SrcCheckSum = 0
        Dim cdSrc_Len As Integer, ccdPos As Integer, ccdDigit As Integer
        cdSrc_Len = Len(Src)
        For ccdPos = 1 To cdSrc_Len
            ccdDigit = Asc(Mid(Src, cdSrc_Len - ccdPos + 1, 1)) - 48
            SrcCheckSum = SrcCheckSum + ccdDigit
            If ccdPos Mod 2 = 1 Then SrcCheckSum = SrcCheckSum + 2 * ccdDigit
        Next
        ' A sum that is already a multiple of 10 yields 10 here, which is folded to 0.
        SrcCheckSum = 10 - SrcCheckSum Mod 10
        If SrcCheckSum = 10 Then SrcCheckSum = 0
        ccGS1Digit = SrcCheckSum
    End Function

End Class
