' Declares the designer-managed part of a Windows form that uses C1 menus and commands. The
' constructor builds the controls, and Dispose releases the designer's component container before
' the base form. The WithEvents fields hold image lists, the main menu, menus, commands and
' command links, so their events can be handled with Handles clauses. The private fields below
' keep per-form state.
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Command
Imports Easy.Win.EasyUser
Imports Easy.Win.EasyWhere
Imports Easy.Win.DB
Imports Easy.Win.Input
Imports Easy.Win.FC

<System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)>
Partial Public Class BaseManagerForm
    Inherits System.Windows.Forms.Form
#Region "窗体设计器生成的代码 "

    ''' <summary>
    ''' InitializeComponent must run first, because every control field stays Nothing until it has
    ''' created them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form 重写 Dispose，以清理组件列表。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed components are released only on an explicit Dispose (disposing True), not when
        ' called from the finalizer.
        If disposing Then
            ' The container can be Nothing when the designer added no components.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base call runs on both paths, so the form's own resources are always released.
        MyBase.Dispose(disposing)
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' WithEvents lets Handles clauses bind to these fields, and assigning a new object moves the
    ''' handlers to it.
    ''' </summary>
    Friend WithEvents ImageList_tv As System.Windows.Forms.ImageList
    Friend WithEvents ImageList_tlb As System.Windows.Forms.ImageList
    Friend WithEvents C1MainMenu1 As C1.Win.C1Command.C1MainMenu
    Friend WithEvents C1CommandHolder1 As C1.Win.C1Command.C1CommandHolder
    Friend WithEvents cmdFileMenu As C1.Win.C1Command.C1CommandMenu
    Friend WithEvents cmdEditMenu As C1.Win.C1Command.C1CommandMenu
    Friend WithEvents cmdViewMenu As C1.Win.C1Command.C1CommandMenu
    Friend WithEvents cmdHelpMenu As C1.Win.C1Command.C1CommandMenu
    Friend WithEvents mniPreview As C1.Win.C1Command.C1CommandLink
    Friend WithEvents mniPrint As C1.Win.C1Command.C1CommandLink
    Friend WithEvents mniExit As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdExit As C1.Win.C1Command.C1Command
    Friend WithEvents cmdManager As C1.Win.C1Command.C1Command
    Friend WithEvents cmdNew As C1.Win.C1Command.C1Command
    Friend WithEvents cmdEdit As C1.Win.C1Command.C1Command
    Friend WithEvents cmdDelete As C1.Win.C1Command.C1Command
    Friend WithEvents cmdDisable As C1.Win.C1Command.C1Command
    Friend WithEvents cmdUnDisable As C1.Win.C1Command.C1Command
    Friend WithEvents mniFilePad As C1.Win.C1Command.C1CommandLink
    Friend WithEvents mniEditPad As C1.Win.C1Command.C1CommandLink
    Friend WithEvents mniManager As C1.Win.C1Command.C1CommandLink
    Friend WithEvents mniViewPad As C1.Win.C1Command.C1CommandLink
    Friend WithEvents mniHelpPad As C1.Win.C1Command.C1CommandLink
    Friend WithEvents mniNew As C1.Win.C1Command.C1CommandLink
    Friend WithEvents mniEdit As C1.Win.C1Command.C1CommandLink
    Friend WithEvents mniDelete As C1.Win.C1Command.C1CommandLink

#End Region
    ''' <summary>
    ''' Until they are assigned, ParentID is 0, the strings and FilterParameters are Nothing, and
    ''' the three display flags start as True.
    ''' </summary>
    Dim ParentID As Integer
    Dim ShowAllLever As Boolean = True
    Dim ShowDisabled As Boolean = True
    Dim ShowNodeDataFullPath As Boolean = True
    Dim CurGridID As String
    Dim SourceString As String
    Dim grouptablename_alias As String
    Dim AttachFilterSQL As String
    Dim AttachFilterDesc As String
    Dim AttachOrderBy As String
    Dim FilterParameters As ParameterCollection
End Class
