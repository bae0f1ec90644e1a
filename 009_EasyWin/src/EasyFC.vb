' Gathers shared helpers that each forward their arguments unchanged to EasyMod, ModFtpSvr or
' ModCrypto and return that module's result, so the class holds no state and needs no instance.
' Text, number and expression helpers go to EasyMod, server file transfers go to ModFtpSvr, and
' byte-array work goes to ModCrypto. The FTP helpers hand the caller's EasyDBConnection straight
' on. Only GetMark has logic of its own.
Imports System.Reflection.Emit
Imports System.Data.SqlClient
Public Class EasyFC

#Region "模块常量与变量定义"
#End Region

#Region "数据库类用到的一些常用枚举类型"
    ''' <summary>
    ''' Members start at 1, so a default FieldType value of 0 matches no member and falls into
    ''' GetMark's Case Else.
    ''' </summary>
    Enum FieldType
        [String] = 1
        [Numeric] = 2
        [Date] = 3
        [Boolean] = 4
    End Enum
#End Region

#Region "HTML操作模块"

#End Region

#Region "语言、字符、数字操作模块"
    Shared Function SQLEncode(ByVal mString As String) As String
        Return EasyMod.SQLEncode(mString)
    End Function
    Shared Function ExprEncode(ByVal mString As String) As String
        Return EasyMod.ExprEncode(mString)
    End Function
    ''' <summary>
    ''' Picks the delimiter for a literal by type: a quote for String, Date and any unlisted value
    ''' such as 0, and an empty string for Numeric and Boolean. A caller wrapping a value in the
    ''' mark would get 'abc' for String but 5 for Numeric.
    ''' </summary>
    Shared Function GetMark(ByVal FieldType As FieldType) As String
        Select Case FieldType
            Case FieldType.String
                Return "'"
            Case FieldType.Numeric
                Return ""
            Case FieldType.Date
                Return "'"
            Case FieldType.Boolean
                Return ""
            Case Else
                Return "'"
        End Select
    End Function
    Shared Function ToChineseNumber(ByVal Number As Double) As String
        Return EasyMod.ToChineseNumber(Number)
    End Function
    Shared Function ToChineseNumeric(ByVal Numeric) As String
        Return EasyMod.ToChineseNumeric(Numeric)
    End Function
    ''' <summary>
    ''' JD is optional and defaults to False before it is forwarded.
    ''' </summary>
    Shared Function ToRMB(ByVal Number As Double, Optional ByVal JD As Boolean = False) As String
        Return EasyMod.ToRMB(Number, JD)
    End Function
    Shared Function GetAlabNumeric(ByVal strNumeric As String) As String
        Return EasyMod.GetAlabNumeric(strNumeric)
    End Function
    ''' <summary>
    ''' n here, and the count from GetSubStringN, are Int16, so they are limited to -32768 through
    ''' 32767.
    ''' </summary>
    Shared Function GetSubString(ByVal Expression As String, ByVal Delimiter As String, ByVal n As Int16) As String
        Return EasyMod.GetSubString(Expression, Delimiter, n)
    End Function
    Shared Function GetSubStringN(ByVal Expression As String, ByVal Delimiter As String) As Int16
        Return EasyMod.GetSubStringN(Expression, Delimiter)
    End Function
    ''' <summary>
    ''' No return type is declared, so the result comes back as Object. Seperate and ChkDate default
    ''' to an empty string and False.
    ''' </summary>
    Shared Function [IsNull](ByVal ChkValue As Object, ByVal NullValue As Object, Optional ByVal Seperate As String = "", Optional ByVal ChkDate As Boolean = False)
        Return EasyMod.IsNull(ChkValue, NullValue, Seperate, ChkDate)
    End Function
    Shared Function IsHex(ByVal strHex As String) As Boolean
        Return EasyMod.IsHex(strHex)
    End Function
    ''' <summary>
    ''' Also declared without a return type, so the caller receives Object.
    ''' </summary>
    Shared Function Evaluate(ByVal Expression As String)
        Return EasyMod.Evaluate(Expression)
    End Function
    Shared Function EvaluateExpressionRight(ByVal Expression As String) As Boolean
        Return EasyMod.EvaluateExpressionRight(Expression)
    End Function
#End Region

#Region "加密解密模块"
#End Region

#Region "FTP文件操作模块"
    ''' <summary>
    ''' Sits in the FTP region but forwards to EasyMod like the text helpers above.
    ''' </summary>
    Shared Function GetChineseSpell(ByVal ChineseString As String) As String
        Return EasyMod.GetChineseSpell(ChineseString)
    End Function
    Shared Function FileStoreServer(ByVal Cnn As EasyDBConnection) As String
        Return ModFtpSvr.FileStoreServer(Cnn)
    End Function
    Shared Function ImageLoadServer(ByVal Cnn As EasyDBConnection) As String
        Return ModFtpSvr.ImageLoadServer(Cnn)
    End Function
    ''' <summary>
    ''' The overload is chosen by the second argument: this one sends bytes already in memory, and
    ''' the next sends a local file path.
    ''' </summary>
    Shared Sub UploadServerFile(ByVal Cnn As EasyDBConnection, ByVal data() As Byte, ByVal FileName As String)
        ModFtpSvr.UploadServerFile(Cnn, data, FileName)
    End Sub
    Shared Sub UploadServerFile(ByVal Cnn As EasyDBConnection, ByVal localFileName As String, ByVal remoteFileName As String)
        ModFtpSvr.UploadServerFile(Cnn, localFileName, remoteFileName)
    End Sub
    Shared Sub DownloadServerFile(ByVal Cnn As EasyDBConnection, ByVal remoteFileName As String, ByVal localFileName As String)
        ModFtpSvr.DownloadServerFile(Cnn, remoteFileName, localFileName)
    End Sub
    Shared Sub DeleteServerFile(ByVal Cnn As EasyDBConnection, ByVal FileName As String)
        ModFtpSvr.DeleteServerFile(Cnn, FileName)
    End Sub
    Shared Function GetServerFileBytes(ByVal Cnn As EasyDBConnection, ByVal FileName As String) As Byte()
        Return ModFtpSvr.GetServerFileBytes(Cnn, FileName)
    End Function
#End Region

#Region "文件加密"
    Shared Function EncryptFile(ByVal FileByte As Byte()) As Byte()
        Return ModCrypto.EncryptFile(FileByte)
    End Function
    ''' <summary>
    ''' A Sub with no return value, so any effect reaches the caller only through the passed array
    ''' or state inside ModCrypto.
    ''' </summary>
    Shared Sub EncryptFileByte(ByVal FileByte As Byte())
        ModCrypto.EncryptFileByte(FileByte)
    End Sub
    Shared Function DecryptFile(ByVal FileByte As Byte()) As Byte()
        Return ModCrypto.EncryptFile(FileByte)
    End Function
    Shared Sub DecryptFileByte(ByVal FileByte As Byte())
        ModCrypto.EncryptFileByte(FileByte)
    End Sub
#End Region

End Class
