''' <summary>
''' Declares the native entry points of ocrdll.dll, along with integer constants, so the rest of the
''' program can call the library as ordinary shared procedures. Every declaration passes 32-bit
''' Integer values. Image handles (Img, image) and image-set handles (imgSet) are plain integers
''' that the caller keeps between calls. For example, a set from LoadMultipleImg is given to
''' GetImage and DelImage and then to FreeMultipleImg. Declare statements that do not specify Ansi
''' or Unicode marshal strings as ANSI, so every file name, template and character list is converted
''' before the call.
''' </summary>
Module OCRDLL


    'OCR Language
    Public Const NONE = 0
    ''' <summary>
    ''' Codes run consecutively from NONE = 0 to CUSTOM = 5. Constants declared without As take the
    ''' type of their literal, Integer, which matches the Integer parameters of the declarations
    ''' below.
    ''' </summary>
    Public Const ENGLISH = 1
    Public Const FRENCH = 2
    Public Const DUTCH = 3
    Public Const ENGUK = 4
    Public Const CUSTOM = 5
    'Output Types
    Public Const OT_TEXT = 0
    ''' <summary>
    ''' Output types are numbered 0 through 9 with no gaps, so a new one would take 10 rather than
    ''' reuse a value.
    ''' </summary>
    Public Const OT_PROP = 1
    Public Const OT_ITAL = 2
    Public Const OT_BOLD = 3
    Public Const OT_UNDS = 4
    Public Const OT_SIZE = 5
    Public Const OT_HILT = 6
    Public Const OT_ENDL = 7
    Public Const OT_ENDZ = 8
    Public Const OT_BITM = 9
    'Output mode
    Public Const OM_TEXT = 0
    ''' <summary>
    ''' OM_TEXT and OT_TEXT both equal 0 but belong to separate groups, so only the name tells which
    ''' group a value belongs to.
    ''' </summary>
    Public Const OM_RICHTEXT = 1
    Public Const OM_WINDOW = 2

    ''' <summary>
    ''' Handles cross into the DLL as 32-bit Integer values passed by value, so the DLL gets a copy
    ''' and cannot change the caller's variable.
    ''' </summary>
    Public Declare Function AddDIB Lib "ocrdll.dll" (ByVal imgSet As Integer, ByVal hDib As Integer) As Integer
    Public Declare Function AddImage Lib "ocrdll.dll" (ByVal imgSet As Integer, ByVal image As Integer) As Integer
    Public Declare Function CreateMultipleImg Lib "ocrdll.dll" () As Integer
    Public Declare Sub DelImage Lib "ocrdll.dll" (ByVal imgSet As Integer, ByVal index As Integer)
    Public Declare Function DeskewImg Lib "ocrdll.dll" (ByVal Img As Integer) As Integer
    Public Declare Function CountPixelsImg Lib "ocrdll.dll" (ByVal Img As Integer) As Integer
    Public Declare Function DIBToIMG Lib "ocrdll.dll" (ByVal hDib As Integer) As Integer
    Public Declare Function EraseBlackBordersImg Lib "ocrdll.dll" (ByVal Img As Integer) As Integer
    Public Declare Function ExtractImgArea Lib "ocrdll.dll" (ByVal Img As Integer, ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal h As Integer) As Integer
    Public Declare Sub FreeImg Lib "ocrdll.dll" (ByVal Img As Integer)
    Public Declare Sub FreeMultipleImg Lib "ocrdll.dll" (ByVal imgSet As Integer)
    Public Declare Function GetImage Lib "ocrdll.dll" (ByVal imgSet As Integer, ByVal index As Integer) As Integer
    Public Declare Function GetImgBitmap Lib "ocrdll.dll" (ByVal Img As Integer) As Integer
    Public Declare Function GetImgBitmapInfo Lib "ocrdll.dll" (ByVal Img As Integer) As Integer
    Public Declare Function GetImgBitmapSize Lib "ocrdll.dll" (ByVal Img As Integer) As Integer
    ''' <summary>
    ''' ByRef makes the marshaller pass the addresses of pw and ph, so the two values come back
    ''' through the caller's variables rather than as a return value.
    ''' </summary>
    Public Declare Sub GetImgRes Lib "ocrdll.dll" (ByVal Img As Integer, ByRef pw As Integer, ByRef ph As Integer)
    Public Declare Sub GetImgSize Lib "ocrdll.dll" (ByVal Img As Integer, ByRef pw As Integer, ByRef ph As Integer)
    Public Declare Function GetNbImages Lib "ocrdll.dll" (ByVal imgSet As Integer) As Integer
    Public Declare Function HalfSizeImg Lib "ocrdll.dll" (ByVal Img As Integer) As Integer
    Public Declare Function InsertImage Lib "ocrdll.dll" (ByVal imgSet As Integer, ByVal index As Integer, ByVal image As Integer) As Integer
    Public Declare Function InvertImg Lib "ocrdll.dll" (ByVal Img As Integer) As Integer
    Public Declare Function LoadImg Lib "ocrdll.dll" (ByVal FileName As String) As Integer
    Public Declare Function LoadMultipleImg Lib "ocrdll.dll" (ByVal FileName As String) As Integer
    Public Declare Function OCR Lib "ocrdll.dll" (ByVal Img As Integer, ByVal noisy As Integer) As Integer
    Public Declare Function OCROnArea Lib "ocrdll.dll" (ByVal Img As Integer, ByVal noisy As Integer) As Integer
    ''' <summary>
    ''' Unlike OCR and OCROnArea, this declaration passes noisy ByRef, so the DLL receives its
    ''' address and may write through it.
    ''' </summary>
    Public Declare Function OCROnArea2 Lib "ocrdll.dll" (ByVal Img As Integer, ByRef noisy As Integer, ByVal startprogress As Integer, ByVal endprogress As Integer) As Integer
    Public Declare Function OCRClipboard Lib "ocrdll.dll" (ByVal noisy As Integer) As Integer
    ''' <summary>
    ''' Each handler is marshalled as a native function pointer made from the delegate. That pointer
    ''' stays valid only while the delegate object is reachable from managed code, so a caller must
    ''' keep its own reference for as long as the DLL may call back.
    ''' </summary>
    Public Declare Function OCRSetOutputHandler Lib "ocrdll.dll" (ByVal handler As outputHandlerDelegate) As Integer
    Public Declare Function OCRSetOutputCharHandler Lib "ocrdll.dll" (ByVal handler As outputCharHandlerDelegate) As Integer
    Public Declare Function OCRSetProgressHandler Lib "ocrdll.dll" (ByVal handler As progressHandlerDelegate) As Integer
    Public Declare Sub OCRSetTemplate Lib "ocrdll.dll" (ByVal theTemplate As String)
    Public Declare Sub OCRLimitCharsTo Lib "ocrdll.dll" (ByVal theChars As String)
    Public Declare Function ReplaceImage Lib "ocrdll.dll" (ByVal imgSet As Integer, ByVal index As Integer, ByVal image As Integer) As Integer
    ''' <summary>
    ''' Img is ByRef, so the caller's handle variable is passed by address and the DLL may store a
    ''' different handle in it.
    ''' </summary>
    Public Declare Function ResizeImg Lib "ocrdll.dll" (ByRef Img As Integer, ByVal nw As Integer, ByVal nh As Integer) As Integer
    Public Declare Function RotateImg Lib "ocrdll.dll" (ByVal Img As Integer, ByVal angle As Integer) As Integer
    Public Declare Function DespeckleImg Lib "ocrdll.dll" (ByVal Img As Integer, ByVal noisy As Integer) As Integer
    Public Declare Function FixOrientationImg Lib "ocrdll.dll" (ByVal Img As Integer) As Integer
    Public Declare Function SaveImg Lib "ocrdll.dll" (ByVal FileName As String, ByVal Img As Integer) As Integer
    Public Declare Sub SaveMultipleImg Lib "ocrdll.dll" (ByVal FileName As String, ByVal imgSet As Integer)
    Public Declare Function ScanAndAddImage Lib "ocrdll.dll" (ByVal imgSet As Integer) As Integer
    Public Declare Sub ScanAutoBright Lib "ocrdll.dll" (ByVal automode As Integer)
    Public Declare Function ScanAvailable Lib "ocrdll.dll" () As Integer
    Public Declare Sub ScanBrightness Lib "ocrdll.dll" (ByVal brightness As Integer)
    Public Declare Sub ScanEnd Lib "ocrdll.dll" ()
    Public Declare Function ScanImg Lib "ocrdll.dll" () As Integer
    Public Declare Function ScanInit Lib "ocrdll.dll" (ByVal hWnd As Integer) As Integer
    Public Declare Sub ScanResolution Lib "ocrdll.dll" (ByVal resolution As Integer)
    Public Declare Sub ScanSelect Lib "ocrdll.dll" (ByVal hWnd As Integer)
    Public Declare Sub ScanShowUI Lib "ocrdll.dll" (ByVal mode As Integer)
    Public Declare Function SetLanguage Lib "ocrdll.dll" (ByVal language As Integer, ByVal dictDir As String) As Integer
    Public Declare Sub SetOutputMode Lib "ocrdll.dll" (ByVal mode As Integer)
    Public Declare Sub SetOutputWindow Lib "ocrdll.dll" (ByVal hWnd As Integer)
    Public Declare Function ShrinkImg Lib "ocrdll.dll" (ByVal Img As Integer, ByVal nw As Integer, ByVal nh As Integer) As Integer


End Module
