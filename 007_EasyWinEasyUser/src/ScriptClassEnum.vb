Imports System
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports C1.Win.C1Command
Imports Easy.Win.EasyGrid
Imports Easy.Win.EasyBase

''' <summary>
''' Members take the values 0 to 5 in declaration order, from System (0) to UDF (5).
''' </summary>
Public Enum ScriptClassEnum
    [System]
    Bill
    Basic
    Report
    Where
    UDF
End Enum
