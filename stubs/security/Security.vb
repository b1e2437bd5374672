' Stand-in for the outside security library's Security class, which the marriage conversion uses
' to encrypt SSNs before they are stored (MarriagePartiesValidator.setSSN). Real encryption: AES
' with a key derived from the given key text (SHA-256) and a random IV, returned as Base64 of
' IV and cipher text. It is compiled into the program (src/BrilaLio.vbproj).
Imports System.Security.Cryptography

Namespace Global.DocuProSecUtil

    Public Class Security

        Public Function Encrypt(ByVal plainText As String, ByVal key As String) As String
            Using aes As Aes = Aes.Create(), sha As SHA256 = SHA256.Create()
                aes.Key = sha.ComputeHash(Text.Encoding.UTF8.GetBytes(key))
                Dim data = Text.Encoding.UTF8.GetBytes(plainText)
                Dim cipher = aes.CreateEncryptor().TransformFinalBlock(data, 0, data.Length)
                Return Convert.ToBase64String(aes.IV.Concat(cipher).ToArray())
            End Using
        End Function

    End Class

End Namespace
