' A multi-value picker control: the select button (or F2) opens a lookup chosen by the source's
' query type and joins the chosen rows into three comma-separated strings. Value holds SrcField
' values, marked and encoded for the data type; Descript holds DisplayField values; and the text
' box shows FilterField values. Clear empties all three. ValueChanged is raised after a selection
' or a clear, and the text box rejects typing so that it changes only through these paths.
Imports Microsoft.VisualBasic
Imports System.Windows.Forms
Imports System.Data.SqlClient
Imports Easy.Win.EasyBase
Imports Easy.Win.MiriBex

Public Class MultiSelector

    Public SrcTable As String
    Public SrcField As String
    Public FilterField As String
    Public DisplayField As String
    Public DataType As EasyFC.FieldType
    Public FixedFilter As String
    Public DynamicFixedFilter As String
    Public DynamicTempFilter As String
    Private m_Value As String
    Public Descript As String
    Public Event ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)

    Private Sub btnSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSel.Click
        If SrcTable = "" Then Exit Sub
        Dim SrcType As QueryTypeEnum
        Dim BillGroup As String
        ' GetSrcDataStyle decides which lookup to open and supplies BillGroup for the bill case;
        ' -1 aborts.
        SrcType = GetSrcDataStyle(SrcTable, FixedFilter, BillGroup)
        If SrcType = -1 Then Exit Sub

        Select Case SrcType
            Case QueryTypeEnum.Basic
                Dim C As New EasyBase.EasyBase
                Dim Tab As DataTable
                ' The two fixed filters are joined with " And " only when both are non-empty, so
                ' "A=1" and "B=2" give "A=1 And B=2", and a single non-empty one is used alone.
                ' sender.Text is this control's Text when F2 starts the call.
                Tab = C.BaseSelect(SrcTable, FixedFilter & IIf((FixedFilter <> "") And (DynamicFixedFilter <> ""), " And ", "") & DynamicFixedFilter, DynamicTempFilter, True, sender.Text, True, EasyBase.RetrieveAtOpenEnum.None)
                ' With no table returned, the previous Value, Descript and text stay as they were
                ' and no event is raised.
                If Not Tab Is Nothing Then
                    Dim R As DataRow
                    Dim Dis As String
                    Dim D As String
                    Dim S As String
                    Dim valuemark As String
                    valuemark = EasyFC.GetMark(DataType)
                    For Each R In Tab.Rows
                        ' The accumulators start as Nothing, which VB compares equal to "", so the
                        ' first item gets no leading comma. Two rows with SrcField 1 and 2 and
                        ' mark "'" give S = "'1','2'"; with no mark they give "1,2".
                        D = D & IIf(D <> "", ",", "") & R(FilterField)
                        If valuemark = "" Then
                            S = S & IIf(S <> "", ",", "") & valuemark & R(SrcField) & valuemark
                        Else
                            S = S & IIf(S <> "", ",", "") & valuemark & EasyFC.SQLEncode(CStr(R(SrcField))) & valuemark
                        End If
                        Dis = Dis & IIf(Dis <> "", ",", "") & R(DisplayField)
                    Next
                    m_Value = S
                    Descript = Dis
                    TextBox1.Text = D

                    ' Raised before the table is disposed, after all three strings are already
                    ' updated, so handlers read the new selection.
                    RaiseEvent ValueChanged(Me, e)
                    Tab.Dispose()
                    Tab = Nothing
                End If
                C = Nothing
            Case QueryTypeEnum.BillBase
                Dim C As New MiriBex.MiriBex
                Dim Tab As DataTable
                Tab = C.SelBill(BillGroup, FixedFilter & IIf((FixedFilter <> "") And (DynamicFixedFilter <> ""), " And ", "") & DynamicFixedFilter, DynamicTempFilter, True)
                If Not Tab Is Nothing Then
                    Dim R As DataRow
                    Dim Dis As String
                    Dim D As String
                    Dim S As String
                    Dim valuemark As String
                    valuemark = EasyFC.GetMark(DataType)
                    For Each R In Tab.Rows
                        D = D & IIf(D <> "", ",", "") & R(FilterField)
                        If valuemark = "" Then
                            S = S & IIf(S <> "", ",", "") & valuemark & R(SrcField) & valuemark
                        Else
                            S = S & IIf(S <> "", ",", "") & valuemark & EasyFC.SQLEncode(CStr(R(SrcField))) & valuemark
                        End If
                        Dis = Dis & IIf(Dis <> "", ",", "") & R(DisplayField)
                    Next
                    m_Value = S
                    Descript = Dis
                    TextBox1.Text = D

                    RaiseEvent ValueChanged(Me, e)
                    Tab.Dispose()
                    Tab = Nothing
                End If
                C = Nothing
            Case QueryTypeEnum.BillDetail

        End Select
    End Sub

    ''' <summary>
    ''' Resets the selection and notifies listeners, as a selection does.
    ''' </summary>
    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click
        m_Value = ""
        Descript = ""
        TextBox1.Text = ""
        RaiseEvent ValueChanged(Me, e)
    End Sub

    ''' <summary>
    ''' Setting Value changes only the stored string; Text and Descript stay as they are and
    ''' ValueChanged is not raised.
    ''' </summary>
    Property Value() As String
        Get
            Return m_Value
        End Get
        Set(ByVal Str As String)
            m_Value = Str
        End Set
    End Property

    Property Text() As String
        Set(ByVal str As String)
            TextBox1.Text = str
        End Set
        Get
            Return TextBox1.Text
        End Get
    End Property

    ''' <summary>
    ''' Delete is allowed only when the whole text is selected; F2 opens the picker with this
    ''' control as sender and no event args.
    ''' </summary>
    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        If e.KeyCode = Keys.Delete Then
            If TextBox1.SelectionLength <> TextBox1.TextLength Then
                e.Handled = True
            End If
        ElseIf e.KeyCode = Keys.F2 Then
            btnSel_Click(Me, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Printable characters are always rejected; control characters such as Backspace pass only
    ''' when the whole text (or an empty box) is selected.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress

        If Char.IsControl(e.KeyChar) Then
            If TextBox1.SelectionLength <> TextBox1.TextLength Then
                e.Handled = True
            End If
        Else
            e.Handled = True
        End If

    End Sub

    Public Property BorderStyle As BorderStyle
        Get
            Return TextBox1.BorderStyle
        End Get
        Set(ByVal Value As BorderStyle)
            Me.TextBox1.BorderStyle = Value
            ' Fixed3D borders give standard buttons; any other border style gives popup buttons.
            Select Case Value
                Case BorderStyle.Fixed3D
                    btnSel.FlatStyle = FlatStyle.Standard
                    btnClear.FlatStyle = FlatStyle.Standard
                Case Else
                    btnSel.FlatStyle = FlatStyle.Popup
                    btnClear.FlatStyle = FlatStyle.Popup
            End Select
        End Set
    End Property

    ''' <summary>
    ''' Applies only to the inner text box, not to the buttons.
    ''' </summary>
    Public Property BackColor As System.Drawing.Color
        Set(ByVal Value As System.Drawing.Color)
            Me.TextBox1.BackColor = Value
        End Set
        Get
            Return TextBox1.BackColor
        End Get
    End Property
End Class
