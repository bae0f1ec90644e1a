Imports System
Imports System.Windows.Forms
Imports System.Drawing
Imports System.ComponentModel
Imports System.Runtime.InteropServices

<System.Drawing.ToolboxBitmap(GetType(Panel), "Easy.Win.Panel.bmp")> _
Partial Public Class Panel
    Inherits System.Windows.Forms.Panel

    '控件初始宽度
    Public InitWidth As Integer

    '控件初始高度
    Public InitHeight As Integer
    '按照控件大小、字体缩放
    Public ScaleControlStyle As Short
    '滚动条新位置
    Private pNew As Point

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        AddHandler Me.MouseWheel, AddressOf Panel_MouseWheel
        AddHandler Me.Resize, AddressOf Panel_Resize
    End Sub

    ''' <summary>
    ''' Applies the scroll box position while it is being dragged, so the content follows the drag
    ''' instead of jumping only on release.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As Message)
        Const WM_HSCROLL As Integer = 276 ' 水平滚动 
        Const SB_THUMBTRACK As Integer = 5
        ' The mask also admits other message ids with these bits set, such as WM_VSCROLL (277);
        ' those fall into the vertical branch.
        If (m.Msg And WM_HSCROLL) = WM_HSCROLL Then
            ' The high word of wParam holds the thumb position and the low word the scroll code;
            ' the shift keeps the result within Short.
            Dim wParam As Short = CType(m.WParam.ToInt32 >> 16, Short)
            If (m.WParam.ToInt32 And &HFFFF) = SB_THUMBTRACK Then
                pNew = Me.AutoScrollPosition
                If m.Msg = WM_HSCROLL Then
                    pNew.X = wParam
                Else
                    pNew.Y = wParam
                End If
                ' pNew starts from the current position, so the axis not being dragged keeps
                ' where it is now.
                MyBase.AutoScrollPosition = pNew
            End If
        End If
        ' Default handling still runs after the position is set.
        MyBase.WndProc(m)
    End Sub
    Public Shadows Property AutoScrollPosition() As System.Drawing.Point
        Get
            ' The base getter returns negative offsets, and the base setter takes positive ones,
            ' so this returns the same form the setter takes.
            Return New Point(Math.Abs(MyBase.AutoScrollPosition.X), Math.Abs(MyBase.AutoScrollPosition.Y))
        End Get
        Set(ByVal Value As System.Drawing.Point)
            MyBase.AutoScrollPosition = Value
        End Set
    End Property
    ''' <summary>
    ''' The wheel and a change of size move the scroll position without WndProc seeing a thumb
    ''' drag, so pNew is brought up to the position they leave; a later drag of one bar then keeps
    ''' the other bar where it is.
    ''' </summary>
    Private Sub Panel_MouseWheel(ByVal sender As Object, ByVal e As MouseEventArgs)
        pNew = Me.AutoScrollPosition
    End Sub
    Private Sub Panel_Resize(ByVal sender As Object, ByVal e As EventArgs)
        pNew = Me.AutoScrollPosition
    End Sub
    Private m_DB_Anchor As AnchorStyles = AnchorStyles.Top Or AnchorStyles.Left
    Public Property DB_Anchor() As AnchorStyles
        Get
            Return m_DB_Anchor
        End Get
        Set(ByVal Value As AnchorStyles)
            m_DB_Anchor = Value
        End Set
    End Property

    Private m_DB_VisibleExpress As String
    <System.ComponentModel.Browsable(False), _
    System.ComponentModel.EditorBrowsable(ComponentModel.EditorBrowsableState.Never), _
    System.ComponentModel.DefaultValue(GetType(Object), Nothing)> _
    Public Property DB_VisibleExpress() As String
        Get
            Return m_DB_VisibleExpress
        End Get
        Set(ByVal Value As String)
            m_DB_VisibleExpress = Value
        End Set
    End Property

    Private m_DB_Visible As Short = 1
    <System.ComponentModel.Browsable(False), System.ComponentModel.DefaultValue(GetType(Short), "1")> _
    Public Property DB_Visible() As Short
        Get
            Return m_DB_Visible
        End Get
        Set(ByVal Value As Short)
            m_DB_Visible = Value
        End Set
    End Property
End Class
