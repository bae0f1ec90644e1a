''' <summary>
''' Two parameter kinds with explicit values: Report is 0 and Custom is 1.
''' </summary>
Public Enum ParameterTypeEnum
    Report = 0
    Custom = 1
End Enum
