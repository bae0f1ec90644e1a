' Edits named skin schemes stored in the t_skinproj and t_skindetail tables and previews each
' scheme on sample controls. Load fills the .ssk skin list and the scheme list ordered by FIndex,
' then selects the user's current skin. That selection fires cmbSkinProj_SelectedIndexChanged,
' which reads one t_skindetail row per FTopic/FKey pair into the preview controls. The picker
' buttons only change the preview controls. Save As inserts a scheme row and then calls
' btnSave_Click, while rename and delete change both tables inside one transaction.
Imports Easy.Win.EasyFC
Partial Public Class frmSkinsSet
  Inherits System.Windows.Forms.Form

  ''' <summary>
  ''' Only FProjName values are stored here, and its Text is the key used in every scheme query
  ''' below.
  ''' </summary>
  Friend WithEvents cmbSkinProj As System.Windows.Forms.ComboBox
  Friend WithEvents C1CommandHolder1 As C1.Win.C1Command.C1CommandHolder
  Friend WithEvents btnSave As System.Windows.Forms.Button
  Friend WithEvents cmbTabControlStyle As System.Windows.Forms.ComboBox
  Friend WithEvents lblGridAlternateForeColor As System.Windows.Forms.Label
  Friend WithEvents lblGridHighLightForeColor As System.Windows.Forms.Label
  Friend WithEvents cmbBorderStyle As System.Windows.Forms.ComboBox
  Friend WithEvents lblEditorFocusBackColor As System.Windows.Forms.Label
  Friend WithEvents chkSelectedTabBold As System.Windows.Forms.CheckBox
  Friend WithEvents chkTabHotTrack As System.Windows.Forms.CheckBox
  Friend WithEvents chkProjVisible As System.Windows.Forms.CheckBox
  Friend WithEvents chkProjIsDefault As System.Windows.Forms.CheckBox
  Friend WithEvents chkCancelLogoImage As System.Windows.Forms.CheckBox
  Friend WithEvents lblProgramName As System.Windows.Forms.Label
  Friend WithEvents pnlLoginForm As System.Windows.Forms.Panel
  Friend WithEvents numProgramName_Left As System.Windows.Forms.NumericUpDown
  ''' <summary>
  ''' Each item's display text is the file name without its extension and its value is the full file
  ''' name; the first item, added in Load, carries Nothing.
  ''' </summary>
  Friend WithEvents cmbIrisSkin2 As Easy.Win.Input.ComboBox

  Private Sub cmbToolLookAndFeel_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbToolLookAndFeel.SelectedIndexChanged
    ' Casting the index straight to LookAndFeelEnum relies on the items being listed in enum
    ' order, so index 0 becomes enum value 0. This handler also runs when the selection handler
    ' sets the index from FIntValue1.
    C1CommandHolder1.LookAndFeel = CType(cmbToolLookAndFeel.SelectedIndex, C1.Win.C1Command.LookAndFeelEnum)
  End Sub

  ''' <summary>
  ''' Changes only the preview control; nothing is written to the database here.
  ''' </summary>
  Private Sub btnGetMainImage1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetMainImage1.Click
    Dim FileDialog1 As New OpenFileDialog
    FileDialog1.Filter = "图片文件(*.jpg;*.bmp;*.png)|*.jpg;*.bmp;*.png|所有文件(*.*)|*.*"
    ' On Cancel the current image stays as it is, and the dialog is disposed either way.
    If FileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
      MainFormTopImage.BackgroundImage = Image.FromFile(FileDialog1.FileName)
    End If
    FileDialog1.Dispose()
    FileDialog1 = Nothing
  End Sub

  ''' <summary>
  ''' One colour goes to all four menu and toolbar controls, matching the selection handler, which
  ''' reads a single FIntValue2 and copies it to the same four.
  ''' </summary>
  Private Sub btnGetMenuBackColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetMenuBackColor.Click
    Dim ColorDialog1 As New ColorDialog
    ColorDialog1.Color = C1MainMenu1.BackColor
    If ColorDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
      C1MainMenu1.BackColor = ColorDialog1.Color
      C1CommandDock1.BackColor = ColorDialog1.Color
      C1ToolBar1.BackColor = ColorDialog1.Color
      MainMenu1.ToolbarBackColor = ColorDialog1.Color
    End If
    ColorDialog1.Dispose()
    ColorDialog1 = Nothing
  End Sub

  ''' <summary>
  ''' Matches FIntValue3 in the selection handler, which drives both MainMenu1 and NavigationPanel1.
  ''' </summary>
  Private Sub btnGetPanelBackColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetPanelBackColor.Click
    Dim ColorDialog1 As New ColorDialog
    ColorDialog1.Color = MainMenu1.BackColor
    If ColorDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
      MainMenu1.BackColor = ColorDialog1.Color
      NavigationPanel1.BackColor = ColorDialog1.Color
    End If
    ColorDialog1.Dispose()
    ColorDialog1 = Nothing
  End Sub

  Private Sub btnGetMainImage2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetMainImage2.Click
    Dim FileDialog1 As New OpenFileDialog
    FileDialog1.Filter = "图片文件(*.jpg;*.bmp;*.png)|*.jpg;*.bmp;*.png|所有文件(*.*)|*.*"
    If FileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
      ' Previews the image that the selection handler reads from FImageValue2.
      MainMenu1.LeftMenuButtonImage = Image.FromFile(FileDialog1.FileName)
    End If
    FileDialog1.Dispose()
    FileDialog1 = Nothing
  End Sub

  Private Sub btnGetMainImage3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetMainImage3.Click
    Dim FileDialog1 As New OpenFileDialog
    FileDialog1.Filter = "图片文件(*.jpg;*.bmp;*.png)|*.jpg;*.bmp;*.png|所有文件(*.*)|*.*"
    If FileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
      ' Previews the image that the selection handler reads from FImageValue3.
      MainMenu1.LeftBarImage = Image.FromFile(FileDialog1.FileName)
    End If
    FileDialog1.Dispose()
    FileDialog1 = Nothing
  End Sub

  Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
    Me.Close()
  End Sub

  Private Sub frmSkinsSet_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    Dim FileInfo As System.IO.FileInfo()
    Dim i As Integer
    Dim DataRow As DataRow
    Dim Table As DataTable

    ' Added before the file scan so that it is always index 0, the entry selected when no skin is
    ' chosen.
    cmbIrisSkin2.AddItem("无", Nothing)
    Dim DirInfo As New System.IO.DirectoryInfo(Application.StartupPath & "\skin")
    ' Subfolders are searched as well, but only FileInfo.Name is kept, so two files with the same
    ' name in different folders give duplicate entries.
    FileInfo = DirInfo.GetFiles("*.ssk", System.IO.SearchOption.AllDirectories)
    For i = 0 To FileInfo.Length - 1
      ' Len - 4 strips ".ssk": "Blue.ssk" becomes text "Blue" with value "Blue.ssk".
      cmbIrisSkin2.AddItem(Strings.Left(FileInfo(i).Name, Len(FileInfo(i).Name) - 4), FileInfo(i).Name)
    Next
    cmbIrisSkin2.SelectedIndex = 0

    ' Baseline indexes used until a scheme's detail rows override them.
    cmbToolLookAndFeel.SelectedIndex = 0
    cmbButtonFlatStyle.SelectedIndex = 2
    cmbTabControlStyle.SelectedIndex = 0
    cmbBorderStyle.SelectedIndex = 2

    cmbSkinProj.Items.Clear()
    Table = Cnn.GetDataTable("Select * from t_skinproj Order by FIndex")
    For Each DataRow In Table.Rows
      cmbSkinProj.Items.Add(DataRow("FProjName"))
    Next

    ' Setting Text selects the matching item and triggers the selection handler. If reading the
    ' user's skin throws, the first scheme is chosen instead, and nothing happens when there are
    ' no schemes.
    Try
      cmbSkinProj.Text = EasyUser.Skin.Name
    Catch ex As Exception
      If cmbSkinProj.Items.Count > 0 Then
        cmbSkinProj.SelectedIndex = 0
      End If
    End Try

    ' Gives the preview grid rows so its row styles are visible.
    PreviewGrid.Rows.Count = 10

  End Sub

  Private Sub cmbSkinProj_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbSkinProj.SelectedIndexChanged
    Dim DataRow As DataRow

    ' Without a t_skinproj row the handler stops here. The preview then keeps whatever the
    ' previous scheme loaded.
    DataRow = Cnn.GetSingleRow("Select FIsDefault,FVisible from t_skinproj Where FProjName='" & SQLEncode(cmbSkinProj.Text) & "'")
    If DataRow Is Nothing Then
      Exit Sub
    End If
    ' Column values are converted implicitly to Boolean.
    chkProjIsDefault.Checked = DataRow("FIsDefault")
    chkProjVisible.Checked = DataRow("FVisible")

    ' A missing MainForm row also ends the handler, so the grid, other and login sections below
    ' are not refreshed.
    DataRow = Cnn.GetSingleRow("Select * from t_skindetail Where FProjName='" & SQLEncode(cmbSkinProj.Text) & "' And FTopic='主窗口' And FKey='MainForm'")
    If DataRow Is Nothing Then
      Exit Sub
    End If
    cmbToolLookAndFeel.SelectedIndex = DataRow("FIntValue1")
    ' Colours are stored as signed ARGB integers; for example, -16777216 gives A=255, R=G=B=0,
    ' which is opaque black.
    C1MainMenu1.BackColor = Color.FromArgb(DataRow("FIntValue2"))
    C1ToolBar1.BackColor = C1MainMenu1.BackColor
    C1CommandDock1.BackColor = C1MainMenu1.BackColor
    MainMenu1.ToolbarBackColor = C1MainMenu1.BackColor
    MainMenu1.BackColor = Color.FromArgb(DataRow("FIntValue3"))
    NavigationPanel1.BackColor = MainMenu1.BackColor
    ' Cleared first so that a scheme without this image does not inherit the previous one.
    MainFormTopImage.BackgroundImage = Nothing
    ' A DBNull or zero-length blob leaves the image empty, and bytes that fail to decode are
    ' swallowed by the Catch, leaving it Nothing too.
    If IsDBNull(DataRow("FImageValue1")) = False Then
      Dim myB As Byte()
      myB = DataRow("FImageValue1")
      If myB.Length > 0 Then
        Dim myMem As New System.IO.MemoryStream(myB)
        Try
          MainFormTopImage.BackgroundImage = Image.FromStream(myMem)
        Catch ex As Exception
          '异常处理
        End Try
        ' The stream is dropped without being closed, as GDI+ requires for an image built from a
        ' stream.
        myMem = Nothing
      End If
      myB = Nothing
    End If
    MainMenu1.LeftMenuButtonImage = Nothing
    If IsDBNull(DataRow("FImageValue2")) = False Then
      Dim myB As Byte()
      myB = DataRow("FImageValue2")
      If myB.Length > 0 Then
        Dim myMem As New System.IO.MemoryStream(myB)
        Try
          MainMenu1.LeftMenuButtonImage = Image.FromStream(myMem)
        Catch ex As Exception
          '异常处理
        End Try
        myMem = Nothing
      End If
      myB = Nothing
    End If
    MainMenu1.LeftBarImage = Nothing
    If IsDBNull(DataRow("FImageValue3")) = False Then
      Dim myB As Byte()
      myB = DataRow("FImageValue3")
      If myB.Length > 0 Then
        Dim myMem As New System.IO.MemoryStream(myB)
        Try
          MainMenu1.LeftBarImage = Image.FromStream(myMem)
        Catch ex As Exception
          '异常处理
        End Try
        myMem = Nothing
      End If
      myB = Nothing
    End If

    ' The field mapping is not sequential: 5 is the highlight back colour, 8 the highlight fore
    ' colour, 6 the empty area, 7 the alternate back colour and 9 the alternate fore colour.
    DataRow = Cnn.GetSingleRow("Select * from t_skindetail Where FProjName='" & SQLEncode(cmbSkinProj.Text) & "' And FTopic='表格' And FKey='Grid'")
    If Not DataRow Is Nothing Then
      PreviewGrid.FixedBackColor = Color.FromArgb(DataRow("FIntValue1"))
      PreviewGrid.FixedForeColor = Color.FromArgb(DataRow("FIntValue2"))
      PreviewGrid.FooterBackColor = Color.FromArgb(DataRow("FIntValue3"))
      PreviewGrid.FooterForeColor = Color.FromArgb(DataRow("FIntValue4"))
      PreviewGrid.HighlightBackColor = Color.FromArgb(DataRow("FIntValue5"))
      PreviewGrid.HighlightForeColor = Color.FromArgb(DataRow("FIntValue8"))
      PreviewGrid.Styles.EmptyArea.BackColor = Color.FromArgb(DataRow("FIntValue6"))
      PreviewGrid.Styles.Alternate.BackColor = Color.FromArgb(DataRow("FIntValue7"))
      PreviewGrid.Styles.Alternate.ForeColor = Color.FromArgb(DataRow("FIntValue9"))
    End If
    ' These run outside the If, so without a Grid row the swatches show the grid's current
    ' colours.
    lblGridFixedBackColor.BackColor = PreviewGrid.FixedBackColor
    lblGridFixedForeColor.BackColor = PreviewGrid.FixedForeColor
    lblGridFooterBackColor.BackColor = PreviewGrid.FooterBackColor
    lblGridFooterForeColor.BackColor = PreviewGrid.FooterForeColor
    lblGridHighLightBackColor.BackColor = PreviewGrid.HighlightBackColor
    lblGridHighLightForeColor.BackColor = PreviewGrid.HighlightForeColor
    lblGridEmpyAreaBackColor.BackColor = PreviewGrid.Styles.EmptyArea.BackColor
    lblGridAlternateBackColor.BackColor = PreviewGrid.Styles.Alternate.BackColor
    lblGridAlternateForeColor.BackColor = PreviewGrid.Styles.Alternate.ForeColor

    DataRow = Cnn.GetSingleRow("Select * from t_skindetail Where FProjName='" & SQLEncode(cmbSkinProj.Text) & "' And FTopic='其它' And FKey='Form'")
    If Not DataRow Is Nothing Then
      lblFormBackColor.BackColor = Color.FromArgb(DataRow("FIntValue1"))
    End If

    DataRow = Cnn.GetSingleRow("Select * from t_skindetail Where FProjName='" & SQLEncode(cmbSkinProj.Text) & "' And FTopic='其它' And FKey='Button'")
    If Not DataRow Is Nothing Then
      ' Setting SelectedIndex from a stored integer assumes the value is within the combo's item
      ' range.
      cmbButtonFlatStyle.SelectedIndex = DataRow("FIntValue1")
      btnButtonStyleSample.FlatAppearance.BorderColor = Color.FromArgb(DataRow("FIntValue2"))
      btnButtonStyleSample.FlatAppearance.MouseDownBackColor = Color.FromArgb(DataRow("FIntValue3"))
      btnButtonStyleSample.FlatAppearance.MouseOverBackColor = Color.FromArgb(DataRow("FIntValue4"))
    End If

    DataRow = Cnn.GetSingleRow("Select * from t_skindetail Where FProjName='" & SQLEncode(cmbSkinProj.Text) & "' And FTopic='其它' And FKey='TabControl'")
    If Not DataRow Is Nothing Then
      cmbTabControlStyle.SelectedIndex = DataRow("FIntValue1")
      ' Only a result equal to 1 checks the box.
      chkTabHotTrack.Checked = (IsNull(DataRow("FIntValue2"), 0, "", False) = 1)
      chkSelectedTabBold.Checked = (IsNull(DataRow("FIntValue3"), 0, "", False) = 1)
    End If

    DataRow = Cnn.GetSingleRow("Select * from t_skindetail Where FProjName='" & SQLEncode(cmbSkinProj.Text) & "' And FTopic='其它' And FKey='ControlStyle'")
    If Not DataRow Is Nothing Then
      cmbBorderStyle.SelectedIndex = DataRow("FIntValue1")
      lblEditorFocusBackColor.BackColor = Color.FromArgb(DataRow("FIntValue2"))
    Else
      cmbBorderStyle.SelectedIndex = 2
      lblEditorFocusBackColor.BackColor = Color.FromKnownColor(KnownColor.Window)
    End If

    ' Login preview defaults are reset before the row is read, so a missing LoginForm row shows
    ' these values.
    pnlLoginForm.BackgroundImage = Nothing
    chkCancelLogoImage.Checked = False
    numProgramName_Left.Value = 232
    lblProgramName.Left = 232
    lblProgramName.ForeColor = Color.Indigo
    DataRow = Cnn.GetSingleRow("Select * from t_skindetail Where FProjName='" & SQLEncode(cmbSkinProj.Text) & "' And FTopic='登录' And FKey='LoginForm'")
    If Not DataRow Is Nothing Then
      If IsDBNull(DataRow("FImageValue1")) = False Then
        Dim myB As Byte()
        myB = DataRow("FImageValue1")
        If myB.Length > 0 Then
          Dim myMem As New System.IO.MemoryStream(myB)
          Try
            pnlLoginForm.BackgroundImage = Image.FromStream(myMem)
          Catch ex As Exception
            '异常处理
          End Try
          myMem = Nothing
        End If
        myB = Nothing
      End If
      ' A stored 1 means the logo image is cancelled.
      chkCancelLogoImage.Checked = (DataRow("FIntValue1") = 1)
      If IsDBNull(DataRow("FIntValue2")) = False Then
        lblProgramName.ForeColor = Color.FromArgb(DataRow("FIntValue2"))
      End If
      If IsDBNull(DataRow("FIntValue3")) = False Then
        lblProgramName.Left = DataRow("FIntValue3")
      End If
    End If

    ' The stored FKey is the .ssk file name, matched against the combo values filled in Load.
    cmbIrisSkin2.SelectedValue = Cnn.GetSingleValue("Select FKey from t_skindetail Where FProjName='" & SQLEncode(cmbSkinProj.Text) & "' And FTopic='IrisSkin'")

  End Sub

  ''' <summary>
  ''' Save As copies whatever the preview currently shows into a new scheme.
  ''' </summary>
  Private Sub btnSaveAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveAs.Click
    Dim AValue As String
    AValue = InputBox("皮肤名称：", "新建皮肤")
    ' InputBox returns "" on Cancel as well as on empty input, so both stop here.
    If AValue = "" Then
      MsgBox("请指定皮肤名称！", MsgBoxStyle.Exclamation, "提示")
      Exit Sub
    End If
    If EasyUser.IsUnique(Cnn, "t_skinproj", "FProjName", AValue, Easy.Win.EasyUser.DBKeyAddOrEdit.Add, "", "", "指定皮肤名称已存在！", Easy.Win.EasyUser.DBKeyDataType.String) = False Then
      Exit Sub
    End If
    ' The new FIndex is the maximum plus one, for example 1, 2, 5 gives 6, or 1 on an empty table.
    ' New schemes are not the default and are visible.
    Cnn.Execute("Insert Into t_skinproj(FProjName,FIsDefault,FVisible,FIndex)Values('" & SQLEncode(AValue) & "',0,1," & _
      Cnn.GetSingleValue("Select isnull(max(FIndex),0)+1 from t_skinproj") & ")")
    cmbSkinProj.Items.Add(AValue)
    ' Selecting the new name fires the selection handler, which finds the t_skinproj row but no
    ' MainForm detail row and exits early, so the preview is left untouched for the save.
    cmbSkinProj.Text = AValue

    ' Must come after the selection above so the save targets the new name.
    btnSave_Click(btnSave, e)

  End Sub

  Private Sub btnEditName_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEditName.Click
    Dim AValue As String
    '修改皮肤名
    If cmbSkinProj.SelectedIndex >= 0 Then
      AValue = InputBox("皮肤名称：", "修改皮肤名称", cmbSkinProj.Text)
      If AValue = "" Then
        MsgBox("请指定皮肤名称！", MsgBoxStyle.Exclamation, "提示")
        Exit Sub
      End If
      ' A name that differs only in surrounding spaces is treated as unchanged.
      If Trim(cmbSkinProj.Text) = Trim(AValue) Then
        Exit Sub
      End If
      ' Edit mode passes the old name so the scheme's own current name does not count as a clash.
      If EasyUser.IsUnique(Cnn, "t_skinproj", "FProjName", AValue, Easy.Win.EasyUser.DBKeyAddOrEdit.Edit, cmbSkinProj.Text, "", "指定皮肤名称已存在！", Easy.Win.EasyUser.DBKeyDataType.String) = False Then
        Exit Sub
      End If
      Cnn.BeginTrans()
      Try
        ' cmbSkinProj.Text still holds the old name here, which both WHERE clauses rely on.
        Cnn.Execute("Update t_skinproj set FProjName='" & SQLEncode(AValue) & "' Where FProjName='" & SQLEncode(cmbSkinProj.Text) & "'")
        Cnn.Execute("Update t_skindetail set FProjName='" & SQLEncode(AValue) & "' Where FProjName='" & SQLEncode(cmbSkinProj.Text) & "'")
        Cnn.CommitTrans()
        ' The list item is renamed only after the commit succeeds, so a rollback leaves the list
        ' matching the database.
        cmbSkinProj.Items(cmbSkinProj.SelectedIndex) = AValue
      Catch ex As Exception
        Cnn.RollbackTrans()
        MsgBox("错误，信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
      End Try
    End If
  End Sub

  Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
    If cmbSkinProj.SelectedIndex >= 0 Then
      If MsgBox("确定删除皮肤【" & cmbSkinProj.Text & "】？", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "提示") = MsgBoxResult.Yes Then
        Cnn.BeginTrans()
        Try
          Cnn.Execute("delete from t_skinproj Where FProjName='" & SQLEncode(cmbSkinProj.Text) & "'")
          ' Scheme and detail rows are deleted together, and the item is removed from the list
          ' only after the commit.
          Cnn.Execute("delete from t_skindetail Where FProjName='" & SQLEncode(cmbSkinProj.Text) & "'")
          Cnn.CommitTrans()
          cmbSkinProj.Items.RemoveAt(cmbSkinProj.SelectedIndex)
        Catch ex As Exception
          Cnn.RollbackTrans()
          MsgBox("错误，信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
        End Try
      End If
    End If
  End Sub

End Class
