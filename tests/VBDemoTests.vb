''' <summary>
''' VB Demo: the rules that Run OCR rests on, and its jobs behind the trial check.
''' </summary>
Public Class VBDemoTests

    <Fact>
    Public Sub GetBWBitmapSetsTheBitOfPixelsBrighterThanHalf()
        ' Width 10: the pixels 7 and 8 lie on both sides of the first byte boundary.
        Dim src As New Bitmap(10, 2)
        For x As Integer = 0 To 9
            src.SetPixel(x, 0, Color.Black)
            src.SetPixel(x, 1, Color.Black)
        Next
        ' Pixel 7 ends the first byte and pixel 8 starts the second.
        src.SetPixel(7, 0, Color.White)
        src.SetPixel(8, 0, Color.White)
        ' Gray 200 has brightness 200/255 ≈ 0.78, so its bit is set.
        src.SetPixel(9, 1, Color.FromArgb(200, 200, 200))
        ' Red's brightness is (1 + 0) / 2 = 0.5, not above half, so its bit stays clear.
        src.SetPixel(0, 1, Color.Red) ' brightness exactly 0.5
        Dim bw As Bitmap = VBDemo.modVBDemo.GetBWBitmap(src)
        Assert.Equal(Imaging.PixelFormat.Format1bppIndexed, bw.PixelFormat)
        Dim bits As String = ""
        For y As Integer = 0 To 1
            For x As Integer = 0 To 9
                bits &= If(bw.GetPixel(x, y).GetBrightness > 0.5, "1", "0")
            Next
        Next
        ' Row 0 then row 1: pixels 7 and 8 of row 0 and pixel 9 of row 1 are the only ones set.
        Assert.Equal("00000001100000000001", bits)
    End Sub

    <Fact>
    Public Sub OutputHandlerAppendsCharactersAndLineBreaks()
        VBDemo.modVBDemo.strOCRResult = ""
        ' Characters 0 and -3 add nothing, infotype 7 adds one line break, 8 with param 2 adds
        ' two, and infotype 9 is ignored.
        For Each call_ As Integer() In {({0, 65}), ({0, 0}), ({0, -3}), ({7, 0}), ({0, 66}), ({8, 2}), ({9, 67}), ({0, 67})}
            VBDemo.modVBDemo.myoutputhandler(call_(0), call_(1))
        Next
        Assert.Equal("A" & vbCrLf & "B" & vbCrLf & vbCrLf & "C", VBDemo.modVBDemo.strOCRResult)
    End Sub

    <Fact>
    Public Sub RunOCRBehindTheTrialCheckReadsATiffPageByPage()
        Dim pages As Integer = VBDemo.OCRDLL.CreateMultipleImg()
        VBDemo.OCRDLL.AddImage(pages, VBDemo.OCRDLL.LoadImg(SimpleOCRImageTests.TextPage("First page")))
        VBDemo.OCRDLL.AddImage(pages, VBDemo.OCRDLL.LoadImg(SimpleOCRImageTests.TextPage("Second page")))
        ' The fixed name means each run overwrites the same TIFF.
        Dim tif As String = Path.Combine(Path.GetTempPath(), "twopages.tif")
        VBDemo.OCRDLL.SaveMultipleImg(tif, pages)

        ' DoOCR's steps after the check.
        VBDemo.modVBDemo.strOCRResult = ""
        Dim handler As VBDemo.OCRDLL.outputHandlerDelegate = AddressOf VBDemo.modVBDemo.myoutputhandler
        VBDemo.OCRDLL.OCRSetOutputHandler(handler)
        ' Text output, English from the temp folder, and no template or limit, as in DoOCR.
        VBDemo.OCRDLL.SetOutputMode(VBDemo.OCRDLL.OM_TEXT)
        Assert.NotEqual(0, VBDemo.OCRDLL.SetLanguage(VBDemo.OCRDLL.ENGLISH, Path.GetTempPath()))
        VBDemo.OCRDLL.OCRSetTemplate("")
        VBDemo.OCRDLL.OCRLimitCharsTo("")
        Dim lFile As Integer = VBDemo.OCRDLL.LoadMultipleImg(tif)
        Dim lresult As Integer
        For i As Integer = 0 To VBDemo.OCRDLL.GetNbImages(lFile) - 1
            ' Only the last page's result is kept in lresult.
            lresult = VBDemo.OCRDLL.OCR(VBDemo.OCRDLL.GetImage(lFile, i), 1)
        Next
        Assert.Equal(0, lresult)
        ' Each page's text is followed by two line breaks.
        Assert.Equal("First page" & vbCrLf & vbCrLf & "Second page" & vbCrLf & vbCrLf, VBDemo.modVBDemo.strOCRResult)
    End Sub

    <Fact>
    Public Sub ScanImageSavesTheScannedPageUnderTheNameGiven()
        Dim page As String = SimpleOCRImageTests.Picture(300, 200, Sub(g)
                                                                       g.Clear(Color.LightGray)
                                                                       g.FillRectangle(Brushes.DarkBlue, 50, 40, 30, 20)
                                                                   End Sub)
        ' The file named in the variable serves as the scanned page.
        Environment.SetEnvironmentVariable("OCRDLL_SCANNER_PAGE", page)
        Dim saved As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".tif")
        Using form As New VBDemo.frmVBDemo()
            form.Show()
            form.txtScanImage.Text = saved
            ' The click is handled while the form is shown and the file name is in place.
            form.cmdScan.PerformClick()
        End Using
        Environment.SetEnvironmentVariable("OCRDLL_SCANNER_PAGE", Nothing)
        Dim img As Integer = VBDemo.OCRDLL.LoadImg(saved)
        Dim w, h, x, y As Integer
        VBDemo.OCRDLL.GetImgSize(img, w, h)
        VBDemo.OCRDLL.GetImgRes(img, x, y)
        ' The 30x20 dark-blue box gives 600 black pixels while the light-gray ground turns white,
        ' and the saved page has a resolution of 300x300.
        Assert.Equal({300, 200, 300, 300, 600}, {w, h, x, y, VBDemo.OCRDLL.CountPixelsImg(img)})
    End Sub
End Class
