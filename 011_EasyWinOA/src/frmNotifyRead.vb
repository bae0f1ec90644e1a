Imports Easy.Win.EasyModule
Imports Easy.Win.EasyData
Imports Easy.Win.EasyGrid
Imports System.IO
Imports Easy.Win.FC

''' <summary>
''' Shows one notice and its attachments, loaded by NotifyID. Each attachment row's Tag holds the
''' viewer form or external process opened for it. The form keeps those viewers over pnlRight and
''' closes them when it closes.
''' </summary>
Friend Class frmNotifyRead
    Inherits System.Windows.Forms.Form


    Sub New()
        MyBase.New()

        'Windows 窗体设计器支持所必需的
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' This is a Win32 call used to raise an external program's main window after it has been
    ''' positioned.
    ''' </summary>
    Public Declare Function BringWindowToTop Lib "user32" Alias "BringWindowToTop" (ByVal hwnd As Integer) As Integer

    ''' <summary>
    ''' This is a Win32 call that places an external program's window over pnlRight. Flag value 64
    ''' is passed when a file is opened or clicked again, and &amp;H10 when following a move or
    ''' resize.
    ''' </summary>
    Public Declare Function SetWindowPos Lib "user32" Alias "SetWindowPos" (ByVal hwnd As Integer, ByVal hWndInsertAfter As Integer, ByVal x As Integer, ByVal y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal wFlags As Integer) As Integer

    ''' <summary>
    ''' NotifyID must be set before the form is shown, because Load uses it both to read the notice
    ''' and to fill GridFiles.
    ''' </summary>
    Friend NotifyID As String

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub frmNotifyRead_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Closing is cancelled only when CloseForm reports that a Word viewer stayed visible after
        ' being asked to close.
        e.Cancel = Not CloseForm(GridFiles)
    End Sub


    Private Sub frmNotifyRead_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EasyUser.SetSkin(Me)
        Me.RichTextBox1.BackColor = Color.White
        Me.pnlRight.BackColor = Color.Gray
        Dim Row As DataRow
        ' Quotes are doubled so the ID stays inside the SQL string literal. If no row is found,
        ' the form keeps its designer text and an empty grid.
        Row = Cnn.GetSingleRow("Select * from t_OA_Notify Where FNotifyID='" + Replace(Me.NotifyID, "'", "''") + "'")
        If Row IsNot Nothing Then
            Me.Text = Row("FKind") & "-" & Row("FTitle")
            Me.lblTitle.Text = Row("FTitle")
            Me.lblPromulgatorMsg.Text = Row("FPromulgator") & "  发布于 " & Row("FPromulgateDate")
            ' FContent is loaded as RTF, so it must hold valid RTF text.
            Me.RichTextBox1.Rtf = Row("FContent")
            Me.GridFiles.Connection = Cnn
            ' The notice ID is the grid's retrieve argument, and the rows it returns are what
            ' GridFiles_MouseDown opens.
            Me.GridFiles.Retrieve(Me.NotifyID)
            ' With no attachments, the viewer area is collapsed and hidden, and the left panel
            ' fills the form.
            If Me.GridFiles.Rows.Count = 0 Then
                Me.SplitContainer2.Panel2Collapsed = True
                Me.pnlRight.Visible = False
                Me.Splitter1.Visible = False
                Me.pnlLeft.Dock = DockStyle.Fill
            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns the opened viewer form or started Process so the caller can store it in the row Tag.
    ''' It returns Nothing when the type matches no case, the cache path check fails, or
    ''' Process.Start returns Nothing.
    ''' </summary>
    Friend Function OpenFile(ByVal FileID As String)
        Dim Row As DataRow
        Row = Cnn.GetSingleRow("Select * from t_OA_Files Where FFileID='" + Replace(FileID, "'", "''") + "'")
        ' FFileType picks the viewer. The "file" type is routed again by extension, jumping into
        ' the image or doc branch.
        Select Case Row("FFileType")
            Case "image"
ImageFile:
                Dim frmPic As frmPicShow
                frmPic = New frmPicShow
                frmPic.Text = Row("FFileDesc")
                ' When the store type is Binary, the bytes come from FFileContent. Otherwise the
                ' image is loaded from a URL built from the image server, the store path, the file
                ' ID and the extension, e.g. ID "F1" with ".jpg" ends in "/F1.jpg".
                If OA_DocPack_File_StoreType = FileStoreTypeEnum.Binary Then
                    Dim mStream As New MemoryStream(DirectCast(Row("FFileContent"), Byte()))
                    frmPic.PictureBox1.Image = Image.FromStream(mStream)
                    mStream = Nothing
                Else
                    frmPic.PictureBox1.ImageLocation = EasyFC.ImageLoadServer(Cnn) + OA_DocPack_File_StorePath + "/" & Row("FFileID") & Row("FFileExtension")
                End If
                ' Each viewer covers pnlRight's screen rectangle, so it appears docked beside the
                ' notice text.
                Dim Bounds As Rectangle = Me.RectangleToScreen(pnlRight.Bounds)
                frmPic.Top = Bounds.Top
                frmPic.Left = Bounds.Left
                frmPic.Width = Bounds.Width
                frmPic.Height = Bounds.Height
                frmPic.Activate()
                frmPic.Show(Me)
                Return frmPic
            Case "doc"
DocFile:
                Dim frmWord As frmWordShow
                frmWord = New frmWordShow
                frmWord.FileID = FileID
                ' The same storage choice as for images applies: stored bytes, or bytes fetched
                ' from the server path built from ID and extension.
                If OA_DocPack_File_StoreType = FileStoreTypeEnum.Binary Then
                    frmWord.FileContent = Row("FFileContent")
                Else
                    frmWord.FileContent = EasyFC.GetServerFileBytes(Cnn, OA_DocPack_File_StorePath + "/" & Row("FFileID") & Row("FFileExtension"))
                End If
                frmWord.FileDesc = Row("FFileDesc")
                frmWord.FileExtension = Row("FFileExtension")
                Dim Bounds As Rectangle = Me.RectangleToScreen(pnlRight.Bounds)
                frmWord.Top = Bounds.Top
                frmWord.Left = Bounds.Left
                frmWord.Width = Bounds.Width
                frmWord.Height = Bounds.Height
                frmWord.Activate()
                frmWord.Show(Me)
                Return frmWord
            Case "file"
                ' LCase lets ".JPG" or ".DOCX" match the lower-case lists.
                Select Case LCase(Row("FFileExtension"))
                    Case ".jpg", ".bmp"
                        GoTo ImageFile
                    Case ".doc", ".docx", ".xls", ".xlsx", ".ppt", ".pptx"
                        GoTo DocFile
                    Case Else
                        Dim FileName As String
                        Dim CacheFolder As String
                        ' Any other file is written into the Internet cache folder under its
                        ' description plus extension, then opened by its shell association.
                        CacheFolder = Path.GetFullPath(System.Environment.GetFolderPath(System.Environment.SpecialFolder.InternetCache)).TrimEnd(Path.DirectorySeparatorChar)
                        ' GetFileName drops any directory parts of the description, e.g. "..\a"
                        ' with ".txt" becomes just "a.txt" inside the cache folder.
                        FileName = Path.GetFullPath(Path.Combine(CacheFolder, Path.GetFileName(Row("FFileDesc") & Row("FFileExtension"))))
                        ' If the resulting path does not sit directly in the cache folder, nothing
                        ' is written or opened.
                        If Not String.Equals(Path.GetDirectoryName(FileName), CacheFolder, StringComparison.OrdinalIgnoreCase) Then
                            Return Nothing
                        End If
                        Dim bytes() As Byte
                        If OA_DocPack_File_StoreType = FileStoreTypeEnum.Binary Then
                            bytes = Row("FFileContent")
                        Else
                            bytes = EasyFC.GetServerFileBytes(Cnn, OA_DocPack_File_StorePath + "/" & Row("FFileID") & Row("FFileExtension"))
                        End If
                        ' An existing cached file with the same name is overwritten.
                        IO.File.WriteAllBytes(FileName, bytes)
                        Dim Process As Process
                        Process = System.Diagnostics.Process.Start(FileName)
                        If Process Is Nothing Then
                            Return Nothing
                        End If
                        ' Waiting until the program is idle lets MainWindowHandle refer to its
                        ' window before that window is moved.
                        Process.WaitForInputIdle()
                        Dim Bounds As Rectangle = Me.RectangleToScreen(pnlRight.Bounds)
                        SetWindowPos(Process.MainWindowHandle, 0, Bounds.X, Bounds.Y, Bounds.Width, Bounds.Height, 64)
                        BringWindowToTop(Process.MainWindowHandle.ToInt32)
                        ' The Process is kept in the row Tag, and later clicks, MoveForm and
                        ' CloseForm check HasExited on it.
                        Return Process
                End Select
        End Select
        Return Nothing
    End Function
    ''' <summary>
    ''' The first click on a row opens its attachment. Later clicks reuse the viewer if it is still
    ''' open, or reopen it if it was closed or exited.
    ''' </summary>
    Private Sub GridFiles_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles GridFiles.MouseDown
        Me.GridFiles.Row = Me.GridFiles.MouseRow
        ' MouseRow below zero means the click hit no data row.
        If Me.GridFiles.Row < 0 Then
            Exit Sub
        End If
        If Me.GridFiles.Rows(Me.GridFiles.Row).Tag Is Nothing Then
            Me.GridFiles.Rows(Me.GridFiles.Row).Tag = OpenFile(Me.GridFiles.Item(Me.GridFiles.Row, "FFileID", Easy.Win.EasyGrid.BufferNameEnum.PrimaryBuffer, True))
            Exit Sub
        End If
        Dim Bounds As Rectangle
        ' Tag is either a viewer Form or a Process. A form that is no longer visible was closed,
        ' so it is opened again.
        If TypeOf Me.GridFiles.Rows(Me.GridFiles.Row).Tag Is Form Then
            If Me.GridFiles.Rows(Me.GridFiles.Row).Tag.Visible Then
                Bounds = Me.RectangleToScreen(pnlRight.Bounds)
                With Me.GridFiles.Rows(Me.GridFiles.Row).Tag
                    .Top = Bounds.Top
                    .Left = Bounds.Left
                    .Width = Bounds.Width
                    .Height = Bounds.Height
                    .Activate()
                End With
            Else
                Me.GridFiles.Rows(Me.GridFiles.Row).Tag = OpenFile(Me.GridFiles.Item(Me.GridFiles.Row, "FFileID", Easy.Win.EasyGrid.BufferNameEnum.PrimaryBuffer, True))
            End If
        Else
            ' An exited program is started again, while a running one is only moved back over
            ' pnlRight.
            If DirectCast(Me.GridFiles.Rows(Me.GridFiles.Row).Tag, Process).HasExited Then
                Me.GridFiles.Rows(Me.GridFiles.Row).Tag = OpenFile(Me.GridFiles.Item(Me.GridFiles.Row, "FFileID", Easy.Win.EasyGrid.BufferNameEnum.PrimaryBuffer, True))
            Else
                Bounds = Me.RectangleToScreen(pnlRight.Bounds)
                SetWindowPos(DirectCast(Me.GridFiles.Rows(Me.GridFiles.Row).Tag, Process).MainWindowHandle, 0, Bounds.X, Bounds.Y, Bounds.Width, Bounds.Height, 64)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Asks every tracked viewer to close. Processes get CloseMainWindow without any wait. It
    ''' returns False as soon as a frmWordShow is still visible after Close, and rows after it are
    ''' left untouched.
    ''' </summary>
    Private Function CloseForm(ByVal Grid As Easy.Win.EasyGrid) As Boolean
        Dim obj As Object
        For i As Integer = 0 To Grid.Rows.Count - 1
            obj = Grid.Rows(i).Tag
            If obj Is Nothing Then Continue For
            If TypeOf (obj) Is Process Then
                If Not DirectCast(obj, Process).HasExited Then
                    DirectCast(obj, Process).CloseMainWindow()
                End If
            Else
                ' obj is late-bound here; Visible separates forms still open from ones already
                ' closed.
                If obj.Visible Then
                    If TypeOf (obj) Is frmWordShow Then
                        obj.Close()
                        If obj.Visible Then
                            Return False
                        End If
                    Else
                        obj.Close()
                    End If
                End If
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Moves every tracked viewer to Bounds. Exited processes are skipped, but forms are moved
    ''' whether visible or not.
    ''' </summary>
    Private Sub MoveForm(ByVal Grid As Easy.Win.EasyGrid, ByVal Bounds As Rectangle)
        Dim obj As Object
        For i As Integer = 0 To Grid.Rows.Count - 1
            obj = Grid.Rows(i).Tag
            If obj Is Nothing Then Continue For
            If TypeOf (obj) Is Process Then
                If Not DirectCast(obj, Process).HasExited Then
                    SetWindowPos(obj.MainWindowHandle.ToInt32(), 0, Bounds.X, Bounds.Y, Bounds.Width, Bounds.Height, &H10)
                End If
            Else
                obj.Top = Bounds.Top
                obj.Left = Bounds.Left
                obj.Width = Bounds.Width
                obj.Height = Bounds.Height
            End If
        Next
    End Sub
    ''' <summary>
    ''' Computes pnlRight's screen rectangle so both the form Move and panel Resize events keep the
    ''' viewers aligned.
    ''' </summary>
    Private Sub MoveForm()
        Dim Bounds As Rectangle = Me.RectangleToScreen(pnlRight.Bounds)
        MoveForm(GridFiles, Bounds)

    End Sub


    Private Sub frmNotifyRead_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Move
        MoveForm()
    End Sub

    Private Sub pnlRight_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlRight.Resize
        MoveForm()
    End Sub


End Class
