''' <summary>
''' DBKeyAddOrEdit 生成关键字或校验唯一性时的新增/修改状态
''' </summary>
Public Enum DBKeyAddOrEdit
    '-----------------------------------------
    '新增
    recAdd = 1
    '-----------------------------------------
    '修改
    recEdit = 2
    '-----------------------------------------
    ' The numbers are those of MiriBex.OperateModeEnum, which BasicItemEditorForm passes as its EditMode.
    ' Add and Edit are the spellings most callers in the other parts use (33 and 15 files).
    Add = recAdd
    Edit = recEdit
End Enum
