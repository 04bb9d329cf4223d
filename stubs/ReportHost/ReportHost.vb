''' <summary>
''' Stand-in for the report designer on Windows, which creates CRUFLOneD.Font through COM by its
''' ProgId and calls its functions late bound on a field's value. Arguments: the function's name,
''' the field value and, for Code39 and Interleaved2Of5, the check-digit flag.
''' </summary>
Module ReportHost

    Sub Main(ByVal Args() As String)
        Console.OutputEncoding = New Text.UTF8Encoding(False)
        Dim Font As Object = CreateObject("CRUFLOneD.Font")
        Dim HRStr As String = String.Empty
        Select Case Args(0)
            Case "SCC14"
                Console.WriteLine(Font.SCC14(Args(1), HRStr))
                Console.WriteLine(HRStr)
            Case "SSCC18"
                Console.WriteLine(Font.SSCC18(Args(1), HRStr))
                Console.WriteLine(HRStr)
            Case "Code39", "Interleaved2Of5"
                Console.WriteLine(CallByName(Font, Args(0), CallType.Method, Args(1), CBool(Args(2))))
            Case Else
                Console.WriteLine(CallByName(Font, Args(0), CallType.Method, Args(1)))
        End Select
    End Sub

End Module
