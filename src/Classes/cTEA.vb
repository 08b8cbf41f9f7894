' TEA block cipher (64-bit blocks, 128-bit key, 32 rounds): the lookup SQL goes to the browser
' encrypted. The text is taken as UTF-8 padded with zeros to whole blocks, the key as the first 16
' bytes of its UTF-8, both as big-endian words; the result is URL-safe Base64.
Public Class cTEA
    Private Const Delta As UInteger = &H9E3779B9UI

    Public Shared Function Encrypt(ByVal data As String, ByVal key As String) As String
        Dim bytes As Byte() = Encoding.UTF8.GetBytes(data)
        Array.Resize(bytes, ((bytes.Length + 7) \ 8) * 8)
        Dim keyBytes As Byte() = Encoding.UTF8.GetBytes(key)
        Array.Resize(keyBytes, 16)
        Dim k(3) As UInteger
        For i As Integer = 0 To 3
            k(i) = ReadWord(keyBytes, i * 4)
        Next
        For offset As Integer = 0 To bytes.Length - 8 Step 8
            Dim v0 As UInteger = ReadWord(bytes, offset)
            Dim v1 As UInteger = ReadWord(bytes, offset + 4)
            Dim sum As UInteger = 0
            For round As Integer = 1 To 32
                sum = Add(sum, Delta)
                v0 = Add(v0, Add(v1 << 4, k(0)) Xor Add(v1, sum) Xor Add(v1 >> 5, k(1)))
                v1 = Add(v1, Add(v0 << 4, k(2)) Xor Add(v0, sum) Xor Add(v0 >> 5, k(3)))
            Next
            WriteWord(bytes, offset, v0)
            WriteWord(bytes, offset + 4, v1)
        Next
        Return Convert.ToBase64String(bytes).TrimEnd("="c).Replace("+"c, "-"c).Replace("/"c, "_"c)
    End Function

    Private Shared Function Add(ByVal a As UInteger, ByVal b As UInteger) As UInteger
        Return CUInt((CULng(a) + b) And &HFFFFFFFFUL)
    End Function

    Private Shared Function ReadWord(ByVal bytes As Byte(), ByVal offset As Integer) As UInteger
        Return (CUInt(bytes(offset)) << 24) Or (CUInt(bytes(offset + 1)) << 16) Or (CUInt(bytes(offset + 2)) << 8) Or bytes(offset + 3)
    End Function

    Private Shared Sub WriteWord(ByVal bytes As Byte(), ByVal offset As Integer, ByVal word As UInteger)
        bytes(offset) = CByte(word >> 24)
        bytes(offset + 1) = CByte((word >> 16) And &HFFUI)
        bytes(offset + 2) = CByte((word >> 8) And &HFFUI)
        bytes(offset + 3) = CByte(word And &HFFUI)
    End Sub
End Class
