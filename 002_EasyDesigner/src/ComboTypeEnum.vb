''' <summary>
''' Kind of style the fast style editor (frmFastStyleEditor.Type) edits; List (1) is the
''' drop-down list style of a parameter's FStyle column.
''' </summary>
Public Enum ComboTypeEnum
    List = 1
End Enum
