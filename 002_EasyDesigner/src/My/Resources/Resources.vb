Option Strict On
Option Explicit On

Namespace My.Resources

    ''' <summary>
    ''' The designer's own resources. Icon1 is the icon stored with the user-defined commands an
    ''' import creates; the project holds no icon file, so it is the system's application icon.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Friend ReadOnly Property Icon1() As System.Drawing.Icon
            Get
                Return CType(System.Drawing.SystemIcons.Application.Clone(), System.Drawing.Icon)
            End Get
        End Property
    End Module
End Namespace
