' Holds the designer-side state of a menu command button and a partial layer property form.
' Setting ActiveCommandID splits the ID into a type and a key, looks up a default label in the
' database for most types, and then refreshes the visible Text. UserText, ShowLabel and
' ActiveCommandID share one rule for Text: hidden when ShowLabel is False, else the user text,
' else the looked-up label. The property form applies anchor or dock choices and image clearing to
' every selected designer object, recording an undo step before each change.
Imports Easy.Win.EasyBase
Imports System.ComponentModel
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Input
Partial Public Class MenuCommandAction

#Region " Windows 窗体设计器生成的代码 "

    Public Sub New()
        MyBase.New()

        'Windows 窗体设计器要求的调用。
        InitializeComponent()

    End Sub

#End Region

    ''' <summary>
    ''' Default anchor value stored with the control; the property form overwrites it with the
    ''' chosen direction code.
    ''' </summary>
    Public DB_Anchor As Integer = 5
    Public DB_Tag As String

    ''' <summary>
    ''' Expected in the form "Type:Key", with an empty type for the built-in commands, such as
    ''' ":UserMgr".
    ''' </summary>
    Private m_ActiveCommandID As String

    Private m_StoreFileData() As Byte
    Private m_ActiveStoreFileData() As Byte

    ''' <summary>
    ''' Refreshed only by the ActiveCommandID setter; UserText and ShowLabel read it to fall back
    ''' when no user text is set.
    ''' </summary>
    Private m_ActiveCommandText As String '激活编码对应的缺省标签

    Private m_UserText As String
    Private m_ShowLabel As Boolean = True
    Private m_ActiveStyle As MenuCommandAction.ActiveStyleEnum
    Enum ActiveStyleEnum As Integer
        MoveUp = 0 '有体现上移效果
        Fixed = 1 '无体现上移效果
    End Enum
  
    Private m_ActiveImage As System.Drawing.Image '激活图片
    Private m_ActiveBackColor As System.Drawing.Color  '激活背景色
    Private m_ActiveForeColor As System.Drawing.Color  '激活前景色
    Private m_ActiveFont As System.Drawing.Font
    Public Property StoreFileData() As Byte()
        Get
            Return m_StoreFileData
        End Get
        Set(Value As Byte())
            m_StoreFileData = Value
        End Set
    End Property

    ''' <summary>
    ''' 激活后的ImageData
    ''' </summary>
    Public Property ActiveStoreFileData() As Byte()
        Get
            Return m_ActiveStoreFileData
        End Get
        Set(Value As Byte())
            m_ActiveStoreFileData = Value
        End Set
    End Property



    ''' <summary>
    ''' 激活时的编码ID
    ''' </summary>
    Public Property ActiveCommandID() As String
        Get
            Return m_ActiveCommandID
        End Get
        Set(Value As String)
            m_ActiveCommandID = Value
            Dim CommandType, CommandID As String
            ' An empty ID clears the default label, so Text also becomes empty below unless user
            ' text is set.
            If m_ActiveCommandID = "" Then
                m_ActiveCommandText = ""
            Else
                ' Worked example: for "Basic:t_Item", InStr gives 6, so the key is "t_Item" and
                ' the type is "Basic"; for ":UserMgr", InStr gives 1, so the type is "" and the
                ' key is "UserMgr".
                CommandID = Mid(m_ActiveCommandID, InStr(m_ActiveCommandID, ":") + 1)
                CommandType = Strings.Left(m_ActiveCommandID, InStr(m_ActiveCommandID, ":") - 1)
                ' Doubling single quotes keeps the key a single SQL string literal, so "a'b" is
                ' sent as 'a''b'.
                Dim SqlCommandID As String = Replace(CommandID, "'", "''")
                ' An empty type selects a built-in command with a fixed label; a key not listed
                ' here leaves the previous label unchanged.
                If CommandType = "" Then
                    Select Case CommandID
                        Case "UserMgr"
                            m_ActiveCommandText = "操作用户及权限设置"
                        Case "UserEntrustMgr"
                            m_ActiveCommandText = "用户委托管理"
                        Case "AccountMgr"
                            m_ActiveCommandText = "帐套管理"
                        Case "CodeFormatSet"
                            m_ActiveCommandText = "编码格式管理"
                        Case "BasicSet"
                            m_ActiveCommandText = "所有基础资料"
                    End Select
                ElseIf CommandType = "Basic" Then
                    m_ActiveCommandText = Cnn.GetSingleValue("Select FName from t_ItemClass Where FSQLTableName='" & SqlCommandID & "'")
                ElseIf CommandType = "Ass" Then
                    m_ActiveCommandText = Cnn.GetSingleValue("Select FName from t_SubMesType Where FTypeID='" & SqlCommandID & "'")
                ElseIf CommandType = "Template" Then '编辑界面模板
                    m_ActiveCommandText = Cnn.GetSingleValue("Select FTemplateName from t_m_form Where FTemplateID='" & SqlCommandID & "' And FClass=0")
                ElseIf CommandType = "Template-List" Then '列表界面模板
                    m_ActiveCommandText = Cnn.GetSingleValue("Select FTemplateName from t_m_form Where FTemplateID='" & SqlCommandID & "' And FClass=0")
                ElseIf CommandType = "UDFBill" Then
                    m_ActiveCommandText = Cnn.GetSingleValue("Select FTemplateName from t_m_form Where FTemplateID='" & SqlCommandID & "' And FClass=-1")
                ElseIf CommandType = "Report" OrElse CommandType = "UDFReport" Then
                    m_ActiveCommandText = Cnn.GetSingleValue("Select FReportName from t_r_main Where FReportID='" & SqlCommandID & "'")
                ElseIf CommandType = "UDF" Then
                    m_ActiveCommandText = Cnn.GetSingleValue("Select FCommandText from t_menu_tvw_udf_command Where FCommandName='" & SqlCommandID & "'")
                ElseIf CommandType = "FilterExpand" Then
                    m_ActiveCommandText = Cnn.GetSingleValue("Select FProjName from t_filterexpand Where FProjID='" & SqlCommandID & "'")
                ElseIf CommandType = "Layer" Then
                    m_ActiveCommandText = Cnn.GetSingleValue("Select FLayerName from t_menu_nvg_layer Where FLayerID='" & SqlCommandID & "'")
                End If
            End If
            ' Only the looked-up label is pushed to Text, and only when no user text overrides it
            ' and labels are shown.
            If m_UserText = "" And m_ShowLabel Then
                Me.Text = m_ActiveCommandText
            End If
        End Set
    End Property

    ''' <summary>
    ''' 激活时的编码对应的缺省标签
    ''' </summary>
    Public ReadOnly Property ActiveCommandText() As String
        Get
            Return m_ActiveCommandText
        End Get
    End Property
    ''' <summary>
    ''' 用户自定义的标签
    ''' </summary>
    Public Property UserText() As String
        Get
            UserText = m_UserText
        End Get
        Set(ByVal Value As String)
            ' Setting an empty string drops back to the label derived from ActiveCommandID.
            m_UserText = Value
            If Me.m_ShowLabel Then
                If m_UserText <> "" Then
                    Me.Text = Value
                Else
                    Me.Text = m_ActiveCommandText
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' 是否显示标签
    ''' </summary>
    Public Property ShowLabel() As Boolean
        Get
            Return m_ShowLabel
        End Get
        Set(ByVal Value As Boolean)
            ' Turning labels off blanks Text without touching the stored user text or default
            ' label, so turning them back on restores the earlier label.
            m_ShowLabel = Value
            If m_ShowLabel Then
                If m_UserText <> "" Then
                    Me.Text = m_UserText
                Else
                    Me.Text = m_ActiveCommandText
                End If
            Else
                Me.Text = ""
            End If
        End Set
    End Property

    Public Property ActiveStyle() As ActiveStyleEnum
        Get
            Return m_ActiveStyle
        End Get
        Set(ByVal Value As ActiveStyleEnum)
            m_ActiveStyle = Value
        End Set
    End Property
    Public Property ActiveImage() As System.Drawing.Image
        Get
            Return m_ActiveImage
        End Get
        Set(ByVal Value As System.Drawing.Image)
            m_ActiveImage = Value
        End Set
    End Property

    Public Property ActiveBackColor() As System.Drawing.Color
        Get
            Return m_ActiveBackColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            m_ActiveBackColor = Value
        End Set
    End Property

    Public Property ActiveForeColor() As System.Drawing.Color
        Get
            Return m_ActiveForeColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            m_ActiveForeColor = Value
        End Set
    End Property

    Public Property ActiveFont() As System.Drawing.Font
        Get
            Return m_ActiveFont
        End Get
        Set(ByVal Value As System.Drawing.Font)
            m_ActiveFont = Value
        End Set
    End Property


End Class

Partial Public Class frmNvgLayerProperty
    Inherits System.Windows.Forms.Form

    Public DesignerForm As frmNvgLayerDesigner
    Public objs() As Object
    Public WithEvents PropGrid As C1.Win.C1FlexGrid.C1FlexGrid
    Public WithEvents Combo_Obj As System.Windows.Forms.ComboBox
    Friend WithEvents C1DropDownControl1 As C1.Win.C1Input.C1DropDownControl

    ''' <summary>
    ''' Applies the anchor picked in the drop-down to every object selected on the designer page.
    ''' </summary>
    Private Sub C1DropDownControl1_DropDownClosed(ByVal sender As Object, ByVal e As C1.Win.C1Input.DropDownClosedEventArgs) Handles C1DropDownControl1.DropDownClosed
        Dim obj As Object
        With CType(C1DropDownControl1.DropDownForm, BillDropDownFormAnchor)
            ' Closing the drop-down without a confirmed choice leaves all objects and the undo
            ' history unchanged.
            If Not .GetValue Then Exit Sub
            Dim AnchorName As String = .AnchorName
            Dim AnchorDirection As Short = .AnchorValue
            ' Tag holds the last confirmed name so the ValueChanged handler can revert any other
            ' edit of the box.
            C1DropDownControl1.Tag = AnchorName
            C1DropDownControl1.Value = AnchorName
            Dim objs() As Object = GetSelObjs(DesignerForm.Page)
            ' The undo step is recorded before the loop, so it captures the objects' state prior
            ' to this change.
            AddUnDoProcess(DesignerForm, "EditProperty", GetProcessObjInfos(objs))
            For Each obj In objs
                obj.DB_Anchor = AnchorDirection
                ' Codes below 16 are plain anchors with no docking; codes from 16 up encode a
                ' DockStyle offset by 16, so 17 gives Top (1) and 21 gives Fill (5).
                If AnchorDirection < 16 Then
                    obj.Dock = DockStyle.None
                Else
                    obj.Dock = AnchorDirection - 16
                End If
            Next
            DesignerForm.Edited = True
        End With
    End Sub

    Private Sub C1DropDownControl1_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles C1DropDownControl1.ValueChanged
        ' Forces the box back to the last confirmed anchor name, so only the drop-down can change
        ' it.
        C1DropDownControl1.Value = C1DropDownControl1.Tag
    End Sub

    Private Sub frmNvgLayerProperty_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' Tag marks whether this form currently has focus: "Actived" while active, empty after
        ' Deactivate.
        Me.Tag = "Actived"
    End Sub

    Private Sub frmNvgLayerProperty_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Deactivate
        Me.Tag = ""
    End Sub

    Private Sub cmdClearImage_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdClearImage.Click
        Dim obj As Object
        Dim PVName As String
        obj = Me.objs(Combo_Obj.SelectedIndex)
        Dim objs() As Object = GetSelObjs(DesignerForm.Page)
        AddUnDoProcess(DesignerForm, "EditProperty", GetProcessObjInfos(objs))
        ' The property name on the current grid row decides which image is cleared.
        PVName = PropGrid(PropGrid.Row, "PropName")
        For Each obj In objs
            Select Case obj.GetType.Name
                Case "MenuCommandAction"
                    ' "Image" clears the normal image; any other row clears the active-state image
                    ' and puts the placeholder caption back into the grid cell.
                    If PVName = "Image" Then
                        obj.StoreFileData = Nothing
                        obj.image = Nothing
                    Else
                        obj.ActiveStoreFileData = Nothing
                        obj.ActiveImage = Nothing
                        PropGrid(PropGrid.Row, "PropValue") = "激活图像"
                    End If
                ' Selected objects of any other type are left unchanged.
                Case "EasyImage"
                    obj.StoreFileData = Nothing
                    obj.image = Nothing
            End Select
        Next
        DesignerForm.Edited = True
    End Sub
End Class
