' A combo box that keeps a value alongside each displayed item, held in a private list that runs
' parallel to Items. AddItem, RemoveItem, Clear, the DataSource setter and Fill all change both
' lists together, so index i means the same entry in each. SelectedValue and ItemValue read
' through that pairing. Fill loads entries either from a SELECT statement run on Connection or
' from a LIST: string, and it runs whenever Connection or SourceString changes.
Imports System.ComponentModel

<ToolboxBitmap(GetType(ComboBox), "Easy.Win.ComboBox.bmp")> _
Partial Public Class ComboBox

    Public Sub New()
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        '在 InitializeComponent() 调用之后添加任何初始化

    End Sub

#Region "变量声明"

    ''' <summary>
    ''' Holds the value for the entry at the same index in Items. The ItemText setter changes only
    ''' Items, so it leaves this list as it is.
    ''' </summary>
    Private _value As New ArrayList

#End Region

#Region "属性"
    Public Sub Clear()
        Items.Clear()
        _value.Clear()
    End Sub

    Default Public Property ItemText(ByVal index As Integer) As String
        Get
            Return CStr(Items(index))
        End Get
        Set(ByVal Value As String)
            Items(index) = Value
        End Set
    End Property

    Public Property ItemValue(ByVal index As Integer) As Object
        Get
            Return _value(index)
        End Get
        Set(ByVal Value As Object)
            _value(index) = Value
        End Set
    End Property

    Public Property SelectedValue() As Object
        Get
            If SelectedIndex = -1 Then
                Return Nothing
            End If

            ' A selection past the end of the value list falls through and returns Nothing, the
            ' default for Object.
            If _value.Count - 1 >= SelectedIndex Then
                Return _value(SelectedIndex)
            End If
        End Get
        Set(ByVal value As Object)
            Dim i As Integer

            ' Cleared first so that a value with no match leaves nothing selected; if several
            ' entries share the value, the first one wins.
            SelectedIndex = -1
            If _value.Count - 1 >= 0 Then
                For i = 0 To _value.Count - 1
                    If _value(i) = value Then
                        SelectedIndex = i
                        Exit For
                    End If
                Next
            End If
        End Set
    End Property

    Public Property SelectedText() As String
        Get
            Return SelectedItem
        End Get
        Set(ByVal value As String)
            Dim i As Integer

            MyBase.SelectedIndex = -1
            If Items.Count >= 1 Then
                For i = 0 To Items.Count - 1
                    If ItemText(i) = value Then
                        MyBase.SelectedIndex = i
                        Exit For
                    End If
                Next
            End If
        End Set
    End Property

    Public Sub AddItem(ByVal text As String, Optional ByVal value As Object = Nothing)
        Items.Add(text)
        _value.Add(value)
    End Sub

    Public Sub RemoveItem(ByVal index As Integer)
        Items.RemoveAt(index)
        _value.RemoveAt(index)
    End Sub

    Public WriteOnly Property DataSource() As DataTable
        Set(ByVal Value As DataTable)
            ' Both member names are required; without them a message box is shown and the current
            ' entries are kept.
            If Me.ValueMember = "" Then
                MsgBox("请先指定ValueMember属性。")
                Exit Property
            End If

            If Me.DisplayMember = "" Then
                MsgBox("请先指定DisplayMember属性。")
                Exit Property
            End If

            Dim i As Integer

            Items.Clear()
            _value.Clear()

            ' Copies each row into Items and the value list rather than binding to the table, so
            ' later changes to the table are not reflected.
            For i = 0 To Value.Rows.Count - 1
                Items.Add(Value.Rows(i).Item(Me.DisplayMember))
                _value.Add(Value.Rows(i).Item(Me.ValueMember))
            Next

        End Set
    End Property

    <Browsable(False)> Public Property Connection() As EasyDBConnection
        Get
            Return m_Connection
        End Get
        Set(ByVal Value As EasyDBConnection)
            If Not (m_Connection Is Value) Then
                m_Connection = Value
                Me.Fill()
            End If
        End Set
    End Property
    Private m_Connection As EasyDBConnection

    <Editor(GetType(StringEditor), GetType(System.Drawing.Design.UITypeEditor)), Description("下拉列表数据源。可以是正确的SELECT语句，也可以是LIST:itemValue;itemText|itemValue;itemText...序列。")> Public Property SourceString() As String
        Get
            Return m_SourceString
        End Get
        Set(ByVal Value As String)
            If m_SourceString <> Value Then
                m_SourceString = Value
                Me.Fill()
            End If
        End Set
    End Property
    Private m_SourceString As String

    Private Sub Fill()
        ' The prefix test ignores case and includes the space after SELECT. A SELECT string with
        ' no Connection, or a string matching neither prefix, leaves the entries unchanged.
        If Not (m_Connection Is Nothing) AndAlso LCase(Strings.Left(m_SourceString, 7)) = "select " Then
            DataSource = m_Connection.GetDataTable(m_SourceString)
        ElseIf LCase(Strings.Left(m_SourceString, 5)) = "list:" Then
            ' For "LIST:1;Red|2;Blue", the part after the prefix splits into "1;Red" and "2;Blue",
            ' giving the texts Red and Blue with the values "1" and "2". An entry without a
            ' semicolon, such as "Green", uses Green for both text and value. Values loaded this
            ' way are always strings.
            Dim ary() As String = Split(m_SourceString.Substring(5), "|")
            Dim ary0() As String
            Dim i As Integer

            Me.Items.Clear()
            Me._value.Clear()
            For i = 0 To ary.Length - 1
                ary0 = Split(ary(i), ";")

                If UBound(ary0) = 0 Then
                    Me.Items.Add(ary0(0))
                Else
                    Me.Items.Add(ary0(1))
                End If
                Me._value.Add(ary0(0))
            Next
        End If
    End Sub


#End Region


    Private Sub ComboBox_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        _value = Nothing
    End Sub
End Class
