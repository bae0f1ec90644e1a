' Defines the designer-built layout of the EasyGrid user control and a set of settings properties
' on it. InitializeComponent creates a main grid and a footer grid. It wraps their setup in
' BeginInit/EndInit and SuspendLayout/ResumeLayout so the grids apply their settings in one pass.
' It docks the main grid to fill the control, with row selection, no editing and no Enter-key
' action, and adds only the main grid to Controls. Each property only reads and writes its backing
' field and never touches either grid, so any effect depends on code that reads those fields. All
' of them are hidden from the Properties window, and every String one is also hidden from
' IntelliSense.
#Region " Imports "

Imports System.ComponentModel

#End Region

#Region " EasyGrid 部分代码 "

Partial Public Class EasyGrid
    Inherits System.Windows.Forms.UserControl

#Region " Windows 窗体设计器生成的代码 "


    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器来修改它。
    '不要使用代码编辑器修改它。
    <DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(EasyGrid))
        Me.C1FlexGrid = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.C1FooterGrid = New C1.Win.C1FlexGrid.C1FlexGrid
        CType(Me.C1FlexGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.C1FooterGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'C1FlexGrid
        '
        Me.C1FlexGrid.AllowEditing = False
        Me.C1FlexGrid.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Spill
        Me.C1FlexGrid.ColumnInfo = "1,1,0,0,0,90,Columns:0{Width:75;Caption:""序号"";Visible:False;AllowMerging:True;St" & _
        "yleFixed:""TextAlign:CenterCenter;"";}" & Global.Microsoft.VisualBasic.ChrW(9)
        Me.C1FlexGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.C1FlexGrid.KeyActionEnter = C1.Win.C1FlexGrid.KeyActionEnum.None
        Me.C1FlexGrid.Location = New System.Drawing.Point(0, 0)
        Me.C1FlexGrid.Name = "C1FlexGrid"
        Me.C1FlexGrid.Rows.Count = 1
        Me.C1FlexGrid.Rows.DefaultSize = 22
        Me.C1FlexGrid.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
        Me.C1FlexGrid.Size = New System.Drawing.Size(464, 320)
        Me.C1FlexGrid.StyleInfo = resources.GetString("C1FlexGrid.StyleInfo")
        Me.C1FlexGrid.TabIndex = 0
        '
        'C1FooterGrid
        '
        Me.C1FooterGrid.ColumnInfo = "10,1,0,0,0,75,Columns:0{Width:75;}" & Global.Microsoft.VisualBasic.ChrW(9)
        Me.C1FooterGrid.Location = New System.Drawing.Point(0, 0)
        Me.C1FooterGrid.Name = "C1FooterGrid"
        Me.C1FooterGrid.Rows.DefaultSize = 22
        Me.C1FooterGrid.Size = New System.Drawing.Size(240, 150)
        Me.C1FooterGrid.TabIndex = 0
        '
        'EasyGrid
        '
        Me.Controls.Add(Me.C1FlexGrid)
        Me.Name = "EasyGrid"
        Me.Size = New System.Drawing.Size(464, 320)
        CType(Me.C1FlexGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.C1FooterGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

#End Region

#Region " 私有变量 - "

#End Region

#Region " 属性 - DB_GridID "

    ''' <summary>
    ''' The default is written as CType(0, Short) so that it is a Short. The designer compares the
    ''' default with the property value using Equals, and a boxed Integer 0 never equals a Short 0,
    ''' so an Integer default would make the value be written into designer code every time.
    ''' </summary>
    <Browsable(False), DefaultValue(CType(0, Short))> Public Property DB_GridID() As Short
        Get
            Return m_DB_GridID
        End Get
        Set(ByVal Value As Short)
            ' Any Short is stored as given, including negative numbers, with no range check and no
            ' change event.
            m_DB_GridID = Value
        End Set
    End Property

#End Region

#Region " 属性 - DB_Descript "

    ''' <summary>
    ''' DefaultValue(GetType(Object), CStr(Nothing)) yields a default of Nothing, so the designer
    ''' leaves this property out of generated code while it is still Nothing. The String properties
    ''' below use the same pattern.
    ''' </summary>
    <Browsable(False), DefaultValue(GetType(Object), CStr(Nothing)), _
     EditorBrowsable(EditorBrowsableState.Never)> _
    Public Property DB_Descript() As String
        Get
            Return m_DB_Descript
        End Get
        Set(ByVal Value As String)
            m_DB_Descript = Value
        End Set
    End Property

#End Region

#Region " 属性 - DB_AllowEditing "

    ''' <summary>
    ''' Only a flag is kept here. InitializeComponent sets the main grid's own AllowEditing to
    ''' False, and this setter does not change it.
    ''' </summary>
    <Browsable(False), DefaultValue(False)> _
    Public Property DB_AllowEditing() As Boolean
        Get
            Return m_DB_AllowEditing
        End Get
        Set(ByVal Value As Boolean)
            m_DB_AllowEditing = Value
        End Set
    End Property
#End Region


#Region " 属性 - DB_EditableExpress "

    ''' <summary>
    ''' The expression text is stored verbatim. Nothing in this class parses or evaluates it, so
    ''' this setter accepts a malformed expression without error.
    ''' </summary>
    <DefaultValue(GetType(Object), CStr(Nothing)), _
     EditorBrowsable(EditorBrowsableState.Never), _
     Browsable(False)> _
    Public Property DB_EditableExpress() As String
        Get
            Return m_DB_EditableExpress
        End Get
        Set(ByVal Value As String)
            m_DB_EditableExpress = Value
        End Set
    End Property

#End Region


#Region " 属性 - DB_AllowEmpty "

    ''' <summary>
    ''' DefaultValue(True) only guides designer serialization and Reset in the Properties window. It
    ''' does not initialize m_DB_AllowEmpty, which starts with whatever value its declaration gives
    ''' it.
    ''' </summary>
    <Browsable(False), DefaultValue(True)> _
     Public Property DB_AllowEmpty() As Boolean
        Get
            Return m_DB_AllowEmpty
        End Get
        Set(ByVal Value As Boolean)
            m_DB_AllowEmpty = Value
        End Set
    End Property
#End Region


#Region " 属性 - DB_MustInputExpress "

    <Browsable(False), _
     DefaultValue(GetType(Object), CStr(Nothing)), _
     EditorBrowsable(EditorBrowsableState.Never)> _
    Public Property DB_MustInputExpress() As String
        Get
            Return m_DB_MustInputExpress
        End Get
        Set(ByVal Value As String)
            m_DB_MustInputExpress = Value
        End Set
    End Property

#End Region


#Region " 属性 - DB_SelActiveBy "

    <Browsable(False), _
     DefaultValue(GetType(Object), CStr(Nothing)), _
     EditorBrowsable(EditorBrowsableState.Never)> _
    Public Property DB_SelActiveBy() As String
        Get
            Return m_DB_SelActiveBy
        End Get
        Set(ByVal Value As String)
            m_DB_SelActiveBy = Value
        End Set
    End Property

#End Region


#Region " 属性 - DB_RelField "

    ''' <summary>
    ''' The field name is kept as a plain string. Nothing here checks that the field exists in any
    ''' data source.
    ''' </summary>
    <Browsable(False), DefaultValue(GetType(Object), CStr(Nothing)), _
     EditorBrowsable(EditorBrowsableState.Never)> _
    Public Property DB_RelField() As String
        Get
            Return m_DB_RelField
        End Get
        Set(ByVal Value As String)
            m_DB_RelField = Value
        End Set
    End Property

#End Region


#Region " 属性 - DB_SelSourceString "

    <Browsable(False), DefaultValue(GetType(Object), CStr(Nothing)), _
     EditorBrowsable(EditorBrowsableState.Never)> _
     Public Property DB_SelSourceString() As String
        Get
            Return m_DB_SelSourceString
        End Get
        Set(ByVal Value As String)
            m_DB_SelSourceString = Value
        End Set
    End Property

#End Region


#Region " 属性 - DB_FilterField "

    <Browsable(False), DefaultValue(GetType(Object), CStr(Nothing)), EditorBrowsable(EditorBrowsableState.Never)> _
    Public Property DB_FilterField() As String
        Get
            Return m_DB_FilterField
        End Get
        Set(ByVal Value As String)
            m_DB_FilterField = Value
        End Set
    End Property

#End Region


#Region " 属性 - DB_SelSrcAttachFilter "

    <Browsable(False), DefaultValue(GetType(Object), CStr(Nothing)), EditorBrowsable(EditorBrowsableState.Never)> _
    Public Property DB_SelSrcAttachFilter() As String
        Get
            Return m_DB_SelSrcAttachFilter
        End Get
        Set(ByVal Value As String)
            m_DB_SelSrcAttachFilter = Value
        End Set
    End Property

#End Region


#Region " 属性 - DB_SelSrcTempAttachFilter "

    ''' <summary>
    ''' DB_SelSrcTempAttachFilter is a separate field from DB_SelSrcAttachFilter. Setting one never
    ''' clears or combines with the other.
    ''' </summary>
    <Browsable(False), _
     DefaultValue(GetType(Object), CStr(Nothing)), _
     EditorBrowsable(EditorBrowsableState.Never)> _
     Public Property DB_SelSrcTempAttachFilter() As String
        Get
            Return m_DB_SelSrcTempAttachFilter
        End Get
        Set(ByVal Value As String)
            m_DB_SelSrcTempAttachFilter = Value
        End Set
    End Property

#End Region


#Region " 属性 - DB_SourceString "

    ''' <summary>
    ''' The source string and DB_SourceFilter are stored independently. This setter neither joins
    ''' them nor reloads any data.
    ''' </summary>
    <Browsable(False), _
     DefaultValue(GetType(Object), CStr(Nothing)), _
     EditorBrowsable(EditorBrowsableState.Never)> _
     Public Property DB_SourceString() As String
        Get
            Return m_DB_SourceString
        End Get
        Set(ByVal Value As String)
            m_DB_SourceString = Value
        End Set
    End Property

#End Region


#Region " 属性 - DB_SourceFilter "

    <Browsable(False), DefaultValue(GetType(Object), CStr(Nothing)), EditorBrowsable(EditorBrowsableState.Never)> _
    Public Property DB_SourceFilter() As String
        Get
            Return m_DB_SourceFilter
        End Get
        Set(ByVal Value As String)
            m_DB_SourceFilter = Value
        End Set
    End Property

#End Region


#Region " 属性 - DB_Anchor "


    ''' <summary>
    ''' The default "5" is a string that the attribute converts to AnchorStyles when it is built.
    ''' DB_Anchor is separate from the control's own Anchor property, which this setter does not
    ''' touch.
    ''' </summary>
    <Browsable(False), _
     DefaultValue(GetType(AnchorStyles), "5"), _
     EditorBrowsable(EditorBrowsableState.Never)> _
     Public Property DB_Anchor() As AnchorStyles
        Get
            Return m_DB_Anchor
        End Get
        Set(ByVal Value As AnchorStyles)
            m_DB_Anchor = Value
        End Set
    End Property

#End Region

#Region " 属性 - PrintAutoWidth "

    ''' <summary>
    ''' This print flag follows the same stored-field pattern without the DB_ prefix. Its
    ''' DefaultValue of True does not set the field's starting value.
    ''' </summary>
    <Browsable(False), _
     DefaultValue(True)> _
     Public Property PrintAutoWidth() As Boolean
        Get
            Return m_PrintAutoWidth
        End Get
        Set(ByVal Value As Boolean)
            m_PrintAutoWidth = Value
        End Set
    End Property

#End Region

#Region " 属性 - PrintAutoHeight "


    ''' <summary>
    ''' This is kept independently of PrintAutoWidth, so width and height can be set to different
    ''' values.
    ''' </summary>
    <Browsable(False), _
     DefaultValue(True)> _
     Public Property PrintAutoHeight() As Boolean
        Get
            Return m_PrintAutoHeight
        End Get
        Set(ByVal Value As Boolean)
            m_PrintAutoHeight = Value
        End Set
    End Property


#End Region

#Region " 属性 - DB_ActiveColBeginNew "

    <DefaultValue(GetType(Object), CStr(Nothing)), _
        EditorBrowsable(EditorBrowsableState.Never), _
        Browsable(False)> _
    Public Property DB_ActiveColBeginNew() As String
        Get
            Return m_DB_ActiveColBeginNew
        End Get
        Set(ByVal Value As String)
            m_DB_ActiveColBeginNew = Value
        End Set
    End Property

#End Region


#Region " 属性 - DB_IsCopy "

    <Browsable(False), DefaultValue(False)> _
     Public Property DB_IsCopy() As Boolean
        Get
            Return m_DB_IsCopy
        End Get
        Set(ByVal Value As Boolean)
            m_DB_IsCopy = Value
        End Set
    End Property

#End Region

#Region " 属性 - DB_Visible "

    ''' <summary>
    ''' DB_Visible is an Integer rather than a Boolean, and its default is 1. DefaultValue(1) is
    ''' boxed as an Integer, so it compares equal to the property value. The setter accepts any
    ''' Integer without checking it.
    ''' </summary>
    <Browsable(False), DefaultValue(1)> _
     Public Property DB_Visible() As Integer
        Get
            Return m_DB_Visible
        End Get
        Set(ByVal Value As Integer)
            m_DB_Visible = Value
        End Set
    End Property


#End Region

#Region " 属性 - DB_VisibleExpress "

    <Browsable(False), _
     DefaultValue(GetType(Object), CStr(Nothing)), EditorBrowsable(EditorBrowsableState.Never)> _
     Public Property DB_VisibleExpress() As String
        Get
            Return m_DB_VisibleExpress
        End Get
        Set(ByVal Value As String)
            m_DB_VisibleExpress = Value
        End Set
    End Property

#End Region

#Region " 属性 - DB_Filter "

    ''' <summary>
    ''' DB_Filter defaults to True. Setting it only stores the flag and does not apply or remove any
    ''' filter on the grid.
    ''' </summary>
    <Browsable(False), DefaultValue(True), _
     EditorBrowsable(EditorBrowsableState.Never)> _
    Public Property DB_Filter() As Boolean
        Get
            Return m_DB_Filter
        End Get
        Set(ByVal Value As Boolean)
            m_DB_Filter = Value
        End Set
    End Property

#End Region


#Region " 属性 - DB_FilterIndex "

    ''' <summary>
    ''' The index is stored without a bounds check, so negative values or values past any list are
    ''' accepted here.
    ''' </summary>
    <Browsable(False), DefaultValue(0), EditorBrowsable(EditorBrowsableState.Never)> _
    Public Property DB_FilterIndex() As Integer
        Get
            Return m_DB_FilterIndex
        End Get
        Set(ByVal Value As Integer)
            m_DB_FilterIndex = Value
        End Set
    End Property

#End Region


#Region " 属性 - DB_Protect "

    ''' <summary>
    ''' DB_Protect is only a flag here. It does not change the grid's AllowEditing or any other grid
    ''' setting.
    ''' </summary>
    <Browsable(False), DefaultValue(False), EditorBrowsable(EditorBrowsableState.Never)> _
    Public Property DB_Protect() As Boolean
        Get
            Return m_DB_Protect
        End Get
        Set(ByVal Value As Boolean)
            m_DB_Protect = Value
        End Set
    End Property

#End Region


#Region " 属性 - DB_Tag "

    <Browsable(False), DefaultValue(GetType(Object), CStr(Nothing)), EditorBrowsable(EditorBrowsableState.Never)> _
     Public Property DB_Tag() As String
        Get
            Return m_DB_Tag
        End Get
        Set(ByVal Value As String)
            m_DB_Tag = Value
        End Set
    End Property

#End Region


#Region " 属性 - DB_EditDefaultRows "

    ''' <summary>
    ''' Any Integer is accepted here, including zero and negative values. The default is 0.
    ''' </summary>
    <Browsable(False), DefaultValue(0)> _
         Public Property DB_EditDefaultRows() As Integer
        Get
            Return m_DB_EditDefaultRows
        End Get
        Set(ByVal Value As Integer)
            m_DB_EditDefaultRows = Value
        End Set
    End Property

#End Region


#Region " 属性 - DB_KeyActionEnter "

    ''' <summary>
    ''' The string "MoveAcrossAddNew" is converted to EasyGrid.KeyActionEnterEnum when the attribute
    ''' is built, so it must name a member of that enum. The grid's own KeyActionEnter stays None
    ''' from InitializeComponent, and this setter does not alter it.
    ''' </summary>
    <Browsable(False), DefaultValue(GetType(EasyGrid.KeyActionEnterEnum), "MoveAcrossAddNew")> _
    Public Property DB_KeyActionEnter() As EasyGrid.KeyActionEnterEnum
        Get
            Return m_DB_KeyActionEnter
        End Get
        Set(ByVal Value As EasyGrid.KeyActionEnterEnum)
            m_DB_KeyActionEnter = Value
        End Set
    End Property
#End Region

#Region " 属性 - DB_SelectionMode "

    ''' <summary>
    ''' The default Row matches the SelectionMode that InitializeComponent gives the main grid. The
    ''' two are still independent: this property only stores a value and never updates the grid.
    ''' </summary>
    <Browsable(False), DefaultValue(GetType(C1.Win.C1FlexGrid.SelectionModeEnum), "Row")> _
    Public Property DB_SelectionMode() As C1.Win.C1FlexGrid.SelectionModeEnum
        Get
            Return m_DB_SelectionMode
        End Get
        Set(ByVal Value As C1.Win.C1FlexGrid.SelectionModeEnum)
            ' Any SelectionModeEnum value is stored as given, with no validation.
            m_DB_SelectionMode = Value
        End Set
    End Property
#End Region

#Region " 事件定义 "









#End Region

End Class

#End Region
