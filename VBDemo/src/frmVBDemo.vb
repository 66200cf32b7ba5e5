Option Strict Off
Option Explicit On

Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices

Friend Partial Class frmVBDemo

	''' <summary>
	''' The first instance becomes the shared default when DefInstance is creating it or when this
	''' form is the start-up type.
	''' </summary>
	Public Sub New()
		MyBase.New()
		If m_vb6FormDefInstance Is Nothing Then
			If m_InitializingDefInstance Then
				m_vb6FormDefInstance = Me
			Else
				Try
					'For the start-up form, the first instance created is the default instance.
					If System.Reflection.Assembly.GetExecutingAssembly.EntryPoint.DeclaringType Is Me.GetType Then
						m_vb6FormDefInstance = Me
					End If
				Catch
				End Try
			End If
		End If
		InitializeComponent()
	End Sub

	Private Declare Function DeleteObject Lib "gdi32.dll" (ByVal hObject As IntPtr) As Integer

	Private Shared m_vb6FormDefInstance As frmVBDemo
	Private Shared m_InitializingDefInstance As Boolean
	Public Shared Property DefInstance() As frmVBDemo
		Get
			' A disposed default instance is replaced with a new form.
			If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
				m_InitializingDefInstance = True
				m_vb6FormDefInstance = New frmVBDemo
				m_InitializingDefInstance = False
			End If
			DefInstance = m_vb6FormDefInstance
		End Get
		Set
			m_vb6FormDefInstance = Value
		End Set
	End Property
	
	''' <summary>
	''' TIFF files are read page by page; other images are first converted to black and white and
	''' saved as temp.tif in the current directory.
	''' </summary>
	Public Sub DoOCR(ByRef FileName As String)
		On Error GoTo OCRError
        Dim strPath As String
		Dim myhandleroutput As OCRDLL.outputHandlerDelegate
		Dim theImg As Integer
		Dim i As Integer
		Dim lFile As Integer
        Dim objBit As Bitmap
        Dim objBWBit As Bitmap
        Dim hBitmap As IntPtr

        '' Try opening the license code.
        Dim sLicense As String = "Trial"
        Dim lresult As Integer = OCRDLL.SetLicenseCode(sLicense)

        If lresult <> 0 Then
            MsgBox("Demo Expired", MsgBoxStyle.OkOnly, "Error during OCR")
            Exit Sub
        End If

        '' Set the cursor to an hour glass.
        Cursor.Current = Cursors.WaitCursor
		
		'''''''''''''''Initializing output handler if needed
		strOCRResult = ""
		
		' The handler appends to strOCRResult, which is cleared above so each run starts empty.
		myhandleroutput = AddressOf myoutputhandler
		OCRDLL.OCRSetOutputHandler(myhandleroutput)
		OCRDLL.SetOutputMode(OCRDLL.OM_TEXT)
		
		
		'Load the language.
		'This will look in the application's directory for
		'the language files.
		strPath = System.Windows.Forms.Application.ExecutablePath
		' Keeps the text before the last backslash, which is the executable's folder.
		strPath = Microsoft.VisualBasic.Left(strPath, strPath.LastIndexOf("\"))
		lresult = OCRDLL.SetLanguage(OCRDLL.ENGLISH, strPath)
		
		' A zero result skips recognition and falls through to the error message.
		If lresult = 0 Then
			
		Else
			
			OCRDLL.OCRSetTemplate(txtTemplate.Text)
			OCRDLL.OCRLimitCharsTo(txtLimitChars.Text)
			
			' Looks for "tif" in the text after the last dot, ignoring case, so .tif and .TIFF
			' both match.
			If InStr(1, Microsoft.VisualBasic.Right(FileName, Len(FileName) - InStrRev(FileName, ".", -1, CompareMethod.Binary)), "tif", CompareMethod.Text) <> 0 Then
				lFile = OCRDLL.LoadMultipleImg(FileName)
				' Only the last page's result is kept in lresult.
				For i = 0 To OCRDLL.GetNbImages(lFile) - 1
					theImg = OCRDLL.GetImage(lFile, i)
					lresult = OCRDLL.OCR(theImg, 1)
				Next 
				OCRDLL.FreeMultipleImg(lFile)
				If lresult > 0 Then
					'there was an error
				End If
				
			Else
				
				' A copy is shown, so the file is not kept locked, and the previous image is released.
				Using src As Image = Image.FromFile(FileName)
					If Not Picture1.Image Is Nothing Then Picture1.Image.Dispose()
					Picture1.Image = New Bitmap(src)
				End Using
                Picture1.Refresh()
                objBit = New Bitmap(Picture1.Image)
                objBWBit = GetBWBitmap(objBit)
                objBit.Dispose()
                objBWBit.Save("temp.tif", Imaging.ImageFormat.Tiff)
                hBitmap = objBWBit.GetHbitmap
                If Not Picture2.Image Is Nothing Then Picture2.Image.Dispose()
                Picture2.Image = Image.FromHbitmap(hBitmap)
                DeleteObject(hBitmap)
                objBWBit.Dispose()
				Picture2.Refresh()
				theImg = OCRDLL.LoadImg("temp.tif")
				lresult = OCRDLL.OCR(theImg, 1)
				OCRDLL.FreeImg(theImg)
				If lresult > 0 Then
					'there was an error
				End If
			End If
			' Keeps the success path out of the error block below.
			txtResult.Text = strOCRResult
			Exit Sub
		End If
		
OCRError: 
		Cursor.Current = Cursors.Default
		'An unloadable module, most likely of missing Dll.
		MsgBox("Please ensure that OCR dlls and TIFF images are accessible.", MsgBoxStyle.OkOnly, "Error during OCR")
	End Sub
	Private Sub cmdRun_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdRun.Click
		DoOCR((txtFile.Text))
	End Sub

    Private Sub cmdScan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdScan.Click

        Dim ImageNumber As Integer

        If OCRDLL.ScanAvailable() = 0 Then
            MsgBox("No scanner was detected. The connected scanner must be TWAIN compliant and the corresponding 32 bit TWAIN driver must be properly installed.""", MsgBoxStyle.OkOnly)
            Exit Sub
        End If
        'Source selection. Once selected, the same scanner
        'will be used for consecutive scans.
        OCRDLL.ScanSelect(Handle.ToInt32)
        'Always show the UI.  Can be changed to 0 to bypass
        OCRDLL.ScanShowUI(1)
        'Auto brighten the photo:
        OCRDLL.ScanAutoBright(1)
        'Not request a scanner brightness.
        OCRDLL.ScanBrightness(0)
        '300 DPI
        OCRDLL.ScanResolution(300)
        'Initialize
        OCRDLL.ScanInit(Handle.ToInt32)
        ' The number ScanImg returns identifies the image that SaveImg writes.
        ImageNumber = OCRDLL.ScanImg()
        OCRDLL.SaveImg(txtScanImage.Text, ImageNumber)
        OCRDLL.ScanEnd()
        End Sub

    Private Sub frmVBDemo_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' set the license
        Dim sLicense As String = "Trial"
        Dim lresult As Integer = OCRDLL.SetLicenseCode(sLicense)
    End Sub
End Class
