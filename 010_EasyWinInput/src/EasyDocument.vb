Imports System.ComponentModel
Imports System.IO

''' <summary>
''' Captioned attachment field. With DB_StoreType SingleField the document itself is the value (its
''' bytes, compressed and encrypted as DB_Compress and DB_Encrypt say); otherwise the value is a file
''' name (the name on the file server, or the local file just chosen), and the bytes of a server
''' file are asked for through GetServerFileBytes when the document is opened.
''' </summary>
Public Class EasyDocument
    Inherits EasyInputBase

    Enum StoreTypeEnum
        SingleField = 0
        MultiField = 1
    End Enum

    ''' <summary>
    ''' How the file name is shown: the full path or only the name.
    ''' </summary>
    Enum FormatEnum
        FullPath = 0
        Name = 1
    End Enum

    Public Class GetServerFileBytesEventArgs
        Inherits EventArgs

        Public Property FileBytes() As Byte()
            Get
                Return m_FileBytes
            End Get
            Set(ByVal Value As Byte())
                m_FileBytes = Value
            End Set
        End Property
        Private m_FileBytes() As Byte
    End Class

    Public Event GetServerFileBytes(ByVal sender As Object, ByVal e As GetServerFileBytesEventArgs)

    ''' <summary>
    ''' Put after a file's extension where a grid cell shows an attachment, e.g. "pdf文档".
    ''' </summary>
    Public Shared ReadOnly Property MessageText1() As String
        Get
            Return "文档"
        End Get
    End Property

    Private WithEvents m_TextBox As New System.Windows.Forms.TextBox
    Private WithEvents m_OpenButton As New System.Windows.Forms.Button
    Private WithEvents m_ClearButton As New System.Windows.Forms.Button
    Private m_Value As Object
    Private m_OpenFileNames() As String

    Public Sub New()
        MyBase.New()
        m_TextBox.ReadOnly = True
        m_TextBox.BackColor = SystemColors.Window
        m_OpenButton.Text = "..."
        m_ClearButton.Text = "×"
        For Each b As System.Windows.Forms.Button In New System.Windows.Forms.Button() {m_OpenButton, m_ClearButton}
            b.TabStop = False
            b.FlatStyle = FlatStyle.Flat
            b.FlatAppearance.BorderSize = 0
            Me.Controls.Add(b)
        Next
        SetEditor(m_TextBox)
    End Sub

#Region "属性"
    <DefaultValue(GetType(Short), "0"), Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> Public Property DB_StoreType() As Short
        Get
            Return m_DB_StoreType
        End Get
        Set(ByVal Value As Short)
            m_DB_StoreType = Value
        End Set
    End Property
    Private m_DB_StoreType As Short

    <DefaultValue(GetType([Object]), Nothing), Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> Public Property DB_UserFileNameStoreField() As String
        Get
            Return m_DB_UserFileNameStoreField
        End Get
        Set(ByVal Value As String)
            m_DB_UserFileNameStoreField = Value
        End Set
    End Property
    Private m_DB_UserFileNameStoreField As String

    <DefaultValue(GetType([Object]), Nothing), Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> Public Property DB_ServerStorePath() As String
        Get
            Return m_DB_ServerStorePath
        End Get
        Set(ByVal Value As String)
            m_DB_ServerStorePath = Value
        End Set
    End Property
    Private m_DB_ServerStorePath As String

    <DefaultValue(False), Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> Public Property DB_Compress() As Boolean
        Get
            Return m_DB_Compress
        End Get
        Set(ByVal Value As Boolean)
            m_DB_Compress = Value
        End Set
    End Property
    Private m_DB_Compress As Boolean

    <DefaultValue(False), Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> Public Property DB_Encrypt() As Boolean
        Get
            Return m_DB_Encrypt
        End Get
        Set(ByVal Value As Boolean)
            m_DB_Encrypt = Value
        End Set
    End Property
    Private m_DB_Encrypt As Boolean

    <DefaultValue(False), Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> Public Property DB_EmbeddedEditor() As Boolean
        Get
            Return m_DB_EmbeddedEditor
        End Get
        Set(ByVal Value As Boolean)
            m_DB_EmbeddedEditor = Value
        End Set
    End Property
    Private m_DB_EmbeddedEditor As Boolean

    ''' <summary>
    ''' The largest file accepted, in KB; 0 for no limit.
    ''' </summary>
    <DefaultValue(0)> Public Property MaxSize() As Integer
        Get
            Return m_MaxSize
        End Get
        Set(ByVal Value As Integer)
            m_MaxSize = Value
        End Set
    End Property
    Private m_MaxSize As Integer

    ''' <summary>
    ''' The file types offered by the open dialog, e.g. "Word|*.doc".
    ''' </summary>
    <DefaultValue(GetType([Object]), Nothing)> Public Property Filter() As String
        Get
            Return m_Filter
        End Get
        Set(ByVal Value As String)
            m_Filter = Value
        End Set
    End Property
    Private m_Filter As String

    <DefaultValue(False)> Public Property MultiSel() As Boolean
        Get
            Return m_MultiSel
        End Get
        Set(ByVal Value As Boolean)
            m_MultiSel = Value
        End Set
    End Property
    Private m_MultiSel As Boolean

    ''' <summary>
    ''' The files chosen last in the open dialog (several with MultiSel).
    ''' </summary>
    <Browsable(False)> Public ReadOnly Property OpenFileNames() As String()
        Get
            Return m_OpenFileNames
        End Get
    End Property

    ''' <summary>
    ''' The name the user's file had (without folder).
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> Public Property UserFileName() As String
        Get
            Return m_UserFileName
        End Get
        Set(ByVal Value As String)
            m_UserFileName = Value
            ShowName()
        End Set
    End Property
    Private m_UserFileName As String

    ''' <summary>
    ''' The local file chosen last, with its folder.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> Public Property StoreFileName() As String
        Get
            Return m_StoreFileName
        End Get
        Set(ByVal Value As String)
            m_StoreFileName = Value
        End Set
    End Property
    Private m_StoreFileName As String

    ''' <summary>
    ''' The file name the value had when the record was read, to tell a replaced file.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> Public Property OriginalFileName() As String
        Get
            Return m_OriginalFileName
        End Get
        Set(ByVal Value As String)
            m_OriginalFileName = Value
        End Set
    End Property
    Private m_OriginalFileName As String

    ''' <summary>
    ''' The extension of the document with its dot, e.g. ".pdf".
    ''' </summary>
    <Browsable(False)> Public ReadOnly Property Extension() As String
        Get
            If m_UserFileName <> "" Then Return Path.GetExtension(m_UserFileName)
            If TypeOf m_Value Is String Then Return Path.GetExtension(CStr(m_Value))
            Return ""
        End Get
    End Property

    Public Overrides Property [ReadOnly]() As Boolean
        Get
            Return MyBase.ReadOnly
        End Get
        Set(ByVal Value As Boolean)
            MyBase.ReadOnly = Value
            m_OpenButton.Enabled = Not Value
            m_ClearButton.Enabled = Not Value
        End Set
    End Property
#End Region

#Region "值"
    Protected Overrides Function GetValue() As Object
        Return m_Value
    End Function

    Protected Overrides Sub SetValue(ByVal NewValue As Object)
        If NewValue Is Nothing OrElse IsDBNull(NewValue) OrElse (TypeOf NewValue Is String AndAlso NewValue = "") Then
            m_Value = IIf(m_DB_StoreType = StoreTypeEnum.SingleField, Nothing, "")
        Else
            m_Value = NewValue
        End If
        ShowName()
    End Sub

    Private Sub ShowName()
        Dim s As String = ""
        If TypeOf m_Value Is Byte() Then
            s = IIf(m_UserFileName <> "", m_UserFileName, MessageText1)
        ElseIf TypeOf m_Value Is String AndAlso m_Value <> "" Then
            s = IIf(m_UserFileName <> "", m_UserFileName, CStr(m_Value))
            If Format = CStr(FormatEnum.Name) OrElse Format = "Name" Then s = Path.GetFileName(s)
        End If
        m_TextBox.Text = s
    End Sub

    ''' <summary>
    ''' Makes this file the value, without raising ValueChanged. Returns False (after a message) when
    ''' the file is larger than MaxSize or cannot be read.
    ''' </summary>
    Public Function SetFileValue(ByVal FileName As String) As Boolean
        Dim bytes() As Byte
        Try
            If m_MaxSize > 0 AndAlso New FileInfo(FileName).Length > m_MaxSize * 1024L Then
                MsgBox("文件大小超过 " & m_MaxSize & "KB：" & FileName, MsgBoxStyle.Exclamation)
                Return False
            End If
            bytes = File.ReadAllBytes(FileName)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
            Return False
        End Try
        m_StoreFileName = FileName
        m_UserFileName = Path.GetFileName(FileName)
        If m_DB_StoreType = StoreTypeEnum.SingleField Then
            If m_DB_Compress Then bytes = CompressFileBytes(bytes)
            If m_DB_Encrypt Then bytes = EasyFC.EncryptFile(bytes)
            m_Value = bytes
        Else
            m_Value = FileName
        End If
        ShowName()
        Return True
    End Function

    ''' <summary>
    ''' The document's own bytes: the value undone from encryption and compression, or for a
    ''' server file what GetServerFileBytes returns. Nothing when there is no document.
    ''' </summary>
    Private Function GetFileBytes() As Byte()
        If TypeOf m_Value Is Byte() Then
            Dim bytes() As Byte = m_Value
            If m_DB_Encrypt Then bytes = EasyFC.DecryptFile(bytes)
            If m_DB_Compress Then bytes = DecompressFileBytes(bytes)
            Return bytes
        ElseIf TypeOf m_Value Is String AndAlso m_Value <> "" Then
            If File.Exists(m_Value) Then Return File.ReadAllBytes(m_Value)
            Dim e As New GetServerFileBytesEventArgs
            RaiseEvent GetServerFileBytes(Me, e)
            Return e.FileBytes
        End If
        Return Nothing
    End Function

    Friend Shared Function CompressFileBytes(ByVal Bytes() As Byte) As Byte()
        Using ms As New MemoryStream
            Using gz As New Compression.GZipStream(ms, Compression.CompressionMode.Compress)
                gz.Write(Bytes, 0, Bytes.Length)
            End Using
            Return ms.ToArray
        End Using
    End Function

    ''' <summary>
    ''' Undoes the compression this control applies with DB_Compress. Bytes that are not compressed
    ''' are returned unchanged.
    ''' </summary>
    Public Shared Function DecompressFileBytes(ByVal Bytes() As Byte) As Byte()
        If Bytes Is Nothing OrElse Bytes.Length < 2 OrElse Bytes(0) <> &H1F OrElse Bytes(1) <> &H8B Then Return Bytes
        Using src As New MemoryStream(Bytes)
            Using gz As New Compression.GZipStream(src, Compression.CompressionMode.Decompress)
                Using dst As New MemoryStream
                    gz.CopyTo(dst)
                    Return dst.ToArray
                End Using
            End Using
        End Using
    End Function
#End Region

#Region "操作"
    Protected Overrides Sub LayoutEditor(ByVal Area As Rectangle)
        Dim h As Integer = Math.Min(m_TextBox.Height, Area.Height)
        Dim top As Integer = Area.Top + Math.Max(0, (Area.Height - h) \ 2)
        Dim bw As Integer = Math.Min(h, 20)
        m_ClearButton.SetBounds(Area.Right - bw, top, bw, h)
        m_OpenButton.SetBounds(Area.Right - 2 * bw, top, bw, h)
        m_TextBox.SetBounds(Area.Left, top, Math.Max(0, Area.Width - 2 * bw), h)
    End Sub

    ''' <summary>
    ''' Lets the user choose a file (several with MultiSel); the first becomes the value.
    ''' </summary>
    Private Sub ChooseFile()
        If Me.ReadOnly Then Exit Sub
        Using dlg As New OpenFileDialog
            dlg.Multiselect = m_MultiSel
            If m_Filter <> "" Then dlg.Filter = m_Filter
            If dlg.ShowDialog(Me.FindForm()) <> DialogResult.OK Then Exit Sub
            m_OpenFileNames = dlg.FileNames
        End Using
        Dim OldValue As Object = m_Value
        Dim OldUserFileName As String = m_UserFileName
        If Not SetFileValue(m_OpenFileNames(0)) Then Exit Sub
        If Not CommitUserValue(OldValue, m_Value) Then
            m_Value = OldValue
            m_UserFileName = OldUserFileName
            ShowName()
        End If
    End Sub

    Private Sub ClearFile()
        If Me.ReadOnly Then Exit Sub
        Dim OldValue As Object = m_Value
        Dim OldUserFileName As String = m_UserFileName
        m_UserFileName = ""
        m_OpenFileNames = Nothing
        SetValue(Nothing)
        If Not CommitUserValue(OldValue, m_Value) Then
            m_Value = OldValue
            m_UserFileName = OldUserFileName
            ShowName()
        End If
    End Sub

    ''' <summary>
    ''' Writes the document to a temporary file and opens it with the program that the system
    ''' associates with its extension.
    ''' </summary>
    Private Sub OpenFile()
        Dim bytes() As Byte = GetFileBytes()
        If bytes Is Nothing Then Exit Sub
        Dim ext As String = Extension
        Dim tmp As String = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString & ext)
        Try
            File.WriteAllBytes(tmp, bytes)
            Process.Start(tmp)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try
    End Sub

    Private Sub m_OpenButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles m_OpenButton.Click
        ChooseFile()
    End Sub

    Private Sub m_ClearButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles m_ClearButton.Click
        ClearFile()
    End Sub

    Private Sub m_TextBox_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles m_TextBox.DoubleClick
        OpenFile()
    End Sub
#End Region

End Class
