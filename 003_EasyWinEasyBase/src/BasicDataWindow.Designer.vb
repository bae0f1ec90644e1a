Option Explicit On 
Option Strict On 

<ToolboxBitmap(GetType(EasyBase), "Easy.Win.EasyBase.BasicDataWindow.bmp")> _
Partial Public Class BasicDataWindow
    Inherits MiriBex.DataWindow

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        '
        'BasicDataWindow
        '
        Me.DBPrimaryKey = "FID"
        Me.Name = "BasicDataWindow"
        Me.UserPrimaryKey = "FCode"

    End Sub

End Class
