' Implements a drop-down editor that lets the user pick a control anchor or dock setting, and
' reports the choice as a name and a numeric code. SetButton loads a setting string into the UI:
' it shades the side labels DarkGray and checks a dock radio button. Clicking a label toggles its
' shade, and both clicks and radio changes set the form's Tag to "Edited". GetValue reads the UI
' back into AnchorName and AnchorValue, but only when the Tag shows an edit. So SetButton must run
' before the user interacts, and GetValue after, with Tag as the only state linking the two.
Imports C1.Win.C1Input

Public Class BillDropDownFormAnchor
    Inherits DropDownForm
    ''' <summary>
    ''' Output of GetValue. Each name matches a Case label in SetButton, so a value read back can be
    ''' loaded again unchanged.
    ''' </summary>
    Friend AnchorName As String
    ''' <summary>
    ''' Code written by GetValue. Each side has one bit (Top 1, Bottom 2, Left 4, Right 8) and an
    ''' anchor combination is their sum, so 15 means all four sides. Dock choices use 17 to 21,
    ''' above that range, and 0 means none.
    ''' </summary>
    Friend AnchorValue As Short

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Shared by all four side labels. A label's colour is its on/off state: DarkGray means that
    ''' side is anchored. sender is an untyped Object, so BackColor is resolved at run time.
    ''' </summary>
    Private Sub lblTop_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblTop.Click, _
        lblLeft.Click, lblRight.Click, lblBottom.Click
        ' Any colour other than White turns White, so a label can never end up in a third state.
        If sender.BackColor.Equals(Color.White) Then
            sender.BackColor = Color.DarkGray
        Else
            sender.BackColor = Color.White
        End If
        ' Marks the form as changed so that GetValue will rebuild the output fields.
        Me.Tag = "Edited"
    End Sub

    ''' <summary>
    ''' Only records that an edit happened. GetValue reads the radio buttons' Checked state
    ''' directly.
    ''' </summary>
    Private Sub rdoDockTop_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdoDockTop.CheckedChanged, _
        rdoDockLeft.CheckedChanged, rdoDockRight.CheckedChanged, rdoDockNone.CheckedChanged, rdoDockBottom.CheckedChanged
        Me.Tag = "Edited"
    End Sub

    ''' <summary>
    ''' Loads a setting string into the UI. Every label is reset to White and Dock None is checked
    ''' first, so no shading from an earlier call carries over. A string that matches no case leaves
    ''' the form in that blank state.
    ''' </summary>
    Friend Sub SetButton(ByVal Value As String)
        With Me
            .lblTop.BackColor = Color.White
            .lblBottom.BackColor = Color.White
            .lblLeft.BackColor = Color.White
            .lblRight.BackColor = Color.White
            .rdoDockNone.Checked = True

            ' The combined strings are separated by a comma and a space, except "Top,Left", which
            ' has no space. Passing "Top, Left" falls into the inner Select, matches nothing
            ' there, and shows no sides.
            Select Case Value
                Case "Top,Left"
                    .lblTop.BackColor = Color.DarkGray
                    .lblLeft.BackColor = Color.DarkGray
                Case "Bottom, Left"
                    .lblBottom.BackColor = Color.DarkGray
                    .lblLeft.BackColor = Color.DarkGray
                Case "Top, Bottom, Left"
                    .lblTop.BackColor = Color.DarkGray
                    .lblBottom.BackColor = Color.DarkGray
                    .lblLeft.BackColor = Color.DarkGray
                Case "Top, Bottom"
                    .lblTop.BackColor = Color.DarkGray
                    .lblBottom.BackColor = Color.DarkGray
                Case "Top, Right"
                    .lblTop.BackColor = Color.DarkGray
                    .lblRight.BackColor = Color.DarkGray
                Case "Bottom, Right"
                    .lblBottom.BackColor = Color.DarkGray
                    .lblRight.BackColor = Color.DarkGray
                Case "Top, Bottom, Right"
                    .lblTop.BackColor = Color.DarkGray
                    .lblBottom.BackColor = Color.DarkGray
                    .lblRight.BackColor = Color.DarkGray
                Case "Left, Right"
                    .lblLeft.BackColor = Color.DarkGray
                    .lblRight.BackColor = Color.DarkGray
                Case "Top, Left, Right"
                    .lblTop.BackColor = Color.DarkGray
                    .lblLeft.BackColor = Color.DarkGray
                    .lblRight.BackColor = Color.DarkGray
                Case "Bottom, Left, Right"
                    .lblBottom.BackColor = Color.DarkGray
                    .lblLeft.BackColor = Color.DarkGray
                    .lblRight.BackColor = Color.DarkGray
                Case "Top, Bottom, Left, Right"
                    .lblTop.BackColor = Color.DarkGray
                    .lblBottom.BackColor = Color.DarkGray
                    .lblLeft.BackColor = Color.DarkGray
                    .lblRight.BackColor = Color.DarkGray
                ' "None" keeps the reset state of four white labels with Dock None checked.
                Case "None"
                ' Single sides and dock modes are matched here. Every dock case also shades Top
                ' and Left, so after a dock is cleared the labels already show the Top,Left
                ' default.
                Case Else
                    Select Case Value
                        Case "Top"
                            .lblTop.BackColor = Color.DarkGray
                        Case "Bottom"
                            .lblBottom.BackColor = Color.DarkGray
                        Case "Left"
                            .lblLeft.BackColor = Color.DarkGray
                        Case "Right"
                            .lblRight.BackColor = Color.DarkGray
                        Case "Dock None"
                            .lblTop.BackColor = Color.DarkGray
                            .lblLeft.BackColor = Color.DarkGray
                        Case "Dock Top"
                            .lblTop.BackColor = Color.DarkGray
                            .lblLeft.BackColor = Color.DarkGray
                            .rdoDockTop.Checked = True
                        Case "Dock Bottom"
                            .lblTop.BackColor = Color.DarkGray
                            .lblLeft.BackColor = Color.DarkGray
                            .rdoDockBottom.Checked = True
                        Case "Dock Left"
                            .lblTop.BackColor = Color.DarkGray
                            .lblLeft.BackColor = Color.DarkGray
                            .rdoDockLeft.Checked = True
                        Case "Dock Right"
                            .lblTop.BackColor = Color.DarkGray
                            .lblLeft.BackColor = Color.DarkGray
                            .rdoDockRight.Checked = True
                        Case "Fill"
                            .lblTop.BackColor = Color.DarkGray
                            .lblLeft.BackColor = Color.DarkGray
                            .rdoDockFill.Checked = True
                    End Select
            End Select
            ' Must come last. Setting a radio's Checked above can raise CheckedChanged, which sets
            ' Tag to "Edited". Clearing Tag here ensures that loading alone never counts as an
            ' edit.
            .Tag = ""
        End With
    End Sub

    ''' <summary>
    ''' Returns True after rewriting AnchorName and AnchorValue. Returns the Boolean default False,
    ''' leaving both fields untouched, when nothing was edited since SetButton.
    ''' </summary>
    Friend Function GetValue() As Boolean
        With Me
            ' Tag equal to "" means no edit since SetButton last ran, so the fields are left as
            ' they were.
            If .Tag = "" Then
                Exit Function
            End If
            Dim btn As Boolean = True
            ' "Checked = True = btn" is evaluated left to right, so with btn True it is just "Dock
            ' None is checked". And does not short-circuit, so all five tests run each time. Each
            ' anchor branch requires an exact pattern of all four labels plus Dock None, so at
            ' most one branch can match.
            If .lblTop.BackColor.Equals(Color.DarkGray) And .lblLeft.BackColor.Equals(Color.DarkGray) And _
                .lblBottom.BackColor.Equals(Color.White) And .lblRight.BackColor.Equals(Color.White) And _
                .rdoDockNone.Checked = True = btn Then
                AnchorName = "Top,Left"
                AnchorValue = 5
            ElseIf .lblTop.BackColor.Equals(Color.White) And .lblBottom.BackColor.Equals(Color.DarkGray) And _
                .lblLeft.BackColor.Equals(Color.DarkGray) And .lblRight.BackColor.Equals(Color.White) And _
                .rdoDockNone.Checked = True = btn Then
                AnchorName = "Bottom, Left"
                ' Example: Bottom and Left shaded gives 2 + 4 = 6.
                AnchorValue = 6
            ElseIf .lblTop.BackColor.Equals(Color.DarkGray) And .lblBottom.BackColor.Equals(Color.DarkGray) And _
                .lblLeft.BackColor.Equals(Color.DarkGray) And .lblRight.BackColor.Equals(Color.White) And _
                .rdoDockNone.Checked = True = btn Then
                AnchorName = "Top, Bottom, Left"
                AnchorValue = 7
            ElseIf .lblTop.BackColor.Equals(Color.DarkGray) And .lblBottom.BackColor.Equals(Color.DarkGray) And _
                .lblLeft.BackColor.Equals(Color.White) And .lblRight.BackColor.Equals(Color.White) And _
                .rdoDockNone.Checked = True = btn Then
                AnchorName = "Top, Bottom"
                AnchorValue = 3
            ElseIf .lblTop.BackColor.Equals(Color.DarkGray) And .lblBottom.BackColor.Equals(Color.White) And _
                .lblLeft.BackColor.Equals(Color.White) And .lblRight.BackColor.Equals(Color.DarkGray) And _
                .rdoDockNone.Checked = True = btn Then
                AnchorName = "Top, Right"
                AnchorValue = 9
            ElseIf .lblTop.BackColor.Equals(Color.White) And .lblLeft.BackColor.Equals(Color.White) And _
                .lblBottom.BackColor.Equals(Color.DarkGray) And .lblRight.BackColor.Equals(Color.DarkGray) And _
                .rdoDockNone.Checked = True = btn Then
                ' Example: the user clicks Bottom and Right from a blank form. Top and Left are
                ' White, Bottom and Right are DarkGray, so this branch sets "Bottom, Right" with 2
                ' + 8 = 10.
                AnchorName = "Bottom, Right"
                AnchorValue = 10
            ElseIf .lblTop.BackColor.Equals(Color.DarkGray) And .lblLeft.BackColor.Equals(Color.White) And _
                .lblBottom.BackColor.Equals(Color.DarkGray) And .lblRight.BackColor.Equals(Color.DarkGray) And _
                .rdoDockNone.Checked = True = btn Then
                AnchorName = "Top, Bottom, Right"
                AnchorValue = 11
            ElseIf .lblTop.BackColor.Equals(Color.White) And .lblLeft.BackColor.Equals(Color.DarkGray) And _
                .lblBottom.BackColor.Equals(Color.White) And .lblRight.BackColor.Equals(Color.DarkGray) And _
                .rdoDockNone.Checked = True = btn Then
                AnchorName = "Left, Right"
                AnchorValue = 12
            ElseIf .lblTop.BackColor.Equals(Color.DarkGray) And .lblLeft.BackColor.Equals(Color.DarkGray) And _
                .lblBottom.BackColor.Equals(Color.White) And .lblRight.BackColor.Equals(Color.DarkGray) And _
                .rdoDockNone.Checked = True = btn Then
                AnchorName = "Top, Left, Right"
                AnchorValue = 13
            ElseIf .lblTop.BackColor.Equals(Color.White) And .lblBottom.BackColor.Equals(Color.DarkGray) And _
                .lblLeft.BackColor.Equals(Color.DarkGray) And .lblRight.BackColor.Equals(Color.DarkGray) _
                And .rdoDockNone.Checked = True = btn Then
                AnchorName = "Bottom, Left, Right"
                AnchorValue = 14
            ElseIf .lblTop.BackColor.Equals(Color.DarkGray) And .lblBottom.BackColor.Equals(Color.DarkGray) And _
                .lblLeft.BackColor.Equals(Color.DarkGray) And .lblRight.BackColor.Equals(Color.DarkGray) _
                And .rdoDockNone.Checked = True = btn Then
                AnchorName = "Top, Bottom, Left, Right"
                AnchorValue = 15
            ElseIf .lblTop.BackColor.Equals(Color.DarkGray) And .lblLeft.BackColor.Equals(Color.White) And _
                .lblBottom.BackColor.Equals(Color.White) And .lblRight.BackColor.Equals(Color.White) And _
                .rdoDockNone.Checked = True = btn Then
                AnchorName = "Top"
                AnchorValue = 1
            ElseIf .lblTop.BackColor.Equals(Color.White) And .lblLeft.BackColor.Equals(Color.White) And _
                .lblBottom.BackColor.Equals(Color.DarkGray) And .lblRight.BackColor.Equals(Color.White) And _
                .rdoDockNone.Checked = True = btn Then
                AnchorName = "Bottom"
                AnchorValue = 2
            ElseIf .lblTop.BackColor.Equals(Color.White) And .lblLeft.BackColor.Equals(Color.DarkGray) And _
                .lblBottom.BackColor.Equals(Color.White) And .lblRight.BackColor.Equals(Color.White) And _
                .rdoDockNone.Checked = True = btn Then
                AnchorName = "Left"
                AnchorValue = 4
            ElseIf .lblTop.BackColor.Equals(Color.White) And .lblLeft.BackColor.Equals(Color.White) And _
                .lblBottom.BackColor.Equals(Color.White) And .lblRight.BackColor.Equals(Color.DarkGray) And _
                .rdoDockNone.Checked = True = btn Then
                AnchorName = "Right"
                AnchorValue = 8

            ' Reached when no anchor pattern matched. Every anchor branch requires Dock None, so
            ' any checked dock radio lands here no matter how the labels are shaded.
            ElseIf .rdoDockTop.Checked = btn Then
                AnchorName = "Dock Top"
                AnchorValue = 17
            ElseIf .rdoDockBottom.Checked = btn Then
                AnchorName = "Dock Bottom"
                AnchorValue = 18
            ElseIf .rdoDockLeft.Checked = btn Then
                AnchorName = "Dock Left"
                AnchorValue = 19
            ElseIf .rdoDockRight.Checked = btn Then
                AnchorName = "Dock Right"
                AnchorValue = 20
            ElseIf .rdoDockFill.Checked = btn Then
                AnchorName = "Fill"
                AnchorValue = 21
            Else
                ' Reached with Dock None checked and all four labels White, the only label pattern
                ' no branch above lists.
                AnchorName = "None"
                AnchorValue = 0
            End If
        End With
        ' Reached on every path that passed the edit check, including the "None" result.
        Return True
    End Function

End Class
