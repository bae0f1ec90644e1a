''' <summary>
''' Obscures bytes by XORing each one with the fixed key XorN. EncryptFile returns a new array,
''' while EncryptFileByte overwrites the array it is given. Applying either twice restores the
''' input.
''' </summary>
Module ModCrypto
    Private Const XorN As Integer = 172 '异或的key

    Public Function EncryptFile(ByVal FileByte() As Byte) As Byte()
        Dim i As Integer
        Dim NewByte(FileByte.Length - 1) As Byte
        For i = 0 To FileByte.Length - 1
            NewByte(i) = FileByte(i) Xor XorN
        Next
        EncryptFile = NewByte
    End Function
    Public Sub EncryptFileByte(ByVal FileByte() As Byte)
        Dim i As Integer
        For i = 0 To FileByte.Length - 1
            FileByte(i) = CByte(FileByte(i)) Xor XorN
        Next
    End Sub

End Module
