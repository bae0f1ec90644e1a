' Stand-in for the ComponentOne library C1.Win.C1Command (not available here): docking tabs and their pages, on the
' WinForms TabControl and TabPage.
Imports System.ComponentModel

Namespace C1.Win.C1Command

    ''' <summary>A tab control whose pages are C1DockingTabPage; raises SelectedIndexChanging before a page change.</summary>
    Public Class C1DockingTab
        Inherits TabControl
        Implements ISupportInitialize

        Private m_TabsSpacing As Integer

        ''' <summary>Designer code's initialization bracket: the layout waits until EndInit.</summary>
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            SuspendLayout()
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            ResumeLayout()
        End Sub
        Private m_TabStyle As TabStyleEnum = TabStyleEnum.Default
        Private m_SelectedTabBold As Boolean
        Private m_BorderStyle As BorderStyle = BorderStyle.None

        Public Event SelectedIndexChanging As SelectedIndexChangingEventHandler

        ''' <summary>The selected page.</summary>
        Public Shadows Property SelectedTab() As C1DockingTabPage
            Get
                Return TryCast(MyBase.SelectedTab, C1DockingTabPage)
            End Get
            Set(ByVal value As C1DockingTabPage)
                MyBase.SelectedTab = value
            End Set
        End Property

        ''' <summary>Room between the tabs, in pixels.</summary>
        Public Property TabsSpacing() As Integer
            Get
                Return m_TabsSpacing
            End Get
            Set(ByVal value As Integer)
                m_TabsSpacing = value
                Padding = New Point(6 + value \ 2, Padding.Y)
            End Set
        End Property

        ''' <summary>Drawing style of the tabs, kept for the skins (the tabs are drawn as the system draws them).</summary>
        Public Property TabStyle() As TabStyleEnum
            Get
                Return m_TabStyle
            End Get
            Set(ByVal value As TabStyleEnum)
                m_TabStyle = value
            End Set
        End Property

        ''' <summary>Whether the selected tab's caption is bold.</summary>
        Public Property SelectedTabBold() As Boolean
            Get
                Return m_SelectedTabBold
            End Get
            Set(ByVal value As Boolean)
                m_SelectedTabBold = value
                DrawMode = If(value, TabDrawMode.OwnerDrawFixed, TabDrawMode.Normal)
                Invalidate()
            End Set
        End Property

        Public Property BorderStyle() As BorderStyle
            Get
                Return m_BorderStyle
            End Get
            Set(ByVal value As BorderStyle)
                m_BorderStyle = value
            End Set
        End Property

        ''' <summary>Raised while the old page is still the selected one.</summary>
        Protected Overrides Sub OnDeselecting(ByVal e As TabControlCancelEventArgs)
            RaiseEvent SelectedIndexChanging(Me, New SelectedIndexChangingEventArgs())
            MyBase.OnDeselecting(e)
        End Sub

        Protected Overrides Sub OnDrawItem(ByVal e As DrawItemEventArgs)
            MyBase.OnDrawItem(e)
            If e.Index < 0 OrElse e.Index >= TabPages.Count Then Return
            Dim selected As Boolean = (e.Index = SelectedIndex)
            Using f As New Font(Font, If(selected, FontStyle.Bold, FontStyle.Regular))
                TextRenderer.DrawText(e.Graphics, TabPages(e.Index).Text, f, e.Bounds, ForeColor, _
                    TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter Or TextFormatFlags.SingleLine)
            End Using
        End Sub
    End Class

    ''' <summary>A page of a docking tab; TabVisible takes its tab out of the tab row and puts it back in place.</summary>
    Public Class C1DockingTabPage
        Inherits TabPage

        Private m_TabVisible As Boolean = True
        Private m_HiddenFrom As TabControl
        Private m_HiddenIndex As Integer

        Public Property TabVisible() As Boolean
            Get
                Return m_TabVisible
            End Get
            Set(ByVal value As Boolean)
                If value = m_TabVisible Then Return
                m_TabVisible = value
                If Not value Then
                    Dim tab As TabControl = TryCast(Parent, TabControl)
                    If tab Is Nothing Then Return
                    m_HiddenFrom = tab
                    m_HiddenIndex = tab.TabPages.IndexOf(Me)
                    tab.TabPages.Remove(Me)
                ElseIf m_HiddenFrom IsNot Nothing AndAlso Not m_HiddenFrom.IsDisposed Then
                    m_HiddenFrom.TabPages.Insert(Math.Min(m_HiddenIndex, m_HiddenFrom.TabPages.Count), Me)
                    m_HiddenFrom = Nothing
                End If
            End Set
        End Property
    End Class

End Namespace
