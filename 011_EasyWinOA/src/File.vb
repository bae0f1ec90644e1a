' Pairs a file name with its raw bytes; the enum selects binary or file storage.
Imports System.IO
Public Structure File
    Dim FileName As String
    Dim FileByte() As Byte
End Structure
Public Enum FileStoreTypeEnum
    Binary = 0
    File = 1
End Enum
