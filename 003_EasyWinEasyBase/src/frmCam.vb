' Shows a live webcam preview inside picView and returns a still frame to the caller. On load, the
' nested Cam class creates an avicap32 capture window as a child of picView, connects the first
' capture driver and turns on preview. The buttons send dialog messages to that window, or save
' the current frame to a temporary file that is read back into picView before the form closes with
' OK. Closing the form by any route disconnects the driver.
Imports System.Runtime.InteropServices


Friend Class frmCam
    Private cccap As Cam

    ''' <summary>
    ''' This handler runs on every close path, including the Close calls in btnReturn_Click and
    ''' btnClose_Click, so the driver is disconnected exactly once per close.
    ''' </summary>
    Private Sub frmCam_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        cccap.Stop()
    End Sub

    Private Sub frmCam_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' picView's handle becomes the parent window, so 0,0 is picView's own top-left corner and
        ' the preview fills the whole control.
        cccap = New Cam(picView.Handle, 0, 0, picView.Width, picView.Height)
        cccap.Start()
    End Sub

    ''' <summary>
    ''' Despite the button name, this opens the driver's video format dialog.
    ''' </summary>
    Private Sub btnPicZoom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPicZoom.Click
        cccap.capDlgVideoFormat()
    End Sub

    ''' <summary>
    ''' Despite the button name, this opens the driver's video source dialog.
    ''' </summary>
    Private Sub btnColorCheck_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnColorCheck.Click
        cccap.capDlgVideoSource()
    End Sub

    Private Sub btnReturn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReturn.Click
        Try
            Dim tempPath As String = Application.StartupPath & "\camera_temp.jpg"
            cccap.GrabImage(tempPath)

            ' The bytes are copied into memory first, so the image does not keep the temporary
            ' file open and the Delete below can succeed.
            Dim memData As New System.IO.MemoryStream(IO.File.ReadAllBytes(tempPath))
            ' GrabImage writes a device-independent bitmap even though the name ends in .jpg;
            ' Image.FromStream detects the format from the bytes, not the extension.
            picView.Image = Image.FromStream(memData)
            memData = Nothing
            IO.File.Delete(tempPath)

            ' OK is set only when the grab and load succeed. Any exception shows its message and
            ' leaves the form open.
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

#Region "摄像头操作类"
    ''' <summary>
    ''' 摄像头操作
    ''' </summary>
    Public Class Cam
        ''' <summary>
        ''' Each message code is an offset from WM_USER (&amp;H400), for example
        ''' WM_CAP_DLG_VIDEOFORMAT = 1024 + 41 = 1065.
        ''' </summary>
        Public Const WM_CAP_GET_CAPSTREAMPTR As Integer = (WM_USER + 1)
        Public Const WM_CAP_SET_CALLBACK_STATUS As Integer = (WM_USER + 3)
        Public Const WM_CAP_SET_CALLBACK_YIELD As Integer = (WM_USER + 4)
        Public Const WM_CAP_SET_CALLBACK_WAVESTREAM As Integer = (WM_USER + 7)
        Public Const WM_CAP_GET_USER_DATA As Integer = (WM_USER + 8)
        Public Const WM_CAP_SET_USER_DATA As Integer = (WM_USER + 9)
        Public Const WM_CAP_DRIVER_GET_NAME As Integer = (WM_USER + 12)
        Public Const WM_CAP_DRIVER_GET_VERSION As Integer = (WM_USER + 13)
        Public Const WM_CAP_DRIVER_GET_CAPS As Integer = (WM_USER + 14)
        Public Const WM_CAP_FILE_SET_CAPTURE_FILE As Integer = (WM_USER + 20)
        Public Const WM_CAP_FILE_GET_CAPTURE_FILE As Integer = (WM_USER + 21)
        Public Const WM_CAP_FILE_ALLOCATE As Integer = (WM_USER + 22)
        Public Const WM_CAP_FILE_SAVEAS As Integer = (WM_USER + 23)
        Public Const WM_CAP_FILE_SET_INFOCHUNK As Integer = (WM_USER + 24)
        Public Const WM_CAP_FILE_SAVEDIB As Integer = (WM_USER + 25)
        Public Const WM_CAP_EDIT_COPY As Integer = (WM_USER + 30)
        Public Const WM_CAP_SET_AUDIOFORMAT As Integer = (WM_USER + 35)
        Public Const WM_CAP_GET_AUDIOFORMAT As Integer = (WM_USER + 36)
        Public Const WM_CAP_DLG_VIDEOFORMAT As Integer = (WM_USER + 41)
        Public Const WM_CAP_DLG_VIDEOSOURCE As Integer = (WM_USER + 42)
        Public Const WM_CAP_DLG_VIDEODISPLAY As Integer = (WM_USER + 43)
        Public Const WM_CAP_GET_VIDEOFORMAT As Integer = (WM_USER + 44)
        Public Const WM_CAP_SET_VIDEOFORMAT As Integer = (WM_USER + 45)
        Public Const WM_CAP_DLG_VIDEOCOMPRESSION As Integer = (WM_USER + 46)
        Public Const WM_CAP_GET_STATUS As Integer = (WM_USER + 54)
        Public Const WM_CAP_SET_SCROLL As Integer = (WM_USER + 55)
        Public Const WM_CAP_GRAB_FRAME_NOSTOP As Integer = (WM_USER + 61)
        Public Const WM_CAP_SET_SEQUENCE_SETUP As Integer = (WM_USER + 64)
        Public Const WM_CAP_GET_SEQUENCE_SETUP As Integer = (WM_USER + 65)
        Public Const WM_CAP_SET_MCI_DEVICE As Integer = (WM_USER + 66)
        Public Const WM_CAP_GET_MCI_DEVICE As Integer = (WM_USER + 67)
        Public Const WM_CAP_ABORT As Integer = (WM_USER + 69)
        Public Const WM_CAP_SINGLE_FRAME_OPEN As Integer = (WM_USER + 70)
        Public Const WM_CAP_SINGLE_FRAME_CLOSE As Integer = (WM_USER + 71)
        Public Const WM_CAP_SINGLE_FRAME As Integer = (WM_USER + 72)
        Public Const WM_CAP_PAL_OPEN As Integer = (WM_USER + 80)
        Public Const WM_CAP_PAL_SAVE As Integer = (WM_USER + 81)
        Public Const WM_CAP_PAL_PASTE As Integer = (WM_USER + 82)
        Public Const WM_CAP_PAL_AUTOCREATE As Integer = (WM_USER + 83)
        Public Const WM_CAP_PAL_MANUALCREATE As Integer = (WM_USER + 84)
        Public Const WM_CAP_SET_CALLBACK_CAPCONTROL As Integer = (WM_USER + 85)
        Public Const WM_CAP_END As Integer = WM_CAP_SET_CALLBACK_CAPCONTROL
        ''' <summary>
        ''' VB resolves constants regardless of declaration order, so the expressions above may use
        ''' WM_USER before this line.
        ''' </summary>
        Private Const WM_USER As Integer = &H400
        Private Const WS_CHILD As Integer = &H40000000
        Private Const WS_VISIBLE As Integer = &H10000000
        ''' <summary>
        ''' WM_CAP_START equals WM_USER, so these codes share the same numbering: WM_CAP_SAVEDIB is
        ''' 1024 + 25 = 1049, the same value as WM_CAP_FILE_SAVEDIB.
        ''' </summary>
        Private Const WM_CAP_START As Integer = WM_USER
        Private Const WM_CAP_STOP As Integer = (WM_CAP_START + 68)
        Private Const WM_CAP_DRIVER_CONNECT As Integer = (WM_CAP_START + 10)
        Private Const WM_CAP_DRIVER_DISCONNECT As Integer = (WM_CAP_START + 11)
        Private Const WM_CAP_SAVEDIB As Integer = (WM_CAP_START + 25)
        Private Const WM_CAP_GRAB_FRAME As Integer = (WM_CAP_START + 60)
        Private Const WM_CAP_SEQUENCE As Integer = (WM_CAP_START + 62)
        Private Const WM_CAP_FILE_SET_CAPTURE_FILEA As Integer = (WM_CAP_START + 20)
        Private Const WM_CAP_SEQUENCE_NOFILE As Integer = (WM_CAP_START + 63)
        Private Const WM_CAP_SET_OVERLAY As Integer = (WM_CAP_START + 51)
        Private Const WM_CAP_SET_PREVIEW As Integer = (WM_CAP_START + 50)
        Private Const WM_CAP_SET_CALLBACK_VIDEOSTREAM As Integer = (WM_CAP_START + 6)
        Private Const WM_CAP_SET_CALLBACK_ERROR As Integer = (WM_CAP_START + 2)
        Private Const WM_CAP_SET_CALLBACK_STATUSA As Integer = (WM_CAP_START + 3)
        Private Const WM_CAP_SET_CALLBACK_FRAME As Integer = (WM_CAP_START + 5)
        Private Const WM_CAP_SET_SCALE As Integer = (WM_USER + 53)
        Private Const WM_CAP_SET_PREVIEWRATE As Integer = (WM_USER + 52)
        ''' <summary>
        ''' hWndC is the handle of the capture window. Every message in this class is sent to it.
        ''' </summary>
        Private hWndC As IntPtr
        ''' <summary>
        ''' bStat is True between Start and Stop and makes repeated Start calls do nothing.
        ''' </summary>
        Private bStat As Boolean = False
        ''' <summary>
        ''' mControlPtr is the parent window handle; the fields below give the capture window's
        ''' position and size relative to that parent.
        ''' </summary>
        Private mControlPtr As IntPtr
        Private mWidth As Integer
        Private mHeight As Integer
        Private mLeft As Integer
        Private mTop As Integer

        Private Declare Function capCreateCaptureWindowA Lib "avicap32.dll" (ByVal lpszWindowName As Byte(), ByVal dwStyle As Integer, ByVal x As Integer, ByVal y As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal hWndParent As IntPtr, ByVal nID As Integer) As IntPtr
        Private Declare Function capGetVideoFormat Lib "avicap32.dll" (ByVal hWnd As IntPtr, ByVal psVideoFormat As IntPtr, ByVal wSize As Integer) As Integer
        Private Declare Function SendMessage Lib "User32.dll" Alias "SendMessage" (ByVal hWnd As IntPtr, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Long) As Boolean

        Function capDlgVideoFormat() As Boolean
            Return SendMessage(hWndC, WM_CAP_DLG_VIDEOFORMAT, 0, 0)
        End Function

        Function capDlgVideoSource() As Boolean
            Return SendMessage(hWndC, WM_CAP_DLG_VIDEOSOURCE, 0, 0)
        End Function


        Sub New(ByVal handle As IntPtr, ByVal left As Integer, ByVal top As Integer, ByVal width As Integer, ByVal height As Integer)
            Me.mControlPtr = handle
            Me.mWidth = width
            Me.mHeight = height
            Me.mLeft = left
            Me.mTop = top
        End Sub

        Public Sub Start()
            ' bStat is set before window creation is checked. If creation returns a zero handle,
            ' no messages are sent and later Start calls still exit here until Stop runs.
            If (bStat) Then Exit Sub
            bStat = True
            Dim lpszName As Byte() = New Byte(99) {}
            hWndC = capCreateCaptureWindowA(lpszName, WS_VISIBLE Or WS_CHILD, mLeft, mTop, mWidth, mHeight, mControlPtr, 0)
            If (hWndC.ToInt32 <> 0) Then
                ' Sending 0 as lParam clears the video stream, error and status callbacks, so no
                ' managed delegate is expected by the driver.
                SendMessage(hWndC, WM_CAP_SET_CALLBACK_VIDEOSTREAM, 0, 0)
                SendMessage(hWndC, WM_CAP_SET_CALLBACK_ERROR, 0, 0)
                SendMessage(hWndC, WM_CAP_SET_CALLBACK_STATUSA, 0, 0)
                ' wParam 0 connects driver index 0, the first installed capture driver. The
                ' following settings are sent after this so they apply to the connected device.
                SendMessage(hWndC, WM_CAP_DRIVER_CONNECT, 0, 0)
                ' Scaling 1 stretches the preview to the window size given in Start.
                SendMessage(hWndC, WM_CAP_SET_SCALE, 1, 0)
                ' The preview rate is in milliseconds per frame, so 66 gives about 1000 / 66 ≈ 15
                ' frames per second.
                SendMessage(hWndC, WM_CAP_SET_PREVIEWRATE, 66, 0)
                SendMessage(hWndC, WM_CAP_SET_OVERLAY, 1, 0)
                SendMessage(hWndC, WM_CAP_SET_PREVIEW, 1, 0)
            End If
        End Sub

        Public Sub [Stop]()
            ' Only the driver is disconnected; clearing bStat lets a later Start call create a new
            ' capture window.
            SendMessage(hWndC, WM_CAP_DRIVER_DISCONNECT, 0, 0)
            bStat = False '恢复Cam停止状态为假
        End Sub

        Public Sub GrabImage(ByVal path As String)
            Dim pszFileName As New IntPtr
            ' The path is copied to unmanaged memory as an ANSI string because the message expects
            ' a pointer to a single-byte file name.
            pszFileName = Marshal.StringToHGlobalAnsi(path)
            ' SendMessage returns only after the window has processed the save, so freeing the
            ' pointer on the next line comes after the file has been written.
            SendMessage(hWndC, WM_CAP_SAVEDIB, 0, pszFileName.ToInt64)
            Marshal.FreeHGlobal(pszFileName)
        End Sub
    End Class
#End Region
End Class
