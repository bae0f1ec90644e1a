' Exposes template, data and grid-row commands on the data window, mostly by handing itself to
' ModDW. LoadTemplate applies a template, raises AfterLoadTemplate, then records the page size and
' each control's position and size into parallel arrays. Delete asks for confirmation, deletes,
' then moves to a neighbouring record or clears the form. Each grid command that takes no grid
' looks up the active grid through ModDW.GetActiveGrid and returns False when there is none; its
' overload acts on a grid the caller supplies.
Imports System.ComponentModel
Imports Easy.Win.Input
Imports System.ComponentModel.Design
Imports System.ComponentModel.Design.Serialization

Partial Public Class DataWindow
    Inherits System.Windows.Forms.UserControl

    Public Sub LoadTemplate(ByVal TemplateID As String)
        '装入样式
        ModDW.LoadTemplate(Me, TemplateID)
        RaiseEvent AfterLoadTemplate(Me, New EventArgs)

        ' The snapshot is taken after AfterLoadTemplate handlers run, so any layout changes they
        ' make are captured.
        nFormHeight = Me.Page.Height
        nFormWidth = Me.Page.Width
        ' ControlsX is read from index 1 while the arrays start at 0. With 3 controls the upper
        ' bound is 2, and items 1 to 3 fill slots 0 to 2. With no controls the bound is -1, so the
        ' arrays are empty and the loop does not run.
        nNumOfControls = Me.ControlsX.Count - 1
        ReDim nTop(nNumOfControls)
        ReDim nLeft(nNumOfControls)
        ReDim nHeight(nNumOfControls)
        ReDim nWidth(nNumOfControls)
        For i As Integer = 0 To nNumOfControls
            nTop(i) = Me.ControlsX.Item(i + 1).Top
            nLeft(i) = Me.ControlsX.Item(i + 1).Left
            nHeight(i) = Me.ControlsX.Item(i + 1).Height
            nWidth(i) = Me.ControlsX.Item(i + 1).Width
        Next

    End Sub

    Public Sub ClearTemplate()
        Me.Page.Controls.Clear()
    End Sub
    Public Sub ClearData()
        ModDW.ClearData(Me)
    End Sub

    Public Function Delete(Optional ByVal Prompt As Boolean = True) As Boolean
        ' The check compares connection objects by reference. Any account connection other than
        ' CnnMain is treated as history, and the method returns False before asking anything.
        If Not CnnAccount Is CnnMain Then
            MsgBox(EasyUser.GetLanguageText("HisAccountPrompt", "当前帐套是历史帐套，不能修改数据！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Return False
        End If
        ' This confirmation is always shown. Prompt only goes to ModDW.Delete. A No answer or a
        ' failed delete leaves the function returning False.
        If MsgBox(EasyUser.GetLanguageText("Bill.Component.DataWindow.StringFolder.Prompt1", "确定删除当前") & TemplateName & "？", MsgBoxStyle.Question + MsgBoxStyle.YesNo, EasyUser.GetLanguageText("MsgBoxTitle", "提示")) = MsgBoxResult.Yes Then
            RefreshData()
            If ModDW.Delete(Me, Prompt) Then
                Dim LastID As Integer
                ' After a delete, the next record is tried first and then the last one. An ID of 0
                ' means no record was found.
                LastID = GetDataID(DirectionEnum.Next, Nothing, False)
                If LastID = 0 Then LastID = GetDataID(DirectionEnum.End, Nothing, False)
                ' With no records left, the current ID is reset to 0, the fields are cleared and
                ' the form switches to browse mode.
                If LastID = 0 Then
                    m_CurDataID = 0
                    ModDW.ClearData(Me)
                    ModDW.SetVisible(Me, OperateModeEnum.Brow)
                Else
                    MoveToRecord(LastID)
                End If
                Return True
            End If
        End If
    End Function

    Public Function GridAddRow() As Boolean
        Dim Grid As EasyGrid
        Grid = ModDW.GetActiveGrid(Me, Me, True)
        If Not Grid Is Nothing Then
            Return ModDW.GridAddRow(Me, Grid)
        End If
    End Function
    Public Function GridAddRow(ByVal Grid As EasyGrid) As Boolean
        Return ModDW.GridAddRow(Me, Grid)
    End Function
    Public Function GridInsertRow() As Boolean
        Dim Grid As EasyGrid
        Grid = ModDW.GetActiveGrid(Me, Me, True)
        If Not Grid Is Nothing Then
            Return ModDW.GridInsertRow(Me, Grid)
        End If
    End Function
    Public Function GridInsertRow(ByVal Grid As EasyGrid) As Boolean
        Return ModDW.GridInsertRow(Me, Grid)
    End Function
    Public Function GridDeleteRow() As Boolean
        Dim Grid As EasyGrid
        Grid = ModDW.GetActiveGrid(Me, Me, True)
        If Not Grid Is Nothing Then
            Return ModDW.GridDeleteRow(Me, Grid)
        End If
    End Function
    Public Function GridDeleteRow(ByVal Grid As EasyGrid) As Boolean
        Return ModDW.GridDeleteRow(Me, Grid)
    End Function
    Public Function GridMoveRowUp() As Boolean
        Dim Grid As EasyGrid
        Grid = ModDW.GetActiveGrid(Me, Me, True)
        If Not Grid Is Nothing Then
            Return ModDW.GridMoveRowUp(Me, Grid)
        End If
    End Function
    Public Function GridMoveRowUp(ByVal Grid As EasyGrid) As Boolean
        Return ModDW.GridMoveRowUp(Me, Grid)
    End Function
    Public Function GridMoveRowDown() As Boolean
        Dim Grid As EasyGrid
        Grid = ModDW.GetActiveGrid(Me, Me, True)
        If Not Grid Is Nothing Then
            Return ModDW.GridMoveRowDown(Me, Grid)
        End If
    End Function
    Public Function GridMoveRowDown(ByVal Grid As EasyGrid) As Boolean
        Return ModDW.GridMoveRowDown(Me, Grid)
    End Function
    Public Function GridClearRows() As Boolean
        Dim Grid As EasyGrid
        Grid = ModDW.GetActiveGrid(Me, Me, True)
        If Not Grid Is Nothing Then
            Return ModDW.GridClearRows(Me, Grid)
        End If
    End Function
    Public Function GridClearRows(ByVal Grid As EasyGrid) As Boolean
        Return ModDW.GridClearRows(Me, Grid)
    End Function
    Public Sub GridCopyRow(ByVal Grid As EasyGrid)
        ModDW.GridCopyRow(Grid)
    End Sub
    Public Sub GridPasteRow(ByVal Grid As EasyGrid)
        ' This overload always raises item-changed events while pasting.
        ModDW.GridPasteRow(Me, Grid, True)
    End Sub
    Public Sub GridPasteRow(ByVal Grid As EasyGrid, ByVal RaiseItemChanged As Boolean)
        ModDW.GridPasteRow(Me, Grid, RaiseItemChanged)
    End Sub

End Class
