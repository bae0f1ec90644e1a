' Describes one visual skin. It covers command bar look and colors, form and container
' backgrounds, main-form images, and nested grid, button and tab-control styles. Each of the five
' properties backed by Friend fields raises a skin-changed notification through
' ModMain.m_EventHandler when set. The plain public fields change without any notification.
' SetSkin passes a container and this skin to ModSkin.SetSkin to apply the look.
Imports C1.Win.C1Command

Namespace Skin

  '''=============================================================================
  ''' <summary>Skin class</summary>
  Public Class Skin

    ''' <summary>
    ''' Code in the same assembly can write these Friend fields directly, which bypasses the
    ''' notification the matching property setters raise.
    ''' </summary>
    Friend m_Name As String
    Friend m_CommandLookAndFeel As LookAndFeelEnum = C1.Win.C1Command.LookAndFeelEnum.Classic
    Friend m_CommandBackColor As Color = System.Drawing.Color.FromKnownColor(System.Drawing.KnownColor.Control)
    Friend m_ContainerBackColor As Color = System.Drawing.SystemColors.Window
    Friend m_FormBackColor As Color = System.Drawing.Color.FromKnownColor(System.Drawing.KnownColor.Control)
    Friend m_MainForm_TopBarImage As Image

    Public MainForm_MenuButtonImage As Image
    Public MainForm_MenuLeftBar As Image

    ''' <summary>
    ''' Each style receives Me, so it can read skin values such as EditorFocusBackColor when its own
    ''' SetSkin runs, not only when it is created.
    ''' </summary>
    Public GridStyle As New GridStyle(Me)
    Public ButtonStyle As New ButtonStyle(Me)
    Public TabControlStyle As New TabControlStyle(Me)

    '所在的皮肤集合
    Public Skins As Skins
    '皮肤引擎(IrisSkin)是否在使用：皮肤定义了皮肤文件时
    Public Shared IrisSkinActive As Boolean

    Public ControlBorderStyle As System.Windows.Forms.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
    ''' <summary>
    ''' GridStyle.SetSkin reads this value. When it is opaque white, the grid's focus back color is
    ''' cleared instead of being set.
    ''' </summary>
    Public EditorFocusBackColor As Color = System.Drawing.SystemColors.Window

    Public ReadOnly Property Name() As String
      Get
        Return m_Name
      End Get
    End Property

    Public Property CommandLookAndFeel() As LookAndFeelEnum
      Get
        Return m_CommandLookAndFeel
      End Get
      Set(ByVal Value As LookAndFeelEnum)
        m_CommandLookAndFeel = Value
        ' The event is raised after the field is assigned, so handlers see the new value. It is
        ' raised even when the new value equals the old one.
        ModMain.m_EventHandler.RaiseEventSkinChanged(Me)
      End Set
    End Property

    Public Property CommandBackColor() As Color
      Get
        Return m_CommandBackColor
      End Get
      Set(ByVal Value As Color)
        m_CommandBackColor = Value
        ModMain.m_EventHandler.RaiseEventSkinChanged(Me)
      End Set
    End Property

    Public Property ContainerBackColor() As Color
      Get
        Return m_ContainerBackColor
      End Get
      Set(ByVal Value As Color)
        m_ContainerBackColor = Value
        ModMain.m_EventHandler.RaiseEventSkinChanged(Me)
      End Set
    End Property

    Public Property FormBackColor() As Color
      Get
        Return m_FormBackColor
      End Get
      Set(ByVal Value As Color)
        m_FormBackColor = Value
        ModMain.m_EventHandler.RaiseEventSkinChanged(Me)
      End Set
    End Property

    Public Property MainForm_TopBarImage() As Image
      Get
        Return m_MainForm_TopBarImage
      End Get
      Set(ByVal Value As Image)
        m_MainForm_TopBarImage = Value
        ModMain.m_EventHandler.RaiseEventSkinChanged(Me)
      End Set
    End Property

    '''=============================================================================
    ''' <summary>Set the skin</summary>
    ''' <param name="Container"></param>
    ''' <remarks></remarks>
    Public Sub SetSkin(ByVal Container As Object)
      ModSkin.SetSkin(Container, Me)
    End Sub

  End Class

End Namespace
