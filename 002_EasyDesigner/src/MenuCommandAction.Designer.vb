Partial Public Class MenuCommandAction
    Inherits System.Windows.Forms.Label

    'Windows 窗体设计器要求
    Private components As System.ComponentModel.IContainer

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows 窗体设计器所必需的
    'NOTE: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        '
        'MenuCommandAction
        '
        Me.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Size = New System.Drawing.Size(60, 60)
        Me.TextAlign = System.Drawing.ContentAlignment.BottomCenter

    End Sub

End Class
