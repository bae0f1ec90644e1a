' Stand-in for the ComponentOne library C1.Win.C1Input (not available here): enumerations and event data of the
' input controls.
Namespace C1.Win.C1Input

    ''' <summary>How a date edit shows its value: the culture's short date, or CustomFormat.</summary>
    Public Enum FormatTypeEnum
        DefaultFormat = 0
        ShortDate = 1
        CustomFormat = 2
    End Enum

    ''' <summary>Options of a drop-down form (kept for the callers).</summary>
    <Flags()> Public Enum DropDownFormOptionsFlags
        None = 0
    End Enum

    ''' <summary>The buttons a drop-down control shows.</summary>
    <Flags()> Public Enum DropDownControlButtonFlags
        None = 0
        DropDown = 1
    End Enum

    Public Delegate Sub DropDownClosedEventHandler(ByVal sender As Object, ByVal e As DropDownClosedEventArgs)

    ''' <summary>Raised after a drop-down control's form closed.</summary>
    Public Class DropDownClosedEventArgs
        Inherits EventArgs
    End Class

End Namespace
