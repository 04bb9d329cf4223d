' Declares the COM-exposed set of barcode encoding calls: each takes source text and returns a
' string, Code39 and Interleaved2Of5 also take a check-digit flag, and SCC14 and SSCC18 pass a
' second string back through HRStr.
Imports System.Runtime.InteropServices

''' <summary>
''' The fixed Guid and dual binding let COM clients call through either the vtable or IDispatch, so
''' existing clients depend on the Guid and member order staying unchanged.
''' </summary>
<Guid("7DDC5DD4-11E2-44aa-AF74-B04AF2B66408"), InterfaceType(ComInterfaceType.InterfaceIsDual), ComVisible(True)> Public Interface IFont

    'Font function calls
    Function Code39(ByVal Src As String, ByVal CheckDigit As Boolean) As String
    Function Code128Auto(ByVal Src As String) As String
    Function UCCEAN128(ByVal Src As String) As String
    Function GS1_128(ByVal Src As String) As String
    Function Code128A(ByVal Src As String) As String
    Function Code128B(ByVal Src As String) As String
    Function Code128C(ByVal Src As String) As String
    Function EAN13(ByVal Src As String) As String
    Function EAN8(ByVal Src As String) As String
    Function JAN13(ByVal Src As String) As String
    Function JAN8(ByVal Src As String) As String
    Function UPCA(ByVal Src As String) As String
    Function UPCE(ByVal Src As String) As String
    Function Interleaved2Of5(ByVal Src As String, ByVal CheckDigit As Boolean) As String
    Function POSTNETPLANET(ByVal Src As String) As String

    'Composite functions that return encoded string and HRStr
    Function SCC14(ByVal Src As String, _
        ByRef HRStr As String) As String

    ''' <summary>
    ''' As with SCC14, HRStr is ByRef so the caller's variable receives the second result alongside
    ''' the return value.
    ''' </summary>
    Function SSCC18(ByVal Src As String, _
        ByRef HRStr As String) As String

End Interface
