''' <summary>
''' The quick-filter panel as the host forms of EasyBase and EasyReport place it: the ParasFilter
''' control (whose handlers already carry this name) under the name those forms use.
''' </summary>
Public Class FastFilter
    Inherits ParasFilter
End Class
