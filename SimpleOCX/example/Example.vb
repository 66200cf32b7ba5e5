''' <summary>
''' A client of the SimpleOCR class, as other programs use it: prints the text of the image file
''' named on the command line.
''' </summary>
Module Example
    Private text As String = ""

    Private Sub Output(ByVal infotype As Integer, ByVal param As Integer)
        If infotype = 0 Then text &= Chr(param)
        If infotype = 7 Then text &= vbCrLf
    End Sub

    Function Main(ByVal args As String()) As Integer
        If args.Length <> 1 OrElse Not IO.File.Exists(args(0)) Then
            Console.Error.WriteLine("Usage: Example <image file>; no such file: " & String.Join(" ", args))
            Return 1
        End If
        Dim ocr As Object = CreateObject("SimpleOCR_NET.SimpleOCR")
        Dim handler As New SimpleOCX.outputHandlerDelegate(AddressOf Output)
        ocr.OCRSetOutputHandlerX(handler)
        ocr.SetLanguageX(1, AppDomain.CurrentDomain.BaseDirectory)
        Dim img As Integer = ocr.LoadImgX(args(0))
        If img = 0 OrElse ocr.OCRX(img, 1) <> 0 Then
            Console.Error.WriteLine("Could not recognise " & args(0))
            Return 2
        End If
        ocr.FreeImgX(img)
        Console.Write(text)
        Return 0
    End Function
End Module
