''' <summary>
''' Two filter styles with fixed integer values: Where is 0 and Parameters is 1.
''' </summary>
Public Enum FilterStyleEnum
    Where = 0
    Parameters = 1
End Enum
