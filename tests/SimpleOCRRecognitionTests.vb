''' <summary>
''' SimpleOCR's recognition: the text, its handlers, the limits on it, and the clipboard.
''' </summary>
Public Class SimpleOCRRecognitionTests
    Implements IDisposable
    Private ReadOnly ocr As Object = CreateObject("SimpleOCR_NET.SimpleOCR")
    Private text As String = ""
    Private ReadOnly boxes As New List(Of Integer())
    Private ReadOnly percents As New List(Of Integer)
    ''' <summary>
    ''' Characters are appended as Unicode, infotype 7 adds a line feed, and other infotypes add
    ''' nothing.
    ''' </summary>
    Private ReadOnly output As SimpleOCX.outputHandlerDelegate = Sub(infotype, param) text &= If(infotype = 0, ChrW(param), If(infotype = 7, vbLf, ""))
    ''' <summary>
    ''' Boxes keep the order {character, confidence, left, top, width, height} that the assertions
    ''' index into.
    ''' </summary>
    Private ReadOnly chars As SimpleOCX.outputCharHandlerDelegate = Sub(c, conf, l, t, w, h) boxes.Add({c, conf, l, t, w, h})
    Private stopping As Integer
    ''' <summary>
    ''' Each percentage is recorded, and returning a non-zero stopping value makes recognition stop
    ''' with an error, as ErrorsGiveTheirValues expects.
    ''' </summary>
    Private ReadOnly progress As SimpleOCX.progressHandlerDelegate = Function(percent)
                                                                         percents.Add(percent)
                                                                         Return stopping
                                                                     End Function

    ''' <summary>
    ''' Limit and template are cleared so they cannot narrow a test's output, and language 1 with an
    ''' empty path must load (a non-zero result).
    ''' </summary>
    Public Sub New()
        ocr.OCRSetOutputHandlerX(output)
        ocr.OCRSetOutputCharHandlerX(chars)
        ocr.OCRSetProgressHandlerX(progress)
        ocr.OCRLimitCharsToX("")
        ocr.OCRSetTemplateX("")
        Assert.NotEqual(0, ocr.SetLanguageX(1, ""))
    End Sub

    ''' <summary>
    ''' Setting each handler to Nothing unhooks this instance's delegates from the OCR object.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ocr.OCRSetOutputHandlerX(Nothing)
        ocr.OCRSetOutputCharHandlerX(Nothing)
        ocr.OCRSetProgressHandlerX(Nothing)
    End Sub

    <Fact>
    Public Sub OCRXGivesTheTextThroughItsHandlers()
        Dim img As Integer = ocr.LoadImgX(SimpleOCRImageTests.TextPage("Hello World", "Second line 42"))
        Assert.Equal(0, ocr.OCRX(img, 0))
        ' Trim drops a line feed that may follow the last line.
        Assert.Equal("Hello World" & vbLf & "Second line 42", text.Trim())
        ' 22 is "HelloWorld" (10) plus "Secondline42" (12): spaces get no box.
        Assert.Equal(22, boxes.Count)
        ' Every box has a confidence from 0 to 100, lies inside the 1200x900 page and has a
        ' positive width.
        Assert.All(boxes, Sub(b) Assert.True(b(1) >= 0 AndAlso b(1) <= 100 AndAlso b(2) >= 0 AndAlso b(3) >= 0 AndAlso b(2) + b(4) <= 1200 AndAlso b(3) + b(5) <= 900 AndAlso b(4) > 0))
        Assert.Equal(AscW("H"), boxes(0)(0))
        Assert.Equal(0, percents.First())
        Assert.Equal(100, percents.Last())
    End Sub

    <Fact>
    Public Sub LimitAndTemplateKeepTheTextToWhatTheyAllow()
        Dim img As Integer = ocr.LoadImgX(SimpleOCRImageTests.TextPage("AB12 CD34"))
        ocr.OCRLimitCharsToX("ABCD")
        ocr.OCROnAreaX(img, 0)
        Assert.Matches("^[ABCD ]+$", text.Trim())
        ' Clearing text means the second check sees only the second run.
        text = ""
        ocr.OCRLimitCharsToX("")
        ' With the limit cleared, the template "99" should leave only digits and spaces.
        ocr.OCRSetTemplateX("99")
        ocr.OCROnAreaX(img, 0)
        Assert.Matches("^[0-9 ]+$", text.Trim())
    End Sub

    <Fact>
    Public Sub OCROnArea2XReportsSpecksAndProgressBetweenItsBounds()
        Dim page As String = SimpleOCRImageTests.Picture(600, 200, Sub(g)
                                                                       g.DrawString("Speck", New Font("DejaVu Sans", 28), Brushes.Black, 20, 20)
                                                                       g.FillRectangle(Brushes.Black, 500, 150, 1, 1)
                                                                   End Sub)
        Dim noisy As Integer = 1
        ' noisy goes in as 1; with the one-pixel speck the test expects 1 back, and progress must
        ' stay between 20 and 60.
        Assert.Equal(0, ocr.OCROnArea2X(ocr.LoadImgX(page), noisy, 20, 60))
        Assert.Equal(1, noisy)
        Assert.Equal("Speck", text.Trim())
        Assert.Equal({20, 60}, {percents.Min(), percents.Max()})
    End Sub

    <Fact>
    Public Sub ErrorsGiveTheirValues()
        ' Language 2 with an empty path fails with 0.
        Assert.Equal(0, ocr.SetLanguageX(2, ""))
        Assert.True(ocr.OCRX(9999, 0) > 0)
        ' The progress handler now returns 1, so the run stops with a positive code before any
        ' text reaches the output handler.
        stopping = 1
        Assert.True(ocr.OCRX(ocr.LoadImgX(SimpleOCRImageTests.TextPage("Stop")), 0) > 0)
        Assert.Equal("", text)
        Assert.Equal(1234, ocr.FnPtrToLongX(1234))
    End Sub

    <Fact>
    Public Sub OCRClipboardXReadsTheImageOnTheClipboard()
        Dim page As String = SimpleOCRImageTests.TextPage("Clipboard text")
        ' WaitForExit ensures xclip has put the PNG on the clipboard before OCRClipboardX reads
        ' it.
        Process.Start("xclip", "-selection clipboard -t image/png -i " & page).WaitForExit()
        Assert.Equal(0, ocr.OCRClipboardX(0))
        Assert.Equal("Clipboard text", text.Trim())
    End Sub
End Class
