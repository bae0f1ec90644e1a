' Holds flat-appearance colors and a flat style for Windows Forms buttons, and SetSkin copies them
' onto one button. The owning skin is stored at construction.
Namespace Skin

  '''=============================================================================
  ''' <summary>Button style</summary>
  Public Class ButtonStyle

#Region "Members"

    Private m_Skin As Skin
    Private m_SkinName As String

    Public FlatAppearance_BorderColor As Color
    Public FlatAppearance_MouseDownBackColor As Color
    Public FlatAppearance_MouseOverBackColor As Color
    Public FlatStyle As System.Windows.Forms.FlatStyle = System.Windows.Forms.FlatStyle.Standard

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

    Public Sub SetSkin(ByVal Button As System.Windows.Forms.Button)
      Button.FlatStyle = FlatStyle
      Button.FlatAppearance.BorderColor = FlatAppearance_BorderColor
      Button.FlatAppearance.MouseDownBackColor = FlatAppearance_MouseDownBackColor
      Button.FlatAppearance.MouseOverBackColor = FlatAppearance_MouseOverBackColor
      ' Only buttons at the default height of 23 are resized. A Flat style makes them 24 tall, and
      ' any other style keeps them at 23. A button 30 tall is left unchanged.
      If Button.Height = 23 Then
        If FlatStyle = System.Windows.Forms.FlatStyle.Flat Then
          Button.Height = 24
        Else
          Button.Height = 23
        End If
      End If
    End Sub

  End Class

End Namespace
