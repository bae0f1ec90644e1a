Imports Easy.Win.EasyWhere

''' <summary>
''' What the programs use of EasyReport: the connections, the user, the window settings and the
''' report windows. Like EasyBase and MiriBex it is a facade over module-level members, so a
''' value set through one instance is seen through every other.
''' </summary>
Public Class EasyReport

    ''' <summary>Sets both the main and the account connection.</summary>
    Public Property Connection() As EasyDBConnection
        Get
            Return CnnMain
        End Get
        Set(ByVal Value As EasyDBConnection)
            CnnMain = Value
            CnnAccount = Value
        End Set
    End Property
    Public Property ConnectionMain() As EasyDBConnection
        Get
            Return CnnMain
        End Get
        Set(ByVal Value As EasyDBConnection)
            CnnMain = Value
        End Set
    End Property
    Public Property ConnectionAccount() As EasyDBConnection
        Get
            Return CnnAccount
        End Get
        Set(ByVal Value As EasyDBConnection)
            CnnAccount = Value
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
    Public Property AppPath() As String
        Get
            Return ModMain.AppPath
        End Get
        Set(ByVal Value As String)
            ModMain.AppPath = Value
        End Set
    End Property
    ''' <summary>A Form makes the report windows MDI children; a tabbed container takes them as pages.</summary>
    Public Property MdiParent() As Object
        Get
            Return ModMain.MdiParent
        End Get
        Set(ByVal Value As Object)
            ModMain.MdiParent = Value
        End Set
    End Property
    Public Property StatusBarStatePanel() As ToolStripStatusLabel
        Get
            Return ModMain.StatusBarStatePanel
        End Get
        Set(ByVal Value As ToolStripStatusLabel)
            ModMain.StatusBarStatePanel = Value
        End Set
    End Property
    Public Property StatusBarHelpPanel() As ToolStripStatusLabel
        Get
            Return ModMain.StatusBarHelpPanel
        End Get
        Set(ByVal Value As ToolStripStatusLabel)
            ModMain.StatusBarHelpPanel = Value
        End Set
    End Property
    Public ReadOnly Property EventHandler() As EventHandler
        Get
            Return IEventHandler
        End Get
    End Property

    ''' <summary>Opens a report window (see ModReport.ShowReport); the window is returned when it is modeless.</summary>
    Public Function ShowReport(ByVal ReportID As String, _
                        Optional ByVal Modal As FormShowConstants = FormShowConstants.vbModeless, _
                        Optional ByVal RetrieveAfterOpen As RetrieveAfterOpenEnum = RetrieveAfterOpenEnum.None, _
                        Optional ByVal FilterSQLInitFixed As String = Nothing, _
                        Optional ByVal FilterDescInitFixed As String = Nothing, _
                        Optional ByVal FilterSQLInitTemp As String = Nothing, _
                        Optional ByVal FilterDescInitTemp As String = Nothing, _
                        Optional ByVal ParametersInit As ParameterCollection = Nothing, _
                        Optional ByVal FilterProjID As String = Nothing, _
                        Optional ByVal AttachDynID As String = Nothing, _
                        Optional ByVal ReportTitle As String = Nothing, _
                        Optional ByVal CheckViewable As Boolean = True, _
                        Optional ByVal FormBound As Object = Nothing, _
                        Optional ByVal Owner As Object = Nothing, _
                        Optional ByVal FormBorderStyle As System.Windows.Forms.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable) As Form
        Return ModReport.ShowReport(ReportID, Modal, RetrieveAfterOpen, FilterSQLInitFixed, FilterDescInitFixed, FilterSQLInitTemp, FilterDescInitTemp, ParametersInit, FilterProjID, AttachDynID, ReportTitle, CheckViewable, FormBound, Owner, FormBorderStyle)
    End Function

    ''' <summary>Opens a report window with the report's filter scheme FilterProjID applied.</summary>
    Public Function ShowReport(ByVal ReportID As String, ByVal FilterProjID As String, ByVal Modal As FormShowConstants, ByVal RetrieveAfterOpen As RetrieveAfterOpenEnum) As Form
        Return ModReport.ShowReport(ReportID, FilterProjID, Modal, RetrieveAfterOpen)
    End Function

    ''' <summary>The data related to a record in a window of its own (see ModReport.ShowRelationData).</summary>
    Public Function ShowRelationData(ByVal QueryType As Integer, ByVal ClassID As String, ByVal KeyValue As Object, ByVal OwnerForm As Form, ByVal SrcObject As Object, ByVal KeyFieldName As String) As Form
        Return ModReport.ShowRelationData(QueryType, ClassID, KeyValue, OwnerForm, SrcObject, KeyFieldName)
    End Function

    Public Function GetQuerySQL(ByVal Cnn As EasyDBConnection, ByVal QueryID As String, ByVal QueryType As Integer) As String
        Return ModReport.GetQuerySQL(Cnn, QueryID, QueryType)
    End Function

    ''' <summary>The filter parameters of an open report window; a handler of BeforeLoad may set their values.</summary>
    Public Function FilterParameters(ByVal Form As ReportForm) As ParameterCollection
        Return Form.Parameters
    End Function

End Class
