' Shows an EasyImage control's picture in a dialog for viewing and editing. The picture can be
' replaced from a file, the clipboard or the camera dialog, and it can be rotated, zoomed,
' dragged, annotated, printed, saved, opened in an external program, and inspected for EXIF data.
' ImageData is kept as encoded bytes for the displayed picture: raw file bytes after a file load
' or external edit, and JPEG re-encodings after a paste, a rotation or baking annotations. Shapes
' drawn by the user are collected in g and painted over the picture on each repaint; only
' cmdOk_Click draws them into the image itself. Window size, window state and background colour
' are read on Load and saved through EasyUser local values.
Imports System.IO
Imports System.IO.Directory

Public Class frmImageMgr
    ''' <summary>
    ''' The control whose picture is edited here. Load reads its StoreFileData, SizeMode, Image,
    ''' InitialImage and DB_ImageUrl, and later handlers read MaxSize and DB_StoreType, so it must
    ''' be assigned before the form loads.
    ''' </summary>
    Friend _ActivePictureBox As Easy.Win.Input.EasyImage
    ''' <summary>
    ''' Encoded bytes that go with the displayed picture. Load starts it from the control's stored
    ''' bytes, and each way of replacing or changing the picture overwrites it.
    ''' </summary>
    Friend ImageData() As Byte

    Public Sub New()
        InitializeComponent()
        ' MouseDown and MouseUp are wired here. They work with the Handles-based MouseMove and
        ' Paint handlers, which read the same drag fields (BeginMove, StartX, StartY) and drawing
        ' fields.
        AddHandler Me.PictureBox1.MouseUp, AddressOf PictureBox1_MouseUp
        AddHandler Me.PictureBox1.MouseDown, AddressOf PictureBox1_MouseDown
    End Sub

#Region "释放资源"
    ''' <summary>
    ''' The size is saved only in Normal state, so a maximized size is never stored as the form's
    ''' size. The window state is saved unless minimized, so Load never restores a minimized window.
    ''' Only the latest temp file from cmdExtOpen_Click is tracked and deleted; an IOException, such
    ''' as the external program still holding the file, is ignored.
    ''' </summary>
    Private Sub frmImageMgr_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        'call显示大小的设置程序，保存窗体的大小设置
        If Me.WindowState = FormWindowState.Normal Then
            EasyUser.SaveLocalValue("Easy.ImageMgr-Form", Me.Width & "," & Me.Height)
        End If
        If Me.WindowState <> FormWindowState.Minimized Then _
            EasyUser.SaveLocalValue("Easy.ImageMgr-WindowState", Me.WindowState)
        If Me.ProcFileName <> "" Then
            Try
                File.Delete(Me.ProcFileName)
            Catch ex As IOException
            End Try
        End If
    End Sub

#End Region

    Private Sub frmImageMgr_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim FormSetting As String
        EasyUser.SetSkin(Me)
        '设置Form的大小
        FormSetting = EasyUser.ReadLocalValue("Easy.ImageMgr-Form", "")
        If FormSetting <> "" Then
            ' The setting is stored as "width,height", so "800,600" yields substrings 1 and 2. Val
            ' turns a missing or non-numeric part into 0.
            Me.Width = Val(EasyFC.GetSubString(FormSetting, ",", 1))
            Me.Height = Val(EasyFC.GetSubString(FormSetting, ",", 2))
        End If
        ' The default 0 is FormWindowState.Normal.
        Me.WindowState = EasyUser.ReadLocalValue("Easy.ImageMgr-WindowState", 0)
        '设置摄像机按钮的可见性和确定按钮的状态
        Me.cmdCam.Visible = Me.cmdGetImageFile.Visible
        Me.cmdOK.Visible = Me.cmdGetImageFile.Visible
        Me.lnkClose.Delimiter = Not Me.cmdOK.Visible

        '设置颜色
        Me.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(EasyUser.ReadLocalValue("Easy.ImageBackColor", Me.Panel1.BackColor.ToArgb), Integer))
        If Not EasyUser.IsDefaultLanguage Then EasyUser.SetFormLanguage("Basic.frmImageMgr", Me)

        '显示图像
        Me.ImageData = _ActivePictureBox.StoreFileData
        Me.PictureBox1.SizeMode = Me._ActivePictureBox.SizeMode
        ' Only the command that leaves the current mode is shown. AutoSize also needs Dock None,
        ' because a docked control cannot size itself to the image.
        If Me.PictureBox1.SizeMode = PictureBoxSizeMode.Zoom Then
            Me.cmdZoom.Visible = False
        Else
            Me.cmdAutoSize.Visible = False
            If Me.PictureBox1.SizeMode = PictureBoxSizeMode.AutoSize Then Me.PictureBox1.Dock = DockStyle.None
        End If

        If Me._ActivePictureBox.Image IsNot Nothing Then
            Me.PictureBox1.Tag = Me._ActivePictureBox.DB_ImageUrl
            ' If the control still shows its InitialImage placeholder, the real picture is fetched
            ' from DB_ImageUrl through ImageLocation. Otherwise a clone is shown, so rotations and
            ' drawings act on a separate copy, not on the control's Image.
            If Me._ActivePictureBox.Image.Equals(Me._ActivePictureBox.InitialImage) Then
                Me.PictureBox1.ImageLocation = Me._ActivePictureBox.DB_ImageUrl
            Else
                Me.PictureBox1.Image = Me._ActivePictureBox.Image.Clone
            End If
        End If
    End Sub

    Private Sub cmdGetImageFile_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdGetImageFile.Click
        Dim dlg As New OpenFileDialog
        Dim ms As MemoryStream
        Dim myFile As System.IO.FileInfo
        With dlg
            .Filter = "图片文件（*.bmp;*.jpg;*.jpeg;*.png;*.gif;*.ico）|*.bmp;*.jpg;*.jpeg;*.png;*.gif;*.ico|所有文件（*.*）|*.*"
            If .ShowDialog() = DialogResult.OK Then
                ' MaxSize is in KB, and 0 or less turns the check off. Int truncates: with MaxSize
                ' 200, a 205,000-byte file gives Int(200.2) = 200 and passes, while 206,000 bytes
                ' gives 201 and is refused.
                If Me._ActivePictureBox.MaxSize > 0 Then
                    myFile = New System.IO.FileInfo(.FileName)
                    If Int(myFile.Length / 1024) > Me._ActivePictureBox.MaxSize Then
                        MsgBox("选定图片文档超出限定的大小（" & Me._ActivePictureBox.MaxSize & "k）！", MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                        myFile = Nothing
                        dlg = Nothing
                        Exit Sub
                    End If
                    myFile = Nothing
                End If
                ' Annotations are cleared before decoding, so they are dropped even when the
                ' chosen file then fails to decode.
                g.Clear()
                ' The image is decoded from the bytes in memory, which leaves the file unlocked
                ' and keeps the exact file bytes for ImageData. The stream is not disposed because
                ' GDI+ may read from it for as long as the Image lives.
                Dim FileData As Byte() = System.IO.File.ReadAllBytes(.FileName)
                ms = New MemoryStream(FileData)
                Try
                    ' Image.FromStream throws ArgumentException for data it cannot decode. In that
                    ' case the previous picture and ImageData remain.
                    Me.PictureBox1.Image = System.Drawing.Image.FromStream(ms)
                Catch ex As ArgumentException
                    MsgBox(ex.Message, MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                    dlg = Nothing
                    Exit Sub
                End Try
                Me.ImageData = FileData
                ms = Nothing
                ' The file path goes into Tag only for MultiField storage; in other modes Tag
                ' keeps whatever Load put there.
                If Me._ActivePictureBox.DB_StoreType = Easy.Win.Input.EasyImage.StoreTypeEnum.MultiField Then
                    '保存图片路径
                    Me.PictureBox1.Tag = .FileName
                End If
                ' This refreshes the EXIF grid, but LoadEXIF does nothing while the property panel
                ' is closed.
                LoadEXIF()
            End If
        End With
        dlg = Nothing
    End Sub

    ''' <summary>
    ''' When annotations exist, they are burned into the image and ImageData is re-encoded.
    ''' Otherwise ImageData is returned exactly as it stands.
    ''' </summary>
    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdOK.Click
        If g.Count > 0 Then
            Dim gs As Drawing.Graphics
            If Me.PictureBox1.Image Is Nothing Then
                ' With no picture, the control's current appearance is rendered to a bitmap of its
                ' size, so the annotations have a surface to be drawn on.
                Dim x As New Bitmap(Me.PictureBox1.Width, Me.PictureBox1.Height)
                Me.PictureBox1.DrawToBitmap(x, Me.PictureBox1.ClientRectangle)
                Me.PictureBox1.Image = x
                gs = System.Drawing.Graphics.FromImage(x)
            Else
                ' Graphics.FromImage throws for indexed pixel formats, such as palette GIFs. Such
                ' images are first copied through the Bitmap(Image) constructor, which produces a
                ' 32-bit ARGB bitmap.
                If (Me.PictureBox1.Image.PixelFormat And System.Drawing.Imaging.PixelFormat.Indexed) <> 0 Then Me.PictureBox1.Image = New Bitmap(Me.PictureBox1.Image)
                gs = System.Drawing.Graphics.FromImage(Me.PictureBox1.Image)
            End If
            ' These are the same drawing calls as in PictureBox1_Paint, but aimed at the image.
            ' Control coordinates match image pixels because every draw command forces Dock Fill
            ' and Normal size mode, which draws the image unscaled at the top-left.
            For Each guni As gUnit In g
                Select Case guni.type
                    Case gType.Rectangle
                        gs.DrawRectangle(guni.pen, guni.rec)
                    Case gType.Ellipse
                        gs.DrawEllipse(guni.pen, guni.rec)
                    Case gType.StringDraw
                        Using br As New System.Drawing.SolidBrush(guni.pen.Color)
                            gs.DrawString(guni.DrawString, guni.DrawFont, br, guni.rec)
                        End Using
                    Case gType.Line
                        gs.DrawLine(guni.pen, guni.p1, guni.p2)
                    Case gType.xPATH
                        gs.DrawPath(guni.pen, guni.points)
                End Select
            Next
            gs.Dispose()
            ' The baked result is always stored as JPEG, whatever format the picture came from.
            Me.PutImageToImageData()
        End If
        ' DialogResult is set before Close, so the caller's ShowDialog returns OK.
        DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Only the display and the path Tag are reset; ImageData keeps its previous bytes. The cleared
    ''' state is what cmdClearImage_CommandStateQuery reacts to when it enables OK.
    ''' </summary>
    Private Sub cmdClearImage_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdClearImage.Click

        Me.PictureBox1.Image = Nothing
        Me.PictureBox1.Tag = ""
    End Sub

    ''' <summary>
    ''' The extension and save format are chosen from the string form of the image's RawFormat GUID.
    ''' Any GUID that no case matches falls to JPEG.
    ''' </summary>
    Private Sub cmdSaveAs_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdSaveAs.Click
        Dim dlg As New SaveFileDialog
        Dim ext As String, itype As System.Drawing.Imaging.ImageFormat
        With dlg
            Select Case Me.PictureBox1.Image.RawFormat.Guid.ToString
                Case "b96b3cae-0728-11d3-9d7b-0000f81ef32e"""
                    ext = ".jpg"
                    itype = System.Drawing.Imaging.ImageFormat.Jpeg
                Case "b96b3cb0-0728-11d3-9d7b-0000f81ef32e"
                    ext = ".gif"
                    itype = System.Drawing.Imaging.ImageFormat.Gif
                Case "b96b3cb5-0728-11d3-9d7b-0000f81ef32e"
                    ext = ".ico"
                    itype = System.Drawing.Imaging.ImageFormat.Icon
                Case Else
                    ext = ".jpg"
                    itype = System.Drawing.Imaging.ImageFormat.Jpeg
            End Select
            ' The filter offers only the chosen extension plus all files. The file is written in
            ' itype whatever extension the user types.
            .Filter = "图像文件（*" & ext & "）|*" & ext & "|所有文件（*.*）|*.*"
            If .ShowDialog() = DialogResult.OK Then
                Me.PictureBox1.Image.Save(.FileName, itype)
            End If
        End With
        dlg = Nothing
    End Sub

    ''' <summary>
    ''' The hand cursor marks the undocked state, in which the picture can be dragged inside the
    ''' panel.
    ''' </summary>
    Private Sub PictureBox1_DockChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.DockChanged
        If Me.PictureBox1.Dock = DockStyle.None Then
            Me.PictureBox1.Cursor = Cursors.Hand
        Else
            Me.PictureBox1.Cursor = Cursors.Default
        End If
    End Sub

    ''' <summary>
    ''' Double-clicking the picture opens it in the external program; cmdExtOpen_Click ignores its
    ''' arguments, so Nothing is passed.
    ''' </summary>
    Private Sub PictureBox1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.DoubleClick
        Me.cmdExtOpen_Click(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Re-encodes whatever PictureBox1 currently shows. Rotations and cmdOk_Click call it so that
    ''' ImageData stays in step with the displayed image.
    ''' </summary>
    Private Sub PutImageToImageData()
        Dim ms As New MemoryStream
        Me.PictureBox1.Image.Save(ms, System.Drawing.Imaging.ImageFormat.Jpeg)
        ' ToArray copies only the written bytes, so ImageData holds exactly the encoded JPEG.
        Me.ImageData = ms.ToArray
        ms = Nothing
    End Sub

    ''' <summary>
    ''' RotateFlip changes the Image in place, which the PictureBox does not detect, so Refresh
    ''' forces the repaint. Rotate270FlipNone turns the picture 90 degrees counter-clockwise.
    ''' </summary>
    Private Sub cmdRotateLeft_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdRotateLeft.Click
        Me.PictureBox1.Image.RotateFlip(RotateFlipType.Rotate270FlipNone)
        Me.PutImageToImageData()
        Me.PictureBox1.Refresh()
    End Sub

    Private Sub cmdRotateRight_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdRotateRight.Click
        Me.PictureBox1.Image.RotateFlip(RotateFlipType.Rotate90FlipNone)
        Me.PutImageToImageData()
        Me.PictureBox1.Refresh()
    End Sub

    ''' <summary>
    ''' Zooming switches to Zoom size mode in an undocked box and then grows the box, so the picture
    ''' scales with it.
    ''' </summary>
    Private Sub cmdZoomIn_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdZoomIn.Click
        ' The bounds are captured before undocking and put back afterwards, so a picture leaving
        ' Fill starts from where it currently appears. Note that x holds Top and y holds Left.
        Dim x As Integer = Me.PictureBox1.Top
        Dim y As Integer = Me.PictureBox1.Left
        Dim w As Integer = Me.PictureBox1.Width
        Dim h As Integer = Me.PictureBox1.Height
        Me.PictureBox1.SizeMode = Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox1.Dock = System.Windows.Forms.DockStyle.None
        Me.PictureBox1.Top = x
        Me.PictureBox1.Left = y
        Me.PictureBox1.Width = w
        Me.PictureBox1.Height = h
        ' The box grows 20 px each way and moves 10 px up and left to stay centred. For example,
        ' 300x200 at Left 50, Top 40 becomes 320x220 at Left 40, Top 30.
        Me.PictureBox1.Top -= 10
        Me.PictureBox1.Left -= 10
        Me.PictureBox1.Width += 20
        Me.PictureBox1.Height += 20
    End Sub

    Private Sub cmdZoomOut_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdZoomOut.Click
        Dim x As Integer = Me.PictureBox1.Top
        Dim y As Integer = Me.PictureBox1.Left
        Dim w As Integer = Me.PictureBox1.Width
        Dim h As Integer = Me.PictureBox1.Height
        Me.PictureBox1.SizeMode = Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox1.Dock = System.Windows.Forms.DockStyle.None
        Me.PictureBox1.Top = x
        Me.PictureBox1.Left = y
        Me.PictureBox1.Width = w
        Me.PictureBox1.Height = h
        ' The box shrinks only while both sides stay at 0 or more. A box 15 px wide is therefore
        ' left as it is.
        If (Me.PictureBox1.Width - 20 >= 0) AndAlso (Me.PictureBox1.Height - 20 >= 0) Then
            Me.PictureBox1.Top += 10
            Me.PictureBox1.Left += 10
            Me.PictureBox1.Width -= 20
            Me.PictureBox1.Height -= 20
        End If
    End Sub

    Private Sub frmImageMgr_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseWheel
        Dim x As Integer = Me.PictureBox1.Top
        Dim y As Integer = Me.PictureBox1.Left
        Dim w As Integer = Me.PictureBox1.Width
        Dim h As Integer = Me.PictureBox1.Height
        Dim i As Short
        Me.PictureBox1.SizeMode = Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox1.Dock = System.Windows.Forms.DockStyle.None
        Me.PictureBox1.Top = x
        Me.PictureBox1.Left = y
        Me.PictureBox1.Width = w
        Me.PictureBox1.Height = h
        ' A positive Delta (wheel turned away from the user) sets i to -1, which turns the
        ' subtractions into growth. For example, Width 300 - 20 * -1 = 320 and Top 40 + 10 * -1 =
        ' 30. A Delta of 0 or less shrinks the box under the same lower limit as cmdZoomOut_Click.
        If e.Delta > 0 Then
            i = -1
        Else
            i = 1
        End If
        If (Me.PictureBox1.Width - 20 * i >= 0) AndAlso (Me.PictureBox1.Height - 20 * i >= 0) Then
            Me.PictureBox1.Top += 10 * i
            Me.PictureBox1.Left += 10 * i
            Me.PictureBox1.Width -= 20 * i
            Me.PictureBox1.Height -= 20 * i
        End If

    End Sub

    ''' <summary>
    ''' Drag state shared by PictureBox1 and txtBox. StartX and StartY hold the grab point in the
    ''' dragged control's own coordinates.
    ''' </summary>
    Dim BeginMove As Boolean
    Dim StartX As Integer
    Dim StartY As Integer
    Private Sub PictureBox1_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.MouseEnter
        Me.PictureBox1.Focus()
    End Sub
    Private Sub PictureBox1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseMove
        If Me.BeginMove Then
            ' e.X and e.Y are relative to the control being moved, so shifting by their offset
            ' from the grab point keeps the same spot under the cursor. Grabbed at (30,20) with
            ' the mouse now at (35,18), the control moves 5 right and 2 up.
            Me.PictureBox1.Top += e.Y - Me.StartY
            Me.PictureBox1.Left += e.X - Me.StartX
        End If
        ' While a shape is being drawn, the pointer is stored in cl and the repaint draws the live
        ' preview in PictureBox1_Paint.
        If Me.drawing Then
            Me.cl = e.Location
            Me.PictureBox1.Refresh()
        End If
    End Sub
    ''' <summary>
    ''' The picture shows at natural size from the panel's origin. Panel1 gets AutoScroll in the
    ''' state query, so oversized images can be scrolled.
    ''' </summary>
    Private Sub cmdAutoSize_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdAutoSize.Click
        Me.PictureBox1.Dock = DockStyle.None
        Me.PictureBox1.Top = 0
        Me.PictureBox1.Left = 0
        Me.PictureBox1.SizeMode = PictureBoxSizeMode.AutoSize
    End Sub

    ''' <summary>
    ''' Fill plus Zoom fits the whole image into the panel while keeping its aspect ratio.
    ''' </summary>
    Private Sub cmdZoom_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdZoom.Click
        Me.PictureBox1.Dock = DockStyle.Fill
        Me.PictureBox1.SizeMode = PictureBoxSizeMode.Zoom
    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Proc is declared WithEvents so that Proc_Exited handles its exit. ProcFileName is the temp
    ''' copy handed to it, and ProcFileLastWriteTime is the baseline used to detect an external
    ''' save.
    ''' </summary>
    Private WithEvents Proc As System.Diagnostics.Process
    Private ProcFileName As String
    Private ProcFileLastWriteTime As Date
    Private Sub cmdExtOpen_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdExtOpen.Click

        ' Only one external process runs at a time; while it is still running, further clicks do
        ' nothing.
        If Me.PictureBox1.Image IsNot Nothing Then
            If Me.Proc Is Nothing OrElse Me.Proc.HasExited Then
                ' The GUID gives each copy a unique name in the Internet cache folder. The copy is
                ' always written as JPEG.
                Me.ProcFileName = Environment.GetFolderPath(Environment.SpecialFolder.InternetCache) & "\" & System.Guid.NewGuid.ToString & ".jpg"
                Me.PictureBox1.Image.Save(Me.ProcFileName, System.Drawing.Imaging.ImageFormat.Jpeg)
                ' The write time is taken right after saving, so Proc_Exited can tell whether the
                ' external program saved over the file.
                Me.ProcFileLastWriteTime = File.GetLastWriteTime(Me.ProcFileName)
                ' Starting a file path opens it in the program associated with .jpg. The call can
                ' return Nothing when no new process is started, hence the checks that follow.
                Me.Proc = System.Diagnostics.Process.Start(Me.ProcFileName)
                ' SynchronizingObject makes Exited run on the form's UI thread. Exit events are
                ' raised only in edit mode, so a viewer never reloads external changes.
                If Me.Proc IsNot Nothing Then Me.Proc.SynchronizingObject = Me
                If Me.Proc IsNot Nothing Then Me.Proc.EnableRaisingEvents = Me.cmdOK.Visible
            End If
        End If

    End Sub

    ''' <summary>
    ''' The button's pressed state drives both the panel's visibility and LoadEXIF, which fills the
    ''' grid only while the button is pressed.
    ''' </summary>
    Private Sub cmdProperty_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdProperty.Click
        Me.cmdProperty.Pressed = Not Me.cmdProperty.Pressed
        Me.SplitContainer1.Panel2Collapsed = Not (Me.cmdProperty.Pressed)
        Me.LoadEXIF()
    End Sub

    ''' <summary>
    ''' Rebuilds the property grid from the displayed image's PropertyItems. Each recognised
    ''' property gives one row with five tab-separated columns: group, label, value with its prefix
    ''' and suffix, hex ID, and group number.
    ''' </summary>
    Private Sub LoadEXIF()
        If Not Me.cmdProperty.Pressed Then Exit Sub
        Me.PropGrid.Rows.Count = 0
        Dim strEXIFGroup As String
        Dim strEXIFTag As String
        Dim strEXIFUnit As String
        Dim strEXIFValue As String
        Dim strUnit As String
        ' Each value is first converted generically by its type. Recognised IDs may then overwrite
        ' that text with a decoded meaning.
        For Each Prop As System.Drawing.Imaging.PropertyItem In Me.PictureBox1.Image.PropertyItems
            strEXIFUnit = ""
            strEXIFTag = ""
            strEXIFValue = Me.ConvertEXIFToString(Prop.Value, Prop.Type)
            strUnit = ""
            ' IDs matched by no case, or by a case that sets no label such as &H8769 and &H13D,
            ' leave strEXIFTag empty and get no row.
            Select Case Prop.Id
                Case &HA000 'FLASHPIX version number
                    strEXIFGroup = "杂项"
                    strEXIFTag = "FlashPix 版本"
                    ' The version is stored as digit text, so it is read as type 1 text and
                    ' divided by 100. For example, "0100" gives 100, which becomes "1.0".
                    strEXIFValue = Format(Val(Me.ConvertEXIFToString(Prop.Value, 1)) / 100, "0.0")
                Case &H5042 'Sensing method of the camera or scanner.
                    strEXIFGroup = "图像"
                    strEXIFTag = "感光方法"
                    Select Case strEXIFValue
                        Case "0"
                            strEXIFValue = "单芯片颜色区域传感器"
                    End Select
                Case &H9286 'EXIF: User comment
                    strEXIFGroup = "文件"
                    ' The user comment gets a row only when it is stored as type 2 text.
                    If Prop.Type = 2 Then strEXIFTag = "注释"
                Case &H10E 'EXIF: Image description
                    strEXIFGroup = "图像"
                    strEXIFTag = "图像描述"
                Case &H10F 'EXIF: Camera manufacturer/make
                    strEXIFGroup = "相机"
                    strEXIFTag = "厂商"
                Case &H110 'EXIF: Camera model
                    strEXIFGroup = "相机"
                    strEXIFTag = "型号"
                Case &H112 'EXIF: Picture orientation
                    strEXIFGroup = "相机"
                    strEXIFTag = "方向"
                    Select Case strEXIFValue
                        Case "1"
                            strEXIFValue = "左上"
                        Case "2"
                            strEXIFValue = "右上"
                        Case "3"
                            strEXIFValue = "右下"
                        Case "4"
                            strEXIFValue = "左下"
                        Case "5"
                            strEXIFValue = "左上角"
                        Case "6"
                            strEXIFValue = "右上角"
                        Case "7"
                            strEXIFValue = "右下角"
                        Case "8"
                            strEXIFValue = "左下角"
                    End Select
                Case &H11A 'EXIF: X Resolution
                    strEXIFGroup = "相机"
                    strEXIFTag = "X 分辨率"
                    ' strEXIFUnit is a prefix and strUnit a suffix on the value. For example, a
                    ' resolution of 72/1 converts to "72" and is shown as "72/1".
                    strUnit = "/1"
                Case &H11B 'EXIF: Y Resolution
                    strEXIFGroup = "相机"
                    strEXIFTag = "Y 分辨率"
                    strUnit = "/1"
                Case &H128 'EXIF: Resolution unit
                    strEXIFGroup = "相机"
                    strEXIFTag = "分辨率单位"
                    Select Case strEXIFValue
                        Case "1"
                            strEXIFValue = ""
                        Case "2"
                            strEXIFValue = "英寸"
                        Case "3"
                            strEXIFValue = "厘米"
                    End Select
                Case &H131 'EXIF: Software used
                    strEXIFGroup = "相机"
                    strEXIFTag = "软件"
                Case &H132 'EXIF: Picture taken date
                    strEXIFGroup = "相机"
                    strEXIFTag = "日期/时间"
                Case &H13E 'EXIF: Reference black point value and reference white point value
                    strEXIFGroup = "图像"
                    strEXIFTag = "白点"
                Case &H13F 'EXIF: Chromaticity of the four color components
                    strEXIFGroup = "图像"
                    strEXIFTag = "原色色度"
                Case &H211 'EXIF: Transformation from RGB to YCbCr
                    strEXIFGroup = "图像"
                    strEXIFTag = "颜色空间转换矩阵系数"
                Case &H213 'EXIF: Y and C positioning
                    strEXIFGroup = "相机"
                    strEXIFTag = "YcbCr配置"
                    Select Case strEXIFValue
                        Case "1"
                            strEXIFValue = "居中"
                        Case "2"
                            strEXIFValue = "两侧"
                    End Select
                Case &H214 'EXIF: Pair of black and white reference values
                    strEXIFGroup = "图像"
                    strEXIFTag = "黑白参照值对"
                Case &H8298 'Copyright holder
                    strEXIFGroup = "图像"
                    strEXIFTag = "版权"
                Case &H8769 'EXIF: Extended picture properties
                Case &H13B 'EXIF: Photographer
                    strEXIFGroup = "图像"
                    strEXIFTag = "艺术家"
                Case &H13D 'EXIF: TIFF/EP predictor
                Case &H920A 'EXIF: Physical focal length
                    strEXIFGroup = "图像"
                    strEXIFTag = "焦距"
                    strUnit = " mm"
                ' An F-number of 28/10 converts to 2.8 and is shown as "f/2.8".
                Case &H829D 'EXIF: F-number
                    strEXIFGroup = "图像"
                    strEXIFTag = "F-值"
                    strEXIFUnit = "f/"
                Case &H8822 'Exposure program
                    strEXIFGroup = "图像"
                    strEXIFTag = "曝光设定"
                    Select Case strEXIFValue
                        Case "0"
                            strEXIFValue = "未定义"
                        Case "1"
                            strEXIFValue = "手工"
                        Case "2"
                            strEXIFValue = "标准设定"
                        Case "5"
                            strEXIFValue = "创意设定"
                        Case "7"
                            strEXIFValue = "肖像模式"
                    End Select
                Case &H9215 'EXIF: Exposure mode
                    strEXIFGroup = "图像"
                    strEXIFTag = "曝光方式"
                    Select Case strEXIFValue
                        Case "1"
                            strEXIFValue = "手动控制"
                        Case "2", "3"
                            strEXIFValue = "光圈优先"
                        Case "4"
                            strEXIFValue = "快门优先"
                    End Select
                Case &HA001 'EXIF: ISO 3664 color space
                    strEXIFGroup = "图像"
                    strEXIFTag = "颜色空间"
                    Select Case strEXIFValue
                        Case "1"
                            strEXIFValue = "sRGB"
                        Case "65535"
                            strEXIFValue = "未校准"
                    End Select
                Case &HA002 'EXIF: Pixel X dimension
                    strEXIFGroup = "图像"
                    strEXIFTag = "像素 X 尺寸"
                Case &HA003 'EXIF: Pixel Y dimension
                    strEXIFGroup = "图像"
                    strEXIFTag = "像素 Y 尺寸"
                Case &H829A 'EXIF: Exposure time
                    strEXIFGroup = "图像"
                    strEXIFTag = "曝光时间"
                    ' An exposure of 1/125 converts to "1/125" and is shown as "1/125 s".
                    strUnit = " s"
                Case &H8827 'EXIF: ISO speed
                    strEXIFGroup = "图像"
                    strEXIFUnit = "ISO "
                    strEXIFTag = "ISO速度"
                Case &H9000 'EXIF versin supported
                    strEXIFGroup = "杂项"
                    strEXIFTag = "EXIF版本"
                    ' Unlike the FlashPix case, this result is not formatted, so "0220" is shown
                    ' as 2.2.
                    strEXIFValue = Val(Me.ConvertEXIFToString(Prop.Value, 1)) / 100
                Case &H9003 'Data/time of original
                    strEXIFGroup = "图像"
                    strEXIFTag = "原始日期时间"
                Case &H9004 'Date/time of digitized version
                    strEXIFGroup = "图像"
                    strEXIFTag = "数码日期时间"
                Case &H9101 'EXIF: Significance of individual picture components
                    strEXIFGroup = "图像"
                    strEXIFTag = "分量设定"
                    Select Case strEXIFValue
                        Case "197121"
                            strEXIFValue = "YCbCr"
                    End Select
                Case &H9102 'EXIF: Compression scheme (bits per pixel)
                    strEXIFGroup = "图像"
                    strEXIFTag = "压缩 BPP"
                Case &H9204 'EXIF: Exposure adjustment
                    strEXIFGroup = "图像"
                    strEXIFTag = "曝光补偿值"
                    ' Val reads only the leading number of the converted text before formatting it
                    ' to two decimals.
                    strEXIFValue = Format(Val(strEXIFValue), "0.00")
                    strUnit = " eV"
                Case &H9205 'EXIF: Maximum-aperture setting
                    strEXIFGroup = "图像"
                    strEXIFUnit = "f/"
                    strEXIFTag = "最大光圈"
                Case &H9207 ' EXIF: Metering mode used
                    strEXIFGroup = "图像"
                    strEXIFTag = "测光模式"
                    Select Case strEXIFValue
                        Case "0"
                            strEXIFValue = "未知"
                        Case "2"
                            strEXIFValue = "中央加权平均"
                        Case "3"
                            strEXIFValue = "点"
                        Case "4"
                            strEXIFValue = "多点"
                        Case "5"
                            strEXIFValue = "模式"
                    End Select
                Case &H9208 'EXIF: Lightsource
                    strEXIFGroup = "图像"
                    strEXIFTag = "光源"
                    Select Case strEXIFValue
                        Case "0"
                            strEXIFValue = "未知"
                        Case "1"
                            strEXIFValue = "日光"
                        Case "2"
                            strEXIFValue = "荧光灯"
                        Case "3"
                            strEXIFValue = "钨丝灯"
                        Case "4"
                            strEXIFValue = "闪光"
                        Case "10"
                            strEXIFValue = "闪光灯"
                        Case "14"
                            strEXIFValue = "冷白色荧光"
                        Case "17"
                            strEXIFValue = "标准光线A"
                        Case "18"
                            strEXIFValue = "标准光线B"
                        Case "19"
                            strEXIFValue = "标准光线C"
                        Case "20"
                            strEXIFValue = "D55"
                        Case "21"
                            strEXIFValue = "D65"
                        Case "22"
                            strEXIFValue = "D75"
                        Case "255"
                            strEXIFValue = "其他"
                    End Select
                Case &H9209 'EXIF: Did flash fire?
                    strEXIFGroup = "图像"
                    strEXIFTag = "闪光"
                    Select Case strEXIFValue
                        Case "0"
                            strEXIFValue = "闪光灯未闪光"
                        Case "1"
                            strEXIFValue = "闪光灯已闪光"
                        Case "7"
                            strEXIFValue = "检测到频闪灯回光"
                        Case "16"
                            strEXIFValue = "闪光灯未闪光、强制闪光模式"
                        Case "24"
                            strEXIFValue = "闪光灯未闪光、自动模式"
                        Case "25"
                            strEXIFValue = "闪光灯已闪光、自动模式"
                        Case "89"
                            strEXIFValue = "闪光灯已闪光、自动模式、红眼消除模式"
                    End Select
                Case &H9290 'EXIF: Fractions of seconds for DateTime
                    strEXIFGroup = "图像"
                    strEXIFTag = "时间子秒"
                Case &HA217 'EXIF: Scene Type
                    strEXIFGroup = "图像"
                    strEXIFTag = "场景类型"
                    Select Case strEXIFValue
                        Case "2"
                            strEXIFValue = "直接拍摄的图像"
                    End Select
                Case &HA401 'EXIF:custom-rendered image
                    strEXIFGroup = "图像"
                    strEXIFTag = "自定义渲染"
                    Select Case strEXIFValue
                        Case "0"
                            strEXIFValue = "标准处理"
                    End Select
                Case &HA402 'EXIF: exposure mode
                    strEXIFGroup = "图像"
                    strEXIFTag = "曝光模式"
                    Select Case strEXIFValue
                        Case "0"
                            strEXIFValue = "自动曝光"
                        Case "1"
                            strEXIFValue = "手工曝光"
                    End Select
                Case &HA403 'EXIF: white balance
                    strEXIFGroup = "图像"
                    strEXIFTag = "白平衡"
                    Select Case strEXIFValue
                        Case "0"
                            strEXIFValue = "自动白平衡"
                        Case "1"
                            strEXIFValue = "手工白平衡"
                    End Select
                Case &HA404 'EXIF: digital zoom ratio
                    strEXIFGroup = "图像"
                    strEXIFTag = "数字变焦比"
                Case &HA405 'EXIF: focal length on 35mm film
                    strEXIFGroup = "图像"
                    strEXIFTag = "折合 35mm 胶片焦距"
                    strUnit = " mm"
                Case &HA406 'EXIF: scene capture type
                    strEXIFGroup = "图像"
                    strEXIFTag = "场景拍摄类型"
                    Select Case strEXIFValue
                        Case "0"
                            strEXIFValue = "标准"
                        Case "2"
                            strEXIFValue = "纵向"
                    End Select
                Case &HA407 'EXIF: gain control
                    strEXIFGroup = "图像"
                    strEXIFTag = "增益控制"
                    Select Case strEXIFValue
                        Case "0"
                            strEXIFValue = "无"
                        Case "1"
                            strEXIFValue = "低向上增益"
                        Case "2"
                            strEXIFValue = "高向上增益"
                    End Select
                Case &HA408 'EXIF: contrast
                    strEXIFGroup = "图像"
                    strEXIFTag = "对比度"
                    Select Case strEXIFValue
                        Case "0"
                            strEXIFValue = "标准"
                    End Select
                Case &HA409 'EXIF: saturation
                    strEXIFGroup = "图像"
                    strEXIFTag = "饱和度"
                    Select Case strEXIFValue
                        Case "0"
                            strEXIFValue = "标准"
                    End Select
                Case &HA40A 'EXIF: sharpness
                    strEXIFGroup = "图像"
                    strEXIFTag = "清晰度"
                    Select Case strEXIFValue
                        Case "0"
                            strEXIFValue = "标准"
                    End Select
                Case Else
                    strEXIFTag = ""
            End Select
            If strEXIFTag <> "" Then
                Dim strGID As Short
                ' The group number is the sort key, so the four groups appear in the order 0 to 3,
                ' whatever order the properties come in.
                Select Case strEXIFGroup
                    Case "文件"
                        strGID = 0
                    Case "相机"
                        strGID = 1
                    Case "图像"
                        strGID = 2
                    Case "杂项"
                        strGID = 3
                End Select
                Me.PropGrid.AddItem(strEXIFGroup & vbTab & strEXIFTag & vbTab & strEXIFUnit & strEXIFValue & strUnit & vbTab & Hex(Prop.Id) & vbTab & strGID)
            End If
        Next
        ' Rows are sorted on column 4, the group number. Old subtotal rows are removed, and
        ' subtotals on column 0 then insert a header node before each run of equal group names,
        ' captioned "{0}" with the group name.
        Me.PropGrid.Sort(C1.Win.C1FlexGrid.SortFlags.Ascending, 4)
        Me.PropGrid.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Clear)
        Me.PropGrid.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.None, 0, 0, 0, "{0}")
    End Sub

    ''' <summary>
    ''' Converts a PropertyItem value using the EXIF type codes: 1 byte, 2 ASCII, 3 unsigned short,
    ''' 4 unsigned long, 5 unsigned rational, 7 undefined and 10 signed rational. Numeric types read
    ''' only the first value. A Nothing value returns "". Type 6 and unlisted types return strEXIF
    ''' unassigned, which the caller's concatenations treat as empty.
    ''' </summary>
    Private Function ConvertEXIFToString(ByVal arrValue As Array, ByVal intType As Integer) As String
        '根据Prop取到属性的值
        Dim strEXIF As String
        '处理Prop的值
        If arrValue Is Nothing Then Return ""
        Select Case intType
            Case Is = 1
                ' Bytes are read as text in the system's default code page.
                Return System.Text.Encoding.Default.GetString(arrValue)
            Case Is = 2
                Return System.Text.Encoding.Default.GetString(arrValue)
            Case Is = 3
                ' BitConverter uses the machine's byte order, and the number is implicitly
                ' converted to the returned String.
                strEXIF = System.BitConverter.ToUInt16(arrValue, 0)
            Case Is = 4
                strEXIF = System.BitConverter.ToUInt32(arrValue, 0)
            Case Is = 5
                Dim numerator As Long = System.BitConverter.ToUInt32(arrValue, 0)
                Dim denominator As Long = System.BitConverter.ToUInt32(arrValue, 4)
                ' A zero numerator or denominator returns "0" without dividing.
                If numerator = 0 Or denominator = 0 Then Return "0"
                Dim a As Single = numerator / denominator
                Dim b As Single = denominator / numerator
                ' Values of 1 or more are shown as decimals, smaller ones as 1 over the
                ' reciprocal. For example, 3/2 gives 1.5, 1/250 gives "1/250" and 2/3 gives
                ' "1/1.5".
                Return IIf(a >= 1, a, "1/" & b)
            Case Is = 6
            Case Is = 7
                ' Undefined-type values longer than one byte are read as a signed 32-bit integer
                ' from their first bytes.
                If arrValue.Length > 1 Then strEXIF = System.BitConverter.ToInt32(arrValue, 0)
            Case Is = 10
                ' Uses the same display rule as type 5, but reads signed 32-bit parts.
                Dim numitor As Long = System.BitConverter.ToInt32(arrValue, 0)
                Dim denominator As Long = System.BitConverter.ToInt32(arrValue, 4)
                If numitor = 0 Or denominator = 0 Then Return "0"
                Dim a As Single = numitor / denominator
                Dim b As Single = denominator / numitor
                Return IIf(a >= 1, a, "1/" & b)
        End Select
        Return strEXIF
    End Function

    Private Sub Proc_Exited(ByVal sender As Object, ByVal e As System.EventArgs) Handles Proc.Exited
        '判断图像文件是否有所改变，如果有则加载最新图像
        If File.Exists(Me.ProcFileName) Then
            ' Any change in write time counts as an edit, even a save with identical contents.
            If File.GetLastWriteTime(Me.ProcFileName) <> Me.ProcFileLastWriteTime Then
                Me.ImageData = System.IO.File.ReadAllBytes(Me.ProcFileName)
                ' The image is decoded from the bytes in memory, so the temporary file is not held open.
                Me.PictureBox1.Image = Image.FromStream(New MemoryStream(Me.ImageData))
                ' The EXIF grid is refreshed for the reloaded file; annotations in g are left as
                ' they are.
                Me.LoadEXIF()
            End If
        End If
    End Sub

    ''' <summary>
    ''' C1 raises CommandStateQuery to ask for a command's state. This handler uses it to recompute
    ''' the state of most toolbar commands in one place, based on whether a real picture is shown
    ''' and whether the form is in edit mode.
    ''' </summary>
    Private Sub cmdClearImage_CommandStateQuery(ByVal sender As Object, ByVal e As C1.Win.C1Command.CommandStateQueryEventArgs) Handles cmdClearImage.CommandStateQuery
        ' A real picture is one that is neither Nothing nor the InitialImage placeholder; Copy and
        ' the commands below follow that test.
        Me.cmdClearImage.Enabled = If(Me.PictureBox1.Image Is Nothing OrElse Me.PictureBox1.Image.Equals(Me.PictureBox1.InitialImage), False, True)
        Me.cmdCopy.Enabled = Me.cmdClearImage.Enabled

        Me.cmdPaste.Visible = Me.cmdOK.Visible
        ' Paste is enabled only while the clipboard holds an image, so cmdPaste_Click can rely on
        ' Clipboard.GetImage.
        Me.cmdPaste.Enabled = Clipboard.ContainsImage

        Me.cmdDrawArrow.Visible = Me.cmdOK.Visible
        Me.cmdDrawEllipse.Visible = Me.cmdOK.Visible
        Me.cmdDrawLine.Visible = Me.cmdOK.Visible
        Me.cmdDrawRect.Visible = Me.cmdOK.Visible
        Me.cmdDrawText.Visible = Me.cmdOK.Visible
        Me.cmdUnDo.Visible = Me.cmdOK.Visible

        Me.cmdAutoSize.Enabled = Me.cmdClearImage.Enabled
        Me.cmdZoom.Enabled = Me.cmdClearImage.Enabled
        Me.cmdExtOpen.Enabled = Me.cmdClearImage.Enabled
        Me.cmdProperty.Enabled = Me.cmdClearImage.Enabled
        Me.cmdZoomIn.Enabled = Me.cmdClearImage.Enabled
        Me.cmdZoomOut.Enabled = Me.cmdClearImage.Enabled
        Me.cmdRotateLeft.Enabled = Me.cmdClearImage.Enabled
        Me.cmdRotateRight.Enabled = Me.cmdClearImage.Enabled

        Me.cmdSaveAs.Enabled = Me.cmdClearImage.Enabled
        Me.cmdPrint.Enabled = Me.cmdClearImage.Enabled
        ' OK stays enabled after a clear, where Image is Nothing, unless InitialImage is itself
        ' Nothing.
        Me.cmdOK.Enabled = Not System.Object.Equals(Me.PictureBox1.Image, Me.PictureBox1.InitialImage)
        ' Zoom always fits the panel, so scrolling is off. In other modes the picture may
        ' overflow, so AutoScroll is on, and the three size-mode checks act as one radio group.
        If Me.PictureBox1.SizeMode = PictureBoxSizeMode.Zoom Then
            Me.Panel1.AutoScroll = False
            Me.cmdZoom.Visible = False
            Me.cmdAutoSize.Visible = True
        Else
            Me.Panel1.AutoScroll = True
            Me.cmdZoom.Visible = True
            Me.cmdAutoSize.Visible = False
            Me.cmdNormal.Checked = False
            Me.cmdCenter.Checked = False
            Me.cmdStretch.Checked = False
            Select Case Me.PictureBox1.SizeMode
                Case PictureBoxSizeMode.Normal
                    Me.cmdNormal.Checked = True
                Case PictureBoxSizeMode.CenterImage
                    Me.cmdCenter.Checked = True
                Case PictureBoxSizeMode.StretchImage
                    Me.cmdStretch.Checked = True
            End Select
        End If
    End Sub

    Private Sub cmdNormal_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdNormal.Click
        Me.PictureBox1.Dock = DockStyle.Fill
        Me.PictureBox1.SizeMode = PictureBoxSizeMode.Normal
    End Sub

    Private Sub cmdCenter_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdCenter.Click
        Me.PictureBox1.Dock = DockStyle.Fill
        Me.PictureBox1.SizeMode = PictureBoxSizeMode.CenterImage
    End Sub

    Private Sub cmdStretch_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdStretch.Click
        Me.PictureBox1.Dock = DockStyle.Fill
        Me.PictureBox1.SizeMode = PictureBoxSizeMode.StretchImage
    End Sub

    Private Sub cmdPrint_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdPrint.Click
        ' Yes previews, No prints directly, and Cancel does nothing. What is printed is Panel1,
        ' the picture area as laid out.
        Select Case MsgBox(EasyUser.GetLanguageText("Bill.Component.DataWindow.PrintPrompt", "是否进行预览？"), MsgBoxStyle.Question Or MsgBoxStyle.YesNoCancel, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Case MsgBoxResult.Yes
                EasyPrint.Preview("Easy.PrintImage", Me.Panel1, Nothing)
            Case MsgBoxResult.No
                EasyPrint.Print("Easy.PrintImage", Me.Panel1, Nothing, True)
        End Select
    End Sub
    '准备要绘制的项目
    Dim drawing As Boolean = False
    ''' <summary>
    ''' sl is the point where the current shape started and cl the latest pointer position, both in
    ''' PictureBox1 coordinates.
    ''' </summary>
    Dim sl As System.Drawing.Point
    Dim cl As System.Drawing.Point
    ''' <summary>
    ''' The top-left corner of the preview rectangle after the start and current points are ordered.
    ''' </summary>
    Dim rectStartPointF As System.Drawing.PointF
    Dim d_width As Single    '宽度
    Dim d_heigth As Single   '高度
    ''' <summary>
    ''' The shape set by the draw commands: 1 rectangle, 2 ellipse, 3 text box, 4 arrow, 5 freehand
    ''' line.
    ''' </summary>
    Dim DrawType As Short
    ''' <summary>
    ''' The pen used for previews. PictureBox1_Paint sets an arrow cap on it, and that change stays
    ''' on this shared pen.
    ''' </summary>
    Dim Pen As Drawing.Pen
    ''' <summary>
    ''' The path for a freehand stroke, extended during each paint while drawing.
    ''' </summary>
    Dim points As New System.Drawing.Drawing2D.GraphicsPath
    ''' <summary>
    ''' The committed annotations. They are painted on every Paint, baked in by cmdOk_Click, cleared
    ''' when a file is loaded, and undone one at a time from the end.
    ''' </summary>
    Dim g As New gCollection

    Private Sub PropGrid_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PropGrid.MouseClick
        ' MouseRow is -1 outside the rows. Clicking a group header row expands or collapses its
        ' node.
        If Me.PropGrid.MouseRow >= 0 AndAlso Me.PropGrid.Rows(Me.PropGrid.MouseRow).IsNode Then
            With Me.PropGrid.Rows(Me.PropGrid.MouseRow).Node
                .Expanded = Not .Expanded
            End With
        End If
    End Sub

    ''' <summary>
    ''' True while the user drags the right edge of column 1.
    ''' </summary>
    Dim MouseMoveing As Boolean
    Private Sub PropGrid_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PropGrid.MouseDown
        If (e.Button = Windows.Forms.MouseButtons.Left) Then
            Try
                ' The hit zone runs from 15 px left to 5 px right of column 1's right edge,
                ' shifted by the scroll position. The Try catches errors such as the grid having
                ' fewer than two columns.
                If ((e.X >= Me.PropGrid.Cols(1).Right - 15 + Me.PropGrid.ScrollPosition.X) And (e.X <= Me.PropGrid.Cols(1).Right + 5 + Me.PropGrid.ScrollPosition.X)) Then
                    MouseMoveing = True
                End If
            Catch
            End Try
        End If

    End Sub

    Private Sub PropGrid_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PropGrid.MouseMove
        If ((e.X >= Me.PropGrid.Cols(1).Right - 15 + Me.PropGrid.ScrollPosition.X) And (e.X <= Me.PropGrid.Cols(1).Right + 5 + Me.PropGrid.ScrollPosition.X)) Then
            Me.PropGrid.Cursor = Cursors.VSplit
        Else
            Me.PropGrid.Cursor = Cursors.Default
        End If
        If (e.Button = Windows.Forms.MouseButtons.Left) Then
            ' The new width follows the pointer. For example, with e.X 250, Cols(0) width 100 and
            ' scroll 0, column 1 becomes 160 wide.
            If MouseMoveing Then Me.PropGrid.Cols(1).Width = e.X - Me.PropGrid.Cols(0).Width - Me.PropGrid.ScrollPosition.X + 10
        End If

    End Sub
    Private Sub PropGrid_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PropGrid.MouseUp
        If (e.Button = Windows.Forms.MouseButtons.Left) Then
            MouseMoveing = False
        End If
    End Sub

    Private Sub cmdSetDefBackColor_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdSetDefBackColor.Click
        ' Without a skin the default is white; otherwise it is the skin's container colour. Either
        ' choice is saved for Load to restore.
        If EasyUser.Skin Is Nothing Then
            Me.Panel1.BackColor = System.Drawing.Color.White
        Else
            Me.Panel1.BackColor = EasyUser.Skin.ContainerBackColor
        End If
        EasyUser.SaveLocalValue("Easy.ImageBackColor", Me.Panel1.BackColor.ToArgb)
    End Sub

    Private Sub cmdSetUDFBackColor_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdSetUDFBackColor.Click
        Dim cDialog As New ColorDialog
        cDialog.Color = Me.Panel1.BackColor
        If cDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
            Me.Panel1.BackColor = cDialog.Color
            EasyUser.SaveLocalValue("Easy.ImageBackColor", Me.Panel1.BackColor.ToArgb)
        End If
        cDialog.Dispose()
        cDialog = Nothing
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdHelp.Click

        '新的事件处理代码
        Dim ehc As New EventHandler.CommandClickEventArgs
        ' sender is read late-bound for its Name.
        ehc.CommandName = sender.Name
        ' Help handlers attached through this hook can set UnDoDefault to suppress the default
        ' help window.
        IEventHandler._OnHelpClick(ehc)
        If Not ehc.UnDoDefault Then
            '系统默认处理代码
            EasyUser.Help(Me, "EasyBase", Me.Name, Me.Text)
        End If
        ehc = Nothing

    End Sub

    Private Sub cmdCopy_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdCopy.Click
        ' Only the Image is copied. Annotations in g are painted over it and become part of it
        ' only when OK bakes them.
        Clipboard.SetImage(Me.PictureBox1.Image)
    End Sub

    Private Sub cmdPaste_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdPaste.Click
        Dim imgTemp As Image = Clipboard.GetImage
        Dim MyStream As New System.IO.MemoryStream
        imgTemp.Save(MyStream, System.Drawing.Imaging.ImageFormat.Jpeg)
        ' The limit is checked against the clipboard image re-encoded as JPEG, not against the
        ' clipboard's own data. With MaxSize 200, a 210,000-byte JPEG gives Int(205.07) = 205
        ' and is refused.
        If (Me._ActivePictureBox.MaxSize > 0) AndAlso (Int(MyStream.Length / 1024) > Me._ActivePictureBox.MaxSize) Then
            MsgBox(EasyUser.GetLanguageText("Bill.Component.DataWindow.StringFolder.Prompt5", "选定图片文档超出限定的大小") & "（" & Me._ActivePictureBox.MaxSize & "k）！", MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            MyStream = Nothing
            Exit Sub
        End If
        ' ImageData gets the JPEG re-encoding, while the display keeps the clipboard image itself.
        Me.ImageData = MyStream.ToArray
        MyStream = Nothing
        Me.PictureBox1.Image = imgTemp
        ' In MultiField mode a fixed name takes the place of a file path in Tag.
        If Me._ActivePictureBox.DB_StoreType = Easy.Win.Input.EasyImage.StoreTypeEnum.MultiField Then
            '保存图片路径
            Me.PictureBox1.Tag = "ClipBoard.jpg"
        End If
        Me.LoadEXIF()
    End Sub

    Private Sub cmdCam_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdCam.Click
        Dim x As New frmCamera
        ' The size limit is handed on to the camera dialog. Its Image and ImageData are read
        ' before the dialog is disposed.
        x.MaxSize = Me._ActivePictureBox.MaxSize
        If x.ShowDialog = Windows.Forms.DialogResult.OK Then
            Me.PictureBox1.Image = x.Image
            Me.ImageData = x.ImageData
            If Me._ActivePictureBox.DB_StoreType = Easy.Win.Input.EasyImage.StoreTypeEnum.MultiField Then
                '保存图片路径
                Me.PictureBox1.Tag = "Camera.jpg"
            End If
            Me.LoadEXIF()
        End If
        x.Dispose()
        x = Nothing
    End Sub

    Private Sub ShowColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles label1.Click, label2.Click,
        label3.Click, label4.Click, label5.Click, label6.Click, label7.Click, label8.Click, label10.Click, label11.Click,
        label12.Click, label13.Click, label14.Click, label15.Click, label16.Click, label17.Click
        ' Every palette label shares this handler. The clicked label's colour becomes the current
        ' drawing colour and the text box's colour.
        Dim x As System.Windows.Forms.Label
        x = sender
        Me.lblColor.BackColor = x.BackColor
        Me.txtBox.ForeColor = Me.lblColor.BackColor
    End Sub

    Private Sub lblColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblColor.Click
        Dim cDialog As New ColorDialog
        ' The dialog opens on the current colour; Cancel leaves it unchanged.
        cDialog.Color = Me.lblColor.BackColor
        If cDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Me.lblColor.BackColor = cDialog.Color
            Me.txtBox.ForeColor = Me.lblColor.BackColor
        End If
        cDialog.Dispose()
        cDialog = Nothing
    End Sub

    Private Sub lblFont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblFont.Click
        Dim fontD As New FontDialog
        ' The dialog opens on the current font; Cancel leaves it unchanged.
        fontD.Font = Me.lblFont.Font
        If fontD.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Me.lblFont.Font = fontD.Font
            Me.txtBox.Font = Me.lblFont.Font
        End If
        fontD.Dispose()
        fontD = Nothing
    End Sub

    Private Sub PictureBox1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBox1.Paint

        ' Committed annotations are drawn over the image on every repaint. They are not part of
        ' the Image until cmdOk_Click.
        For Each guni As gUnit In g
            Select Case guni.type
                Case gType.Rectangle
                    e.Graphics.DrawRectangle(guni.pen, guni.rec)
                Case gType.Ellipse
                    e.Graphics.DrawEllipse(guni.pen, guni.rec)
                Case gType.StringDraw
                    Using br As New System.Drawing.SolidBrush(guni.pen.Color)
                        e.Graphics.DrawString(guni.DrawString, guni.DrawFont, br, guni.rec)
                    End Using
                Case gType.Line
                    e.Graphics.DrawLine(guni.pen, guni.p1, guni.p2)
                Case gType.xPATH
                    e.Graphics.DrawPath(guni.pen, guni.points)
            End Select
        Next
        If Me.drawing Then
            With Me.cl
                '添加图形
                rectStartPointF = Me.sl
                ' The corners are ordered so that any drag direction gives positive sizes. For
                ' example, sl (100,80) and cl (60,120) give a start of (60,80) with size 40x40.
                d_width = System.Math.Abs(cl.X - sl.X)
                d_heigth = System.Math.Abs(cl.Y - sl.Y)
                If .X < Me.sl.X Then rectStartPointF.X = .X
                If .Y < Me.sl.Y Then rectStartPointF.Y = .Y
                Select Case DrawType
                    Case 1 '绘制框
                        e.Graphics.DrawRectangle(Me.Pen, rectStartPointF.X, rectStartPointF.Y, d_width, d_heigth)
                    Case 2 '绘制椭圆形
                        e.Graphics.DrawEllipse(Me.Pen, rectStartPointF.X, rectStartPointF.Y, d_width, d_heigth)
                    ' For text, a black guide rectangle is drawn and txtBox is sized to it. The
                    ' box is placed at sl, not at the ordered corner.
                    Case 3
                        e.Graphics.DrawRectangle(System.Drawing.Pens.Black, rectStartPointF.X, rectStartPointF.Y, d_width, d_heigth)
                        Me.txtBox.Size = New System.Drawing.Size(d_width, d_heigth)
                        Me.txtBox.Location = Me.sl
                    Case 4 '绘制箭头
                        Me.Pen.EndCap = System.Drawing.Drawing2D.LineCap.ArrowAnchor
                        e.Graphics.DrawLine(Me.Pen, Me.sl, Me.cl)
                    Case 5 '绘制线条
                        ' Each paint adds a zero-length segment at cl. GraphicsPath joins it to
                        ' the previous point of the open figure, so the path grows into a freehand
                        ' stroke, even gaining points on repaints without movement.
                        points.AddLine(Me.cl, Me.cl)
                        e.Graphics.DrawPath(Me.Pen, points)
                End Select
            End With
        End If
    End Sub

    ''' <summary>
    ''' The three pen-width commands behave as a radio group; each click checks itself and unchecks
    ''' the other two.
    ''' </summary>
    Private Sub cmdPenWidth1_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdPenWidth1.Click
        Me.cmdPenWidth1.Checked = True
        Me.cmdPenWidth2.Checked = False
        Me.cmdPenWidth3.Checked = False
    End Sub

    Private Sub cmdPenWidth2_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdPenWidth2.Click
        Me.cmdPenWidth1.Checked = False
        Me.cmdPenWidth2.Checked = True
        Me.cmdPenWidth3.Checked = False
    End Sub

    Private Sub cmdPenWidth3_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdPenWidth3.Click
        Me.cmdPenWidth1.Checked = False
        Me.cmdPenWidth2.Checked = False
        Me.cmdPenWidth3.Checked = True
    End Sub

    ''' <summary>
    ''' Every draw command forces Fill and Normal mode, so control coordinates equal image pixels
    ''' when cmdOk_Click bakes the shapes. The option panels are placed under the clicked toolbar
    ''' link.
    ''' </summary>
    Private Sub cmdDrawRect_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdDrawRect.Click
        Me.PictureBox1.Dock = DockStyle.Fill
        Me.PictureBox1.SizeMode = PictureBoxSizeMode.Normal
        Me.cmdDrawRect.Checked = True
        Me.cmdDrawEllipse.Checked = False
        Me.cmdDrawText.Checked = False
        Me.cmdDrawArrow.Checked = False
        Me.cmdDrawLine.Checked = False
        Me.DrawType = 1
        Me.pnlPenWidth.Visible = True
        Me.pnlPenWidth.Left = e.CallerLink.Bounds.Left
        Me.pnlFont.Visible = False
        Me.pnlColor.Visible = True
        Me.pnlColor.Left = Me.pnlPenWidth.Left + Me.pnlPenWidth.Width

    End Sub

    Private Sub cmdDrawEllipse_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdDrawEllipse.Click
        Me.PictureBox1.Dock = DockStyle.Fill
        Me.PictureBox1.SizeMode = PictureBoxSizeMode.Normal
        Me.cmdDrawRect.Checked = False
        Me.cmdDrawEllipse.Checked = True
        Me.cmdDrawText.Checked = False
        Me.cmdDrawArrow.Checked = False
        Me.cmdDrawLine.Checked = False
        Me.DrawType = 2
        Me.pnlPenWidth.Visible = True
        Me.pnlPenWidth.Left = e.CallerLink.Bounds.Left
        Me.pnlFont.Visible = False
        Me.pnlColor.Visible = True
        Me.pnlColor.Left = Me.pnlPenWidth.Left + Me.pnlPenWidth.Width
    End Sub

    Private Sub cmdDrawText_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdDrawText.Click
        Me.PictureBox1.Dock = DockStyle.Fill
        Me.PictureBox1.SizeMode = PictureBoxSizeMode.Normal
        Me.cmdDrawRect.Checked = False
        Me.cmdDrawEllipse.Checked = False
        Me.cmdDrawText.Checked = True
        Me.cmdDrawArrow.Checked = False
        Me.cmdDrawLine.Checked = False
        ' Text shows the font panel instead of pen widths, and presets txtBox with the current
        ' colour and font.
        Me.DrawType = 3
        Me.pnlPenWidth.Visible = False
        Me.pnlFont.Visible = True
        Me.pnlFont.Left = e.CallerLink.Bounds.Left
        Me.pnlColor.Visible = True
        Me.pnlColor.Left = Me.pnlFont.Left + Me.pnlFont.Width
        Me.txtBox.ForeColor = Me.lblColor.BackColor
        Me.txtBox.Font = Me.lblFont.Font
    End Sub

    Private Sub cmdDrawArrow_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdDrawArrow.Click
        Me.PictureBox1.Dock = DockStyle.Fill
        Me.PictureBox1.SizeMode = PictureBoxSizeMode.Normal
        Me.cmdDrawRect.Checked = False
        Me.cmdDrawEllipse.Checked = False
        Me.cmdDrawText.Checked = False
        Me.cmdDrawArrow.Checked = True
        Me.cmdDrawLine.Checked = False
        Me.DrawType = 4
        Me.pnlPenWidth.Visible = True
        Me.pnlPenWidth.Left = e.CallerLink.Bounds.Left
        Me.pnlFont.Visible = False
        Me.pnlColor.Visible = True
        Me.pnlColor.Left = Me.pnlPenWidth.Left + Me.pnlPenWidth.Width
    End Sub

    Private Sub cmdDrawLine_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdDrawLine.Click
        Me.PictureBox1.Dock = DockStyle.Fill
        Me.PictureBox1.SizeMode = PictureBoxSizeMode.Normal
        Me.cmdDrawRect.Checked = False
        Me.cmdDrawEllipse.Checked = False
        Me.cmdDrawText.Checked = False
        Me.cmdDrawArrow.Checked = False
        Me.cmdDrawLine.Checked = True
        Me.DrawType = 5
        Me.pnlPenWidth.Visible = True
        Me.pnlPenWidth.Left = e.CallerLink.Bounds.Left
        Me.pnlFont.Visible = False
        Me.pnlColor.Visible = True
        Me.pnlColor.Left = Me.pnlPenWidth.Left + Me.pnlPenWidth.Width
    End Sub

    Private Sub cmdUnDo_CommandStateQuery(ByVal sender As Object, ByVal e As C1.Win.C1Command.CommandStateQueryEventArgs) Handles cmdUnDo.CommandStateQuery
        ' Undo is enabled only while g has items, since RemoveAt(Count - 1) on an empty collection
        ' would use index -1.
        e.Enabled = g.Count > 0
    End Sub

    Private Sub cmdUnDo_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdUnDo.Click
        ' The last annotation is removed, and Refresh repaints without it.
        g.RemoveAt(g.Count - 1)
        Me.PictureBox1.Refresh()
    End Sub

    Private Sub txtBox_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtBox.MouseDown
        ' A left press starts dragging the text box, using the same move fields as the picture.
        If e.Button = Windows.Forms.MouseButtons.Left Then
            Me.BeginMove = True
            Me.StartX = e.X
            Me.StartY = e.Y
        End If
    End Sub

    Private Sub txtBox_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtBox.MouseMove
        If Me.BeginMove Then
            Me.txtBox.Top += e.Y - Me.StartY
            Me.txtBox.Left += e.X - Me.StartX
        End If
    End Sub

    Private Sub txtBox_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtBox.MouseUp
        ' Releasing any button ends the drag for both the text box and the picture.
        Me.BeginMove = False
    End Sub

End Class
