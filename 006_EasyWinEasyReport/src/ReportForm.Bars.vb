' Shows state and help text for the report form: each setter writes the value to a label on the
' form's own status strip, then copies it to a separately assigned status panel when one is
' present.
Imports Easy.Win.DB
Imports Easy.Win.EasyReport.ModMain
Imports Easy.Win.EasyUser
Imports Easy.Win.EasyWhere
Imports Easy.Win.EasyGrid

Partial Public Class ReportForm
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region

    Private WithEvents UserEvent As Easy.Win.EasyUser.EventHandler
    Private WithEvents WhereEvent As Easy.Win.EasyWhere.EventHandler


#Region " Sub "

    '-----------------------------------------------------------------
    ' StatusBar
    '-----------------------------------------------------------------
    Friend WriteOnly Property StatusBarStateText() As String
        Set(ByVal Value As String)

            stbState.Text = Value
            ' Refresh repaints at once, so the state text shows even while the UI thread stays
            ' busy.
            StatusStrip1.Refresh()

            ' The mirror panel may be Nothing; it is updated only when assigned.
            If StatusBarStatePanel IsNot Nothing Then
                StatusBarStatePanel.Text = Value
                StatusBarStatePanel.Owner.Refresh()
            End If

        End Set
    End Property

    Friend WriteOnly Property StatusBarHelpText() As String
        Set(ByVal Value As String)

            ' Unlike the state text, no Refresh follows, so this appears on the next normal paint.
            stbReportID.Text = Value

            If StatusBarHelpPanel IsNot Nothing Then
                StatusBarHelpPanel.Text = Value
            End If

        End Set
    End Property

#End Region

End Class
