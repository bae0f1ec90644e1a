''' <summary>
''' The events of the report windows. The programs take it from EasyReport.EventHandler and
''' handle them WithEvents; the report forms raise them through the Friend _Xxx methods. The
''' Friend m_/_ fields of the arguments are filled inside this assembly; handlers read them through
''' read-only properties and may write the public flags (Cancel, UnDoDefault, Handled, ...).
''' </summary>
Public Class EventHandler

    ''' <summary>
    ''' Carries the arguments of both BeforeLoad and AfterLoad. A handler gets the same object type
    ''' from each event, with ReportID and ReportGrid filled by the report form.
    ''' </summary>
    Public Class LoadEventArgs
        ''' <summary>
        ''' Friend, so only code in this assembly can set it. Handlers see it only through the
        ''' read-only ReportID property.
        ''' </summary>
        Friend _ReportID As String
        Friend _ReportGrid As EasyGrid
        ''' <summary>A handler sets it to read a separate saved grid layout for the report.</summary>
        Public AttachDynID As String
        Public ReadOnly Property ReportID() As String
            Get
                Return _ReportID
            End Get
        End Property
        Public ReadOnly Property ReportGrid() As EasyGrid
            Get
                Return _ReportGrid
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Cancel is a Boolean without an initializer, so it starts as False. A handler that leaves it
    ''' alone does not keep the window open.
    ''' </summary>
    Public Class ClosingEventArgs
        Friend _ReportID As String
        ''' <summary>True keeps the report window open.</summary>
        Public Cancel As Boolean
        Public ReadOnly Property ReportID() As String
            Get
                Return _ReportID
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Shared by CommandClick, OnHelpClick and OnAboutClick. All three events therefore offer the
    ''' same UnDoDefault flag, which starts as False.
    ''' </summary>
    Public Class CommandClickEventArgs
        Friend _ReportID As String
        Friend _CommandName As String
        ''' <summary>True stops the report's own action for the command.</summary>
        Public UnDoDefault As Boolean
        Public ReadOnly Property ReportID() As String
            Get
                Return _ReportID
            End Get
        End Property
        Public ReadOnly Property CommandName() As String
            Get
                Return _CommandName
            End Get
        End Property
    End Class

    ''' <summary>
    ''' UnDoDefault starts as False. The report's own double-click action is stopped only when a
    ''' handler sets it.
    ''' </summary>
    Public Class GridDoubleClickEventArgs
        Friend _ReportID As String
        Friend _ReportGrid As EasyGrid
        ''' <summary>True stops the report from opening the data of the row.</summary>
        Public UnDoDefault As Boolean
        Public ReadOnly Property ReportID() As String
            Get
                Return _ReportID
            End Get
        End Property
        Public ReadOnly Property ReportGrid() As EasyGrid
            Get
                Return _ReportGrid
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Mixes read-only context (ReportID, ReportGrid, BasicTree, Parameters) with public fields a
    ''' handler may rewrite before the refresh runs. The form reads those fields back after raising
    ''' the event.
    ''' </summary>
    Public Class BeforeRefreshDataEventArgs
        Friend _ReportID As String
        Friend _ReportGrid As EasyGrid
        Friend _BasicTree As Easy.Win.EasyBase.BasicTreeView
        ''' <summary>
        ''' The read-only Parameters property stops a handler from replacing this collection, but it
        ''' still hands out the collection the form filled.
        ''' </summary>
        Friend m_Parameters As Easy.Win.EasyWhere.ParameterCollection
        ''' <summary>True stops the refresh.</summary>
        Public Cancel As Boolean
        ''' <summary>The filter of the selected tree node; a handler may change it.</summary>
        Public NodeFilterSQL As String
        ''' <summary>
        ''' The description paired with NodeFilterSQL; a handler that changes the filter can change
        ''' its text to match.
        ''' </summary>
        Public NodeFilterDescribe As String
        ''' <summary>Whether the node filter is applied (True unless a handler clears it).</summary>
        Public UseNodeFilterSQL As Boolean
        ''' <summary>An extra filter a handler adds to this refresh.</summary>
        Public DynamicFilterSQL As String = ""
        ''' <summary>
        ''' Both dynamic fields start as "" rather than Nothing, so a handler that adds no filter
        ''' leaves empty strings. NodeFilterSQL, by contrast, starts as Nothing unless the form sets
        ''' it.
        ''' </summary>
        Public DynamicFilterDescribe As String = ""
        Public ReadOnly Property ReportID() As String
            Get
                Return _ReportID
            End Get
        End Property
        Public ReadOnly Property ReportGrid() As EasyGrid
            Get
                Return _ReportGrid
            End Get
        End Property
        Public ReadOnly Property BasicTree() As Easy.Win.EasyBase.BasicTreeView
            Get
                Return _BasicTree
            End Get
        End Property
        Public ReadOnly Property Parameters() As Easy.Win.EasyWhere.ParameterCollection
            Get
                Return m_Parameters
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Has no writable members, so AfterRefreshData handlers can only read what the refresh used.
    ''' The three filter pairs (attach, node, dynamic) each hold an SQL text and its description.
    ''' </summary>
    Public Class AfterRefreshDataEventArgs
        Friend _ReportID As String
        Friend _ReportGrid As EasyGrid
        Friend _BasicTree As Easy.Win.EasyBase.BasicTreeView
        Friend m_Parameters As Easy.Win.EasyWhere.ParameterCollection
        ''' <summary>
        ''' Exposed as SourceString. Like the other m_ fields, it is set only inside this assembly.
        ''' </summary>
        Friend m_SourceString As String
        Friend m_AttachFilterSQL As String
        Friend m_AttachFilterDescribe As String
        Friend m_NodeFilterSQL As String
        Friend m_NodeFilterDescribe As String
        Friend m_DynamicFilterSQL As String
        Friend m_DynamicFilterDescribe As String
        Public ReadOnly Property ReportID() As String
            Get
                Return _ReportID
            End Get
        End Property
        Public ReadOnly Property ReportGrid() As EasyGrid
            Get
                Return _ReportGrid
            End Get
        End Property
        Public ReadOnly Property BasicTree() As Easy.Win.EasyBase.BasicTreeView
            Get
                Return _BasicTree
            End Get
        End Property
        Public ReadOnly Property Parameters() As Easy.Win.EasyWhere.ParameterCollection
            Get
                Return m_Parameters
            End Get
        End Property
        Public ReadOnly Property SourceString() As String
            Get
                Return m_SourceString
            End Get
        End Property
        Public ReadOnly Property AttachFilterSQL() As String
            Get
                Return m_AttachFilterSQL
            End Get
        End Property
        Public ReadOnly Property AttachFilterDescribe() As String
            Get
                Return m_AttachFilterDescribe
            End Get
        End Property
        Public ReadOnly Property NodeFilterSQL() As String
            Get
                Return m_NodeFilterSQL
            End Get
        End Property
        Public ReadOnly Property NodeFilterDescribe() As String
            Get
                Return m_NodeFilterDescribe
            End Get
        End Property
        Public ReadOnly Property DynamicFilterSQL() As String
            Get
                Return m_DynamicFilterSQL
            End Get
        End Property
        Public ReadOnly Property DynamicFilterDescribe() As String
            Get
                Return m_DynamicFilterDescribe
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Handled starts as False. A handler that fills the Chart itself sets it to True.
    ''' </summary>
    Public Class OnSetChartDataEventArgs
        Friend m_ReportID As String
        Friend m_Grid As EasyGrid
        Friend m_Chart As C1.Win.C1Chart.C1Chart
        ''' <summary>True when the handler filled the chart itself.</summary>
        Public Handled As Boolean
        Public ReadOnly Property ReportID() As String
            Get
                Return m_ReportID
            End Get
        End Property
        Public ReadOnly Property Grid() As EasyGrid
            Get
                Return m_Grid
            End Get
        End Property
        Public ReadOnly Property Chart() As C1.Win.C1Chart.C1Chart
            Get
                Return m_Chart
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Each Friend _Xxx method below raises its event on the calling thread. RaiseEvent runs every
    ''' attached handler before returning, so the form can read Cancel, UnDoDefault or Handled right
    ''' after the call. With no handler attached, nothing runs and the flags keep their defaults.
    ''' </summary>
    Public Event BeforeLoad(ByVal sender As Object, ByVal e As LoadEventArgs)
    ''' <summary>
    ''' The sender is passed through unchanged, so handlers receive the report form that made the
    ''' call, not this EventHandler.
    ''' </summary>
    Friend Sub _BeforeLoad(ByVal sender As Object, ByVal e As LoadEventArgs)
        RaiseEvent BeforeLoad(sender, e)
    End Sub
    Public Event AfterLoad(ByVal sender As Object, ByVal e As LoadEventArgs)
    Friend Sub _AfterLoad(ByVal sender As Object, ByVal e As LoadEventArgs)
        RaiseEvent AfterLoad(sender, e)
    End Sub
    ''' <summary>
    ''' Every Closing handler gets the same ClosingEventArgs object. A later handler can therefore
    ''' reset a Cancel that an earlier one set, and the last write wins.
    ''' </summary>
    Public Event Closing(ByVal sender As Object, ByVal e As ClosingEventArgs)
    Friend Sub _Closing(ByVal sender As Object, ByVal e As ClosingEventArgs)
        RaiseEvent Closing(sender, e)
    End Sub
    ''' <summary>
    ''' Raised when a report command is clicked. CommandName tells handlers which command it was.
    ''' </summary>
    Public Event CommandClick(ByVal sender As Object, ByVal e As CommandClickEventArgs)
    Friend Sub _CommandClick(ByVal sender As Object, ByVal e As CommandClickEventArgs)
        RaiseEvent CommandClick(sender, e)
    End Sub
    Public Event GridDoubleClick(ByVal sender As Object, ByVal e As GridDoubleClickEventArgs)
    Friend Sub _GridDoubleClick(ByVal sender As Object, ByVal e As GridDoubleClickEventArgs)
        RaiseEvent GridDoubleClick(sender, e)
    End Sub
    ''' <summary>
    ''' Uses CommandClickEventArgs, so a help handler can set UnDoDefault just as a CommandClick
    ''' handler can.
    ''' </summary>
    Public Event OnHelpClick(ByVal sender As Object, ByVal e As CommandClickEventArgs)
    Friend Sub _OnHelpClick(ByVal sender As Object, ByVal e As CommandClickEventArgs)
        RaiseEvent OnHelpClick(sender, e)
    End Sub
    ''' <summary>
    ''' Uses the same argument type as OnHelpClick, with its own event so that programs can handle
    ''' About separately.
    ''' </summary>
    Public Event OnAboutClick(ByVal sender As Object, ByVal e As CommandClickEventArgs)
    Friend Sub _OnAboutClick(ByVal sender As Object, ByVal e As CommandClickEventArgs)
        RaiseEvent OnAboutClick(sender, e)
    End Sub
    ''' <summary>
    ''' Handlers may set Cancel or change the node and dynamic filters. These changes take effect
    ''' only because the form reads the object after this call returns.
    ''' </summary>
    Public Event BeforeRefreshData(ByVal sender As Object, ByVal e As BeforeRefreshDataEventArgs)
    Friend Sub _BeforeRefreshData(ByVal sender As Object, ByVal e As BeforeRefreshDataEventArgs)
        RaiseEvent BeforeRefreshData(sender, e)
    End Sub
    ''' <summary>
    ''' Raised with a separate AfterRefreshDataEventArgs, so changes made to a
    ''' BeforeRefreshDataEventArgs are not visible here except through values the form copies.
    ''' </summary>
    Public Event AfterRefreshData(ByVal sender As Object, ByVal e As AfterRefreshDataEventArgs)
    Friend Sub _AfterRefreshData(ByVal sender As Object, ByVal e As AfterRefreshDataEventArgs)
        RaiseEvent AfterRefreshData(sender, e)
    End Sub
    ''' <summary>
    ''' If several handlers are attached, any one of them may set Handled. No handler can see
    ''' whether the form will draw the chart afterwards.
    ''' </summary>
    Public Event OnSetChartData(ByVal sender As Object, ByVal e As OnSetChartDataEventArgs)
    Friend Sub _OnSetChartData(ByVal sender As Object, ByVal e As OnSetChartDataEventArgs)
        RaiseEvent OnSetChartData(sender, e)
    End Sub
End Class

''' <summary>How the basic data of a report's tree are kept.</summary>
Public Enum EFilterBasicDataStyle
    ''' <summary>items under item classes</summary>
    Normal = 0
    ''' <summary>items in folders (groups) of their own table</summary>
    Folder = 1
End Enum
