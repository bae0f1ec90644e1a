Imports C1.Win.C1Command

''' <summary>
''' The list of a custom query (CustomDataList): QueryType 1 a query of t_r_sql_query, 0 an SQL
''' report. Its commands, and those a program adds (MiriBex.CustomDataListCommands), are first
''' raised on the bills' event hub (CustomDataListCommandClick); a handler that does the command
''' sets Handled.
''' </summary>
Public Class CustomDataListForm
    Inherits DataListForm

    Public Sub New()
        MyBase.New()
        Me.Name = "CustomDataListForm"
    End Sub

    Protected Overrides ReadOnly Property SettingKey() As String
        Get
            Return "MiriBex-" & QueryType & "-" & QueryID & "-CustomDataList"
        End Get
    End Property

    ''' <summary>
    ''' The filter dialog of the query, then the data it selects.
    ''' </summary>
    Protected Overrides Sub DoSearch()
        Dim Found As Boolean
        If QueryType = 0 Then
            Found = EasyWhere.GetWhere(QueryID, Win.EasyWhere.QueryTypeEnum.Report, Nothing, False, Nothing)
        Else
            Found = EasyWhere.GetWhere(QueryID, QueryType)
        End If
        If Found Then ShowData(EasyWhere.WhereString, EasyWhere.HavingString, EasyWhere.OrderByString & "", EasyWhere.WhereDepiction)
    End Sub

    Protected Overrides Function CommandHandled(ByVal Command As C1Command) As Boolean
        Dim e As New EventHandler.DataListCommandClickEventArgs
        e._QueryID = QueryID
        e._CommandName = Command.Name
        e._Grid = Grid
        IEventHandler._CustomDataListCommandClick(Me, e)
        Return e.Handled
    End Function

End Class
