Imports System.IO
Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' Symmetric cipher for the stored licence text: AES keyed by the SHA-256 of the given key,
''' a random IV in front of the cipher text, all as Base64.
''' </summary>
Friend Class Crypto

    Public Function Encrypt(ByVal key As String, ByVal text As String) As String
        Using aes As Aes = CreateAes(key)
            aes.GenerateIV()
            Using output As New MemoryStream
                ' The IV is written unencrypted ahead of the cipher text, so Decipher can read it
                ' from the first block.
                output.Write(aes.IV, 0, aes.IV.Length)
                Using cs As New CryptoStream(output, aes.CreateEncryptor(), CryptoStreamMode.Write)
                    Dim data As Byte() = Encoding.UTF8.GetBytes(text)
                    cs.Write(data, 0, data.Length)
                End Using
                ' ToArray runs after the CryptoStream is disposed, which writes the final padded
                ' block into output.
                Return Convert.ToBase64String(output.ToArray())
            End Using
        End Using
    End Function

    Public Function Decipher(ByVal key As String, ByVal text As String) As String
        Dim data As Byte() = Convert.FromBase64String(text)
        Using aes As Aes = CreateAes(key)
            ' BlockSize is in bits, so a 128-bit block gives a 16-byte IV. Input shorter than the
            ' IV makes Array.Copy throw.
            Dim iv(aes.BlockSize \ 8 - 1) As Byte
            Array.Copy(data, iv, iv.Length)
            aes.IV = iv
            ' Decryption reads only the bytes after the IV.
            Using cs As New CryptoStream(New MemoryStream(data, iv.Length, data.Length - iv.Length), aes.CreateDecryptor(), CryptoStreamMode.Read)
                Using reader As New StreamReader(cs, Encoding.UTF8)
                    Return reader.ReadToEnd()
                End Using
            End Using
        End Using
    End Function

    Private Function CreateAes(ByVal key As String) As Aes
        Dim aes As Aes = Aes.Create()
        Using sha As SHA256 = SHA256.Create()
            ' SHA-256 gives 32 bytes, so any key string becomes a 256-bit AES key. The same string
            ' gives the same key in Encrypt and Decipher.
            aes.Key = sha.ComputeHash(Encoding.UTF8.GetBytes(key))
        End Using
        Return aes
    End Function

End Class
