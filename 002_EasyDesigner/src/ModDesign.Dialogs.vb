Imports System.Windows.Forms
Imports System.Drawing

''' <summary>
''' Layout helpers for the small dialogs of the designer (labels, pick lists, OK/Cancel).
''' </summary>
Partial Module ModDesign

    ''' <summary>
    ''' A drop-down list over Cnn: columns as "Name:Caption" pairs separated by "|" (the first
    ''' shown column is the typed text), the query, and the fields for text and value.
    ''' </summary>
    Public Function NewPickCombo(ByVal Columns As String, ByVal SourceString As String, ByVal TextField As String, ByVal ValueField As String) As Easy.Win.Input.EasyComboBox
        Dim c As New Easy.Win.Input.EasyComboBox
        Dim Info As String = ""
        For Each Col As String In Split(Columns, "|")
            Dim p() As String = Split(Col, ":")
            Info = Info & IIf(Info <> "", vbTab, "") & "Name:" & p(0) & ";Alias:;Caption:" & IIf(p.Length > 1, p(p.Length - 1), "") & _
                ";DataType:0;Alignment:1;Format:;Visible:" & IIf(p.Length > 1 AndAlso p(1) <> "", "True", "False") & ";Query:True;Filter:True;SpellSeek:False;Width:0"
        Next
        c.ColumnInfo = Info
        c.DataType = Easy.Win.Input.EasyComboBox.FieldTypeEnum.String
        c.ShowLabel = False
        c.TextField = TextField
        c.ValueField = ValueField
        c.SourceString = SourceString
        c.Connection = Cnn
        c.Size = New Size(220, 21)
        Return c
    End Function

    ''' <summary>
    ''' Adds a caption at (x, y) and the control right of it; returns the y of the next line.
    ''' </summary>
    Public Function AddDialogLine(ByVal f As Form, ByVal Caption As String, ByVal c As Control, ByVal y As Integer) As Integer
        Dim l As New Label
        l.AutoSize = False
        l.Text = Caption
        l.TextAlign = ContentAlignment.MiddleRight
        l.SetBounds(8, y, 90, 21)
        c.Location = New Point(102, y)
        f.Controls.Add(l)
        f.Controls.Add(c)
        Return y + 28
    End Function

    ''' <summary>
    ''' OK and Cancel buttons at the bottom right, and the form made a fixed dialog of the given
    ''' client size; returns the OK button.
    ''' </summary>
    Public Function AddDialogButtons(ByVal f As Form, ByVal Title As String, ByVal Width As Integer, ByVal Height As Integer) As Button
        Dim ok As New Button, cancel As New Button
        ok.Text = "确定(&O)"
        cancel.Text = "取消(&C)"
        cancel.DialogResult = DialogResult.Cancel
        ' The form takes its size before the buttons are placed; the callers' controls, placed for
        ' that size, keep their places (the resize would move or stretch the anchored ones).
        Dim Placed As Dictionary(Of Control, Rectangle) = f.Controls.Cast(Of Control)().ToDictionary(Function(c) c, Function(c) c.Bounds)
        f.ClientSize = New Size(Width, Height)
        For Each c As Control In Placed.Keys
            c.Bounds = Placed(c)
        Next
        ok.SetBounds(Width - 168, Height - 32, 75, 23)
        cancel.SetBounds(Width - 86, Height - 32, 75, 23)
        ok.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        cancel.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        f.Controls.Add(ok)
        f.Controls.Add(cancel)
        f.AcceptButton = ok
        f.CancelButton = cancel
        f.FormBorderStyle = FormBorderStyle.FixedDialog
        f.MaximizeBox = False
        f.MinimizeBox = False
        f.ShowInTaskbar = False
        f.StartPosition = FormStartPosition.CenterParent
        f.Text = Title
        Return ok
    End Function

End Module
