' EasyOA is a facade over the OA module routines: almost every member forwards to ModMain, ModFc
' or ModOffic, and the user, group, file-store and task-grid properties read and write ModMain
' fields, so all EasyOA instances share that state. Assigning Connection also reloads the two
' document-pack file-store settings, so values set through those properties before the connection
' is assigned are overwritten. The instance listens to the EasyUser login events and keeps one
' t_OA_OnlineUser row per user and machine. The EventHandler class lets outside code subscribe to
' task-message and examine events, which only this assembly can raise through its Friend methods.
Imports Easy.Win.EasyWhere

Public Class EasyOA
    ''' <summary>
    ''' WithEvents binds the object returned by EasyUser.EventHandler to the Handles clauses of
    ''' UserEvent_BeforeLogin and UserEvent_AfterLogin, so those subs run whenever that object
    ''' raises its login events.
    ''' </summary>
    Private WithEvents UserEvent As EasyUser.EventHandler = EasyUser.EventHandler

    Public Property Connection() As EasyDBConnection
        Get
            Return Cnn
        End Get
        Set(ByVal Value As EasyDBConnection)
            Cnn = Value
            ' Val turns the stored text into a number, with 1 passed to ReadPublicValue as the
            ' second argument; non-numeric text gives 0, and a leading number such as "2x" gives
            ' 2, before the result is assigned to the enum-typed property.
            OA_DocPack_File_StoreType = Val(EasyUser.ReadPublicValue("@OA_DocPack_File_StoreType", 1))
            OA_DocPack_File_StorePath = EasyUser.ReadPublicValue("@OA_DocPack_File_StorePath", Nothing)
        End Set
    End Property

    ''' <summary>
    ''' Both ID properties live in ModMain, so a value set through one EasyOA instance is seen by
    ''' every other instance and by module code.
    ''' </summary>
    Public Property GroupID() As Integer
        Get
            Return ModMain.GroupID
        End Get
        Set(ByVal Value As Integer)
            ModMain.GroupID = Value
        End Set
    End Property

    Public Property UserID() As Integer
        Get
            Return ModMain.UserID
        End Get
        Set(ByVal Value As Integer)
            ModMain.UserID = Value
        End Set
    End Property

    ''' <summary>
    ''' Uses whatever Cnn and ModMain.UserID currently hold, so both must be set first; the overload
    ''' below takes them as arguments and leaves the stored values untouched.
    ''' </summary>
    Public Function GetLoginAs() As Boolean
        Return ModMain.GetLoginAs(Cnn, ModMain.UserID)
    End Function

    Public Function GetLoginAs(ByVal Cnn As EasyDBConnection, ByVal UserID As Integer) As Boolean
        Return ModMain.GetLoginAs(Cnn, UserID)
    End Function

    ''' <summary>
    ''' The getter and setter go straight to IEventHandler; assigning a new object does not move
    ''' subscriptions made on the previous one.
    ''' </summary>
    Public Property EventHandler() As EventHandler
        Get
            Return IEventHandler
        End Get
        Set(ByVal value As EventHandler)
            IEventHandler = value
        End Set
    End Property

    Public Property OA_DocPack_File_StoreType() As FileStoreTypeEnum
        Get
            Return ModMain.OA_DocPack_File_StoreType
        End Get
        Set(ByVal value As FileStoreTypeEnum)
            ModMain.OA_DocPack_File_StoreType = value
        End Set
    End Property

    Public Property OA_DocPack_File_StorePath() As String
        Get
            Return ModMain.OA_DocPack_File_StorePath
        End Get
        Set(ByVal value As String)
            ModMain.OA_DocPack_File_StorePath = value
        End Set
    End Property

    Public Property TaskMsgGrid() As TaskMsgGrid
        Get
            Return ModMain.TaskMsgGrid
        End Get
        Set(ByVal value As TaskMsgGrid)
            ModMain.TaskMsgGrid = value
        End Set
    End Property

    ''' <summary>
    ''' With no document, the call passes an empty DocInfoID and examine step 0.
    ''' </summary>
    Public Function SelExamineLeader() As String
        Return ModMain.SelExamineLeader("", 0)
    End Function

    Public Function SelExamineLeader(ByVal DocInfoID As String, ByVal ExamineStep As Int16) As String
        Return ModMain.SelExamineLeader(DocInfoID, ExamineStep)
    End Function

    Public Sub NotifyMgr()
        ModMain.NotifyMgr()
    End Sub

    Public Function NotifyAdd() As String
        Return ModMain.NotifyAdd()
    End Function

    Public Function NotifyEdit(ByVal NotifyID As String) As Boolean
        Return ModMain.NotifyEdit(NotifyID)
    End Function

    Public Sub NotifyRead(ByVal NotifyID As String)
        ModMain.NotifyRead(NotifyID)
    End Sub

    ''' <summary>
    ''' Runs before the login completes, so UserID is still the previously stored user; that user's
    ''' row for this machine is removed, and only when a connection with a non-empty connection
    ''' string exists.
    ''' </summary>
    Private Sub UserEvent_BeforeLogin(ByVal sender As Object, ByVal e As EasyUser.EventHandler.LoginEventArgs) Handles UserEvent.BeforeLogin
        If Cnn IsNot Nothing AndAlso Cnn.ConnectionString <> "" Then
            ' Single quotes in the machine name are doubled so the name stays inside the SQL
            ' literal, for example O'NEIL becomes 'O''NEIL'; UserID is an Integer and is
            ' concatenated as digits.
            Cnn.Execute("Delete from t_OA_OnlineUser Where FUserID=" & UserID & " And FLoginMachine='" & Replace(Environment.MachineName, "'", "''") & "'")
        End If
    End Sub

    ''' <summary>
    ''' Works through e.ConnectionMain and e.LoginUserID rather than Cnn and UserID, so it records
    ''' the user who has just logged in.
    ''' </summary>
    Private Sub UserEvent_AfterLogin(ByVal sender As Object, ByVal e As EasyUser.EventHandler.LoginEventArgs) Handles UserEvent.AfterLogin
        ' Count, then delete, then insert leaves exactly one row for this user and machine, even
        ' if an earlier session left a stale row behind.
        If e.ConnectionMain.GetSingleValue("Select count(*) from t_OA_OnlineUser Where FUserID=" & e.LoginUserID & " And FLoginMachine='" & Replace(Environment.MachineName, "'", "''") & "'") > 0 Then
            e.ConnectionMain.Execute("Delete from t_OA_OnlineUser Where FUserID=" & e.LoginUserID & " And FLoginMachine='" & Replace(Environment.MachineName, "'", "''") & "'")
        End If
        ' getdate() is evaluated by the database server, so FLoginDate follows the server clock
        ' rather than the client's.
        e.ConnectionMain.Execute("Insert Into t_OA_OnlineUser(FUserID,FLoginMachine,FLoginDate)Values(" & e.LoginUserID & ",'" & Replace(Environment.MachineName, "'", "''") & "',getdate())")
    End Sub

    Public Sub UrgeSend(ByVal TaskName As String, ByVal ReceiverID As String)
        ModMain.UrgeSend(TaskName, ReceiverID)
    End Sub

    Public Sub UrgeSend(ByVal UrgeID As String)
        ModMain.UrgeSend(UrgeID)
    End Sub

    ''' <summary>
    ''' The optional parameters default to no attachment filter, legend and files center shown, and
    ''' no attachment title; all of them are passed on unchanged.
    ''' </summary>
    Public Sub OpenDocPack(ByVal DocPackID As String, ByVal FuncID As String, Optional ByVal AttachFilterParas As ParameterCollection = Nothing, Optional ByVal ShowLegend As Boolean = True, Optional ByVal ShowFilesCenter As Boolean = True, Optional ByVal AttachTitle As String = Nothing)
        ModMain.OpenDocPack(DocPackID, FuncID, AttachFilterParas, ShowLegend, ShowFilesCenter, AttachTitle)
    End Sub

    Public Sub TaskRelease()
        ModMain.TaskRelease()
    End Sub

    Public Function WorkPackAdd() As String
        Return ModMain.WorkPackAdd()
    End Function

    Public Function SendEMail(ByVal ToAddress As String, ByVal Subject As String, ByVal Body As String, ByVal Attachment() As File, ByVal ShowEMailForm As Boolean) As Boolean
        Return ModMain.SendEMail(ToAddress, Subject, Body, Attachment, ShowEMailForm)
    End Function

    ''' <summary>
    ''' Passes Nothing for the attachments.
    ''' </summary>
    Public Function SendEMail(ByVal ToAddress As String, ByVal Subject As String, ByVal Body As String, ByVal ShowEMailForm As Boolean) As Boolean
        Return ModMain.SendEMail(ToAddress, Subject, Body, Nothing, ShowEMailForm)
    End Function

    ''' <summary>
    ''' Opens the e-mail form with empty address, subject and body and no attachments.
    ''' </summary>
    Public Function SendEMail() As Boolean
        Return ModMain.SendEMail("", "", "", Nothing, True)
    End Function

    ''' <summary>
    ''' ReturnMsg is ByRef so that ModFc can hand back a message together with the Boolean result.
    ''' </summary>
    Public Function ExamineOKAndFinish(ByVal QueryType As QueryTypeEnum, ByVal QueryID As String, ByVal DataID As Integer, ByVal OrgID As String, ByVal CheckComment As String, ByRef ReturnMsg As String) As Boolean
        Return ModFc.ExamineOKAndFinish(QueryType, QueryID, DataID, OrgID, CheckComment, ReturnMsg)
    End Function

    ''' <summary>
    ''' Unlike ExamineOKAndFinish and ExamineReturn, this takes CheckComment before OrgID; both are
    ''' Strings, so swapping them still compiles.
    ''' </summary>
    Public Function ExamineReferToNextStep(ByVal QueryType As QueryTypeEnum, ByVal QueryID As String, ByVal DataID As Integer, ByVal CheckComment As String, ByVal OrgID As String, ByVal ToOrgID As String, ByRef ReturnMsg As String) As Boolean
        Return ModFc.ExamineReferToNextStep(QueryType, QueryID, DataID, CheckComment, OrgID, ToOrgID, ReturnMsg)
    End Function

    Public Function ExamineReturn(ByVal QueryType As QueryTypeEnum, ByVal QueryID As String, ByVal DataID As Integer, ByVal OrgID As String, ByVal CheckComment As String, ByRef ReturnMsg As String) As Boolean
        Return ModFc.ExamineReturn(QueryType, QueryID, DataID, OrgID, CheckComment, ReturnMsg)
    End Function

    Public Function GetExamineReferToOrg(ByVal QueryType As QueryTypeEnum, ByVal QueryID As String, ByVal ID As Integer) As String
        Return ModFc.GetExamineReferToOrg(QueryType, QueryID, ID)
    End Function

    Public Sub ExportToExcelForBasicEditor(ByVal ItemClassID As String, ByVal DataEditor As EasyBase.BasicDataEditor, ByVal DocInfoID As String, ByVal ShowSaveAsDialog As Boolean, ByVal FileName As String, ByVal OpenPrompt As Boolean)
        ModOffic.ExportToExcelForBasicEditor(ItemClassID, DataEditor, DocInfoID, ShowSaveAsDialog, FileName, OpenPrompt)
    End Sub

    Public Sub ExportToWordForBasicEditor(ByVal ItemClassID As String, ByVal DataEditor As EasyBase.BasicDataEditor, ByVal DocInfoID As String, ByVal ShowSaveAsDialog As Boolean, ByVal FileName As String, ByVal OpenPrompt As Boolean)
        ModOffic.ExportToWordForBasicEditor(ItemClassID, DataEditor, DocInfoID, ShowSaveAsDialog, FileName, OpenPrompt)
    End Sub

    ''' <summary>
    ''' The Shared members can be called without an instance, yet they reach the same ModMain state
    ''' that the instance properties set.
    ''' </summary>
    Public Shared Function OASubmit(ByVal QueryID As String, ByVal ID As String) As Boolean
        Return ModMain.OASubmit(QueryID, ID)
    End Function

    Public Shared Sub Examine(ByVal QueryID As String, ByVal ID As String)
        ModMain.Examine(QueryID, ID)
    End Sub

    Public Shared Sub UnExamine(ByVal QueryID As String, ByVal ID As String)
        ModMain.UnExamine(QueryID, ID)
    End Sub

    Public Shared Sub ShowExamineDetail(ByVal FileID As String)
        ModMain.ShowExamineDetail(FileID)
    End Sub

End Class

''' <summary>
''' Each event is public so outside code can subscribe, but it is raised only through a Friend
''' method, so only code in this assembly can fire it.
''' </summary>
Public Class EventHandler
    Public Event OnHistoryTaskMsgOpen(ByVal sender As Object, ByVal e As OnHistoryTaskMsgOpenEventArgs)
    ''' <summary>
    ''' Passes the caller's sender through, whereas the three examine raisers below always send this
    ''' EventHandler object as sender.
    ''' </summary>
    Friend Sub _OnHistoryTaskMsgOpen(ByVal sender As Object, ByVal e As OnHistoryTaskMsgOpenEventArgs)
        RaiseEvent OnHistoryTaskMsgOpen(sender, e)
    End Sub

    ''' <summary>
    ''' The fields are Friend so that raising code in the assembly can fill them, and subscribers
    ''' can still change them through the public setters.
    ''' </summary>
    Public Class OnHistoryTaskMsgOpenEventArgs
        Friend m_MsgType As String
        Friend m_TaskMsgID As String
        Public Property MsgType() As String
            Get
                Return m_MsgType
            End Get
            Set(ByVal value As String)
                m_MsgType = value
            End Set
        End Property

        Public Property TaskMsgID() As String
            Get
                Return m_TaskMsgID
            End Get
            Set(ByVal value As String)
                m_TaskMsgID = value
            End Set
        End Property

        ''' <summary>
        ''' The args object is a class shared by the raiser and every handler, so a value a handler
        ''' writes here can still be read by the raiser after RaiseEvent returns.
        ''' </summary>
        Private m_UnDoDefault As Boolean
        Public Property UnDoDefault() As Boolean
            Get
                Return m_UnDoDefault
            End Get
            Set(ByVal value As Boolean)
                m_UnDoDefault = value
            End Set
        End Property
    End Class

    Public Event AfterExamineSubmit(ByVal sender As Object, ByVal e As ExamineSubmitEventArgs)
    Public Event AfterExaminePass(ByVal sender As Object, ByVal e As ExaminePassEventArgs)
    Public Event AfterExamineReturn(ByVal sender As Object, ByVal e As ExamineReturnEventArgs)

    Friend Sub _AfterExamineSubmit(ByVal e As ExamineSubmitEventArgs)
        RaiseEvent AfterExamineSubmit(Me, e)
    End Sub

    Friend Sub _AfterExaminePass(ByVal e As ExaminePassEventArgs)
        RaiseEvent AfterExaminePass(Me, e)
    End Sub

    Friend Sub _AfterExamineReturn(ByVal e As ExamineReturnEventArgs)
        RaiseEvent AfterExamineReturn(Me, e)
    End Sub

    ''' <summary>
    ''' Subscribers get read-only properties; the Friend fields are filled by assembly code before
    ''' _AfterExamineSubmit is called, and the From and To pairs describe the submitter and the
    ''' receiver with their examine steps.
    ''' </summary>
    Public Class ExamineSubmitEventArgs
        Friend m_QueryType As QueryTypeEnum
        Public ReadOnly Property QueryType() As QueryTypeEnum
            Get
                Return m_QueryType
            End Get
        End Property

        Friend m_QueryID As String
        Public ReadOnly Property QueryID() As String
            Get
                Return m_QueryID
            End Get
        End Property

        Friend m_DataForm As Object
        Public ReadOnly Property DataForm() As Object
            Get
                Return m_DataForm
            End Get
        End Property

        Friend m_FromID As String
        Public ReadOnly Property FromID() As String
            Get
                Return m_FromID
            End Get
        End Property

        Friend m_FromName As String
        Public ReadOnly Property FromName() As String
            Get
                Return m_FromName
            End Get
        End Property

        Friend m_FromExamineStep As Integer
        Public ReadOnly Property FromExamineStep() As Integer
            Get
                Return m_FromExamineStep
            End Get
        End Property

        Friend m_ToID As String
        Public ReadOnly Property ToID() As String
            Get
                Return m_ToID
            End Get
        End Property

        Friend m_ToName As String
        Public ReadOnly Property ToName() As String
            Get
                Return m_ToName
            End Get
        End Property

        Friend m_ToExamineStep As Integer
        Public ReadOnly Property ToExamineStep() As Integer
            Get
                Return m_ToExamineStep
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Holds the same query, form and sender fields as the submit args, but has no receiver or step
    ''' values.
    ''' </summary>
    Public Class ExaminePassEventArgs
        Friend m_QueryType As QueryTypeEnum
        Public ReadOnly Property QueryType() As QueryTypeEnum
            Get
                Return m_QueryType
            End Get
        End Property

        Friend m_QueryID As String
        Public ReadOnly Property QueryID() As String
            Get
                Return m_QueryID
            End Get
        End Property

        Friend m_DataForm As Object
        Public ReadOnly Property DataForm() As Object
            Get
                Return m_DataForm
            End Get
        End Property

        Friend m_FromID As String
        Public ReadOnly Property FromID() As String
            Get
                Return m_FromID
            End Get
        End Property

        Friend m_FromName As String
        Public ReadOnly Property FromName() As String
            Get
                Return m_FromName
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Adds a single ExamineStep to the common fields and has no To side.
    ''' </summary>
    Public Class ExamineReturnEventArgs
        Friend m_QueryType As QueryTypeEnum
        Public ReadOnly Property QueryType() As QueryTypeEnum
            Get
                Return m_QueryType
            End Get
        End Property

        Friend m_QueryID As String
        Public ReadOnly Property QueryID() As String
            Get
                Return m_QueryID
            End Get
        End Property

        Friend m_DataForm As Object
        Public ReadOnly Property DataForm() As Object
            Get
                Return m_DataForm
            End Get
        End Property

        Friend m_FromID As String
        Public ReadOnly Property FromID() As String
            Get
                Return m_FromID
            End Get
        End Property

        Friend m_FromName As String
        Public ReadOnly Property FromName() As String
            Get
                Return m_FromName
            End Get
        End Property

        Friend m_ExamineStep As Integer
        Public ReadOnly Property ExamineStep() As Integer
            Get
                Return m_ExamineStep
            End Get
        End Property
    End Class
End Class
