''' <summary>
''' Stand-in for System.Security.Cryptography.PasswordDeriveBytes, whose CryptDeriveKey fails under
''' Mono ("CspParameters are not supported"). Kankyo's unqualified use reaches this class first.
''' CryptDeriveKey derives as the documented CryptoAPI CryptDeriveKey does for a SHA1 hash: SHA1
''' of the password (the salt is not used); as the hash is shorter than a 192-bit key, SHA1 of a
''' 64-byte buffer of 0x36 and SHA1 of one of 0x5C, each XORed with the hash, joined and cut to
''' the key size, each byte given odd parity as DES keys are.
''' </summary>
Public Class PasswordDeriveBytes
    Private gpassword As Byte()

    Public Sub New(ByVal password As Byte(), ByVal salt As Byte())
        gpassword = password
    End Sub

    Public Function CryptDeriveKey(ByVal algname As String, ByVal alghashname As String, ByVal keySize As Integer, ByVal rgbIV As Byte()) As Byte()
        Dim wsha As System.Security.Cryptography.SHA1 = System.Security.Cryptography.SHA1.Create()
        Dim whash As Byte() = wsha.ComputeHash(gpassword)
        Dim wbuf1(63) As Byte
        Dim wbuf2(63) As Byte
        Dim wi As Integer

        For wi = 0 To 63
            wbuf1(wi) = &H36
            wbuf2(wi) = &H5C
        Next
        For wi = 0 To whash.Length - 1
            wbuf1(wi) = wbuf1(wi) Xor whash(wi)
            wbuf2(wi) = wbuf2(wi) Xor whash(wi)
        Next

        Dim wderived As New List(Of Byte)(wsha.ComputeHash(wbuf1))
        wderived.AddRange(wsha.ComputeHash(wbuf2))
        Dim wkey As Byte() = wderived.GetRange(0, keySize \ 8).ToArray()

        ' 奇数パリティ: 上位7ビットの1の数が偶数なら最下位ビットを1にする
        For wi = 0 To wkey.Length - 1
            Dim wbits As Integer = 0
            Dim wb As Integer
            For wb = 1 To 7
                If (wkey(wi) >> wb) And 1 Then wbits += 1
            Next
            wkey(wi) = (wkey(wi) And &HFE) Or (If(wbits Mod 2 = 0, 1, 0))
        Next
        Return wkey
    End Function
End Class
