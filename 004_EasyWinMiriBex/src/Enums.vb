''' <summary>
''' Operating mode of a bill window: browsing a saved bill, adding a new one, or editing one.
''' The number is what "@OperateMode" is replaced by in the templates' expressions.
''' </summary>
Public Enum OperateModeEnum As Integer
    Brow = 0
    Add = 1
    Edit = 2
End Enum

''' <summary>
''' Whether a list opens with its data read at once, and whether the filter dialog is shown first.
''' Same numbers as Easy.Win.EasyReport.RetrieveAfterOpenEnum.
''' </summary>
Public Enum RetrieveAfterOpenEnum As Integer
    None = 0
    ShowFilterDialog = 1
    NotShowFilterDialog = 2
End Enum

''' <summary>
''' Modal or modeless showing of a bill or list window, numbered as in the other parts.
''' </summary>
Public Enum FormShowConstants As Integer
    vbModeless = 0
    vbModal = 1
End Enum

''' <summary>
''' Whether a save adds a new record or changes an existing one.
''' </summary>
Public Enum AddOrEditEnum As Integer
    Add = 0
    Edit = 1
End Enum

''' <summary>
''' ScaleControlStyle of a template: Scale (1) keeps the designed anchors and lets panels scale
''' their own controls; 0 resizes every control with the page.
''' </summary>
Public Enum enumScaleControlStyle As Integer
    Scale = 1
End Enum

''' <summary>
''' The second argument of EasyUser.WriteOperateLog is the user the entry is written for, where 0
''' means the logged-in user. Every entry written here is for the logged-in user.
''' </summary>
Public Enum LogType As Integer
    Normal = 0
End Enum

''' <summary>
''' As LogType: print entries are written for the logged-in user (0).
''' </summary>
Public Enum LogTypeEnum As Integer
    Print = 0
End Enum
