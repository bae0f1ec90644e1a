' Holds shared helper instances and a pending-parameters field for the application, and opens a
' bill (business document) form from a template ID. ShowBill reads the template's settings from
' t_m_form. It checks view and command permissions and, for editing, the bill's disabled, checked
' and lock states. It then builds a BillManagerForm, loads its template and commands behind a
' splash window, sizes it, and shows it modeless (standalone, owned, embedded in a panel or added
' as a tab) or as a dialog. Add mode passes its InitParas through the module-level field of the
' same name, which is cleared if template loading fails.
Imports System.Windows.Forms
Imports Easy.Win.DB
Imports Easy.Win.EasyWhere
Imports Easy.Win.EasyUser
Imports Easy.Win.EasyPrint
Imports Easy.Win.EasyReport
Imports Easy.Win.EasyBase
Imports Easy.Win.FC
Imports System.Data.SqlClient
Imports System.Data
Imports C1.Win.C1Command
Imports System.Runtime.InteropServices
Imports Easy.Win.EasyGrid

Partial Friend Module ModFunctionLibs
    ''' <summary>
    ''' Module-level instances shared by every caller of this module, so all code that uses these
    ''' names works with the same helper objects.
    ''' </summary>
    Public EasyFc As New EasyFC()
    Public EasyBase As New Easy.Win.EasyBase.EasyBase()
    Public EasyWhere As New Easy.Win.EasyWhere.EasyWhere()
    Public EasyPrint As New Easy.Win.EasyPrint.EasyPrint()
    Public EasyUser As New Easy.Win.EasyUser.EasyUser()
    Public EasyReport As New Easy.Win.EasyReport.EasyReport()

    ''' <summary>
    ''' Receives the InitParas argument of ShowBill in Add mode. ShowBill itself never reads it
    ''' back; it only sets it, and resets it to Nothing when template loading fails.
    ''' </summary>
    Public InitParas As Easy.Win.EasyWhere.InitParas

    ''' <summary>
    ''' Returns the shown form in modeless mode. It returns Nothing when validation fails or a load
    ''' error occurs, and also in modal mode, because the return value is never assigned on the
    ''' dialog path.
    ''' </summary>
    Public Function ShowBill(ByVal TemplateID As String, _
                        Optional ByVal Modal As FormShowConstants = FormShowConstants.vbModeless, _
                        Optional ByVal OperateMode As OperateModeEnum = OperateModeEnum.Brow, _
                        Optional ByVal BillID As Integer = 0, _
                        Optional ByVal RecLocateGrid As Easy.Win.EasyGrid = Nothing, _
                        Optional ByVal FixedAttachFilter As String = Nothing, _
                        Optional ByVal TempAttachFilter As String = Nothing, _
                        Optional ByVal FormBound As Object = Nothing, _
                        Optional ByVal Owner As Object = Nothing, _
                        Optional ByVal CheckViewable As Boolean = True, _
                        Optional ByVal InitParas As Easy.Win.EasyWhere.InitParas = Nothing, _
                        Optional ByVal FormBorderStyle As FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable _
                        ) As System.Windows.Forms.Form
        Dim dr As DataRow
        Dim strUpdateTable As String
        Dim strTitle As String
        Dim intWidth As Integer
        Dim intHeight As Integer
        Dim blnFixedWindow As Boolean
        Dim blnEditableAfterDisabled As Boolean

        Dim blnEditableAfterCheck1 As Boolean
        Dim blnEditableAfterCheck2 As Boolean
        Dim blnEditableAfterCheck3 As Boolean
        Dim blnEditableAfterCheck4 As Boolean

        Dim objForm As BillManagerForm = Nothing
        ' The template must exist with FClass=0; single quotes in TemplateID are doubled so the ID
        ' stays inside its SQL string literal.
        dr = CnnMain.GetSingleRow("Select FTemplateName,FWidth,FHeight,FFixedWindow,FUpdateTableName,FEditableAfterDisabled,FEditableAfterCheck1,FEditableAfterCheck2,FEditableAfterCheck3,FEditableAfterCheck4 from t_m_form Where FTemplateID='" & Replace(TemplateID, "'", "''") & "' And FClass=0")
        ' With no matching template row, the caller gets Nothing after a warning, and no form has
        ' been created yet.
        If dr Is Nothing Then
            MsgBox("无效的单据模板代码：" & TemplateID & "！", MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Exit Function
        End If

        ' These columns are assigned straight to typed variables, so a NULL in any of them raises
        ' an error here, outside any Try block.
        strUpdateTable = dr("FUpdateTableName")
        strTitle = dr("FTemplateName")
        intWidth = dr("FWidth")
        intHeight = dr("FHeight")
        blnFixedWindow = dr("FFixedWindow")
        blnEditableAfterDisabled = dr("FEditableAfterDisabled")
        blnEditableAfterCheck1 = dr("FEditableAfterCheck1")
        blnEditableAfterCheck2 = dr("FEditableAfterCheck2")
        blnEditableAfterCheck3 = dr("FEditableAfterCheck3")
        blnEditableAfterCheck4 = dr("FEditableAfterCheck4")

        ' The view permission check runs before any mode-specific check, so a caller can skip it
        ' with CheckViewable=False but still faces the command checks below.
        If CheckViewable Then
            If Not EasyUser.CheckEnabledBillView(TemplateID, True, 0) Then
                Exit Function
            End If
        End If

        ' Only Add and Edit have extra checks; any other mode (Brow by default) goes straight to
        ' form construction.
        Select Case OperateMode
            Case OperateModeEnum.Add
                If Not EasyUser.CheckEnabledBillCommand(TemplateID, "cmdNew", True, Nothing, 0) Then
                    Exit Function
                End If
                ' Hands the caller's InitParas to the module field, overwriting whatever a
                ' previous Add call left there.
                ModFunctionLibs.InitParas = InitParas
            Case OperateModeEnum.Edit
                ' Editing needs a real bill ID; 0 (the default) ends the call with Nothing.
                If BillID = 0 Then Exit Function
                If Not EasyUser.CheckEnabledBillCommand(TemplateID, "cmdEdit", True, Nothing, 0) Then
                    Exit Function
                End If
                ' Any error in the state checks below is caught, the pre-created form is disposed,
                ' and the message is shown instead of propagating.
                Try
                    '需要判断业务单据是否处于保存状态
                    dr = CnnAccount.GetSingleRow("Select * From " & strUpdateTable & _
                            " Where FBillID=" & BillID)
                    ' The bill row is read from the template's update table on the account
                    ' connection; a missing bill silently returns Nothing.
                    If dr Is Nothing Then
                        Exit Function
                    End If

                    '需要判断业务单据是否处于禁用状态
                    Dim e As New EventHandler.ConfirmEditableForStateEventArgs
                    ' The event args carry the template and bill so handlers can decide per bill
                    ' whether disabled or checked bills may still be edited.
                    e._TemplateID = TemplateID
                    e._BillID = BillID

                    '增加事件作为参数，以便根据事件参数进行判断
                    objForm = New BillManagerForm
                    ' After this call, e.EditableAfterDisabled and e.EditableAfterCheck1..4 are
                    ' combined with the template flags: editing is blocked only when both the
                    ' handler and the template forbid it.
                    IEventHandler._ConfirmEditableForState(objForm, e)

                    If Not e.EditableAfterDisabled And Not blnEditableAfterDisabled Then
                        ' The state column is optional; a table without FDisabled is never treated
                        ' as disabled.
                        If dr.Table.Columns.IndexOf("FDisabled") >= 0 Then
                            If dr("FDisabled") = 1 Then
                                ' The refusal message joins language texts around the template
                                ' title and the caption of the template's cmdDisable command from
                                ' t_m_command.
                                MsgBox(EasyUser.GetLanguageText("Bill.Component.BillDataWindow.Prompt1", "对不起，当前") & strTitle & _
                                        EasyUser.GetLanguageText("Bill.Component.BillDataWindow.Prompt2", "已") & _
                                        CnnMain.GetSingleValue("Select FCommandText from t_m_command Where FTemplateID='" & Replace(TemplateID, "'", "''") & "' And FCommandName='cmdDisable'") & _
                                        EasyUser.GetLanguageText("Bill.Component.BillDataWindow.Prompt3", "不能修改！"), vbInformation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                                objForm.Dispose()
                                Exit Function
                            End If
                        End If
                    End If

                    '需要判断业务单据是否处于审核或审批状态
                    If Not e.EditableAfterCheck1 And Not blnEditableAfterCheck1 Then
                        ' The check levels form an ElseIf chain, so FCheck2 is examined only if
                        ' level 1 is editable (by handler or template). Likewise FCheck3 and
                        ' FCheck4 only when every earlier level is editable; at most one check
                        ' column is tested.
                        If dr.Table.Columns.IndexOf("FCheck1") >= 0 Then
                            If dr("FCheck1") = 1 Then
                                MsgBox(EasyUser.GetLanguageText("Bill.Component.BillDataWindow.Prompt1", "对不起，当前") & strTitle & _
                                        EasyUser.GetLanguageText("Bill.Component.BillDataWindow.Prompt2", "已") & _
                                        CnnMain.GetSingleValue("Select FCommandText from t_m_command Where FTemplateID='" & Replace(TemplateID, "'", "''") & "' And FCommandName='cmdCheck1'") & _
                                        EasyUser.GetLanguageText("Bill.Component.BillDataWindow.Prompt3", "不能修改！"), vbInformation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                                objForm.Dispose()
                                Exit Function
                            End If
                        End If
                    ElseIf Not e.EditableAfterCheck2 And Not blnEditableAfterCheck2 Then
                        If dr.Table.Columns.IndexOf("FCheck2") >= 0 Then
                            If dr("FCheck2") = 1 Then
                                MsgBox(EasyUser.GetLanguageText("Bill.Component.BillDataWindow.Prompt1", "对不起，当前") & strTitle & _
                                        EasyUser.GetLanguageText("Bill.Component.BillDataWindow.Prompt2", "已") & _
                                        CnnMain.GetSingleValue("Select FCommandText from t_m_command Where FTemplateID='" & Replace(TemplateID, "'", "''") & "' And FCommandName='cmdCheck2'") & _
                                        EasyUser.GetLanguageText("Bill.Component.BillDataWindow.Prompt3", "不能修改！"), vbInformation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                                objForm.Dispose()
                                Exit Function
                            End If
                        End If
                    ElseIf Not e.EditableAfterCheck3 And Not blnEditableAfterCheck3 Then
                        If dr.Table.Columns.IndexOf("FCheck3") >= 0 Then
                            If dr("FCheck3") = 1 Then
                                MsgBox(EasyUser.GetLanguageText("Bill.Component.BillDataWindow.Prompt1", "对不起，当前") & strTitle & _
                                        EasyUser.GetLanguageText("Bill.Component.BillDataWindow.Prompt2", "已") & _
                                        CnnMain.GetSingleValue("Select FCommandText from t_m_command Where FTemplateID='" & Replace(TemplateID, "'", "''") & "' And FCommandName='cmdCheck3'") & _
                                        EasyUser.GetLanguageText("Bill.Component.BillDataWindow.Prompt3", "不能修改！"), vbInformation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                                objForm.Dispose()
                                Exit Function
                            End If
                        End If
                    ElseIf Not e.EditableAfterCheck4 And Not blnEditableAfterCheck4 Then
                        If dr.Table.Columns.IndexOf("FCheck4") >= 0 Then
                            If dr("FCheck4") = 1 Then
                                MsgBox(EasyUser.GetLanguageText("Bill.Component.BillDataWindow.Prompt1", "对不起，当前") & strTitle & _
                                        EasyUser.GetLanguageText("Bill.Component.BillDataWindow.Prompt2", "已") & _
                                        CnnMain.GetSingleValue("Select FCommandText from t_m_command Where FTemplateID='" & Replace(TemplateID, "'", "''") & "' And FCommandName='cmdCheck4'") & _
                                        EasyUser.GetLanguageText("Bill.Component.BillDataWindow.Prompt3", "不能修改！"), vbInformation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                                objForm.Dispose()
                                Exit Function
                            End If
                        End If
                    End If

                    ' A lock on this bill ID in the update table aborts with Nothing; the True
                    ' argument presumably asks the helper to report the lock itself.
                    If EasyUser.IsDataLocked(strUpdateTable, CStr(BillID), True, Nothing, Nothing, Nothing) Then
                        objForm.Dispose()
                        Return Nothing
                    End If

                Catch ex As Exception
                    ' objForm may still be Nothing if the error came from the bill query before
                    ' the form was created.
                    If Not objForm Is Nothing Then objForm.Dispose()
                    MsgBox(ex.Message, MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                    Exit Function
                End Try

        End Select

        ' Add and Brow modes arrive here without a form; Edit reuses the one that was passed to
        ' the event handlers.
        If objForm Is Nothing Then objForm = New BillManagerForm

        ' The splash is shown and repainted at once so it is visible during the blocking template
        ' load; every exit path after this point disposes it.
        Dim genChild As New frmSplash
        genChild.Label1.Text = EasyUser.GetLanguageText("Bill.frmBill.String1", "正在加载界面及数据，请稍等...")
        genChild.Show()
        genChild.Refresh()

        ' These settings are stored before LoadTemplate runs, so template loading and command
        ' setup can read the mode, bill ID and filters.
        objForm.TemplateID = TemplateID
        objForm.RecLocateGrid = RecLocateGrid
        objForm.DataWindow1.TempAttachFilter = TempAttachFilter
        objForm.DataWindow1.FixedAttachFilter = FixedAttachFilter
        objForm.OpenOperateMode = OperateMode
        objForm.OpenShowBillID = BillID

        Try
            objForm.Text = strTitle
            objForm.Width = intWidth
            ' The template height gets 70 extra pixels; for example, a template FHeight of 500
            ' gives a form Height of 570.
            objForm.Height = intHeight + 70
            '以下判断传递参数
            If blnFixedWindow Then
                objForm.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
                objForm.MaximizeBox = False
            End If
            ' Loading the template, applying menu and toolbar language and loading commands are
            ' grouped so that any failure discards the form, the splash and the pending InitParas.
            objForm.DataWindow1.LoadTemplate(TemplateID)

            EasyUser.SetCommandLanguage("Bill.frmBill.Menu", objForm.C1CommandHolder1)
            EasyUser.SetToolBarLanguage("Bill.frmBill.ToolBar", objForm.C1ToolBar1)

            LoadCommand(objForm, TemplateID)
        Catch ex As Exception
            objForm.Dispose()
            objForm = Nothing
            genChild.Dispose()
            genChild = Nothing
            ModFunctionLibs.InitParas = Nothing

            MsgBox("装载模板时出错，错误信息：" & ex.Message, MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Exit Function
        End Try

        ' With no FormBound, a resizable template restores the user's last size and window state
        ' from local settings; fixed templates keep their template size.
        If FormBound Is Nothing Then
            If Not blnFixedWindow Then
                Dim strPara As String = EasyUser.ReadLocalValue("MiriBex-" & TemplateID & "-Form", "")
                If strPara <> "" Then
                    ' The saved value is "width,height"; for example, "1024,780" sets Width 1024
                    ' and Height 780. A missing part gives Val a non-numeric string and so 0.
                    objForm.Width = Val(EasyFc.GetSubString(strPara, ",", 1))
                    objForm.Height = Val(EasyFc.GetSubString(strPara, ",", 2))
                End If
                ' The default 0 corresponds to FormWindowState.Normal when nothing was saved.
                objForm.WindowState = EasyUser.ReadLocalValue("MiriBex-" & TemplateID & "-WindowState", 0)
            End If
        Else
            ' A caller-supplied bound overrides both the template border and the saved size;
            ' FixedSingle also removes the maximize and minimize boxes.
            objForm.FormBorderStyle = FormBorderStyle
            If FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle Then
                objForm.MaximizeBox = False
                objForm.MinimizeBox = False
            End If
            objForm.StartPosition = FormStartPosition.Manual
            ' FormBound is late-bound, so any object exposing Top, Left, Width and Height works.
            ' Manual start position keeps Windows from moving the form.
            objForm.Top = FormBound.Top
            objForm.Left = FormBound.Left
            objForm.Width = FormBound.Width
            objForm.Height = FormBound.Height
        End If

        If Modal = FormShowConstants.vbModeless Then
            ' A Form-typed MdiParent becomes the MDI container; any other MdiParent object is used
            ' as the owner only when the caller gave none.
            If Not MdiParent Is Nothing Then
                If TypeOf MdiParent Is Form Then
                    objForm.MdiParent = MdiParent
                ElseIf Owner Is Nothing Then
                    Owner = MdiParent
                End If
            End If
            If Owner Is Nothing Then
                objForm.Show()
            Else
                objForm.ShowInTaskbar = False
                If TypeOf Owner Is Form Then
                    ' An owning Form keeps the bill window above it, and ShowInTaskbar False keeps
                    ' it off the taskbar.
                    objForm.Show(Owner)
                ElseIf TypeOf Owner Is Easy.Win.Input.Panel Then
                    ' To sit inside a panel the form must stop being top-level, drop any MDI
                    ' parent set above and fill the panel; it is added to the panel's controls
                    ' after Show.
                    objForm.TopLevel = False
                    objForm.MdiParent = Nothing
                    objForm.Dock = DockStyle.Fill
                    objForm.Show()
                    Owner.Controls.Add(objForm)
                Else
                    ' Any other owner is used late-bound as a tab container. The whole status
                    ' strip is hidden when the global status panels exist; otherwise only the
                    ' client, account and user panels are hidden.
                    If Not StatusBarStatePanel Is Nothing Or Not StatusBarHelpPanel Is Nothing Then
                        objForm.StatusStrip1.Visible = False
                    Else
                        objForm.stbClientName.Visible = False
                        objForm.stbAccountName.Visible = False
                        objForm.stbLoginUser.Visible = False
                    End If
                    ' Adding the form itself through TabPages.Add depends on the owner accepting a
                    ' form there; an owner without TabPages fails here at run time, outside any
                    ' Try.
                    Owner.TabPages.Add(objForm)
                End If
            End If

            ' Only the modeless path assigns the return value, so callers can keep the open form.
            ShowBill = objForm
            genChild.Dispose()
            genChild = Nothing

        Else
            genChild.Dispose()
            genChild = Nothing

            ' The dialog blocks until closed, and the form is disposed right after, so the modal
            ' path always yields Nothing.
            objForm.ShowDialog()
            objForm.Dispose()
            objForm = Nothing
        End If
    End Function

End Module
