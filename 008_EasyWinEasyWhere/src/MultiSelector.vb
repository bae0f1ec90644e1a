''' <summary>
''' Composite input control that lets the user pick several records through a lookup and keeps the
''' picks as three parallel comma-joined lists. The select button, or F2 in the text box, asks
''' GetSrcDataStyle which lookup to use and opens it with the combined filter. It then walks the
''' returned rows: FilterField values go to the text box, SrcField values go to Value (encoded and
''' wrapped when the data type has a mark), and DisplayField values go to Descript. The clear button
''' empties all three. Both paths raise ValueChanged, and the key handlers stop the text box from
''' being edited piecemeal.
''' </summary>
Public Class MultiSelector

    '查询数据源所在表 
    Public SrcTable As String
    '查询数据源结果
    Public SrcField As String
    '结果的过滤字段
    Public FilterField As String
    '结果的展示字段
    Public DisplayField As String
    '查询数据源类型
    Public DataType As EasyFC.FieldType
    '数据源查询过滤条件
    Public FixedFilter As String
    ''' <summary>
    ''' DynamicFixedFilter is appended to FixedFilter, joined by " And " only when both are
    ''' non-empty. DynamicTempFilter goes to the lookup as a separate argument.
    ''' </summary>
    Public DynamicFixedFilter As String
    Public DynamicTempFilter As String

    '值
    Private m_Value As String
    '描述
    Public Descript As String

    ''' <summary>
    ''' Raised after a selection or a clear; assigning Value or Text does not raise it.
    ''' </summary>
    Public Event ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)


    ''' <summary>
    ''' Holds the SrcField list built by btnSel_Click; setting it directly changes neither the text
    ''' box nor Descript.
    ''' </summary>
    Public Property Value() As String
        Get
            Return Me.m_Value
        End Get
        Set(ByVal Value As String)
            m_Value = Value
        End Set

    End Property

    ''' <summary>
    ''' Reads and writes only the text box, leaving Value and Descript as they are.
    ''' </summary>
    Public Property Text() As String
        Get
            Return Me.TextBox1.Text
        End Get
        Set(ByVal Value As String)
            Me.TextBox1.Text = Value
        End Set

    End Property

    Private Sub btnSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSel.Click
        If Me.SrcTable = "" Then
            Exit Sub
        End If

        '获取数据源类型
        Dim SrcDataStyle As QueryTypeEnum
        Dim BillTable As String
        ' A result of -1 stops here with no state changed; BillTable is used afterwards only by
        ' the BillBase case.
        SrcDataStyle = GetSrcDataStyle(SrcTable, FixedFilter, BillTable)
        If SrcDataStyle = -1 Then
            Exit Sub
        End If

        Select Case SrcDataStyle
            Case QueryTypeEnum.Basic
                Dim BaseFunction As New EasyBase.EasyBase
                ' The filter is FixedFilter and DynamicFixedFilter joined, so "a=1" and "b=2" give
                ' "a=1 And b=2", and if either is empty the other goes alone. sender.Text is the
                ' button caption on a click, or the text box contents when F2 calls this with Me
                ' as sender.
                Dim dt As DataTable = BaseFunction.BaseSelect(Me.SrcTable, Me.FixedFilter & IIf(Me.FixedFilter <> "" And Me.DynamicFixedFilter <> "", " And ", "") & Me.DynamicFixedFilter, Me.DynamicTempFilter, True, sender.Text, True, Global.Easy.Win.EasyBase.RetrieveAtOpenEnum.None)
                ' A Nothing result leaves Value, Descript and the text box untouched and raises no
                ' event.
                If Not dt Is Nothing Then
                    Dim strFilter As String
                    Dim strShow As String
                    Dim StrTemp As String
                    Dim Mark As String = EasyFC.GetMark(DataType)
                    Dim dr As DataRow
                    For Each dr In dt.Rows
                        strFilter = strFilter & IIf(strFilter <> "", ",", "") & dr.Item(Me.FilterField)
                        ' With no mark the SrcField value is joined raw; otherwise it is
                        ' SQL-encoded and wrapped, so rows x and y with mark M give MxM,MyM.
                        If Mark = "" Then

                            StrTemp = StrTemp & IIf(StrTemp <> "", ",", "") & Mark & dr.Item(Me.SrcField) & Mark
                        Else
                            StrTemp = StrTemp & IIf(StrTemp <> "", ",", "") & Mark & EasyFC.SQLEncode(CStr(dr.Item(Me.SrcField))) & Mark
                        End If
                        strShow = strShow & IIf(strShow <> "", ",", "") & dr.Item(Me.DisplayField)

                    Next
                    ' An empty table leaves the three strings Nothing, so the control ends up
                    ' blank yet still raises ValueChanged.
                    Me.m_Value = StrTemp
                    Me.Descript = strShow
                    Me.TextBox1.Text = strFilter
                    RaiseEvent ValueChanged(Me, e)

                    dt.Dispose()

                    dt = Nothing
                End If
                BaseFunction = Nothing
            Case QueryTypeEnum.BillBase
                Dim BillSys As New MiriBex.MiriBex
                ' Same flow as the Basic case, but the lookup runs on BillTable from
                ' GetSrcDataStyle.
                Dim dt As DataTable = BillSys.SelBill(BillTable, Me.FixedFilter & IIf(Me.FixedFilter <> "" And Me.DynamicFixedFilter <> "", " And ", "") & Me.DynamicFixedFilter, Me.DynamicTempFilter, True)
                If Not dt Is Nothing Then
                    Dim strFilter As String
                    Dim strShow As String
                    Dim StrTemp As String
                    Dim Mark As String = EasyFC.GetMark(DataType)
                    Dim dr As DataRow
                    For Each dr In dt.Rows
                        strFilter = strFilter & IIf(strFilter <> "", ",", "") & dr.Item(Me.FilterField)
                        If Mark = "" Then

                            StrTemp = StrTemp & IIf(StrTemp <> "", ",", "") & Mark & dr.Item(Me.SrcField) & Mark
                        Else
                            StrTemp = StrTemp & IIf(StrTemp <> "", ",", "") & Mark & EasyFC.SQLEncode(CStr(dr.Item(Me.SrcField))) & Mark
                        End If
                        strShow = strShow & IIf(strShow <> "", ",", "") & dr.Item(Me.DisplayField)

                    Next
                    Me.m_Value = StrTemp
                    Me.Descript = strShow
                    Me.TextBox1.Text = strFilter
                    RaiseEvent ValueChanged(Me, e)
                    dt.Dispose()

                    dt = Nothing
                End If
                BillSys = Nothing
            Case QueryTypeEnum.BillDetail

        End Select

    End Sub


    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click
        Me.m_Value = ""
        Me.Descript = ""
        Me.TextBox1.Text = ""
        RaiseEvent ValueChanged(Me, e)

    End Sub


    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        If e.KeyCode = Keys.Delete Then
            ' Delete is let through only when the whole text is selected, so the list is cleared
            ' as a unit, never trimmed.
            If Me.TextBox1.SelectionLength <> Me.TextBox1.TextLength Then
                '局部删除文本不允许
                e.Handled = True
            End If
        ElseIf e.KeyCode = Keys.F2 Then
            ' F2 opens the lookup; the handler then gets Me as sender and Nothing as e, which
            ' ValueChanged passes on.
            Call btnSel_Click(Me, Nothing)
        End If

    End Sub

    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        ' Printable characters are always swallowed, so nothing can be typed; control keys such as
        ' Backspace pass only when the selection spans the whole text.
        If Char.IsControl(e.KeyChar) Then ' Is it a control character ?
            'ok
            If Me.TextBox1.SelectionLength <> Me.TextBox1.TextLength Then
                '局部删除文本不允许
                e.Handled = True
            End If
        Else
            e.Handled = True
        End If

    End Sub

    Public Property BorderStyle() As BorderStyle
        Get
            Return Me.TextBox1.BorderStyle
        End Get
        Set(ByVal value As BorderStyle)
            Me.TextBox1.BorderStyle = value
            ' A Fixed3D text box gets standard buttons; any other border gives popup buttons.
            Select Case value
                Case BorderStyle.Fixed3D
                    Me.btnSel.FlatStyle = FlatStyle.Standard
                    Me.btnClear.FlatStyle = FlatStyle.Standard
                Case Else
                    Me.btnSel.FlatStyle = FlatStyle.Popup
                    Me.btnClear.FlatStyle = FlatStyle.Popup
            End Select

        End Set
    End Property

    '背景颜色属性
    Public Shadows Property BackColor() As Color
        Get
            ' Shadows the inherited BackColor, so only the text box color is read and set here,
            ' not the control's own background.
            Return Me.TextBox1.BackColor

        End Get
        Set(ByVal Value As Color)
            Me.TextBox1.BackColor = Value
        End Set
    End Property
End Class
