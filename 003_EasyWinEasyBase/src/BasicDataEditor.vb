''' <summary>
''' A view on one open editor of a basic data item, handed to the event handlers and the command
''' code: the grid editor BasicItemEditorForm, the free-layout BasicItemEditorFreeForm, or any other
''' form that holds a BasicDataWindow. It reads and writes the item's field values by SQL column
''' name (Item, ItemValue), saves and re-reads the record, whatever kind of editor it wraps.
''' </summary>
Public Class BasicDataEditor
    ''' <summary>
    ''' The wrapped editor window.
    ''' </summary>
    Friend _BasicDataEditor As Form

    Public Sub New(ByVal EditorForm As Form)
        _BasicDataEditor = EditorForm
    End Sub

    ''' <summary>
    ''' The editor window.
    ''' </summary>
    Public ReadOnly Property Form() As Form
        Get
            Return _BasicDataEditor
        End Get
    End Property

    ''' <summary>
    ''' The data window of a free-layout editor (or of another form holding one); Nothing for the
    ''' grid editor, which keeps its fields in property grids.
    ''' </summary>
    Public ReadOnly Property BasicDataWindow() As BasicDataWindow
        Get
            If _BasicDataEditor Is Nothing OrElse TypeOf _BasicDataEditor Is BasicItemEditorForm Then Return Nothing
            If TypeOf _BasicDataEditor Is BasicItemEditorFreeForm Then Return CType(_BasicDataEditor, BasicItemEditorFreeForm).DataWindow1
            If TypeOf _BasicDataEditor Is frmBasicItemShow Then Return CType(_BasicDataEditor, frmBasicItemShow).DataWindow1
            If TypeOf _BasicDataEditor Is frmBasicItemBatchModi Then Return Nothing
            Return FindDataWindow(_BasicDataEditor)
        End Get
    End Property

    Private Function FindDataWindow(ByVal Parent As Control) As BasicDataWindow
        For Each c As Control In Parent.Controls
            If TypeOf c Is BasicDataWindow Then Return CType(c, BasicDataWindow)
            Dim dw As BasicDataWindow = FindDataWindow(c)
            If Not dw Is Nothing Then Return dw
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Finds the property grid row of a field in the grid editor; Grid is Nothing when the field
    ''' is not on any grid tab.
    ''' </summary>
    Private Function FindGridRow(ByVal FieldName As String, ByRef Grid As EasyGrid) As Integer
        Dim frm As BasicItemEditorForm = CType(_BasicDataEditor, BasicItemEditorForm)
        Dim r As Integer
        For i As Integer = 0 To frm.PropPage.TabPages.Count - 1
            If TypeOf frm.PropPage.TabPages(i).Tag Is EasyGrid Then
                Grid = CType(frm.PropPage.TabPages(i).Tag, EasyGrid)
                r = Grid.FindRow(FieldName, 0, "SQLColumnName", False, True, False)
                If r >= 0 Then Return r
            End If
        Next
        Grid = Nothing
        Return -1
    End Function

    ''' <summary>
    ''' The image tab of a field in the grid editor, or Nothing.
    ''' </summary>
    Private Function FindImage(ByVal FieldName As String) As Easy.Win.Input.EasyImage
        Dim frm As BasicItemEditorForm = CType(_BasicDataEditor, BasicItemEditorForm)
        For i As Integer = 0 To frm.PropPage.TabPages.Count - 1
            If TypeOf frm.PropPage.TabPages(i).Tag Is Easy.Win.Input.EasyImage Then
                If LCase(CType(frm.PropPage.TabPages(i).Tag, Easy.Win.Input.EasyImage).DB_FieldName) = LCase(FieldName) Then
                    Return CType(frm.PropPage.TabPages(i).Tag, Easy.Win.Input.EasyImage)
                End If
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Whether the editor shows the field.
    ''' </summary>
    Public Function ItemExist(ByVal FieldName As String) As Boolean
        If TypeOf _BasicDataEditor Is BasicItemEditorForm Then
            Dim Grid As EasyGrid
            Return FindGridRow(FieldName, Grid) >= 0 OrElse Not FindImage(FieldName) Is Nothing
        End If
        If TypeOf _BasicDataEditor Is frmBasicItemBatchModi Then
            Return Val(CnnMain.GetSingleValue("Select count(*) from t_ItemPropDesc Where FItemClassID='" & EasyFC.SQLEncode(CType(_BasicDataEditor, frmBasicItemBatchModi).ItemClassID) & "' And FSQLColumnName='" & EasyFC.SQLEncode(FieldName) & "'") & "") > 0
        End If
        Dim dw As BasicDataWindow = Me.BasicDataWindow
        If dw Is Nothing Then Return False
        Return Not dw.BaseItemEditor(FieldName) Is Nothing
    End Function

    ''' <summary>
    ''' The value of a field as it is saved. ModBase.GetItemValue and SetItemValue do the work for
    ''' the editor windows of this library; any other form is read through its data window.
    ''' </summary>
    Default Public Property Item(ByVal FieldName As String) As Object
        Get
            If IsLibraryEditor() Then Return ModBase.GetItemValue(_BasicDataEditor, FieldName)
            Dim dw As BasicDataWindow = Me.BasicDataWindow
            If dw Is Nothing Then Return Nothing
            Return dw.BaseItemValue(FieldName)
        End Get
        Set(ByVal Value As Object)
            If IsLibraryEditor() Then
                ModBase.SetItemValue(_BasicDataEditor, FieldName, Value)
                Exit Property
            End If
            Dim dw As BasicDataWindow = Me.BasicDataWindow
            If Not dw Is Nothing Then dw.BaseItemValue(FieldName) = Value
        End Set
    End Property

    Private Function IsLibraryEditor() As Boolean
        Return TypeOf _BasicDataEditor Is BasicItemEditorForm OrElse TypeOf _BasicDataEditor Is BasicItemEditorFreeForm _
            OrElse TypeOf _BasicDataEditor Is frmBasicItemShow OrElse TypeOf _BasicDataEditor Is frmBasicItemBatchModi
    End Function

    ''' <summary>
    ''' The same as Item.
    ''' </summary>
    Public Property ItemValue(ByVal FieldName As String) As Object
        Get
            Return Item(FieldName)
        End Get
        Set(ByVal Value As Object)
            Item(FieldName) = Value
        End Set
    End Property

    ''' <summary>
    ''' Whether the record shown is stored and has no unsaved changes.
    ''' </summary>
    Public ReadOnly Property DataIsSaved() As Boolean
        Get
            If TypeOf _BasicDataEditor Is BasicItemEditorForm Then
                With CType(_BasicDataEditor, BasicItemEditorForm)
                    Return .ItemID > 0 AndAlso Not .cmdSave.Enabled
                End With
            ElseIf TypeOf _BasicDataEditor Is BasicItemEditorFreeForm Then
                With CType(_BasicDataEditor, BasicItemEditorFreeForm)
                    Return Val(.DataWindow1.CurDataID & "") > 0 AndAlso Not .cmdSave.Enabled
                End With
            ElseIf TypeOf _BasicDataEditor Is frmBasicItemBatchModi Then
                ' The batch window writes each value to the database at once.
                Return True
            End If
            Dim dw As BasicDataWindow = Me.BasicDataWindow
            If dw Is Nothing Then Return False
            Return Val(dw.CurDataID & "") > 0 AndAlso dw.OperateMode <> Easy.Win.MiriBex.OperateModeEnum.Add
        End Get
    End Property

    ''' <summary>
    ''' Saves the record shown, as the editor's save command does.
    ''' </summary>
    Public Sub Save()
        If TypeOf _BasicDataEditor Is BasicItemEditorForm Then
            CType(_BasicDataEditor, BasicItemEditorForm).SaveData()
        ElseIf TypeOf _BasicDataEditor Is BasicItemEditorFreeForm Then
            With CType(_BasicDataEditor, BasicItemEditorFreeForm)
                If .DataWindow1.Save Then
                    .cmdSave.Enabled = False
                    .DataWindow1.Edit(True)
                End If
            End With
        Else
            Dim dw As BasicDataWindow = Me.BasicDataWindow
            If Not dw Is Nothing Then dw.Save()
        End If
    End Sub

    ''' <summary>
    ''' Reads the record shown again from the database.
    ''' </summary>
    Public Sub RefreshData()
        If TypeOf _BasicDataEditor Is BasicItemEditorForm Then
            With CType(_BasicDataEditor, BasicItemEditorForm)
                If .ItemID > 0 Then .ReadData(.ItemID)
            End With
        Else
            Dim dw As BasicDataWindow = Me.BasicDataWindow
            If Not dw Is Nothing Then dw.RefreshData()
        End If
    End Sub
End Class
