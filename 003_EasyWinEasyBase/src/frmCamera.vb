' Shows a live preview from a DirectShow video input device, lets the user pan and zoom that
' preview, and turns the part visible in Panel1 into a JPEG snapshot. Load lists the devices in
' cmbCam. Selecting a device fills cmbSize with its distinct frame sizes, and selecting a size
' restarts capture, so these two combo boxes drive the whole startup chain. Frames arrive on the
' capture thread and are passed to the UI thread, which swaps them into picView. The chosen
' device, size, window state and preview bounds are saved on close and read back in the
' constructor, Load and Shown. After the form closes with DialogResult.OK, callers read Image and
' ImageData.
Imports System.Runtime.InteropServices
Imports AForge.Video.DirectShow
Imports AForge.Video
Imports System.Drawing.Imaging

Friend Class frmCamera
    ''' <summary>
    ''' Upper limit for the encoded snapshot in kilobytes; zero or less disables the check in
    ''' cmdReturn_Click.
    ''' </summary>
    Friend MaxSize As Integer
    ''' <summary>
    ''' Cropped snapshot bitmap, set only when cmdReturn_Click gets past its visibility check.
    ''' </summary>
    Friend Image As System.Drawing.Image

    ''' <summary>
    ''' JPEG bytes of Image, set in cmdReturn_Click before the size check, so it is filled even when
    ''' that check rejects the snapshot.
    ''' </summary>
    Friend ImageData() As Byte

    ''' <summary>
    ''' Field initializers run before the constructor body, so this saved layout is already
    ''' available in New. Its format is window state, width, height, then picView left, top, width
    ''' and height, e.g. "0,800,600,0,0,640,480".
    ''' </summary>
    Dim CameraSize As String = EasyUser.ReadLocalValue("Easy.CameraSize", "")

    Sub New()

        ' 此调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        If CameraSize <> "" Then
            ' The window state is saved as its enum number, so 0 (Normal) restores the saved width
            ' and height, and any other value maximizes the form.
            If Val(EasyFC.GetSubString(CameraSize, ",", 1)) = 0 Then
                Me.Width = CInt(Val(EasyFC.GetSubString(CameraSize, ",", 2)))
                Me.Height = CInt(Val(EasyFC.GetSubString(CameraSize, ",", 3)))
            Else
                Me.WindowState = FormWindowState.Maximized
            End If
        End If
    End Sub

    ''' <summary>
    ''' The preview bounds (fields 4 to 7) are applied here, after Load has run, rather than in the
    ''' constructor.
    ''' </summary>
    Private Sub frmCamera_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        If CameraSize <> "" Then
            picView.Left = CInt(Val(EasyFC.GetSubString(CameraSize, ",", 4)))
            picView.Top = CInt(Val(EasyFC.GetSubString(CameraSize, ",", 5)))
            picView.Width = CInt(Val(EasyFC.GetSubString(CameraSize, ",", 6)))
            picView.Height = CInt(Val(EasyFC.GetSubString(CameraSize, ",", 7)))
        End If
    End Sub

    Private Sub frmCam2_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        ' Stops the capture thread and waits for it, so that no NewFrame call is posted after the
        ' form is gone. Only then are the settings saved.
        If videoSource IsNot Nothing Then
            If videoSource.IsRunning Then
                videoSource.SignalToStop()
                videoSource.WaitForStop()
            End If
            videoSource = Nothing
        End If

        ' Indexes are saved as they are and bounds-checked when read, because the device list can
        ' change between runs.
        EasyUser.SaveLocalValue("Easy.VideoDeviceIndex", cmbCam.SelectedIndex)
        EasyUser.SaveLocalValue("Easy.VideoCapabilitiesIndex", cmbSize.SelectedIndex)
        EasyUser.SaveLocalValue("Easy.CameraSize", Me.WindowState & "," & Me.Width & "," & Me.Height & "," & picView.Left & "," & picView.Top & "," & picView.Width & "," & picView.Height)
    End Sub

    Private Sub frmCam2_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EasyUser.SetSkin(Me)

        label1.BackColor = C1ToolBar1.BackColor
        label2.BackColor = C1ToolBar1.BackColor


        EasyUser.SetFormLanguage("Basic.frmCamera", Me)

        Dim I As Integer

        Dim videoDevices As New FilterInfoCollection(FilterCategory.VideoInputDevice)


        ReDim deviceInfos(videoDevices.Count)
        For Each d As FilterInfo In videoDevices
            deviceInfos(I).Name = d.Name
            deviceInfos(I).MonikerString = d.MonikerString
            cmbCam.Items.Add(d.Name)
            I += 1
        Next

        If I > 0 Then
            ' A saved index outside the current list, e.g. 3 when only two cameras exist, falls
            ' back to the first device. Setting SelectedIndex raises cmbCam_SelectedIndexChanged,
            ' which starts the rest of the chain.
            I = CInt(EasyUser.ReadLocalValue("Easy.VideoDeviceIndex", 0))
            If I >= 0 AndAlso I < cmbCam.Items.Count Then
                cmbCam.SelectedIndex = I
            Else
                cmbCam.SelectedIndex = 0
            End If
        End If
    End Sub

    Dim videoDevices As FilterInfoCollection
    Private WithEvents videoSource As VideoCaptureDevice
    Private deviceInfos() As deviceInfo

    ''' <summary>
    ''' Name and moniker of one enumerated device. The moniker is what VideoCaptureDevice needs to
    ''' open it.
    ''' </summary>
    Public Structure deviceInfo
        Dim Name As String
        Dim MonikerString As String
    End Structure
    Public Structure DeviceCapabilityInfo
        Dim FrameSize As Size
        Dim FrameRate As Integer
    End Structure
    ''' <summary>
    ''' One entry per cmbSize item, at the same index, holding the frame size and rate used to start
    ''' capture.
    ''' </summary>
    Private DeviceCapabilityInfos() As DeviceCapabilityInfo
    ''' <summary>
    ''' Opens the device only to read its capabilities and lists each frame size once. For
    ''' 640x480@30, 640x480@15 and 1280x720@30 you get "640*480" and "1280*720", with rates 30 and
    ''' 30, because the first capability seen for a size wins.
    ''' </summary>
    Private Sub cmbCam_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbCam.SelectedIndexChanged
        cmbSize.Items.Clear()

        Dim vdevice As New VideoCaptureDevice(deviceInfos(cmbCam.SelectedIndex).MonikerString)
        Dim I As Integer
        Dim J As Integer

        Dim S As String

        For I = 0 To vdevice.VideoCapabilities.Length - 1
            S = vdevice.VideoCapabilities(I).FrameSize.Width & "*" & vdevice.VideoCapabilities(I).FrameSize.Height
            If Not cmbSize.Items.Contains(S) Then
                cmbSize.Items.Add(S)
                ' J restarts at 0 for every device, so entries are overwritten from the start and
                ' stay in step with the cmbSize items.
                ReDim Preserve DeviceCapabilityInfos(J + 1)
                DeviceCapabilityInfos(J).FrameSize = vdevice.VideoCapabilities(I).FrameSize
                DeviceCapabilityInfos(J).FrameRate = vdevice.VideoCapabilities(I).FrameRate
                J += 1
            End If
        Next

        If cmbSize.Items.Count > 0 Then
            ' The same saved size index is tried for any camera, with a fallback to 0. Selecting a
            ' size raises cmbSize_SelectedIndexChanged, which starts capture.
            I = CInt(EasyUser.ReadLocalValue("Easy.VideoCapabilitiesIndex", 0))
            If I >= 0 AndAlso I < cmbSize.Items.Count Then
                cmbSize.SelectedIndex = I
            Else
                cmbSize.SelectedIndex = 0
            End If
        End If
    End Sub

    Private Sub cmbSize_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbSize.SelectedIndexChanged
        ' Any previous capture must be fully stopped before a new device object takes the camera.
        If videoSource IsNot Nothing Then
            If videoSource.IsRunning Then
                videoSource.SignalToStop()
                videoSource.WaitForStop()
            End If
            videoSource = Nothing
        End If

        ' Any failure while opening or starting is caught and ignored, and the preview then gets
        ' no frames.
        Try
            videoSource = New VideoCaptureDevice(deviceInfos(cmbCam.SelectedIndex).MonikerString)
            videoSource.DesiredFrameSize = DeviceCapabilityInfos(cmbSize.SelectedIndex).FrameSize
            videoSource.DesiredFrameRate = DeviceCapabilityInfos(cmbSize.SelectedIndex).FrameRate
            videoSource.Start()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Runs on the capture thread. The frame passed in is only valid during the event, so a copy is
    ''' made and handed to the UI thread with BeginInvoke, which does not block capture.
    ''' </summary>
    Private Sub videoSource_NewFrame(ByVal sender As Object, ByVal eventArgs As AForge.Video.NewFrameEventArgs) Handles videoSource.NewFrame
        Dim frame As System.Drawing.Image = CType(eventArgs.Frame.Clone(), System.Drawing.Image)
        Me.BeginInvoke(New Action(Of System.Drawing.Image)(AddressOf ShowFrame), frame)
    End Sub

    ''' <summary>
    ''' The new frame is assigned before the old one is disposed, so picView never paints a disposed
    ''' image.
    ''' </summary>
    Private Sub ShowFrame(ByVal frame As System.Drawing.Image)
        Dim old As System.Drawing.Image = picView.Image
        picView.Image = frame
        If old IsNot Nothing Then old.Dispose()
    End Sub

    ''' <summary>
    ''' Switches picView to Zoom mode and undocks it, then reapplies its previous bounds so
    ''' undocking does not move it. Wheel up grows the box by 20 pixels and shifts it 10 up and
    ''' left, keeping its centre: 640x480 at (0,0) becomes 660x500 at (-10,-10). Wheel down shrinks
    ''' it unless a side would go below zero.
    ''' </summary>
    Private Sub frmCamera_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseWheel
        Dim zoomPct As Int16
        Dim StartTop, StartLeft, StartWidth, StartHeight As Integer

        StartTop = picView.Top : StartLeft = picView.Left : StartWidth = picView.Width : StartHeight = picView.Height
        picView.SizeMode = PictureBoxSizeMode.Zoom : picView.Dock = DockStyle.None
        picView.Top = StartTop : picView.Left = StartLeft : picView.Width = StartWidth : picView.Height = StartHeight

        If e.Delta > 0 Then zoomPct = -1 Else zoomPct = 1
        If picView.Width - 20 * zoomPct >= 0 AndAlso picView.Height - 20 * zoomPct >= 0 Then
            picView.Top = picView.Top + 10 * zoomPct
            picView.Left = picView.Left + 10 * zoomPct
            picView.Width = picView.Width - 20 * zoomPct
            picView.Height = picView.Height - 20 * zoomPct
        End If
    End Sub

    Private BeginMove As Boolean
    Private StartX, StartY As Integer
    ''' <summary>
    ''' Dragging is allowed only once zooming has undocked picView.
    ''' </summary>
    Private Sub picView_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles picView.MouseDown
        If e.Button = MouseButtons.Left AndAlso picView.Dock = DockStyle.None Then
            BeginMove = True
            StartX = e.X
            StartY = e.Y
        End If
    End Sub

    Private Sub picView_MouseEnter(ByVal sender As Object, ByVal e As EventArgs) Handles picView.MouseEnter
        picView.Focus()
    End Sub

    ''' <summary>
    ''' e.X and e.Y are relative to picView, which moves with the pointer. Pressing at (50,40) and
    ''' moving to (55,38) shifts the box 5 right and 2 up, so the grabbed point stays under the
    ''' cursor.
    ''' </summary>
    Private Sub picView_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles picView.MouseMove
        If BeginMove Then
            picView.Top += e.Y - StartY
            picView.Left += e.X - StartX
        End If
    End Sub

    Private Sub picView_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picView.MouseUp
        BeginMove = False
    End Sub

    ''' <summary>
    ''' Rotates the frame being shown in place. The next frame from the camera replaces it.
    ''' </summary>
    Private Sub cmdRotateLeft_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs)
        picView.Image.RotateFlip(RotateFlipType.Rotate270FlipNone)
        picView.Refresh()
    End Sub

    Private Sub cmdRotateRight_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs)
        picView.Image.RotateFlip(RotateFlipType.Rotate90FlipNone)
        picView.Refresh()
    End Sub

    ''' <summary>
    ''' Same growth step as wheel up, with no lower bound needed.
    ''' </summary>
    Private Sub cmdZoomIn_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdZoomIn.Click
        Dim StartTop, StartLeft, StartWidth, StartHeight As Integer

        StartTop = picView.Top : StartLeft = picView.Left : StartWidth = picView.Width : StartHeight = picView.Height
        picView.SizeMode = PictureBoxSizeMode.Zoom : picView.Dock = DockStyle.None
        picView.Top = StartTop : picView.Left = StartLeft : picView.Width = StartWidth : picView.Height = StartHeight
        picView.Top = picView.Top - 10 : picView.Left = picView.Left - 10 : picView.Width = picView.Width + 20 : picView.Height = picView.Height + 20

    End Sub

    ''' <summary>
    ''' Shrinks by 20 pixels only while width and height stay at zero or more.
    ''' </summary>
    Private Sub cmdZoomOut_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdZoomOut.Click
        Dim StartTop, StartLeft, StartWidth, StartHeight As Integer

        StartTop = picView.Top : StartLeft = picView.Left : StartWidth = picView.Width : StartHeight = picView.Height
        picView.SizeMode = PictureBoxSizeMode.Zoom : picView.Dock = DockStyle.None
        picView.Top = StartTop : picView.Left = StartLeft : picView.Width = StartWidth : picView.Height = StartHeight

        If picView.Width - 20 >= 0 AndAlso picView.Height - 20 >= 0 Then
            picView.Top = picView.Top + 10 : picView.Left = picView.Left + 10 : picView.Width = picView.Width - 20 : picView.Height = picView.Height - 20
        End If
    End Sub

    ''' <summary>
    ''' Normal mode draws the image at pixel size from the top-left, with picView filling Panel1.
    ''' Dock stays None, so dragging still works.
    ''' </summary>
    Private Sub cmdZoomNone_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdZoomNone.Click
        picView.SizeMode = PictureBoxSizeMode.Normal
        picView.Top = 0
        picView.Left = 0
        picView.Width = Me.Panel1.Width
        picView.Height = Me.Panel1.Height
    End Sub

    Private Sub cmdReturn_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdReturn.Click
        ' Nothing is captured when picView has been dragged completely outside Panel1.
        Dim visibleArea As Rectangle = Rectangle.Intersect(picView.Bounds, New Rectangle(0, 0, Me.Panel1.Width, Me.Panel1.Height))
        If visibleArea.Width <= 0 OrElse visibleArea.Height <= 0 Then Exit Sub
        Dim bmp As New Bitmap(picView.Width, picView.Height)
        picView.DrawToBitmap(bmp, New Rectangle(0, 0, picView.Width, picView.Height))

        ' Crops the rendered box to its part inside Panel1. With a 600x400 panel and a 700x500 box
        ' at (-50,20), x = 50 and y = 0; width is min(700-50, 600) = 600; height is min(400-20,
        ' 500) = 380.
        Image = bmp.Clone(New Rectangle(CInt(IIf(picView.Left < 0, Math.Abs(picView.Left), 0)), CInt(IIf(picView.Top < 0, Math.Abs(picView.Top), 0)), CInt(IIf(picView.Left > 0, IIf(Me.Panel1.Width - picView.Left < picView.Width, Me.Panel1.Width - picView.Left, picView.Width), IIf(picView.Width - Math.Abs(picView.Left) > Me.Panel1.Width, Me.Panel1.Width, picView.Width - Math.Abs(picView.Left)))), CInt(IIf(picView.Top > 0, IIf(Me.Panel1.Height - picView.Top < picView.Height, Me.Panel1.Height - picView.Top, picView.Height), IIf(picView.Height - Math.Abs(picView.Top) > Me.Panel1.Height, Me.Panel1.Height, picView.Height - Math.Abs(picView.Top))))), bmp.PixelFormat)
        bmp.Dispose()
        bmp = Nothing

        Dim S As New System.IO.MemoryStream
        Image.Save(S, Drawing.Imaging.ImageFormat.Jpeg)
        ImageData = S.ToArray()
        S = Nothing

        ' Int truncates, so with MaxSize 200 a file of 205,823 bytes (200 KB) passes, while
        ' 210,000 bytes (205 KB) shows the warning and keeps the form open.
        If MaxSize > 0 AndAlso Int(ImageData.Length / 1024) > MaxSize Then
            MsgBox(EasyUser.GetLanguageText("Bill.Component.DataWindow.StringFolder.Prompt5", "选定图片文档超出限定的大小") & "（" & MaxSize & "k）！", MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            S = Nothing : Exit Sub
        End If

        ' Closing also runs the FormClosed handler, which stops capture and saves the layout.
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub
End Class
