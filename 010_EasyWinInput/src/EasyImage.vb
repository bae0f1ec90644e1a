Imports System.ComponentModel

''' <summary>
''' Picture field of a bill. With DB_StoreType SingleField the picture's bytes are kept in
''' StoreFileData (the database field); otherwise ImageLocation names the file on the image server.
''' The choosing and clearing of pictures is done by DataWindow's image tools.
''' </summary>
Public Class EasyImage
    Inherits System.Windows.Forms.PictureBox

    ''' <summary>
    ''' These numbers match EasyDocument.StoreTypeEnum. DB_StoreType holds them as a Short, so a
    ''' check such as DB_StoreType = StoreTypeEnum.SingleField compares numbers, and a stored value
    ''' other than 0 or 1 matches neither member.
    ''' </summary>
    Enum StoreTypeEnum
        SingleField = 0
        MultiField = 1
    End Enum

    ''' <summary>
    ''' The stored bytes of the picture when it is kept in the database field.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> Public Property StoreFileData() As Byte()
        Get
            ' Returns the same array the setter was given, not a copy, so changing its elements
            ' from outside changes what this control holds.
            Return m_StoreFileData
        End Get
        Set(ByVal Value As Byte())
            ' Only the reference is stored. The picture the PictureBox draws is not reloaded from
            ' these bytes here, and DataModified is not set.
            m_StoreFileData = Value
        End Set
    End Property
    Private m_StoreFileData() As Byte

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> Public Property StoreFileName() As String
        Get
            ' This name is only stored. Nothing in this class reads it or ties it to ImageLocation
            ' or StoreFileData, so it stays in step with the picture only if the code that sets
            ' the picture also sets it.
            Return m_StoreFileName
        End Get
        Set(ByVal Value As String)
            m_StoreFileName = Value
        End Set
    End Property
    Private m_StoreFileName As String

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> Public Property OriginalFileName() As String
        Get
            ' Kept apart from StoreFileName so both names can be held at once; this class never
            ' compares the two.
            Return m_OriginalFileName
        End Get
        Set(ByVal Value As String)
            m_OriginalFileName = Value
        End Set
    End Property
    Private m_OriginalFileName As String

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> Public Property DataModified() As Boolean
        Get
            ' A plain flag that no member of this class sets or clears. It starts False and
            ' changes only when outside code assigns it.
            Return m_DataModified
        End Get
        Set(ByVal Value As Boolean)
            m_DataModified = Value
        End Set
    End Property
    Private m_DataModified As Boolean

    <DefaultValue(False)> Public Property [ReadOnly]() As Boolean
        Get
            ' PictureBox has no ReadOnly of its own, and this one is only stored: the class blocks
            ' nothing when it is True, unlike EasyDocument, whose ReadOnly setter disables its
            ' buttons.
            Return m_ReadOnly
        End Get
        Set(ByVal Value As Boolean)
            m_ReadOnly = Value
        End Set
    End Property
    Private m_ReadOnly As Boolean

    ''' <summary>
    ''' The largest picture accepted, in KB; 0 for no limit.
    ''' </summary>
    <DefaultValue(0)> Public Property MaxSize() As Integer
        Get
            ' No limit is checked in this class. A setting of 512 stands for 512 × 1024 = 524288
            ' bytes, the multiplication EasyDocument.SetFileValue applies to its own MaxSize.
            Return m_MaxSize
        End Get
        Set(ByVal Value As Integer)
            m_MaxSize = Value
        End Set
    End Property
    Private m_MaxSize As Integer

    <DefaultValue(GetType(Short), "0"), Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> Public Property DB_StoreType() As Short
        Get
            ' The default is declared as the Short "0" because a plain 0 would be an Integer. An
            ' Integer never equals this Short property, so the designer would then write the value
            ' every time.
            Return m_DB_StoreType
        End Get
        Set(ByVal Value As Short)
            m_DB_StoreType = Value
        End Set
    End Property
    ''' <summary>
    ''' The field starts at 0, which is SingleField and matches the declared default.
    ''' </summary>
    Private m_DB_StoreType As Short

    <DefaultValue(GetType(Short), "0"), Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> Public Property DB_FileNameStoreType() As Short
        Get
            Return m_DB_FileNameStoreType
        End Get
        Set(ByVal Value As Short)
            ' Browsable(False) and EditorBrowsable(Never) hide the DB_ settings from the property
            ' grid and from IntelliSense only. Unlike the Hidden store properties above, they are
            ' still written into designer code whenever they differ from their defaults.
            m_DB_FileNameStoreType = Value
        End Set
    End Property
    Private m_DB_FileNameStoreType As Short

    <DefaultValue(GetType(PictureBoxSizeMode), "Normal"), Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> Public Property DB_SizeMode() As PictureBoxSizeMode
        Get
            Return m_DB_SizeMode
        End Get
        Set(ByVal Value As PictureBoxSizeMode)
            ' This setting is kept apart from the inherited SizeMode: assigning it does not change
            ' how the PictureBox draws. The field starts at 0, which is PictureBoxSizeMode.Normal,
            ' matching the attribute.
            m_DB_SizeMode = Value
        End Set
    End Property
    Private m_DB_SizeMode As PictureBoxSizeMode

    <DefaultValue(False), Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> Public Property DB_HideTools() As Boolean
        Get
            Return m_DB_HideTools
        End Get
        Set(ByVal Value As Boolean)
            m_DB_HideTools = Value
        End Set
    End Property
    Private m_DB_HideTools As Boolean

    <DefaultValue(True), Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> Public Property DB_Editable() As Boolean
        Get
            Return m_DB_Editable
        End Get
        Set(ByVal Value As Boolean)
            ' This True default, like those of DB_Print and DB_Update, is given twice, in the
            ' attribute and in the field initializer. If only one is changed, the designer leaves
            ' out a value that differs from the real starting value.
            m_DB_Editable = Value
        End Set
    End Property
    Private m_DB_Editable As Boolean = True

    <DefaultValue(False), Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> Public Property DB_IsCopy() As Boolean
        Get
            Return m_DB_IsCopy
        End Get
        Set(ByVal Value As Boolean)
            m_DB_IsCopy = Value
        End Set
    End Property
    Private m_DB_IsCopy As Boolean

    <DefaultValue(False), Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> Public Property DB_MustInput() As Boolean
        Get
            Return m_DB_MustInput
        End Get
        Set(ByVal Value As Boolean)
            ' These flags are only stored. None of them changes the inherited Enabled or Visible,
            ' or this class's ReadOnly.
            m_DB_MustInput = Value
        End Set
    End Property
    Private m_DB_MustInput As Boolean

    <DefaultValue(True), Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> Public Property DB_Print() As Boolean
        Get
            Return m_DB_Print
        End Get
        Set(ByVal Value As Boolean)
            m_DB_Print = Value
        End Set
    End Property
    Private m_DB_Print As Boolean = True

    <DefaultValue(False), Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> Public Property DB_Protect() As Boolean
        Get
            Return m_DB_Protect
        End Get
        Set(ByVal Value As Boolean)
            m_DB_Protect = Value
        End Set
    End Property
    Private m_DB_Protect As Boolean

    <DefaultValue(True), Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> Public Property DB_Update() As Boolean
        Get
            Return m_DB_Update
        End Get
        Set(ByVal Value As Boolean)
            m_DB_Update = Value
        End Set
    End Property
    Private m_DB_Update As Boolean = True

    <Browsable(False), DefaultValue(GetType(Short), "1")> Public Property DB_Visible() As Short
        Get
            Return m_DB_Visible
        End Get
        Set(ByVal Value As Short)
            ' Unlike the Boolean flags, this is a Short, and it starts at 1 to match its
            ' attribute. It does not touch the inherited Visible property.
            m_DB_Visible = Value
        End Set
    End Property
    Private m_DB_Visible As Short = 1

    ''' <summary>
    ''' The string settings, all kept as written: field names, expressions, paths and texts.
    ''' </summary>
    <DefaultValue(GetType([Object]), Nothing), Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> Public Property DB_FieldName() As String
        Get
            Return m_DB_FieldName
        End Get
        Set(ByVal Value As String)
            m_DB_FieldName = Value
        End Set
    End Property
    Private m_DB_FieldName As String

    <DefaultValue(GetType([Object]), Nothing), Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> Public Property DB_ImageUrl() As String
        Get
            Return m_DB_ImageUrl
        End Get
        Set(ByVal Value As String)
            ' Not applied to the inherited ImageLocation. A path stored here or in
            ' DB_ServerStorePath loads no picture by itself.
            m_DB_ImageUrl = Value
        End Set
    End Property
    Private m_DB_ImageUrl As String

    <DefaultValue(GetType([Object]), Nothing), Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> Public Property DB_NavigateUrl() As String
        Get
            Return m_DB_NavigateUrl
        End Get
        Set(ByVal Value As String)
            m_DB_NavigateUrl = Value
        End Set
    End Property
    Private m_DB_NavigateUrl As String

    <DefaultValue(GetType([Object]), Nothing), Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> Public Property DB_ServerStorePath() As String
        Get
            Return m_DB_ServerStorePath
        End Get
        Set(ByVal Value As String)
            m_DB_ServerStorePath = Value
        End Set
    End Property
    Private m_DB_ServerStorePath As String

    <DefaultValue(GetType([Object]), Nothing), Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> Public Property DB_FileNameStoreField() As String
        Get
            Return m_DB_FileNameStoreField
        End Get
        Set(ByVal Value As String)
            m_DB_FileNameStoreField = Value
        End Set
    End Property
    Private m_DB_FileNameStoreField As String

    <DefaultValue(GetType([Object]), Nothing), Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> Public Property DB_VisibleExpress() As String
        Get
            Return m_DB_VisibleExpress
        End Get
        Set(ByVal Value As String)
            ' The expressions are kept as text and are not parsed or checked here, so a malformed
            ' one is accepted without error.
            m_DB_VisibleExpress = Value
        End Set
    End Property
    Private m_DB_VisibleExpress As String

    <DefaultValue(GetType([Object]), Nothing), Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> Public Property DB_EditableExpress() As String
        Get
            Return m_DB_EditableExpress
        End Get
        Set(ByVal Value As String)
            m_DB_EditableExpress = Value
        End Set
    End Property
    Private m_DB_EditableExpress As String

    <DefaultValue(GetType([Object]), Nothing), Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> Public Property DB_MustInputExpress() As String
        Get
            Return m_DB_MustInputExpress
        End Get
        Set(ByVal Value As String)
            m_DB_MustInputExpress = Value
        End Set
    End Property
    Private m_DB_MustInputExpress As String

    <DefaultValue(GetType([Object]), Nothing), Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> Public Property DB_Descript() As String
        Get
            Return m_DB_Descript
        End Get
        Set(ByVal Value As String)
            m_DB_Descript = Value
        End Set
    End Property
    Private m_DB_Descript As String

    <DefaultValue(GetType([Object]), Nothing), Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> Public Property DB_AlternateText() As String
        Get
            Return m_DB_AlternateText
        End Get
        Set(ByVal Value As String)
            m_DB_AlternateText = Value
        End Set
    End Property
    Private m_DB_AlternateText As String

    <DefaultValue(GetType([Object]), Nothing), Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> Public Property DB_RelationField() As String
        Get
            Return m_DB_RelationField
        End Get
        Set(ByVal Value As String)
            ' Like the other string settings, this keeps Nothing until set. It is never looked up
            ' against any table or field in this class.
            m_DB_RelationField = Value
        End Set
    End Property
    Private m_DB_RelationField As String

    <DefaultValue(GetType([Object]), Nothing), Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> Public Property DB_SelActiveByField() As String
        Get
            Return m_DB_SelActiveByField
        End Get
        Set(ByVal Value As String)
            m_DB_SelActiveByField = Value
        End Set
    End Property
    Private m_DB_SelActiveByField As String

    <DefaultValue(GetType([Object]), Nothing), Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> Public Property DB_SrcField() As String
        Get
            Return m_DB_SrcField
        End Get
        Set(ByVal Value As String)
            m_DB_SrcField = Value
        End Set
    End Property
    Private m_DB_SrcField As String

    <DefaultValue(GetType([Object]), Nothing), Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> Public Property DB_SrcTable() As String
        Get
            Return m_DB_SrcTable
        End Get
        Set(ByVal Value As String)
            ' The last string setting; neither it nor DB_SrcField is used by any member of this
            ' class.
            m_DB_SrcTable = Value
        End Set
    End Property
    Private m_DB_SrcTable As String

End Class
