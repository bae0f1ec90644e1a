Option Explicit On
Public Module ET99MOD

    ''' <summary>
    ''' Each buffer parameter declared ByRef As Byte passes the address of a single byte. To pass a
    ''' multi-byte buffer, hand over the first element of an array at least as long as the stated
    ''' length. Declare statements with no charset marshal String arguments as ANSI. The Integer
    ''' return values are status codes from the native library.
    ''' </summary>
    Public Declare Function et_FindToken Lib "FT_ET99_API.dll" Alias "et_FindToken" (ByVal et99pid As String, ByRef et99count As Short) As Integer
    Public Declare Function et_OpenToken Lib "FT_ET99_API.dll" Alias "et_OpenToken" (ByRef et99handle As Integer, ByVal et99pid As String, ByVal et99index As Short) As Integer
    Public Declare Function et_CloseToken Lib "FT_ET99_API.dll" Alias "et_CloseToken" (ByVal et99handle As Integer) As Integer
    Public Declare Function et_Write Lib "FT_ET99_API.dll" Alias "et_Write" (ByVal et99handle As Integer, ByVal et99offset As Short, ByVal et99len As Short, ByRef et99write As Byte) As Integer
    Public Declare Function et_Read Lib "FT_ET99_API.dll" Alias "et_Read" (ByVal et99handle As Integer, ByVal et99offset As Short, ByVal et99len As Short, ByRef et99read As Byte) As Integer
    Public Declare Function et_Verify Lib "FT_ET99_API.dll" Alias "et_Verify" (ByVal et99handle As Integer, ByVal et99flag As Short, ByVal et99pin As String) As Integer
    Public Declare Function et_GetSN Lib "FT_ET99_API.dll" Alias "et_GetSN" (ByVal et99handle As Integer, ByRef et99sn As Byte) As Integer
    Public Declare Function et_HMAC_MD5 Lib "FT_ET99_API.dll" Alias "et_HMAC_MD5" (ByVal et99handle As Integer, ByVal et99keyID As Integer, ByVal et99textLen As Short, ByRef et99pucText As Byte, ByRef et99pucDigest As Byte) As Integer
    Public Declare Function MD5_HMAC Lib "FT_ET99_API.dll" Alias "MD5_HMAC" (ByRef et99pucText As Byte, ByVal et99textLen As Integer, ByRef et99pucKey As Byte, ByVal et99keyLen As Integer, ByRef et99tokenKey As Byte, ByRef et99pucDigest As Byte) As Integer
    Public Declare Function et_SetKey Lib "FT_ET99_API.dll" Alias "et_SetKey" (ByVal et99handle As Integer, ByVal et99keyID As Integer, ByRef et99write As Byte) As Integer
    Public Declare Function et_GenPID Lib "FT_ET99_API.dll" Alias "et_GenPID" (ByVal et99handle As Integer, ByVal SeedLen As Short, ByRef Seed As Byte, ByRef et99pid As Byte) As Integer
    Public Declare Function et_GenSOPIN Lib "FT_ET99_API.dll" Alias "et_GenSOPIN" (ByVal et99handle As Integer, ByVal SeedLen As Short, ByRef Seed As Byte, ByRef et99suid As Byte) As Integer
    Public Declare Function et_ResetPIN Lib "FT_ET99_API.dll" Alias "et_ResetPIN" (ByVal et99handle As Integer, ByRef et99suid As Byte) As Integer
    Public Declare Function et_ChangeUserPIN Lib "FT_ET99_API.dll" Alias "et_ChangeUserPIN" (ByVal et99handle As Integer, ByRef oldbin As Byte, ByRef newbin As Byte) As Integer
    Public Declare Function et_SetupToken Lib "FT_ET99_API.dll" Alias "et_SetupToken" (ByVal et99handle As Integer, ByVal bSoPINRetries As Byte, ByVal bUserPINRetries As Byte, ByVal bUserReadOnly As Byte, ByVal bReserved As Byte) As Integer
    ''' <summary>
    ''' The LED routines are declared as Sub, so they report no status to the caller.
    ''' </summary>
    Public Declare Sub et_TurnOnLED Lib "FT_ET99_API.dll" Alias "et_TurnOnLED" (ByVal et99handle As Integer)
    Public Declare Sub et_TurnOffLED Lib "FT_ET99_API.dll" Alias "et_TurnOffLED" (ByVal et99handle As Integer)

    '//////////////////////////////////////////////////////////////////////////////
    '	Utility Function
    Public Sub StringToByteArray(ByVal ByteArray() As Byte, ByVal str As String, ByVal lSize As Long)
        ' Copies str into the first lSize slots of ByteArray, one character code per slot, and
        ' fills the remaining slots with 0. Characters beyond lSize are dropped. The array is a
        ' reference type, so writes through the ByVal parameter reach the caller's array, which
        ' must hold at least lSize elements. Example: "AB" with lSize 4 gives 65, 66, 0, 0.
        Dim sTmpStr As String
        Dim lCount As Long

        sTmpStr = str
        For lCount = 0 To lSize - 1
            If Len(sTmpStr) <> 0 Then
                ByteArray(lCount) = Asc(sTmpStr)
                ' Drops the character just stored, so the next pass reads the following one.
                sTmpStr = Right(sTmpStr, Len(sTmpStr) - 1)
            Else
                ByteArray(lCount) = 0
            End If

        Next lCount
    End Sub

    ''' <summary>
    ''' Rebuilds a string from the first lSize bytes and skips every zero byte instead of stopping
    ''' at it. Example: 72, 0, 105 gives "Hi". str is cleared first, so earlier content is
    ''' discarded.
    ''' </summary>
    Public Sub ByteArrayToString(ByRef str As String, ByVal ByteArray() As Byte, ByVal lSize As Long)
        Dim lCount As Long

        str = ""
        For lCount = 0 To lSize - 1
            If ByteArray(lCount) <> 0 Then str = str & Chr(ByteArray(lCount))
        Next lCount
    End Sub

    ''' <summary>
    ''' Writes two uppercase hex digits per byte, high nibble first. It appends to str without
    ''' clearing it, so the caller must pass an empty string to get only this output. Example: 175
    ''' gives 175 \ 16 = 10, which is "A", and 175 Mod 16 = 15, which is "F", so the result is "AF".
    ''' </summary>
    Public Sub HexToString(ByVal ByteArray() As Byte, ByRef str As String, ByVal lSize As Long)
        Dim ch As Byte
        Dim lCount As Long

        For lCount = 0 To lSize - 1
            ch = ByteArray(lCount) \ 16
            If ch > 9 Then
                str = str & Chr(ch + Asc("A") - 10)
            Else
                str = str & Chr(ch + Asc("0"))
            End If

            ch = ByteArray(lCount) Mod 16
            If ch > 9 Then
                str = str & Chr(ch + Asc("A") - 10)
            Else
                str = str & Chr(ch + Asc("0"))
            End If
        Next lCount
    End Sub

    ''' <summary>
    ''' Parses hex text into bytes, two digits per byte with the high nibble first, after
    ''' zero-filling the first lSize slots and removing a leading "&amp;H". A character that is not
    ''' 0-9 or A-F adds 0 to its nibble but still uses up its position. With an odd digit count, the
    ''' last byte keeps only its high nibble. Example: "&amp;H1a" gives 0x1A = 26, and "ABC" gives
    ''' 0xAB, 0xC0.
    ''' </summary>
    Public Sub StringToHex(ByVal ByteArray() As Byte, ByVal str As String, ByVal lSize As Long)
        Dim chTmp As Byte
        Dim lCount As Long
        Dim strTmp As String

        For lCount = 0 To lSize - 1
            ByteArray(lCount) = 0
        Next lCount

        If Left(str, 2) = "&H" Then
            strTmp = UCase(Right(str, Len(str) - 2))
        Else
            strTmp = UCase(str)
        End If

        For lCount = 0 To lSize - 1
            If Len(strTmp) = 0 Then Exit For
            chTmp = Asc(strTmp)
            ' &H41 to &H46 are "A" to "F", and &H30 to &H39 are "0" to "9". Text was uppercased
            ' above, so lowercase digits match here.
            If chTmp > &H40 And chTmp < &H47 Then
                ByteArray(lCount) = chTmp - &H41 + 10
            ElseIf chTmp > &H2F And chTmp < &H3A Then
                ByteArray(lCount) = chTmp - &H30
            End If
            ' Moves the first digit into the high nibble. The largest value is 15 * 16 = 240, so
            ' the following low-digit addition stays within a Byte.
            ByteArray(lCount) = ByteArray(lCount) * 16
            strTmp = Right(strTmp, Len(strTmp) - 1)
            If Len(strTmp) = 0 Then Exit For

            chTmp = Asc(strTmp)
            If chTmp > &H40 And chTmp < &H47 Then
                ByteArray(lCount) = chTmp - &H41 + 10 + ByteArray(lCount)
            ElseIf chTmp > &H2F And chTmp < &H3A Then
                ByteArray(lCount) = chTmp - &H30 + ByteArray(lCount)
            End If
            strTmp = Right(strTmp, Len(strTmp) - 1)
            If Len(strTmp) = 0 Then Exit For
        Next lCount
    End Sub

    ''' <summary>
    ''' Reads ByteArray(0..3) as a little-endian value: byte 3 is the most significant. It builds an
    ''' eight-digit "&amp;H" literal and hands it to Val. Each byte is padded to two digits so every
    ''' byte keeps its place. Example: 78, 56, 34, 12 (hex) gives "&amp;H12345678" = 305419896.
    ''' </summary>
    Public Sub ByteArrayToLong(ByRef lRet As Long, ByVal ByteArray() As Byte)
        Dim sTmp2 As String
        Dim stmp3 As String

        sTmp2 = "&H"
        stmp3 = Hex(ByteArray(3))
        If Len(stmp3) < 2 Then sTmp2 = sTmp2 & "0"
        sTmp2 = sTmp2 & stmp3

        stmp3 = Hex(ByteArray(2))
        If Len(stmp3) < 2 Then sTmp2 = sTmp2 & "0"
        sTmp2 = sTmp2 & stmp3

        stmp3 = Hex(ByteArray(1))
        If Len(stmp3) < 2 Then sTmp2 = sTmp2 & "0"
        sTmp2 = sTmp2 & stmp3

        stmp3 = Hex(ByteArray(0))
        If Len(stmp3) < 2 Then sTmp2 = sTmp2 & "0"
        sTmp2 = sTmp2 & stmp3

        lRet = Val(sTmp2)
    End Sub

    ''' <summary>
    ''' Writes the low four bytes of l in little-endian order by taking two hex digits at a time
    ''' from the right of Hex(l). Example: &amp;H12345 gives "12345", so byte0 = 45 and byte1 = 23
    ''' (hex). Then byte2 = 1 from the single remaining digit, and byte3 stays 0. Digits above the
    ''' lowest eight are ignored.
    ''' </summary>
    Public Sub LongToByteArray(ByVal ByteArray() As Byte, ByVal l As Long)
        Dim sTmp1 As String
        Dim sTmp2 As String

        ByteArray(0) = 0
        ByteArray(1) = 0
        ByteArray(2) = 0
        ByteArray(3) = 0
        sTmp1 = Hex(l)

        sTmp2 = Right(sTmp1, 2)
        ByteArray(0) = Val("&H" & sTmp2)
        ' The length test before each trim stops once no digits are left. The bytes that are never
        ' reached keep the zero written above.
        If Len(sTmp1) > 2 Then
            sTmp1 = Left(sTmp1, Len(sTmp1) - 2)
            sTmp2 = Right(sTmp1, 2)
            ByteArray(1) = Val("&H" & sTmp2)
        End If

        If Len(sTmp1) > 2 Then
            sTmp1 = Left(sTmp1, Len(sTmp1) - 2)
            sTmp2 = Right(sTmp1, 2)
            ByteArray(2) = Val("&H" & sTmp2)
        End If

        If Len(sTmp1) > 2 Then
            sTmp1 = Left(sTmp1, Len(sTmp1) - 2)
            sTmp2 = Right(sTmp1, 2)
            ByteArray(3) = Val("&H" & sTmp2)
        End If
    End Sub

    ''' <summary>
    ''' Splits Version into three fields: the low 16 bits form the last field, the next byte the
    ''' middle field, and the byte above that the first field. The result is joined as "a.b.c".
    ''' Example: &amp;H1020003 gives hex "1020003", so iTemp = 3, then "102" gives byTemp2 = 2, then
    ''' "1" gives byTemp1 = 1, for "1.2.3".
    ''' </summary>
    Public Sub VersionToString(ByVal Version As Long, ByRef Info As String)
        Dim byTemp1, byTemp2 As Byte
        Dim iTemp As Integer
        Dim sTemp2 As String

        byTemp1 = byTemp2 = iTemp = 0

        Dim sTemp1 As String
        sTemp1 = Hex(Version)
        sTemp2 = Right(sTemp1, 4)
        iTemp = Val("&H" & sTemp2)

        If Len(sTemp1) > 4 Then
            sTemp1 = Left(sTemp1, Len(sTemp1) - 4)
            sTemp2 = Right(sTemp1, 2)
            byTemp2 = Val("&H" & sTemp2)
        End If

        If Len(sTemp1) > 2 Then
            sTemp1 = Left(sTemp1, Len(sTemp1) - 2)
            sTemp2 = Right(sTemp1, 2)
            byTemp1 = Val("&H" & sTemp2)
        End If

        Info = byTemp1 & "." & byTemp2 & "." & iTemp

    End Sub
    ''' <summary>
    ''' Collects bytes up to the first 0x00 or 0xFF, or to the end of the array, and decodes them as
    ''' UTF-8 if isUnicode says so, otherwise as ASCII. A Nothing input, an empty prefix or any
    ''' decoding exception returns "".
    ''' </summary>
    Public Function DecodeStr(ByVal m_Data() As Byte) As String
        Dim bufs() As Byte = Nothing
        If m_Data Is Nothing Then
            Return ""
        End If
        For i As Integer = 0 To m_Data.Length - 1
            If m_Data(i) = &H0 Or m_Data(i) = &HFF Then
                Exit For
            End If
            If bufs Is Nothing Then
                ReDim bufs(0)
            Else
                ' Raises the upper bound to the old length, adding one slot while keeping the
                ' contents. This copies the whole buffer once per byte.
                ReDim Preserve bufs(bufs.Length)
            End If
            bufs(bufs.Length - 1) = m_Data(i)
        Next

        Try
            If bufs Is Nothing Then
                Return ""
            End If

            Dim en As System.Text.Encoding

            If isUnicode(bufs) Then
                en = System.Text.Encoding.UTF8
            Else
                en = System.Text.Encoding.ASCII
            End If
            Dim outString As String = en.GetString(bufs)
            Return outString
        Catch ex As Exception
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' The ASCII decoder turns every byte above 0x7F into "?", while UTF-8 yields a real character
    ''' or U+FFFD. So the two strings differ exactly when some byte is above 0x7F, and in that case
    ''' UTF-8 is reported. Pure 7-bit input decodes the same both ways.
    ''' </summary>
    Public Function isUnicode(ByVal byteData() As Byte) As Boolean
        Dim ascii, utf8 As String
        ascii = FromASCIIByteArray(byteData)
        utf8 = FromUTF8ByteArray(byteData)

        If ascii <> utf8 Then
            isUnicode = True
        Else
            isUnicode = False
        End If
    End Function


    Public Function FromASCIIByteArray(ByVal characters() As Byte) As String
        Dim constructedString As String
        Dim encoding As System.Text.ASCIIEncoding = New System.Text.ASCIIEncoding()
        constructedString = encoding.GetString(characters)
        Return (constructedString)
    End Function

    ''' <summary>
    ''' Characters outside 7-bit ASCII come back as "?" (0x3F), so the result has one byte per
    ''' character.
    ''' </summary>
    Public Function TOASCIIByteArray(ByVal strValue As String) As Byte()
        Dim ByteArray() As Byte
        Dim encoding As System.Text.ASCIIEncoding = New System.Text.ASCIIEncoding()
        ByteArray = encoding.GetBytes(strValue)

        Return ByteArray
    End Function

    Public Function FromUTF8ByteArray(ByVal characters() As Byte) As String
        Dim constructedString As String
        Dim encoding As System.Text.UTF8Encoding = New System.Text.UTF8Encoding()
        constructedString = encoding.GetString(characters)

        Return (constructedString)
    End Function
    ''' <summary>
    ''' Runs the input through Encrypt and returns the SHA1 of the Base64 text as 40 uppercase hex
    ''' characters. The key and IV are fixed, so the same text always yields the same result. This
    ''' depends on System.Web being referenced.
    ''' </summary>
    Friend Function BuildSN(ByVal text As String) As String
        Return System.Web.Security.FormsAuthentication.HashPasswordForStoringInConfigFile(Encrypt(text), "SHA1")
    End Function

    ''' <summary>
    ''' Converts the text to bytes with the system ANSI code page, encrypts them with DES using the
    ''' default CBC mode and PKCS7 padding, and returns Base64. The padding always adds 1-8 bytes.
    ''' Example: 5 input bytes become 8 cipher bytes (12 Base64 characters), and 8 input bytes
    ''' become 16 (24 characters).
    ''' </summary>
    Friend Function Encrypt(ByVal StrInput As String) As String
        Dim KEY_64 As String = "YOUR_KEY" '秘钥为8个字母或符，或者任意8个在0-9之间的数字
        Dim IV_64 As String = "YOUR_IV_"
        'IV 也是8个字母或符，或者任意8个在0-9之间的数字
        Dim inputByteArray() As Byte
        inputByteArray = System.Text.Encoding.Default.GetBytes(StrInput)
        Dim ms As System.IO.MemoryStream = New System.IO.MemoryStream()
        Dim des As System.Security.Cryptography.DESCryptoServiceProvider = New System.Security.Cryptography.DESCryptoServiceProvider()

        Dim cs As System.Security.Cryptography.CryptoStream = New System.Security.Cryptography.CryptoStream(ms, des.CreateEncryptor(System.Text.Encoding.Default.GetBytes(KEY_64), System.Text.Encoding.Default.GetBytes(IV_64)), System.Security.Cryptography.CryptoStreamMode.Write)
        cs.Write(inputByteArray, 0, inputByteArray.Length)
        ' Writes the padded final block. Without this call the stream would lack the last block
        ' and the output would be incomplete.
        cs.FlushFinalBlock()
        Return Convert.ToBase64String(ms.ToArray())

    End Function

    ''' <summary>
    ''' Reverses Encrypt and must use the same key, IV and code page to recover the text. Invalid
    ''' Base64, a wrong key or bad padding throws inside the Try and returns "".
    ''' </summary>
    Friend Function Decrypt(ByVal StrInput As String) As String
        Dim KEY_64 As String = "YOUR_KEY" '秘钥为8个字母或符，或者任意8个在0-9之间的数字
        Dim IV_64 As String = "YOUR_IV_"
        'IV 也是8个字母或符，或者任意8个在0-9之间的数字
        Try
            Dim inputByteArray() As Byte
            inputByteArray = System.Convert.FromBase64String(StrInput)
            Dim ms As System.IO.MemoryStream = New System.IO.MemoryStream()

            Dim des As System.Security.Cryptography.DESCryptoServiceProvider = New System.Security.Cryptography.DESCryptoServiceProvider()
            Dim cs As System.Security.Cryptography.CryptoStream = New System.Security.Cryptography.CryptoStream(ms, des.CreateDecryptor(System.Text.Encoding.Default.GetBytes(KEY_64), System.Text.Encoding.Default.GetBytes(IV_64)), System.Security.Cryptography.CryptoStreamMode.Write)
            cs.Write(inputByteArray, 0, inputByteArray.Length)
            cs.FlushFinalBlock()
            Return System.Text.Encoding.Default.GetString(ms.ToArray())

        Catch ex As Exception
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Flips the low three bits of each character code (Xor 7) and puts each result in front of the
    ''' string built so far, so the output is also reversed. Running it twice restores the input.
    ''' Example: "ab" gives 97 Xor 7 = 102 ("f") and 98 Xor 7 = 101 ("e"), so the result is "ef".
    ''' </summary>
    Public Function Cryptogram(ByVal strString As String) As String
        Dim i As Integer
        Dim CF As String = ""
        For i = 1 To Len(strString)
            CF = Chr(Asc(Mid(strString, i, 1)) Xor 7) & CF
        Next i
        Cryptogram = CF
    End Function
End Module

Namespace My.Resources

    ''' <summary>
    ''' Exposes named string resources from "Easy.Resources" in this assembly through one
    ''' ResourceManager, created on first use.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0"), _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        ''' <summary>
        ''' While this stays Nothing, lookups use the current thread's UI culture.
        ''' </summary>
        Private resourceCulture As Global.System.Globalization.CultureInfo

        '<summary>
        'Returns the cached ResourceManager instance used by this class.
        '</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                ' The manager is built on first access and reused afterwards.
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Easy.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        '<summary>
        'Overrides the current thread's CurrentUICulture property for all
        'resource lookups using this strongly typed resource class.
        '</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        '<summary>
        'Looks up the localized string NuBin.
        '</summary>
        Friend ReadOnly Property NuBin() As String
            Get
                ' GetString returns Nothing if the key is missing from the resources.
                Return ResourceManager.GetString("NuBin", resourceCulture)
            End Get
        End Property

        '<summary>
        'Looks up the localized string Random.
        '</summary>
        Friend ReadOnly Property Random() As String
            Get
                Return ResourceManager.GetString("Random", resourceCulture)
            End Get
        End Property
    End Module
End Namespace

Namespace My

    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "8.0.0.0"), _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        ''' <summary>
        ''' One shared settings object, wrapped by Synchronized so that access to its properties is
        ''' serialized across threads.
        ''' </summary>
        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings), MySettings)

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
        Public Sub New()
            MyBase.New()
        End Sub

#Region "My.Settings Auto-Save Functionality"
#If _MyType = "WindowsForms" Then
        ''' <summary>
        ''' Records whether the Shutdown handler has been attached, so Default attaches it at most
        ''' once.
        ''' </summary>
        Private Shared addedHandler As Boolean

        Private Shared addedHandlerLockObject As New Object

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Private Shared Sub AutoSaveSettings(ByVal sender As Global.System.Object, ByVal e As Global.System.EventArgs)
            ' Saves only when the application is set to save settings on exit.
            If My.Application.SaveMySettingsOnExit Then
                My.Settings.Save()
            End If
        End Sub
#End If
#End Region

        Public Shared ReadOnly Property [Default]() As MySettings
            Get

#If _MyType = "WindowsForms" Then
                   ' Checks the flag outside the lock so later calls skip locking. The check is
                   ' repeated inside the lock so two threads racing here cannot both add the
                   ' handler.
                   If Not addedHandler Then
                        SyncLock addedHandlerLockObject
                            If Not addedHandler Then
                                AddHandler My.Application.Shutdown, AddressOf AutoSaveSettings
                                addedHandler = True
                            End If
                        End SyncLock
                    End If
#End If
                Return defaultInstance
            End Get
        End Property
    End Class
End Namespace

Namespace My

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()> _
    Friend Module MySettingsProperty

        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")> _
        Friend ReadOnly Property Settings() As Global.Easy.My.MySettings
            Get
                ' Going through Default means the first access also attaches the auto-save handler
                ' in Windows Forms builds.
                Return Global.Easy.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
