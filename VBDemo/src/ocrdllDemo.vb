''' <summary>
''' VB Demo's part of the OCRDLL module: ocrdll.vb, shared with SimpleOCX, holds the Declares.
''' </summary>
Partial Module OCRDLL
    Public Delegate Sub outputHandlerDelegate(ByVal infotype As Integer, ByVal param As Integer)
    Public Delegate Sub outputCharHandlerDelegate(ByVal character As Integer, ByVal confidence As Integer, ByVal left As Integer, ByVal top As Integer, ByVal width As Integer, ByVal height As Integer)
    Public Delegate Function progressHandlerDelegate(ByVal percent As Integer) As Integer

    Public Declare Function SetLicenseCode Lib "ocrdll.dll" (ByVal code As String) As Integer
End Module
