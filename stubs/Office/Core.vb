' Stand-in for the shared Office library Microsoft.Office.Core (not available here), with only what this
' project uses: the tri-state flag MsoTriState that Shapes.AddPicture takes.

Namespace Microsoft.Office.Core

    ''' <summary>A yes/no flag as Office passes it.</summary>
    Public Enum MsoTriState
        msoTrue = -1
        msoFalse = 0
    End Enum

End Namespace
