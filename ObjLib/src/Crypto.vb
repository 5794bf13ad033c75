Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography
Imports System.Text
''' <summary>
''' Shared helpers that encrypt a string with AES and decrypt it again, using a key derived from a
''' shared secret and a 20-byte salt that both methods build the same way.
''' </summary>
Public Class Crypto

    ''' <summary>
    ''' Reads a 4-byte length and then that many bytes, leaving the stream just past them. If the
    ''' length bytes read are 16, 0, 0, 0 on a little-endian machine, 16 bytes are returned.
    ''' </summary>
    Private Shared Function ReadLengthPrefixedBytes(source As System.IO.Stream) As Byte()
        Dim lengthBytes As Byte() = New Byte(3) {}
        Dim lengthRead As Integer = source.Read(lengthBytes, 0, lengthBytes.Length)
        Dim lengthSize As Integer = lengthBytes.Length
        Dim length As Integer = BitConverter.ToInt32(lengthBytes, 0)
        ' The check fails if fewer than 4 length bytes were read, if the length is negative, or,
        ' on a seekable stream, if the length is more than the bytes left.
        If lengthRead <> lengthSize OrElse length < 0 OrElse (source.CanSeek AndAlso length > source.Length - source.Position) Then
            Throw New CryptographicException()
        End If
        Dim upperBound As Integer = length - 1 'Read rest of the stream and return it
        Dim data As Byte() = New Byte(upperBound) {}
        Dim dataRead As Integer = source.Read(data, 0, data.Length)
        Dim dataSize As Integer = data.Length
        Return data
    End Function


    'Secure encryption and decryption

    Public Shared Function EncryptStringAES1(plainText As String, sharedSecret As String) As String
        Dim temp As String = ada.adp.BF
        Dim byteArray As Int32() = New Int32(19) {}
        ' Parses temp as a number, treats it as a memory address, and copies 20 Int32 values from
        ' there to form the salt.
        System.Runtime.InteropServices.Marshal.Copy(CType(CLng(temp), IntPtr), byteArray, 0, 20)
        bnb = New Byte(19) {}
        Dim i As Integer = 0
        Do While (i <= 19)
            ' Only the value of each Int32 is kept, as one byte, so the salt is 20 bytes long.
            bnb(i) = CType(byteArray(i), Byte)
            i = (i + 1)
        Loop
        If String.IsNullOrEmpty(plainText) Then
            Throw New ArgumentNullException(ada.adp.Sv)
        End If
        If String.IsNullOrEmpty(sharedSecret) Then
            Throw New ArgumentNullException(ada.adp.SW)
        End If
        Dim outStr As String = Nothing
        Dim aes1 As RijndaelManaged = Nothing
        Try
            ' The salt must be the same one that DecryptStringAES1 builds, or the derived key will
            ' not match.
            Dim key As New Rfc2898DeriveBytes(sharedSecret, bnb)
            aes1 = New RijndaelManaged()
            ' KeySize is in bits, so dividing by 8 gives the key length in bytes, for example 256
            ' bits gives 32 bytes.
            aes1.Key = key.GetBytes((aes1.KeySize \ 8))
            ' Create an encryptor to perform the stream transform.
            Dim encryptor As ICryptoTransform = aes1.CreateEncryptor(aes1.Key, aes1.IV)
            Using msEncrypt As New MemoryStream()
                'Send the IV first with the cipher text
                msEncrypt.Write(BitConverter.GetBytes(aes1.IV.Length), 0, 4)
                ' The output is laid out as a 4-byte IV length, then the IV, then the ciphertext.
                ' DecryptStringAES1 reads the IV back from this header.
                msEncrypt.Write(aes1.IV, 0, aes1.IV.Length)
                Using csEncrypt As New CryptoStream(msEncrypt, encryptor, CryptoStreamMode.Write)
                    Using swEncrypt As New StreamWriter(csEncrypt)

                        'Write all data to the stream.
                        swEncrypt.Write(plainText)
                    End Using
                End Using
                ' ToArray is called only after the CryptoStream is disposed, so the final padded
                ' block is already in the buffer.
                outStr = Convert.ToBase64String(msEncrypt.ToArray())
            End Using
        Finally
            If aes1 IsNot Nothing Then
                ' Clear runs even when encryption throws.
                aes1.Clear()
            End If
        End Try
        Return outStr
    End Function

    Public Shared Function DecryptStringAES1(cipherText As String, sharedSecret As String) As String
        Dim temp As String = ada.adp.BF
        Dim byteArray As Int32() = New Int32(19) {}
        System.Runtime.InteropServices.Marshal.Copy(CType(CLng(temp), IntPtr), byteArray, 0, 20)
        bnb = New Byte(19) {}
        Dim i As Integer = 0
        Do While (i <= 19)
            bnb(i) = CType(byteArray(i), Byte)
            i = (i + 1)
        Loop
        Dim aes1 As RijndaelManaged = Nothing
        Dim outStr As String = Nothing
        Try
            ' The key is derived exactly as in EncryptStringAES1, so both the secret and the salt
            ' must match.
            Dim key As New Rfc2898DeriveBytes(sharedSecret, bnb)
            Dim cipherBytes As Byte() = Convert.FromBase64String(cipherText)
            Using msDecrypt As New MemoryStream(cipherBytes)
                aes1 = New RijndaelManaged()
                aes1.Key = key.GetBytes(aes1.KeySize \ 8)
                'Move streams past 4 byte IV length to Create decryptor
                aes1.IV = ReadLengthPrefixedBytes(msDecrypt)
                Dim decryptor As ICryptoTransform = aes1.CreateDecryptor(aes1.Key, aes1.IV)
                Using csDecrypt As New CryptoStream(msDecrypt, decryptor, CryptoStreamMode.Read)
                    Using srDecrypt As New StreamReader(csDecrypt)

                        'Read the decrypted bytes from the decrypting stream
                        ' and place them in a string.
                        outStr = srDecrypt.ReadToEnd()
                    End Using
                End Using
            End Using
        Finally
            If aes1 IsNot Nothing Then
                aes1.Clear()
            End If
        End Try
        ' This runs only when the Try block finishes without setting outStr. Any exceptions still
        ' propagate after Clear.
        If outStr Is Nothing Then
            outStr = ada.adp.BF
        End If
        Return outStr
    End Function

    ''' <summary>
    ''' Shared salt buffer. Each call to either method rebuilds it before use.
    ''' </summary>
    Private Shared bnb() As Byte

    ''' <summary>
    ''' Native entry point in ObjLibEx.dll. It uses the Cdecl calling convention and returns a
    ''' pointer-sized value.
    ''' </summary>
    <DllImport("ObjLibEx.dll", EntryPoint:="intEx1", CallingConvention:=CallingConvention.Cdecl)>
    Public Shared Function intEx1() As IntPtr
    End Function


End Class
