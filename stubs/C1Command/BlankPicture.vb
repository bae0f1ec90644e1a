' Part of the ComponentOne stand-ins C1.Win.C1Command and C1.Win.C1PrintPreview (this file is compiled into both):
' tells an image list's blank placeholder (a picture of one colour) from a real picture.
Imports System.Drawing

Friend Module BlankPicture
    Friend Function IsBlank(ByVal Picture As Image) As Boolean
        Using bmp As New Bitmap(Picture)
            For x As Integer = 0 To bmp.Width - 1
                For y As Integer = 0 To bmp.Height - 1
                    If bmp.GetPixel(x, y) <> bmp.GetPixel(0, 0) Then Return False
                Next
            Next
        End Using
        Return True
    End Function
End Module
