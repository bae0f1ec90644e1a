Partial Class MenuCommandAction
    Inherits System.Windows.Forms.Label
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Private components As System.ComponentModel.IContainer

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'Timer1
        '
        Me.Timer1.Interval = 1000
        '
        'MenuCommandAction
        '
        Me.Cursor = System.Windows.Forms.Cursors.Hand
        Me.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Size = New System.Drawing.Size(60, 60)
        Me.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ResumeLayout(False)

    End Sub
End Class
