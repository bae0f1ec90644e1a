' Stand-in for the ComponentOne print preview control C1.Win.C1PrintPreview (not available here): the
' find-text dialog a preview opens (a form class of the project may inherit it and re-caption its
' controls), with only the controls the project's form uses. Find next shows the next page that has the
' text.
Imports System.Drawing
Imports System.Windows.Forms

Namespace C1.Win.C1PrintPreview

    ''' <summary>
    ''' Builds a fixed-layout find dialog in code. Find next puts new search text at the top of the
    ''' combo's list and asks Preview to find it, with the case, whole-word and direction choices. A
    ''' message shows when nothing is found, and with no Preview set the button does nothing.
    ''' </summary>
    Public Class C1FindTextForm
        Inherits Form

        Protected m_lblFind As Label
        Protected m_cmbFindWhat As ComboBox
        Protected m_chkWholeWord As CheckBox
        Protected m_chkMatchCase As CheckBox
        Protected m_grpDirection As GroupBox
        Protected m_rbtnSearchUp As RadioButton
        Protected m_rbtnSearchDown As RadioButton
        Protected m_btnFindNext As Button
        Protected m_btnCancel As Button

        Friend Preview As C1PrintPreview

        Public Sub New()
            m_lblFind = New Label With {.Text = "Find what:", .Location = New Point(8, 12), .AutoSize = True}
            m_cmbFindWhat = New ComboBox With {.Location = New Point(100, 8), .Width = 200}
            m_chkWholeWord = New CheckBox With {.Text = "Whole word", .Location = New Point(8, 40), .AutoSize = True}
            m_chkMatchCase = New CheckBox With {.Text = "Match case", .Location = New Point(8, 62), .AutoSize = True}
            m_grpDirection = New GroupBox With {.Text = "Direction", .Location = New Point(130, 36), .Size = New Size(170, 46)}
            m_rbtnSearchUp = New RadioButton With {.Text = "Up", .Location = New Point(8, 18), .AutoSize = True}
            m_rbtnSearchDown = New RadioButton With {.Text = "Down", .Location = New Point(84, 18), .AutoSize = True, .Checked = True}
            m_grpDirection.Controls.Add(m_rbtnSearchUp)
            m_grpDirection.Controls.Add(m_rbtnSearchDown)
            m_btnFindNext = New Button With {.Text = "Find next", .Location = New Point(310, 8), .Width = 100}
            m_btnCancel = New Button With {.Text = "Close", .Location = New Point(310, 40), .Width = 100}
            Controls.AddRange(New Control() {m_lblFind, m_cmbFindWhat, m_chkWholeWord, m_chkMatchCase, m_grpDirection, m_btnFindNext, m_btnCancel})
            FormBorderStyle = FormBorderStyle.FixedDialog
            MaximizeBox = False
            MinimizeBox = False
            ShowInTaskbar = False
            StartPosition = FormStartPosition.CenterParent
            ClientSize = New Size(418, 87)
            AcceptButton = m_btnFindNext
            CancelButton = m_btnCancel
            AddHandler m_btnFindNext.Click, AddressOf FindNext_Click
            AddHandler m_btnCancel.Click, Sub() Close()
        End Sub

        Private Sub FindNext_Click(ByVal sender As Object, ByVal e As EventArgs)
            Dim what As String = m_cmbFindWhat.Text
            If what = "" OrElse Preview Is Nothing Then Return
            If Not m_cmbFindWhat.Items.Contains(what) Then m_cmbFindWhat.Items.Insert(0, what)
            If Not Preview.FindText(what, m_chkMatchCase.Checked, m_chkWholeWord.Checked, m_rbtnSearchUp.Checked) Then
                MessageBox.Show(Me, """" & what & """ ?", Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End Sub
    End Class

End Namespace
