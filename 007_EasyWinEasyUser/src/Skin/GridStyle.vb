' Holds the color settings for an Easy.Win.EasyGrid, and SetSkin pushes them onto one grid. The
' fixed, footer and highlight colors go to grid properties, while the empty-area and alternate-row
' colors go into the grid's named styles. The focus color is not kept here: it is read from the
' owning Skin's EditorFocusBackColor each time SetSkin runs, so the grid's focused cell matches
' the skin's editor focus color.
Imports C1.Win.C1FlexGrid

Namespace Skin
  
  '''=============================================================================
  ''' <summary>Grid Style</summary>
  Public Class GridStyle

#Region "Members"

    Private m_Skin As Skin

    Public FixedBackColor As Color = System.Drawing.Color.FromArgb(&HFFD4D0C8)
    Public FixedForeColor As Color = System.Drawing.Color.FromArgb(&HFF000000)
    Public FooterBackColor As Color = System.Drawing.Color.FromArgb(&HFFFFFAF0)
    Public FooterForeColor As Color = System.Drawing.Color.FromArgb(&HFF000000)
    Public HighlightBackColor As Color = System.Drawing.Color.FromArgb(&HFFADD8E6)
    Public HighlightForeColor As Color = System.Drawing.Color.FromArgb(&HFF000000)
    Public EmptyAreaBackColor As Color = System.Drawing.Color.FromArgb(&HFFFFFFFF)
    Public AlternateBackColor As Color = System.Drawing.Color.FromArgb(&HFFFFFFFF)
    Public AlternateForeColor As Color = System.Drawing.Color.FromArgb(&HFF000000)

#End Region

    Public Sub New(ByVal Skin As Skin)
      m_Skin = Skin
    End Sub

    '''=============================================================================
    ''' <summary>
    ''' Set the style based on the skin
    ''' </summary>
    ''' <param name="Grid"></param>
    ''' <remarks></remarks>
    Public Sub SetSkin(ByVal Grid As Easy.Win.EasyGrid)
      Grid.FixedBackColor = FixedBackColor
      Grid.FixedForeColor = FixedForeColor
      Grid.FooterBackColor = FooterBackColor
      Grid.FooterForeColor = FooterForeColor
      Grid.HighlightBackColor = HighlightBackColor
      Grid.HighlightForeColor = HighlightForeColor
      Grid.Styles.EmptyArea.BackColor = EmptyAreaBackColor
      Grid.Styles.Alternate.BackColor = AlternateBackColor
      Grid.Styles.Alternate.ForeColor = AlternateForeColor
      ' ToArgb compares the resolved value, so any color that is currently opaque white takes this
      ' branch, whether it is named or a system color. In that case the Focus style's own back
      ' color is cleared rather than set. Any other color, for example a pale yellow, is assigned
      ' directly.
      If m_Skin.EditorFocusBackColor.ToArgb = &HFFFFFFFF Then
        Grid.Styles.Focus.Clear(StyleElementFlags.BackColor)
      Else
        Grid.Styles.Focus.BackColor = m_Skin.EditorFocusBackColor
      End If
    End Sub

  End Class
  
End Namespace
