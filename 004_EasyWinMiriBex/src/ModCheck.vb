' Asks the user for an approval comment at a given check level, using either a template-based
' dialog or a plain text dialog depending on the level's configuration.
Option Strict Off
Option Explicit On 
Imports System.Windows.Forms
Imports Easy.Win.EasyBase
Imports Easy.Win.EasyReport
Imports Easy.Win.EasyWhere

Partial Module ModCheck
	
	Private Function GetCheckComment(ByVal Form As BillManagerForm, ByVal Level As Integer, ByRef IsReturn As Boolean, ByRef CheckComment As String) As Boolean
        Dim strTempl As String
        ' The template ID is embedded with its quotes doubled, and the level is added as a number.
        strTempl = CStr(ModMain.CnnMain.GetSingleValue("Select FChkCmtBasicTable from t_m_chkexpand Where FTemplateID='" & Replace(Form.TemplateID, "'", "''") & "' And FLevel=" & Level))
        ' "TemplateID:" is 11 characters, so Mid from 12 yields the rest, e.g. "TemplateID:ABC"
        ' gives "ABC".
        If Left(strTempl, 11) = "TemplateID:" Then
            '基于单据用特殊的审核意见窗体
            Dim curRow As DataRow
            Dim tmpFm As New frmCheckCommentTemplate
            curRow = ModMain.CnnMain.GetSingleRow("Select FWidth,FHeight from t_m_form Where FTemplateID='" & Replace(Mid(strTempl, 12), "'", "''") & "'")

            tmpFm.Width = CInt(curRow.Item("FWidth"))
            tmpFm.Height = CInt(curRow.Item("FHeight"))
            tmpFm.TemplateID = Form.TemplateID
            tmpFm.BillID = CInt(Form.DataWindow1.CurDataID)
            tmpFm.Level = Level
            ' The template dialog never sets CheckComment; only No sets IsReturn, and Cancel
            ' returns False.
            Select Case tmpFm.ShowDialog()
                Case DialogResult.OK
                Case DialogResult.No
                    IsReturn = True
                Case DialogResult.Cancel
                    tmpFm.Dispose()
                    tmpFm = Nothing
                    Return False
            End Select
            tmpFm.Dispose()
            tmpFm = Nothing
        Else
            Dim frmCheckCmt As New frmCheckComment
            frmCheckCmt.TemplateID = Form.TemplateID
            frmCheckCmt.Level = Level
            ' Prefills with the bill's comment field for this level, e.g. level 2 reads
            ' FCheckComment2.
            frmCheckCmt.txtComment.Text = CStr(Form.DataWindow1.BaseItemValue("FCheckComment" & Level))

            Select Case frmCheckCmt.ShowDialog()
                Case DialogResult.OK
                    CheckComment = frmCheckCmt.txtComment.Text
                ' No keeps the typed comment and also sets IsReturn.
                Case DialogResult.No
                    CheckComment = frmCheckCmt.txtComment.Text
                    IsReturn = True
                Case DialogResult.Cancel
                    frmCheckCmt.Dispose()
                    frmCheckCmt = Nothing
                    Return False
            End Select
            frmCheckCmt.Dispose()
            frmCheckCmt = Nothing
        End If
        ' True lets the caller continue; any dialog result other than Cancel reaches here.
        Return True
	End Function

End Module
