' Holds a tab style plus hot-track and bold-selected-tab flags, and SetSkin copies all three onto
' a C1DockingTab. The owning skin is stored at construction.
Imports C1.Win.C1Command

Namespace Skin

  '''=============================================================================
  ''' <summary>Tabcontrol style</summary>
  Public Class TabControlStyle

#Region "Members"

    Private m_Skin As Skin
    Private m_SkinName As String

    Public TabStyle As C1.Win.C1Command.TabStyleEnum = C1.Win.C1Command.TabStyleEnum.Classic
    Public HotTrack As Boolean 'true non definito
    Public SelectedTabBold As Boolean 'true non definito


#End Region

    Public Sub New(ByVal Skin As Skin)
      m_Skin = Skin
    End Sub

    Public Property SkinName() As String
      Get
        Return m_SkinName
      End Get
      Set(ByVal Value As String)
        m_SkinName = Value
      End Set
    End Property

    Public Sub SetSkin(ByVal TabControl As C1.Win.C1Command.C1DockingTab)
      TabControl.TabStyle = Me.TabStyle
      ' Both flags are assigned on every call. If they were never set, they default to False,
      ' which turns hot tracking and bold selected tabs off.
      TabControl.HotTrack = HotTrack
      TabControl.SelectedTabBold = SelectedTabBold
    End Sub

  End Class

End Namespace
