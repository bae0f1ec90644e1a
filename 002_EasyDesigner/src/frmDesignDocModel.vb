Imports System.Windows.Forms

''' <summary>
''' Designs the Word template of a document type (t_OA_DocInfo DocInfoID): the template file (the
''' t_OA_Files row of the document type) shown in the document framer, and how each text form field
''' of it is filled from the data source (SrcType/SrcID), kept in t_OA_Files_Fields (dtFieldList,
''' edited in frmFieldProperty). dtFieldListSrc lists the fields the source offers.
''' </summary>
Public Class frmDesignDocModel
    Inherits Form

    ''' <summary>
    ''' SrcType and SrcID are handed to ModDoc.GetSrc on load to list the fields the data source
    ''' offers, so they must be set before the form loads.
    ''' </summary>
    Public SrcID As String = ""
    Public SrcType As Integer
    ''' <summary>
    ''' DocInfoID keys both the template row (FDocInfoID in t_OA_Files) and its fill rules (FFileID
    ''' in t_OA_Files_Fields).
    ''' </summary>
    Public DocInfoID As String = ""
    ''' <summary>The form field the property window shows first.</summary>
    Public SelField As String = Nothing

    ''' <summary>
    ''' Rows marked Deleted are skipped on save; every other row that still matches a form field is
    ''' inserted again with a new FIndex.
    ''' </summary>
    Public dtFieldList As DataTable
    ''' <summary>
    ''' Stays Nothing when ModDoc.GetSrc throws.
    ''' </summary>
    Public dtFieldListSrc As DataTable

    Friend WithEvents Doc As AxDSOFramer.AxFramerControl
    Friend WithEvents chkShowProperty As CheckBox
    Friend WithEvents btnOpenFile As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Private pnlTop As Panel
    Private lblInfo As Label

    Private PropForm As frmFieldProperty
    ''' <summary>
    ''' Extension given to the temp file so the framer opens it in the right format; it is also
    ''' stored with the file on save.
    ''' </summary>
    Private FileExtension As String = ".doc"
    ''' <summary>
    ''' Path of the working copy the framer edits; empty until a template is opened, deleted when
    ''' the form closes.
    ''' </summary>
    Private TempFile As String = ""

    Public Sub New()
        Me.Text = "设计文档模板"
        Me.Name = "frmDesignDocModel"
        Me.ClientSize = New Size(900, 600)
        Me.StartPosition = FormStartPosition.CenterScreen
        pnlTop = New Panel With {.Dock = DockStyle.Top, .Height = 34}
        btnOpenFile = New System.Windows.Forms.Button With {.Text = "打开模板文件(&O)...", .Location = New Point(6, 5), .Size = New Size(130, 24)}
        btnSave = New System.Windows.Forms.Button With {.Text = "保存(&S)", .Location = New Point(142, 5), .Size = New Size(80, 24)}
        chkShowProperty = New CheckBox With {.Text = "显示字段属性", .Location = New Point(232, 8), .Size = New Size(110, 20)}
        lblInfo = New Label With {.Location = New Point(350, 10), .Size = New Size(400, 18)}
        btnClose = New System.Windows.Forms.Button With {.Text = "关闭(&C)", .Location = New Point(810, 5), .Size = New Size(80, 24), .Anchor = AnchorStyles.Top Or AnchorStyles.Right}
        pnlTop.Controls.AddRange(New Control() {btnOpenFile, btnSave, chkShowProperty, lblInfo, btnClose})
        Doc = New AxDSOFramer.AxFramerControl With {.Dock = DockStyle.Fill}
        ' pnlTop is added after Doc, so it is docked first and takes the top strip while Doc fills
        ' the rest.
        Me.Controls.Add(Doc)
        Me.Controls.Add(pnlTop)
    End Sub

    Private Sub frmDesignDocModel_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' @p0 binds DocInfoID; rules come back in FIndex order, the same order save writes them.
        dtFieldList = ModDesign.GetTable(Cnn, "Select * from t_OA_Files_Fields Where FFileID=@p0 Order by FIndex", DocInfoID)
        Try
            ' A source that cannot be read does not stop the designer from opening.
            dtFieldListSrc = ModDoc.GetSrc(SrcType, SrcID)
        Catch ex As Exception
            dtFieldListSrc = Nothing
        End Try
        Dim dt As DataTable = ModDesign.GetTable(Cnn, "Select FFileContent,FFileExtension from t_OA_Files Where FDocInfoID=@p0", DocInfoID)
        ' With no row or null content nothing is opened and TempFile stays empty, so Save writes
        ' only the field rules.
        If dt.Rows.Count > 0 AndAlso Not IsDBNull(dt.Rows(0)("FFileContent")) Then
            ' & "" turns DBNull into an empty string, so a missing extension falls back to ".doc".
            FileExtension = IIf(dt.Rows(0)("FFileExtension") & "" = "", ".doc", dt.Rows(0)("FFileExtension") & "")
            OpenBytes(CType(dt.Rows(0)("FFileContent"), Byte()))
        Else
            lblInfo.Text = "尚未设置模板文件。"
        End If
    End Sub

    Private Sub OpenBytes(ByVal Data() As Byte)
        ' A new GUID per open gives each working copy its own name in the temp folder.
        TempFile = IO.Path.Combine(IO.Path.GetTempPath, "EasyDocModel_" & Guid.NewGuid.ToString("N") & FileExtension)
        ' The bytes go to disk before Open because the framer opens a path.
        IO.File.WriteAllBytes(TempFile, Data)
        Try
            Doc.Open(TempFile)
            ' The form-field count shows whether the template has fields to fill.
            lblInfo.Text = "表单域：" & ModDoc.GetDocControls(Doc.ActiveDocument).Count & " 个"
        Catch ex As Exception
            lblInfo.Text = "打开模板失败：" & ex.Message
        End Try
    End Sub

    ''' <summary>
    ''' Makes FieldName the current form field (the framer has no selection to move here).
    ''' </summary>
    Public Sub FieldSelect(ByVal FieldName As Object)
        ' & "" turns Nothing into an empty string.
        SelField = FieldName & ""
    End Sub

    Private Sub btnOpenFile_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOpenFile.Click
        Using dlg As New OpenFileDialog
            dlg.Filter = "Word 文档(*.doc;*.docx)|*.doc;*.docx"
            If dlg.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
            ' The extension comes from the chosen file, lower-cased, so a .docx stays .docx in the
            ' temp name and in t_OA_Files.
            FileExtension = LCase(IO.Path.GetExtension(dlg.FileName))
            OpenBytes(IO.File.ReadAllBytes(dlg.FileName))
            ' An open property window reloads its field list from the new document.
            If PropForm IsNot Nothing AndAlso Not PropForm.IsDisposed Then PropForm.ReadObjectList()
        End Using
    End Sub

    Private Sub chkShowProperty_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkShowProperty.CheckedChanged
        ' A live window is reused; unchecking closes it, and a disposed window is recreated on the
        ' next check.
        If chkShowProperty.Checked Then
            If PropForm Is Nothing OrElse PropForm.IsDisposed Then
                PropForm = New frmFieldProperty
                PropForm.DesignerForm = Me
                PropForm.Show(Me)
            End If
        ElseIf PropForm IsNot Nothing AndAlso Not PropForm.IsDisposed AndAlso PropForm.Visible Then
            PropForm.Close()
        End If
    End Sub

    ''' <summary>
    ''' Writes the template file and the fill rules of the fields now in the document.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSave.Click
        ' A pending edit in the property grid is committed first, so dtFieldList holds it when the
        ' rows are written.
        If PropForm IsNot Nothing AndAlso Not PropForm.IsDisposed Then PropForm.PropGrid.FinishEditing()
        Try
            ' The file and the field rules share one transaction, so a failure rolls back both.
            Cnn.BeginTrans()
            If TempFile <> "" AndAlso IO.File.Exists(TempFile) Then
                ' The framer writes its current document over the temp file, and those bytes are
                ' what gets stored.
                Doc.Save(TempFile, True)
                Dim b() As Byte = IO.File.ReadAllBytes(TempFile)
                Dim dtFile As DataTable = ModDesign.GetTable(Cnn, "Select * from t_OA_Files Where FDocInfoID=@p0", DocInfoID)
                Dim Row As DataRow
                If dtFile.Rows.Count > 0 Then
                    Row = dtFile.Rows(0)
                Else
                    ' A new row also gets DocInfoID as FFileID, the key the export matches file
                    ' rows on.
                    Row = dtFile.NewRow
                    Row("FFileID") = DocInfoID
                    Row("FDocInfoID") = DocInfoID
                    Row("FCreateTime") = Now
                End If
                Row("FFileContent") = b
                Row("FFileExtension") = FileExtension
                Row("FFileLength") = b.Length
                ' NewRow does not add the row to dtFile, so Rows.Count still tells whether to
                ' update or insert.
                If dtFile.Rows.Count > 0 Then
                    ModDesign.UpdateRow(Cnn, "t_OA_Files", Row, "FDocInfoID", DocInfoID)
                Else
                    ModDesign.InsertRow(Cnn, "t_OA_Files", Row)
                End If
            End If
            Dim Names As Collection = ModDoc.GetDocControls(Doc.ActiveDocument)
            ' Rules are rewritten, not updated: every row for DocInfoID is deleted, then the kept
            ' ones are inserted.
            ModDesign.DeleteRows(Cnn, "t_OA_Files_Fields", "FFileID", DocInfoID)
            Dim i As Integer = 0
            For Each dr As DataRow In dtFieldList.Rows
                If dr.RowState = DataRowState.Deleted Then Continue For
                ' Rules of fields no longer in the document are dropped (all kept when the document
                ' cannot be read here).
                If Names.Count > 0 Then
                    Dim Found As Boolean = False
                    For Each n As String In Names
                        If n = dr("FFieldName") & "" Then Found = True
                    Next
                    If Not Found Then Continue For
                End If
                dr("FFileID") = DocInfoID
                ' FIndex is renumbered from 0 over kept rows; with rules A, B, C and B gone from
                ' the document, A gets 0 and C gets 1.
                dr("FIndex") = i
                ModDesign.InsertRow(Cnn, "t_OA_Files_Fields", dr)
                i += 1
            Next
            Cnn.CommitTrans()
            ' Row states are accepted only after the commit, so a failed save leaves them as they
            ' were for another try.
            dtFieldList.AcceptChanges()
            MsgBox("保存成功！", MsgBoxStyle.Information, "提示")
        Catch ex As Exception
            Try
                ' A failing rollback is ignored so the original error is the one shown.
                Cnn.RollbackTrans()
            Catch
            End Try
            MsgBox("保存失败：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub frmDesignDocModel_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        ' The property window is disposed together with this form.
        If PropForm IsNot Nothing AndAlso Not PropForm.IsDisposed Then PropForm.Dispose()
        Try
            ' The framer is closed before the delete because it holds the temp file open; errors
            ' in either step are ignored.
            Doc.Close()
            If TempFile <> "" AndAlso IO.File.Exists(TempFile) Then IO.File.Delete(TempFile)
        Catch ex As Exception
        End Try
        ' The state, and the size only in Normal state, are saved under the form's Name, the keys
        ' frmDocInfo reads before showing this form.
        SaveSetting(Application.ProductName, Me.Name, "WindowState", CStr(CInt(Me.WindowState)))
        If Me.WindowState = FormWindowState.Normal Then
            SaveSetting(Application.ProductName, Me.Name, "Width", CStr(Me.Width))
            SaveSetting(Application.ProductName, Me.Name, "Height", CStr(Me.Height))
        End If
    End Sub

End Class
