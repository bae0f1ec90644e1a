''' <summary>
''' Two fixed integer codes: BaseField is 0 and Grid is 1.
''' </summary>
Public Enum InitParaType
    BaseField = 0
    Grid = 1
End Enum
