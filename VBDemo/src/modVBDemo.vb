Option Strict Off
Option Explicit On

Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices

Module modVBDemo
	Public strOCRResult As String
	''' <summary>
	''' Infotype 0 appends param as a character and ignores values of zero or below. 7 appends one
	''' line break, and 8 appends param line breaks. Errors, such as a code Chr rejects, are
	''' skipped.
	''' </summary>
	Public Sub myoutputhandler(ByVal infotype As Integer, ByVal param As Integer)
		On Error Resume Next
        Select Case infotype
            Case OCRDLL.OT_TEXT
                If (param > 0) Then
                    strOCRResult = strOCRResult & Chr(param)
                End If
            Case OCRDLL.OT_ENDL
                strOCRResult = strOCRResult & vbCrLf
            Case OCRDLL.OT_ENDZ

                Dim i As Short
                For i = 1 To param
                    strOCRResult = strOCRResult & vbCrLf
                Next
        End Select
	End Sub
	
    ''' <summary>
    ''' Pixels brighter than 0.5 get bit 1, and all others stay 0.
    ''' </summary>
    Public Function GetBWBitmap(ByVal src As Bitmap) As Bitmap
        Dim width As Integer = src.Width
        Dim height As Integer = src.Height


        'create an in-memory bitmap
        Dim dest As New Bitmap(width, height, Imaging.PixelFormat.Format1bppIndexed)

        'select the first byte from all the 'stride', lock the buffer
        Dim bmd As Imaging.BitmapData = dest.LockBits( _
           New Rectangle(0, 0, width, height), ImageLockMode.WriteOnly, dest.PixelFormat)
        ' Zero-filled, so every pixel starts as bit 0.
        Dim po_1bpp(bmd.Stride * height - 1) As Byte
        Dim single_byte(0) As Byte

        'bit arrays for the current byte and the pixel mask
        Dim bit_curr As BitArray
        Dim bit_mask As BitArray

        'loop on all the pixels of the original image
        For y As Integer = 0 To height - 1
            For x As Integer = 0 To width - 1
                'compute the place in the buffer where the bit is going to be set
                Dim i_dest As Integer = CInt(y * bmd.Stride + (x - 3.5) / 8)
                Dim b_dest As Integer = Math.Abs((x Mod 8) - 7) 'negate because bits in byte are ordered from left 7 down to 0

                'current byte of the bitmap is promoted to bit-array
                single_byte(0) = po_1bpp(i_dest)
                ' The byte is read, ORed with the mask and written back, so bits already set for
                ' earlier pixels are kept.
                bit_curr = New BitArray(single_byte)
                bit_mask = New BitArray(8, False)

                'set the mask bit
                If src.GetPixel(x, y).GetBrightness > 0.5 Then
                    bit_mask(b_dest) = True
                End If
                'this line does pixel setting at the byte level
                bit_curr.Or(bit_mask)

                'set up the new value for the byte in the bitmap buffer
                bit_curr.CopyTo(po_1bpp, i_dest)
            Next
        Next

        'the buffer scanning is completed, so can unlock the bitmap and reclaim the buffer
        Marshal.Copy(po_1bpp, 0, bmd.Scan0, bmd.Stride * height)
        dest.UnlockBits(bmd)

        Return dest
    End Function
End Module
