' Draws one straight line through the centre of a control that is transparent and cannot take
' focus, for use in templates. Every appearance property setter calls Invalidate, so a change is
' redrawn on the next paint. OnPaint does all the drawing, using a fresh pen each time. The DB_
' properties only hold values whose defaults match their DefaultValue attributes, and nothing in
' this class reads them.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D

''' <summary>
''' A horizontal or vertical line of a bill or print template, drawn across the middle of the
''' control in BorderColor, BorderWidth and DashStyle. A BorderStyle other than Solid draws nothing.
''' </summary>
Public Class Line
    Inherits System.Windows.Forms.Control

    Enum LineStyleEnum
        Horizontal = 0
        Vertical = 1
    End Enum

    Enum BorderStyleEnum
        Solid = 1
    End Enum

    Public Sub New()
        MyBase.New()
        ' ResizeRedraw re-centres the line whenever the control is resized, and UserPaint with
        ' AllPaintingInWmPaint leaves all drawing to OnPaint. SupportsTransparentBackColor must be
        ' set before BackColor is set to Transparent below, because WinForms throws otherwise.
        SetStyle(ControlStyles.SupportsTransparentBackColor Or ControlStyles.ResizeRedraw Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint, True)
        ' Selectable off, together with TabStop False, keeps the line out of focus and out of the
        ' tab order.
        SetStyle(ControlStyles.Selectable, False)
        Me.TabStop = False
        Me.BackColor = System.Drawing.Color.Transparent
        ' At this default size, a horizontal line falls at y = 3 / 2 = 1.5.
        Me.Size = New Size(100, 3)
    End Sub

    <DefaultValue(GetType(LineStyleEnum), "Horizontal")> Public Property LineStyle() As LineStyleEnum
        Get
            Return m_LineStyle
        End Get
        Set(ByVal Value As LineStyleEnum)
            m_LineStyle = Value
            ' Invalidate queues a repaint, so the new style is drawn without the caller having to
            ' refresh.
            Invalidate()
        End Set
    End Property
    Private m_LineStyle As LineStyleEnum = LineStyleEnum.Horizontal

    <DefaultValue(GetType(BorderStyleEnum), "Solid")> Public Property BorderStyle() As BorderStyleEnum
        Get
            Return m_BorderStyle
        End Get
        Set(ByVal Value As BorderStyleEnum)
            m_BorderStyle = Value
            Invalidate()
        End Set
    End Property
    Private m_BorderStyle As BorderStyleEnum = BorderStyleEnum.Solid

    Public Property BorderColor() As Color
        Get
            Return m_BorderColor
        End Get
        Set(ByVal Value As Color)
            m_BorderColor = Value
            Invalidate()
        End Set
    End Property
    Private m_BorderColor As Color = System.Drawing.Color.Black

    <DefaultValue(1)> Public Property BorderWidth() As Integer
        Get
            Return m_BorderWidth
        End Get
        Set(ByVal Value As Integer)
            m_BorderWidth = Value
            Invalidate()
        End Set
    End Property
    Private m_BorderWidth As Integer = 1

    <DefaultValue(GetType(DashStyle), "Solid")> Public Property DashStyle() As DashStyle
        Get
            Return m_DashStyle
        End Get
        Set(ByVal Value As DashStyle)
            m_DashStyle = Value
            Invalidate()
        End Set
    End Property
    Private m_DashStyle As DashStyle = Drawing2D.DashStyle.Solid

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        ' BorderStyleEnum has only Solid, so any other value cast into it skips drawing. A width
        ' of zero or less also draws nothing, which keeps the Pen from being built with a width it
        ' cannot use.
        If m_BorderStyle <> BorderStyleEnum.Solid OrElse m_BorderWidth <= 0 Then Exit Sub
        ' Using disposes the pen after each paint, because a new one is made on every call.
        Using p As New Pen(m_BorderColor, m_BorderWidth)
            ' Custom is not a style a pen can be given without a pattern; it is drawn solid.
            If m_DashStyle <> Drawing2D.DashStyle.Custom Then p.DashStyle = m_DashStyle
            If m_LineStyle = LineStyleEnum.Vertical Then
                ' Single division keeps half pixels: a client width of 3 gives x = 1.5, and a
                ' width of 10 gives x = 5.
                Dim x As Single = Me.ClientSize.Width / 2.0!
                e.Graphics.DrawLine(p, x, 0, x, Me.ClientSize.Height)
            Else
                Dim y As Single = Me.ClientSize.Height / 2.0!
                e.Graphics.DrawLine(p, 0, y, Me.ClientSize.Width, y)
            End If
        End Using
    End Sub

    <Browsable(False), DefaultValue(GetType(Short), "1")> Public Property DB_Visible() As Short
        Get
            Return m_DB_Visible
        End Get
        Set(ByVal Value As Short)
            m_DB_Visible = Value
        End Set
    End Property
    Private m_DB_Visible As Short = 1

    <DefaultValue(GetType([Object]), Nothing), Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> Public Property DB_VisibleExpress() As String
        Get
            Return m_DB_VisibleExpress
        End Get
        Set(ByVal Value As String)
            m_DB_VisibleExpress = Value
        End Set
    End Property
    Private m_DB_VisibleExpress As String

    ''' <summary>
    ''' Defaults to True when the template does not set it.
    ''' </summary>
    <DefaultValue(True), Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> Public Property DB_Print() As Boolean
        Get
            Return m_DB_Print
        End Get
        Set(ByVal Value As Boolean)
            m_DB_Print = Value
        End Set
    End Property
    Private m_DB_Print As Boolean = True

    <Browsable(False), DefaultValue(GetType(System.Windows.Forms.AnchorStyles), "5"), EditorBrowsable(EditorBrowsableState.Never)> Public Property DB_Anchor() As System.Windows.Forms.AnchorStyles
        Get
            Return m_DB_Anchor
        End Get
        Set(ByVal Value As System.Windows.Forms.AnchorStyles)
            m_DB_Anchor = Value
        End Set
    End Property
    ''' <summary>
    ''' Top (1) Or Left (4) is 5, which matches the "5" in the DefaultValue attribute, so the
    ''' designer treats this starting value as the default.
    ''' </summary>
    Private m_DB_Anchor As System.Windows.Forms.AnchorStyles = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left)

    <DefaultValue(GetType([Object]), Nothing), Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> Public Property DB_Tag() As String
        Get
            Return m_DB_Tag
        End Get
        Set(ByVal Value As String)
            m_DB_Tag = Value
        End Set
    End Property
    Private m_DB_Tag As String

End Class
