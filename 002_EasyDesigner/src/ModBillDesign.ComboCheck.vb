' Validates the designer's settings for drop-down combo boxes before a bill layout is used.
' GetValidationSQL turns a validation statement into a test query by putting 0 in place of its
' first "@". ChkPropOk checks that the input, source and display fields appear among the combo's
' query columns, and asks the user whether to ignore each mismatch. Base_MustJoin decides whether
' a combo's field needs extra handling, based on the other combos on the page, its own field
' settings and its column filters.
Option Strict Off
Option Explicit On

Imports Microsoft.Office.Interop
Imports System.Data.SqlClient
Imports Easy.Win.Input
Imports Easy.Win.FC
Imports Easy.Win.EasyReport
Imports Easy.Win.EasyPrint
Imports Easy.Win.MiriBex

Partial Module ModBillDesign

    ''' <summary>
    ''' Only the first "@" is replaced, so "id=@" gives "id=0". A blank statement falls through and
    ''' returns Nothing without a message.
    ''' </summary>
    Private Function GetValidationSQL(ByVal ValidationString As String, ByVal ObjName As String) As String
        Dim firstPos As Single
        If Trim(ValidationString) <> "" Then
            firstPos = InStr(1, ValidationString, "@")
            If firstPos = 0 Then
                MsgBox(ObjName & "的校验语句中缺少入参符号‘@’", MsgBoxStyle.Information)
                Return Nothing
            End If
            Return Left(ValidationString, firstPos - 1) & "0" & Mid(ValidationString, firstPos + 1)
        End If
    End Function

    ''' <summary>
    ''' Returns 1 if all checks pass or none apply, -1 if the user chooses to ignore a mismatch, and
    ''' 0 if the user declines; DefaultButton2 makes No the default. The first failing check returns
    ''' at once, so later checks are skipped.
    ''' </summary>
    Private Function ChkPropOk(ByVal Obj As EasyComboBox) As Integer
        Dim blnTitleExist As Boolean
        Dim i As Integer
        If Obj.DB_FieldName <> "" AndAlso Obj.Cols.Count > 0 Then
            ' Combos whose attach filter starts with "list:" skip the input and source field
            ' checks.
            If Left(LCase(Obj.DB_AttachFilter), 5) <> "list:" Then
                ' Or binds tighter than OrElse, so when IndexOf returns -1 the Cols(...) lookup is
                ' short-circuited and never indexes -1.
                If Trim(Obj.TextField) = "" _
                    Or Obj.Cols.IndexOf(Obj.TextField, False) = -1 _
                    OrElse Obj.Cols(Obj.Cols.IndexOf(Obj.TextField, False)).Query = False Then
                    If MsgBox("对象(" & IIf(Trim(Obj.LabelText) <> "", Obj.LabelText, IIf(Obj.DB_Descript <> "", Obj.DB_Descript, Obj.DB_FieldName)) & ")指定的输入字段不在下拉列表输出列中，是否忽略？", MsgBoxStyle.Exclamation Or MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, "提示") = MsgBoxResult.Yes Then
                        Return -1
                    Else
                        Return 0
                    End If
                End If
            End If
            If Left(LCase(Obj.DB_AttachFilter), 5) <> "list:" Then
                If Trim(Obj.DB_SrcField) = "" _
                    Or Obj.Cols.IndexOf(Obj.DB_SrcField, False) = -1 _
                    OrElse Obj.Cols(Obj.Cols.IndexOf(Obj.DB_SrcField, False)).Query = False Then
                    If MsgBox("对象(" & IIf(Trim(Obj.LabelText) <> "", Obj.LabelText, IIf(Obj.DB_Descript <> "", Obj.DB_Descript, Obj.DB_FieldName)) & ")指定的数据来源字段不在下拉输出列表中，是否忽略？", MsgBoxStyle.Exclamation Or MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, "提示") = MsgBoxResult.Yes Then
                        Return -1
                    Else
                        Return 0
                    End If
                End If
            End If
            If Trim(Obj.DB_DisplayField) <> "" Then
                For i = 0 To Obj.Cols.Count - 1
                    ' The display field is matched against column aliases, trimmed and
                    ' case-insensitive, and the column must also be queried.
                    If (LCase(Trim(Obj.Cols(i).Alias)) = LCase(Trim(Obj.DB_DisplayField))) And Obj.Cols(i).Query = True Then
                        blnTitleExist = True
                        Exit For
                    End If
                Next i
                If blnTitleExist = False Then
                    If MsgBox("对象(" & IIf(Trim(Obj.LabelText) <> "", Obj.LabelText, IIf(Obj.DB_Descript <> "", Obj.DB_Descript, Obj.DB_FieldName)) & ")指定的表格列表显示字段不在下拉输出列表或别名中，是否忽略？", MsgBoxStyle.Exclamation Or MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, "提示") = MsgBoxResult.Yes Then
                        Return -1
                    Else
                        Return 0
                    End If
                End If
            End If
        End If
        Return 1
    End Function

    Private Function Base_MustJoin(ByVal Form As frmBillDesigner, ByVal cmbObj As EasyComboBox) As Boolean
        For Each tmpctl As Object In GetControls(Form.Page)
            If TypeOf tmpctl Is EasyComboBox AndAlso tmpctl IsNot cmbObj Then
                ' Late-bound access: tmpctl is typed Object, so these member calls rely on Option
                ' Strict Off.
                If Not tmpctl.DB_Update AndAlso LCase(tmpctl.DB_SelActiveByField) = LCase(cmbObj.DB_FieldName) Then Return True
            End If
        Next
        ' AndAlso binds tighter than OrElse, so a Format is compared only when it is non-empty.
        If LCase(cmbObj.DB_SrcField) <> LCase(cmbObj.TextField) OrElse cmbObj.Format <> "" AndAlso LCase(cmbObj.DB_SrcField) <> LCase(cmbObj.Format) Then Return True
        For i As Integer = 0 To cmbObj.Cols.Count - 1
            If cmbObj.Cols(i).Filter Then Return True
        Next
    End Function

End Module
