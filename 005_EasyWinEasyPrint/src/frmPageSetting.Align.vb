Imports C1.C1PrintDocument

Partial Friend Class frmPageSetting
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The name shown in the property list for a column alignment (GridColInfo.ColAlign or
    ''' ColFixedAlign, numbered as HorizontalAlignment: Left 0, Right 1, Center 2).
    ''' </summary>
    Private Function GetTextAlignName(ByVal Align As AlignHorzEnum) As String
        Select Case Align
            Case AlignHorzEnum.Right
                Return "靠右"
            Case AlignHorzEnum.Center
                Return "居中"
            Case Else
                Return "靠左"
        End Select
    End Function

    ''' <summary>The alignment for a name of the property list's LIST:靠左|靠右|居中.</summary>
    Private Function GetTextAlignID(ByVal Name As String) As AlignHorzEnum
        Select Case Name
            Case "靠右"
                Return AlignHorzEnum.Right
            Case "居中"
                Return AlignHorzEnum.Center
            Case Else
                Return AlignHorzEnum.Left
        End Select
    End Function

    ''' <summary>The preview grid's column alignment for a print alignment.</summary>
    Private Function GetEgColAlignFromHorizontalAlignment(ByVal Align As AlignHorzEnum) As EasyGrid.Column.AlignEnum
        Select Case Align
            Case AlignHorzEnum.Right
                Return EasyGrid.Column.AlignEnum.Right
            Case AlignHorzEnum.Center
                Return EasyGrid.Column.AlignEnum.Center
            Case Else
                Return EasyGrid.Column.AlignEnum.Left
        End Select
    End Function
End Class
