''' <summary>
''' SimpleOCR as other programs use it: loading, saving, image sets, processing and DIBs.
''' </summary>
Public Class SimpleOCRImageTests
    ''' <summary>
    ''' Each test instance creates its own late-bound COM object, so every call on ocr is resolved
    ''' at run time and returns Object; CInt converts results where a typed Integer is needed, as
    ''' with Assert.InRange.
    ''' </summary>
    Private ReadOnly ocr As Object = CreateObject("SimpleOCR_NET.SimpleOCR")

    ''' <summary>Draws a white picture of the given size and saves it as PNG in the temp folder.</summary>
    Friend Shared Function Picture(ByVal width As Integer, ByVal height As Integer, ByVal draw As Action(Of Graphics)) As String
        ' A fresh GUID name stops pictures from different tests and runs from overwriting one
        ' another in the shared temp folder.
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString() & ".png")
        Using bmp As New Bitmap(width, height), g As Graphics = Graphics.FromImage(bmp)
            g.Clear(Color.White)
            ' The callback draws after the white clear, so everything it paints lies on a white
            ' background.
            draw(g)
            bmp.Save(path, Imaging.ImageFormat.Png)
        End Using
        Return path
    End Function

    Private Function Size(ByVal img As Integer) As String
        Dim w, h As Integer
        ' The late-bound call fills w and h, and the "WxH" string lets one Assert.Equal check both
        ' sides, e.g. "60x40".
        ocr.GetImgSizeX(img, w, h)
        Return w & "x" & h
    End Function

    Private Function Block(ByVal width As Integer, ByVal height As Integer) As Integer
        ' The black rectangle at (10,10), 20 wide and 10 high, gives the 20*10 = 200 black pixels
        ' that later counts check.
        Return ocr.LoadImgX(Picture(width, height, Sub(g) g.FillRectangle(Brushes.Black, 10, 10, 20, 10)))
    End Function

    <Fact>
    Public Sub LoadImgXKeepsTheFirstPageAndSaveImgXWritesIt()
        ' The two pages have different sizes, so the test can tell the first page from the second
        ' after the round trip.
        Dim pages As Integer = ocr.CreateMultipleImgX()
        ocr.AddImageX(pages, Block(60, 40))
        ocr.AddImageX(pages, Block(80, 50))
        ' Appending ".tif" to a fresh PNG path gives a new unique file name; the 1x1 PNG is not
        ' read again.
        Dim tif As String = Picture(1, 1, Sub(g) g.Clear(Color.White)) & ".tif"
        ocr.SaveMultipleImgX(tif, pages)
        ' Loading a multi-page TIFF as one image is expected to give its first page, 60x40 rather
        ' than 80x50.
        Dim first As Integer = ocr.LoadImgX(tif)
        Assert.Equal("60x40", Size(first))
        ' A failed load gives handle 0 rather than an exception.
        Assert.Equal(0, ocr.LoadImgX("missing.png"))
        Dim png As String = tif & ".png"
        Assert.Equal(0, ocr.SaveImgX(png, first))
        Assert.Equal("60x40", Size(ocr.LoadImgX(png)))
    End Sub

    <Fact>
    Public Sub ImageSetsKeepTheirOrderAndRoundTripThroughTiff()
        Dim pages As Integer = ocr.CreateMultipleImgX()
        ' AddImageX returns the index the image takes in the set: 0, then 1.
        Assert.Equal(0, ocr.AddImageX(pages, Block(40, 40)))
        Assert.Equal(1, ocr.AddImageX(pages, Block(50, 40)))
        ' Inserting at 0 shifts the earlier pages, so the widths now run 60, 40, 50.
        Assert.Equal(0, ocr.InsertImageX(pages, 0, Block(60, 40)))
        ' Replacing index 1 returns that index and swaps the 40-wide page for a 70-wide one: 60,
        ' 70, 50.
        Assert.Equal(1, ocr.ReplaceImageX(pages, 1, Block(70, 40)))
        ' Deleting index 0 leaves 70 and 50, the order checked after the TIFF round trip.
        ocr.DelImageX(pages, 0)
        ' An unknown image handle is refused with -1 and not added.
        Assert.Equal(-1, ocr.AddImageX(pages, 9999))
        ' Only indices 0 and 1 exist, so index 2 gives handle 0.
        Assert.Equal(0, ocr.GetImageX(pages, 2))
        Dim tif As String = Picture(1, 1, Sub(g) g.Clear(Color.White)) & ".tif"
        ocr.SaveMultipleImgX(tif, pages)
        ocr.FreeMultipleImgX(pages)
        Assert.Equal(0, ocr.GetNbImagesX(pages))
        Dim loaded As Integer = ocr.LoadMultipleImgX(tif)
        Assert.Equal(2, ocr.GetNbImagesX(loaded))
        Assert.Equal("70x40", Size(ocr.GetImageX(loaded, 0)))
        Assert.Equal("50x40", Size(ocr.GetImageX(loaded, 1)))
    End Sub

    <Fact>
    Public Sub ProcessingChangesTheImage()
        Dim img As Integer = Block(100, 50)
        ' 200 is Block's rectangle alone.
        Assert.Equal(200, ocr.CountPixelsImgX(img))
        Assert.Equal(0, ocr.InvertImgX(img))
        ' Inverting a 100x50 picture turns its 5000 - 200 = 4800 white pixels black.
        Assert.Equal(4800, ocr.CountPixelsImgX(img))
        ocr.InvertImgX(img)
        ' The area is exactly Block's rectangle, so the new image is all black: 200 pixels.
        Dim area As Integer = ocr.ExtractImgAreaX(img, 10, 10, 20, 10)
        Assert.Equal("20x10", Size(area))
        Assert.Equal(200, ocr.CountPixelsImgX(area))
        ' Halving both sides shrinks the rectangle to about 10x5 = 50 pixels; the range 40 to 60
        ' allows for resampling at its edges. The source keeps its size.
        Dim small As Integer = ocr.ShrinkImgX(img, 50, 25)
        Assert.Equal("50x25", Size(small))
        Assert.InRange(CInt(ocr.CountPixelsImgX(small)), 40, 60)
        Assert.Equal("100x50", Size(img))
        ' The rotation is in place and swaps width and height.
        Assert.Equal(0, ocr.RotateImgX(img, 90))
        Assert.Equal("50x100", Size(img))
        ' Halving 50x100 in place gives 25x50, again about 50 black pixels.
        Assert.Equal(0, ocr.HalfSizeImgX(img))
        Assert.Equal("25x50", Size(img))
        Assert.InRange(CInt(ocr.CountPixelsImgX(img)), 40, 60)
        Dim handle As Integer = img
        Assert.Equal(0, ocr.ResizeImgX(handle, 30, 60))
        Assert.Equal("30x60", Size(handle))
        ' Bad handles give -1 from the count and a non-zero code from the inversion.
        Assert.Equal(-1, ocr.CountPixelsImgX(9999))
        Assert.NotEqual(0, ocr.InvertImgX(9999))
    End Sub

    <Fact>
    Public Sub CleaningRemovesSpecksAndBorders()
        ' The picture holds the 200-pixel block, a one-pixel speck at (60,30) and a frame three
        ' pixels wide around the edge.
        Dim img As Integer = ocr.LoadImgX(Picture(100, 50, Sub(g)
                                                               g.FillRectangle(Brushes.Black, 10, 10, 20, 10)
                                                               g.FillRectangle(Brushes.Black, 60, 30, 1, 1)
                                                               g.DrawRectangle(New Pen(Color.Black, 3), 0, 0, 99, 49)
                                                           End Sub))
        Dim framed As Integer = ocr.CountPixelsImgX(img)
        Assert.Equal(0, ocr.EraseBlackBordersImgX(img))
        ' With the frame gone, only the block and the speck remain: 200 + 1 = 201.
        Assert.Equal(201, ocr.CountPixelsImgX(img))
        Assert.True(framed > 500)
        ' Despeckling with 2 removes the one-pixel speck but keeps the block, so the count returns
        ' to 200.
        Assert.Equal(0, ocr.DespeckleImgX(img, 2))
        Assert.Equal(200, ocr.CountPixelsImgX(img))
    End Sub

    <Fact>
    Public Sub DIBsKeepSizeAndBlackPixels()
        Dim img As Integer = Block(45, 30)
        Dim dib As Integer = ocr.GetImgBitmapX(img)
        ' A 1-bit row of 45 pixels needs 6 bytes, padded to the 4-byte DIB row boundary gives 8,
        ' and 8 * 30 rows = 240.
        Assert.Equal(8 * 30, ocr.GetImgBitmapSizeX(img))
        Dim copy As Integer = ocr.DIBToIMGX(dib)
        Assert.Equal("45x30", Size(copy))
        Assert.Equal(200, ocr.CountPixelsImgX(copy))
        Dim pages As Integer = ocr.CreateMultipleImgX()
        ' AddDIBX takes the bitmap-info handle and puts the page at index 0.
        Assert.Equal(0, ocr.AddDIBX(pages, ocr.GetImgBitmapInfoX(img)))
        Assert.Equal(200, ocr.CountPixelsImgX(ocr.GetImageX(pages, 0)))
        Assert.Equal(0, ocr.DIBToIMGX(9999))
    End Sub

    ''' <summary>A page with lines of text, 120 pixels apart, in its top half.</summary>
    Friend Shared Function TextPage(ByVal ParamArray lines As String()) As String
        ' Lines start at y = 60, 180, 300, …, so up to three lines stay well above y = 450, the
        ' top of the lower half.
        Return Picture(1200, 900, Sub(g)
                                      Using font As New Font("DejaVu Sans", 28)
                                          For i As Integer = 0 To lines.Length - 1
                                              g.DrawString(lines(i), font, Brushes.Black, 60, 60 + i * 120)
                                          Next
                                      End Using
                                  End Sub)
    End Function

    <Fact>
    Public Sub DeskewAndFixOrientationStraightenATurnedPage()
        Dim img As Integer = ocr.LoadImgX(TextPage("The quick brown fox jumps over the lazy dog", "Pack my box with five dozen liquor jugs", "Sphinx of black quartz, judge my vow"))
        Dim ink As Integer = ocr.CountPixelsImgX(img)
        ' The three 60-pixel strips start at y 115, 235 and 355, between and below the text lines,
        ' so they hold almost no ink on a straight page.
        Dim between = Function() Enumerable.Range(0, 3).Sum(Function(i) CInt(ocr.CountPixelsImgX(ocr.ExtractImgAreaX(img, 0, 115 + i * 120, 1200, 60))))
        Dim lowerHalf = Function() CInt(ocr.CountPixelsImgX(ocr.ExtractImgAreaX(img, 0, 450, 1200, 450)))
        Assert.True(between() < ink \ 100)
        ocr.RotateImgX(img, 5)
        ' A 5-degree turn makes the long lines cross the strips, putting over a tenth of the ink
        ' there.
        Assert.True(between() > ink \ 10)
        Assert.Equal(0, ocr.DeskewImgX(img))
        ' After deskewing, the strips must drop below 2% of the ink, a looser bound than the 1% of
        ' the original page.
        Assert.True(between() < ink \ 50)
        ocr.RotateImgX(img, 180)
        ' Turning the page by 180 moves the text into the lower half.
        Assert.True(lowerHalf() > ink \ 2)
        Assert.Equal(0, ocr.FixOrientationImgX(img))
        ' FixOrientationImgX must turn it back upright, leaving under 1% of the ink in the lower
        ' half.
        Assert.True(lowerHalf() < ink \ 100)
    End Sub

    <Fact>
    Public Sub ScanAndAddImageXAddsThePageOfTheScanner()
        ' With the variable cleared there is no scanner: availability 0, a non-zero init code and
        ' -1 from the scan.
        Environment.SetEnvironmentVariable("OCRDLL_SCANNER_PAGE", Nothing)
        Assert.Equal(0, ocr.ScanAvailableX())
        Assert.NotEqual(0, ocr.ScanInitX(0))
        Dim pages As Integer = ocr.CreateMultipleImgX()
        Assert.Equal(-1, ocr.ScanAndAddImageX(pages))
        ' The file named in the variable serves as the scanned page; its gray half is 50x50 = 2500
        ' pixels.
        Environment.SetEnvironmentVariable("OCRDLL_SCANNER_PAGE", Picture(100, 50, Sub(g) g.FillRectangle(Brushes.Gray, 0, 0, 50, 50)))
        Assert.Equal(1, ocr.ScanAvailableX())
        ocr.ScanAutoBrightX(0)
        ocr.ScanBrightnessX(-100)
        ' The resolution set before init is stored with each scanned page, as the check of x
        ' shows.
        ocr.ScanResolutionX(150)
        Assert.Equal(0, ocr.ScanInitX(0))
        Assert.Equal(0, ocr.ScanAndAddImageX(pages))
        ocr.ScanBrightnessX(100)
        ' Each scan appends a page, so the second lands at index 1.
        Assert.Equal(1, ocr.ScanAndAddImageX(pages))
        ocr.ScanEndX()
        Environment.SetEnvironmentVariable("OCRDLL_SCANNER_PAGE", Nothing)
        ' Gray is black where the brightness is lowered, and white where it is raised.
        Assert.Equal(2500, ocr.CountPixelsImgX(ocr.GetImageX(pages, 0)))
        Assert.Equal(0, ocr.CountPixelsImgX(ocr.GetImageX(pages, 1)))
        Dim x, y As Integer
        ocr.GetImgResX(ocr.GetImageX(pages, 0), x, y)
        Assert.Equal(150, x)
    End Sub
End Class
