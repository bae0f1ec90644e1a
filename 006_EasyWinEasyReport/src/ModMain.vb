' Holds state shared across the application: a parent form reference, helper objects created once,
' two database connections, the user ID and two status bar labels, plus two plain holder classes
' for a report row and a report cell.
Imports System.Windows.Forms
Imports Easy.Win.EasyGrid
Imports Easy.Win.EasyUser
Imports Easy.Win.EasyWhere
Imports Easy.Win.DB
Imports Easy.Win.MiriBex
Imports Easy.Win.EasyPrint
Imports Easy.Win.EasyBase
Imports Easy.Win.FC



Module ModMain

    Public MdiParent As Object
    ''' <summary>
    ''' Read once, when the module's fields are first initialized, so it holds the executable's
    ''' startup folder.
    ''' </summary>
    Public AppPath As String = Application.StartupPath

    Public IEventHandler As New EventHandler

    Public EasyWhere As New Global.Easy.Win.EasyWhere.EasyWhere
    Public EasyUser As New Global.Easy.Win.EasyUser.EasyUser
    Public EasyFc As New EasyFC
    Public MiriBex As New Global.Easy.Win.MiriBex.MiriBex
    Public EasyBase As New Global.Easy.Win.EasyBase.EasyBase
    Public EasyPrint As New Global.Easy.Win.EasyPrint.EasyPrint()
    ''' <summary>
    ''' These connections are declared without New, so they stay Nothing until something assigns
    ''' them.
    ''' </summary>
    Public CnnMain As EasyDBConnection
    Public CnnAccount As EasyDBConnection
    Public UserID As Integer
    Public StatusBarStatePanel As ToolStripStatusLabel
    Public StatusBarHelpPanel As ToolStripStatusLabel

End Module

Public Class RowInfo
    Public OriginalItemValue As New Collection

    Public SourceString As String
    Public DynamicSourceString As String
    Public Dynamic As Boolean
    Public SrcRow As Integer
    Public DynRowGroup As Integer
    ''' <summary>
    ''' Starts at -1 instead of the default zero, so an unset index can be told apart from index
    ''' zero.
    ''' </summary>
    Public DynGroupIndex As Integer = -1
End Class

Public Class CellInfo
    Public ColSrc_ValueField As String
    Public SourceString As String
    Public Express As String
End Class
