' Keeps private module-wide state: a stored dialog result, a file counter starting at one, and an
' event-bound user handler.
Imports Easy
Imports Easy.Data
Imports ADOX
Imports System.Data.OleDb
Imports C1.C1Excel

Module ModData

    Private ExistDialogResult As System.Windows.Forms.DialogResult

    '记录导入文件的个数
    Private ImportFilesCount As Integer = 1

    ''' <summary>
    ''' Bound from ModMain.EasyUser when this module initializes, so ModMain.EasyUser must be set by
    ''' then.
    ''' </summary>
    Private WithEvents UserEvent As Easy.Win.EasyUser.EventHandler = ModMain.EasyUser.EventHandler

End Module
