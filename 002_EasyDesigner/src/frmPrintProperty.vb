' Lists the components of the designer page in a combo box and keeps a parallel array of the
' matching objects, so that combo item i always refers to objs(i). ReadObjectList rebuilds both
' together: the page comes first, then the controls grouped by type, with each grid's columns
' placed right after their grid. It ends by calling LocateToObject, which selects the combo entry
' for a given object and falls back to the page entry.
#Region " 引用命名空间...................................................................... "

Imports System.Math
Imports System.ComponentModel

Imports Easy.Win.Input
Imports Easy.Win.EasyCommand
Imports System.Runtime.InteropServices

#End Region
Partial Public Class frmPrintProperty
    Inherits System.Windows.Forms.Form

#Region " 窗体变量......................................................................... "

    Public DesignerForm As frmPrintDesigner
    ''' <summary>
    ''' Parallel to Combo_Obj.Items: index 0 holds DesignerForm, and every later slot holds the
    ''' control or grid column shown at the same combo index.
    ''' </summary>
    Public objs() As Object
    Public WithEvents PropGrid As C1.Win.C1FlexGrid.C1FlexGrid
    Public WithEvents Combo_Obj As System.Windows.Forms.ComboBox

#End Region

#Region " 常用方法......................................................................... "

    ''' <summary> 读取打印的组件列表 </summary>
    ''' <param name="mainSelObj">默认要选中的组件</param>
    Public Sub ReadObjectList(Optional ByVal mainSelObj As Object = Nothing)

        Me.PropGrid.FinishEditing() '装载数据前完成所有编辑，以免影响之后的属性设置

        With Me.Combo_Obj
            ' With no object passed, the object behind the current selection is kept so that the
            ' same entry is selected again after the rebuild.
            If mainSelObj Is Nothing AndAlso .Items.Count > 0 Then mainSelObj = Me.objs(.SelectedIndex)
            .Items.Clear()
            .Items.Add("页面")
            ' Resets the array to a single slot for the page, matching the "页面" item just added at
            ' index 0.
            ReDim Me.objs(0)
            Me.objs(0) = Me.DesignerForm
            ' The collection is scanned once per type, so entries come out grouped in a fixed
            ' order: labels, text boxes, check boxes, radio buttons, grids, images, lines,
            ' barcodes, 2D barcodes, panels. Types are matched by exact class name, so any other
            ' type is left out.
            Dim Cs As Collection = ModDesign.GetControls(Me.DesignerForm.Page), i As Integer
            For Each c As Object In Cs
                If c.GetType().Name = "EasyLabel" Then
                    .Items.Add("标签" & IIf(c.name <> "", "<" & c.name & ">", "") & " " & c.Text)
                    ' Grows the array by one slot: length 3 becomes ReDim (3), which gives length
                    ' 4. The new last slot receives c, keeping array and combo indexes aligned.
                    ReDim Preserve Me.objs(Me.objs.Length)
                    Me.objs(Me.objs.Length - 1) = c
                End If
            Next
            For Each c As Object In Cs
                If c.GetType().Name = "EasyTextBox" Then
                    ' The caption uses the bound field in square brackets if there is one,
                    ' otherwise the name in angle brackets, otherwise nothing, followed by
                    ' LabelText.
                    .Items.Add("文本框" & IIf(c.DB_FieldName <> "", "[" & c.DB_FieldName & "]", IIf(c.name <> "", "<" & c.name & ">", "")) & " " & c.LabelText)
                    ReDim Preserve Me.objs(Me.objs.Length)
                    Me.objs(Me.objs.Length - 1) = c
                End If
            Next
            For Each c As Object In Cs
                If c.GetType().Name = "EasyCheckBox" Then
                    .Items.Add("复选框" & IIf(c.DB_FieldName <> "", "[" & c.DB_FieldName & "]", IIf(c.name <> "", "<" & c.name & ">", "")) & " " & c.LabelText)
                    ReDim Preserve Me.objs(Me.objs.Length)
                    Me.objs(Me.objs.Length - 1) = c
                End If
            Next
            For Each c As Object In Cs
                If c.GetType().Name = "EasyRadioButton" Then
                    .Items.Add("单选钮" & IIf(c.DB_FieldName <> "", "[" & c.DB_FieldName & "]", IIf(c.name <> "", "<" & c.name & ">", "")) & " " & c.LabelText)
                    ReDim Preserve Me.objs(Me.objs.Length)
                    Me.objs(Me.objs.Length - 1) = c
                End If
            Next
            For Each c As Object In Cs
                If c.GetType().Name = "EasyGrid" Then
                    .Items.Add("表格" & IIf(c.UpdateTableName <> "", "[" & c.UpdateTableName & "]", IIf(c.name <> "", "<" & c.name & ">", "")))
                    ReDim Preserve Me.objs(Me.objs.Length)
                    Me.objs(Me.objs.Length - 1) = c
                    ' Columns are numbered from 1 for display while Cols is indexed from 0, and
                    ' each column gets its own objs slot.
                    For i = 0 To c.Cols.Count - 1
                        .Items.Add("  列" & i + 1 & IIf(c.Cols(i).FieldName <> "", "[" & c.cols(i).FieldName & "]", IIf(c.cols(i).name <> "", "<" & c.Cols(i).name & ">", "")))
                        ReDim Preserve Me.objs(Me.objs.Length)
                        Me.objs(Me.objs.Length - 1) = c.cols(i)
                    Next
                End If
            Next
            For Each c As Object In Cs
                If c.GetType().Name = "EasyImage" Then
                    .Items.Add("图片" & IIf(c.DB_FieldName <> "", "[" & c.DB_FieldName & "]", IIf(c.name <> "", "<" & c.name & ">", "")))
                    ReDim Preserve Me.objs(Me.objs.Length)
                    Me.objs(Me.objs.Length - 1) = c
                End If
            Next
            For Each c As Object In Cs
                If c.GetType().Name = "Line" Then
                    .Items.Add("线条" & IIf(c.name <> "", "<" & c.name & ">", ""))
                    ReDim Preserve Me.objs(Me.objs.Length)
                    Me.objs(Me.objs.Length - 1) = c
                End If
            Next
            For Each c As Object In Cs
                If c.GetType().Name = "BarCode" Then
                    .Items.Add("一维码" & IIf(c.name <> "", "<" & c.name & ">", ""))
                    ReDim Preserve Me.objs(Me.objs.Length)
                    Me.objs(Me.objs.Length - 1) = c
                End If
            Next
            For Each c As Object In Cs
                If c.GetType().Name = "BarCode2" Then
                    .Items.Add("二维码" & IIf(c.name <> "", "<" & c.name & ">", ""))
                    ReDim Preserve Me.objs(Me.objs.Length)
                    Me.objs(Me.objs.Length - 1) = c
                End If
            Next
            For Each c As Object In Cs
                If c.GetType().Name = "Panel" Then
                    .Items.Add("打印容器<" & c.name & ">")
                    ReDim Preserve Me.objs(Me.objs.Length)
                    Me.objs(Me.objs.Length - 1) = c
                End If
            Next

        End With

        ' Restores the selection chosen at the top. An object that is no longer listed falls back
        ' to the page.
        Me.LocateToObject(mainSelObj)

    End Sub


#End Region

#Region " 窗体事件......................................................................... "

#End Region

    ''' <summary>
    ''' Linear search with Object.Equals over objs. Nothing or an object that is not found selects
    ''' index 0, the page.
    ''' </summary>
    Public Sub LocateToObject(ByVal obj As Object)
        ' Tag holds "locate" while SelectedIndex is set from code and is returned to an empty
        ' string on every exit path.
        Me.Combo_Obj.Tag = "locate"
        Me.PropGrid.FinishEditing() '切换组件前完成所有编辑，以免影响之后的属性设置

        If obj Is Nothing Then
            Me.Combo_Obj.SelectedIndex = 0
        Else
            Dim i As Integer
            For i = 0 To Me.objs.Length - 1
                If Object.Equals(Me.objs(i), obj) Then
                    Me.Combo_Obj.SelectedIndex = i
                    ' Cleared here because the Return below skips the reset at the end of the
                    ' method.
                    Me.Combo_Obj.Tag = ""
                    Return
                End If
            Next
            Me.Combo_Obj.SelectedIndex = 0
        End If
        Me.Combo_Obj.Tag = ""
    End Sub

End Class
