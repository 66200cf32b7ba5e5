' Exposes the ocrdll.dll procedures as instance methods of one class, so a client can create it
' through its ProgId and use the library without Declare statements of its own. Apart from
' LoadImgX and FnPtrToLongX, each method passes its arguments to the matching OCRDLL declaration
' and returns that result unchanged. As a result, the integer handles returned by one method are
' what the other methods take. LoadImgX is the only method that combines several library calls.
' The class holds no fields of its own, and the three delegate types give the callback signatures
' that the handler setters pass to the DLL.
Imports System.Runtime.InteropServices
''' <summary>
''' The marshaller builds the native function pointer from these parameter types, so this shape must
''' match what the DLL calls with: two integers passed by value.
''' </summary>
Public Delegate Sub outputHandlerDelegate(ByVal infotype As Integer, ByVal param As Integer)
''' <summary>
''' The character arrives as an Integer code rather than a Char, together with a confidence value
''' and a rectangle given as left, top, width and height.
''' </summary>
Public Delegate Sub outputCharHandlerDelegate(ByVal character As Integer, ByVal confidence As Integer, ByVal left As Integer, ByVal top As Integer, ByVal width As Integer, ByVal height As Integer)
''' <summary>
''' This is the only callback with a return value, and the Integer the handler returns is passed
''' back to the native caller.
''' </summary>
Public Delegate Function progressHandlerDelegate(ByVal percent As Integer) As Integer

<ProgId("SimpleOCR_NET.SimpleOCR")> _
Public Class SimpleOCR


    Function AddDIBX(ByVal imgSet As Integer, ByVal hDib As Integer) As Integer
        AddDIBX = AddDIB(imgSet, hDib)
    End Function

    Function AddImageX(ByVal imgSet As Integer, ByVal image As Integer) As Integer
        AddImageX = AddImage(imgSet, image)
    End Function

    Function CreateMultipleImgX() As Integer
        CreateMultipleImgX = CreateMultipleImg()
    End Function

    Sub DelImageX(ByVal imgSet As Integer, ByVal index As Integer)
        DelImage(imgSet, index)
    End Sub

    Function DeskewImgX(ByVal Img As Integer) As Integer
        DeskewImgX = DeskewImg(Img)
    End Function

    ''' <summary>
    ''' hDib is declared ByRef here, but DIBToIMG takes it ByVal, so only its value reaches the DLL
    ''' and the caller's variable is never written.
    ''' </summary>
    Function DIBToIMGX(ByRef hDib As Integer) As Integer
        DIBToIMGX = DIBToIMG(hDib)
    End Function

    Function EraseBlackBordersImgX(ByVal Img As Integer) As Integer
        EraseBlackBordersImgX = EraseBlackBordersImg(Img)
    End Function

    Function ExtractImgAreaX(ByVal Img As Integer, ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal h As Integer) As Integer
        ExtractImgAreaX = ExtractImgArea(Img, x, y, w, h)
    End Function

    Sub FreeImgX(ByVal Img As Integer)
        FreeImg(Img)
    End Sub


    Sub FreeMultipleImgX(ByVal imgSet As Integer)
        FreeMultipleImg(imgSet)
    End Sub

    Function GetImageX(ByVal imgSet As Integer, ByVal index As Integer) As Integer
        GetImageX = GetImage(imgSet, index)
    End Function

    Function GetImgBitmapX(ByVal Img As Integer) As Integer
        GetImgBitmapX = GetImgBitmap(Img)
    End Function

    Function GetImgBitmapInfoX(ByVal Img As Integer) As Integer
        GetImgBitmapInfoX = GetImgBitmapInfo(Img)
    End Function

    Function GetImgBitmapSizeX(ByVal Img As Integer) As Integer
        GetImgBitmapSizeX = GetImgBitmapSize(Img)
    End Function

    ''' <summary>
    ''' pw and ph stay ByRef through both layers, so the values the DLL writes reach the caller's
    ''' own variables.
    ''' </summary>
    Sub GetImgResX(ByVal Img As Integer, ByRef pw As Integer, ByRef ph As Integer)
        GetImgRes(Img, pw, ph)
    End Sub

    Sub GetImgSizeX(ByVal Img As Integer, ByRef pw As Integer, ByRef ph As Integer)
        GetImgSize(Img, pw, ph)
    End Sub

    Function GetNbImagesX(ByVal imgSet As Integer) As Integer
        GetNbImagesX = GetNbImages(imgSet)
    End Function

    Function HalfSizeImgX(ByVal Img As Integer) As Integer
        HalfSizeImgX = HalfSizeImg(Img)
    End Function

    Function InsertImageX(ByVal imgSet As Integer, ByVal index As Integer, ByVal image As Integer) As Integer
        InsertImageX = InsertImage(imgSet, index, image)
    End Function

    Function InvertImgX(ByVal Img As Integer) As Integer
        InvertImgX = InvertImg(Img)
    End Function

    ''' <summary>
    ''' Loads the file as an image set and returns only its first page. For example, a three-page
    ''' file has index 1 deleted twice, and a copy of the single remaining page is returned, since
    ''' the set, which owns its pages, is freed. If the file yields no pages, the result is 0.
    ''' </summary>
    Function LoadImgX(ByVal FileName As String) As Integer
        ' The set handle is checked only through its page count below, so a file that yields no
        ' pages takes the Else branch.
        Dim imgSet As Integer = LoadMultipleImg(FileName)
        If GetNbImages(imgSet) > 0 Then
            ' The loop relies on each DelImage lowering the count. Deleting index 1 each time
            ' leaves index 0, the first page, in place, as the GetImage(imgSet, 0) calls below
            ' require.
            While GetNbImages(imgSet) > 1
                DelImage(imgSet, 1)
            End While
            Dim w, h As Integer
            ' w and h receive the first page's size, so the extraction below spans the whole page
            ' from the origin. For example, a 2480 by 3508 page is extracted as 0, 0, 2480, 3508.
            GetImgSize(GetImage(imgSet, 0), w, h)
            LoadImgX = ExtractImgArea(GetImage(imgSet, 0), 0, 0, w, h)
        Else
            LoadImgX = 0
        End If
        ' This call runs on both branches, so the set is freed even when it held no pages, and the
        ' extracted page must be obtained before this point.
        FreeMultipleImg(imgSet)
    End Function

    Function LoadMultipleImgX(ByVal FileName As String) As Integer
        LoadMultipleImgX = LoadMultipleImg(FileName)
    End Function

    Function OCRX(ByVal Img As Integer, ByVal noisy As Integer) As Integer
        OCRX = OCR(Img, noisy)
    End Function

    Function OCROnAreaX(ByVal Img As Integer, ByVal noisy As Integer) As Integer
        OCROnAreaX = OCROnArea(Img, noisy)
    End Function

    ''' <summary>
    ''' noisy is ByRef both here and in OCROnArea2, so whatever the DLL writes to it is returned to
    ''' the caller.
    ''' </summary>
    Function OCROnArea2X(ByVal Img As Integer, ByRef noisy As Integer, ByVal startprogress As Integer, ByVal endprogress As Integer) As Integer
        OCROnArea2X = OCROnArea2(Img, noisy, startprogress, endprogress)
    End Function

    Function OCRClipboardX(ByVal noisy As Integer) As Integer
        OCRClipboardX = OCRClipboard(noisy)
    End Function

    ''' <summary>
    ''' The wrapper keeps no reference to handler after the call, so the caller must hold the
    ''' delegate for as long as the DLL may invoke it. The same rule applies to the two setters
    ''' below.
    ''' </summary>
    Function OCRSetOutputHandlerX(ByVal handler As outputHandlerDelegate) As Integer
        OCRSetOutputHandlerX = OCRSetOutputHandler(handler)
    End Function

    Function OCRSetOutputCharHandlerX(ByVal handler As outputCharHandlerDelegate) As Integer
        OCRSetOutputCharHandlerX = OCRSetOutputCharHandler(handler)
    End Function

    Function OCRSetProgressHandlerX(ByVal handler As progressHandlerDelegate) As Integer
        OCRSetProgressHandlerX = OCRSetProgressHandler(handler)
    End Function

    Function ReplaceImageX(ByVal imgSet As Integer, ByVal index As Integer, ByVal image As Integer) As Integer
        ReplaceImageX = ReplaceImage(imgSet, index, image)
    End Function

    ''' <summary>
    ''' Img is ByRef through both layers, so if the DLL stores a new handle, the caller's variable
    ''' holds it after the call.
    ''' </summary>
    Function ResizeImgX(ByRef Img As Integer, ByVal nw As Integer, ByVal nh As Integer) As Integer
        ResizeImgX = ResizeImg(Img, nw, nh)
    End Function

    Function RotateImgX(ByVal Img As Integer, ByVal angle As Integer) As Integer
        RotateImgX = RotateImg(Img, angle)
    End Function

    Function DespeckleImgX(ByVal Img As Integer, ByVal noisy As Integer) As Integer
        DespeckleImgX = DespeckleImg(Img, noisy)
    End Function

    Function CountPixelsImgX(ByVal Img As Integer) As Integer
        CountPixelsImgX = CountPixelsImg(Img)
    End Function

    Function FixOrientationImgX(ByVal Img As Integer) As Integer
        FixOrientationImgX = FixOrientationImg(Img)
    End Function

    Function SaveImgX(ByVal FileName As String, ByVal Img As Integer) As Integer
        SaveImgX = SaveImg(FileName, Img)
    End Function

    Sub SaveMultipleImgX(ByVal FileName As String, ByVal imgSet As Integer)
        SaveMultipleImg(FileName, imgSet)
    End Sub

    Function ScanAndAddImageX(ByVal imgSet As Integer) As Integer
        ScanAndAddImageX = ScanAndAddImage(imgSet)
    End Function

    Sub ScanAutoBrightX(ByVal automode As Integer)
        ScanAutoBright(automode)
    End Sub

    Function ScanAvailableX() As Integer
        ScanAvailableX = ScanAvailable()
    End Function

    Sub ScanBrightnessX(ByVal brightness As Integer)
        ScanBrightness(brightness)
    End Sub

    Sub ScanEndX()
        ScanEnd()
    End Sub

    Function ScanImgX() As Integer
        ScanImgX = ScanImg()
    End Function

    Function ScanInitX(ByVal hWnd As Integer) As Integer
        ScanInitX = ScanInit(hWnd)
    End Function

    Sub ScanResolutionX(ByVal resolution As Integer)
        ScanResolution(resolution)
    End Sub

    Sub ScanSelectX(ByVal hWnd As Integer)
        ScanSelect(hWnd)
    End Sub

    Sub ScanShowUIX(ByVal mode As Integer)
        ScanShowUI(mode)
    End Sub

    Function SetLanguageX(ByVal language As Integer, ByVal dictDir As String) As Integer
        SetLanguageX = SetLanguage(language, dictDir)
    End Function

    Sub SetOutputModeX(ByVal mode As Integer)
        SetOutputMode(mode)
    End Sub

    Sub SetOutputWindowX(ByVal hWnd As Integer)
        SetOutputWindow(hWnd)
    End Sub

    Function ShrinkImgX(ByVal Img As Integer, ByVal nw As Integer, ByVal nh As Integer) As Integer
        ShrinkImgX = ShrinkImg(Img, nw, nh)
    End Function

    ''' <summary>
    ''' This method makes no DLL call and returns its argument as it is, so passing 4096 gives 4096.
    ''' </summary>
    Function FnPtrToLongX(ByVal lngFnPtr As Integer) As Integer
        FnPtrToLongX = lngFnPtr
    End Function

    Sub OCRSetTemplateX(ByVal theTemplate As String)
        OCRSetTemplate(theTemplate)
    End Sub

    Sub OCRLimitCharsToX(ByVal theChars As String)
        OCRLimitCharsTo(theChars)
    End Sub

End Class
