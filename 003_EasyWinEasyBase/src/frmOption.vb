''' <summary>
''' Dialog that edits per-user display preferences kept through EasyUser local values. The caller
''' sets ItemClassID or t_Item before showing it, and that choice picks one of three key sets: keys
''' suffixed with the class ID, shared "PubSimple" keys, or a single "Ass" key. Load reads the
''' stored "1"/"0" flags into the controls. OK writes them back under the same keys and reports
''' DialogResult.OK, while Cancel closes without saving.
''' </summary>
<System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
Public Class FrmOption
    ''' <summary>
    ''' When non-empty, this selects the per-class mode and overrides t_Item; it is appended to
    ''' every key and used in the title lookup.
    ''' </summary>
    Friend ItemClassID As String
    Friend t_Item As Boolean

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub FrmOption_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EasyUser.SetSkin(Me)
        EasyUser.SetFormLanguage("Basic.FrmOption", Me)
        If ItemClassID <> "" Then
            ' Single quotes are doubled before the ID goes into the SQL literal, so a'b becomes
            ' a''b.
            Me.Text = "选项-" & CnnMain.GetSingleValue("Select FName from t_ItemClass Where FItemClassID='" & Replace(ItemClassID, "'", "''") & "'")
            ' A missing value defaults to 1, so a first-time user sees the option checked; any
            ' stored text other than 1 gives unchecked.
            Me.RadioButton1.Checked = IIf(Val(EasyUser.ReadLocalValue("EasyBase-ShowAllLever-" & ItemClassID, 1)) = 1, True, False)
            Me.RadioButton2.Checked = Not Me.RadioButton1.Checked
            Me.chkShowNodeDataFullPath.Checked = IIf(Val(EasyUser.ReadLocalValue("EasyBase-ShowNodeDataFullPath-" & ItemClassID, 1)) = 1, True, False)
            Me.chkShowDisabled.Checked = IIf(Val(EasyUser.ReadLocalValue("EasyBase-ShowDisabled-" & ItemClassID, 1)) = 1, True, False)

            Me.chkShowDetail.Checked = Val(EasyUser.ReadLocalValue("EasyBase-ShowDetail-" & ItemClassID, 1)) = 1
        Else
            If t_Item Then
                Me.Text = "选项-基础资料简易数据"
                ' The level choice doesn't apply in this mode, so its radio buttons are disabled
                ' and are neither loaded nor saved.
                Me.GroupBox1.Enabled = False
                Me.chkShowNodeDataFullPath.Checked = IIf(Val(EasyUser.ReadLocalValue("EasyBase-ShowNodeDataFullPathPubSimple", 1)) = 1, True, False)
                Me.chkShowDisabled.Checked = IIf(Val(EasyUser.ReadLocalValue("EasyBase-ShowDisabledPubSimple", 1)) = 1, True, False)
            Else
                Me.Text = "选项-所有辅助资料"
                Me.GroupBox1.Enabled = False
                Me.chkShowNodeDataFullPath.Enabled = False
                Me.chkShowDisabled.Text = "显示禁用记录"
                Me.chkShowDisabled.Checked = IIf(Val(EasyUser.ReadLocalValue("EasyBase-ShowDisabledAss", 1)) = 1, True, False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' These keys must match those read in FrmOption_Load branch for branch, or saved choices won't
    ''' come back.
    ''' </summary>
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        If ItemClassID <> "" Then
            EasyUser.SaveLocalValue("EasyBase-ShowAllLever-" & ItemClassID, IIf(Me.RadioButton1.Checked, "1", "0"))
            EasyUser.SaveLocalValue("EasyBase-ShowNodeDataFullPath-" & ItemClassID, IIf(Me.chkShowNodeDataFullPath.Checked, "1", "0"))
            EasyUser.SaveLocalValue("EasyBase-ShowDisabled-" & ItemClassID, IIf(Me.chkShowDisabled.Checked, "1", "0"))
            EasyUser.SaveLocalValue("EasyBase-ShowDetail-" & ItemClassID, IIf(Me.chkShowDetail.Checked, "1", "0"))
        Else
            If t_Item Then
                EasyUser.SaveLocalValue("EasyBase-ShowNodeDataFullPathPubSimple", IIf(Me.chkShowNodeDataFullPath.Checked, "1", "0"))
                EasyUser.SaveLocalValue("EasyBase-ShowDisabledPubSimple", IIf(Me.chkShowDisabled.Checked, "1", "0"))
            Else
                EasyUser.SaveLocalValue("EasyBase-ShowDisabledAss", IIf(Me.chkShowDisabled.Checked, "1", "0"))
            End If
        End If
        ' A caller using ShowDialog can tell from this that settings were saved; Cancel closes
        ' without setting it.
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub
End Class
