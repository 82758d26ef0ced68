''' <summary>
''' Declared outside the root namespace, where the files import it from.
''' </summary>
Namespace Global.FutureUtilities

    ''' <summary>
    ''' Password-keyed encryption of files such as .ftrl logins, and the licence functions.
    ''' </summary>
    Public NotInheritable Class Encryption

        Private Const SaltLength As Integer = 16
        Private Const KeyIterations As Integer = 10000

        ''' <summary>
        ''' Writes the text AES-256 encrypted with a key derived from the password: salt, IV, then
        ''' the cipher text.
        ''' </summary>
        Public Shared Sub WriteEncryptedFile(Content As String, FileAddress As String, Password As String)
            Dim Salt(SaltLength - 1) As Byte
            Using Rng As New Security.Cryptography.RNGCryptoServiceProvider
                Rng.GetBytes(Salt)
            End Using
            Using Aes As Security.Cryptography.Aes = CreateAes(Password, Salt)
                Aes.GenerateIV()
                Using FileOut As New IO.FileStream(FileAddress, IO.FileMode.Create, IO.FileAccess.Write)
                    FileOut.Write(Salt, 0, Salt.Length)
                    FileOut.Write(Aes.IV, 0, Aes.IV.Length)
                    Using Crypto As New Security.Cryptography.CryptoStream(FileOut, Aes.CreateEncryptor(), Security.Cryptography.CryptoStreamMode.Write)
                        Dim Plain As Byte() = Text.Encoding.UTF8.GetBytes(Content)
                        Crypto.Write(Plain, 0, Plain.Length)
                    End Using
                End Using
            End Using
        End Sub

        ''' <summary>
        ''' Reads back a file written by WriteEncryptedFile; a wrong password or a damaged file throws.
        ''' </summary>
        Public Shared Function ReadEncryptedFile(FileAddress As String, Password As String) As String
            Dim Data As Byte() = IO.File.ReadAllBytes(FileAddress)
            If Data.Length < SaltLength + 16 Then Throw New ApplicationException("The file '" & FileAddress & "' is not an encrypted FUTURES file.")
            Dim Salt(SaltLength - 1) As Byte, IV(15) As Byte
            Array.Copy(Data, 0, Salt, 0, SaltLength)
            Array.Copy(Data, SaltLength, IV, 0, 16)
            Try
                Using Aes As Security.Cryptography.Aes = CreateAes(Password, Salt)
                    Aes.IV = IV
                    Using Decryptor = Aes.CreateDecryptor()
                        Dim Plain As Byte() = Decryptor.TransformFinalBlock(Data, SaltLength + 16, Data.Length - SaltLength - 16)
                        Return Text.Encoding.UTF8.GetString(Plain)
                    End Using
                End Using
            Catch ex As Security.Cryptography.CryptographicException
                Throw New ApplicationException("The file '" & FileAddress & "' could not be decrypted with the password given.", ex)
            End Try
        End Function

        Private Shared Function CreateAes(Password As String, Salt As Byte()) As Security.Cryptography.Aes
            Dim Aes As Security.Cryptography.Aes = Security.Cryptography.Aes.Create()
            Using KeyMaker As New Security.Cryptography.Rfc2898DeriveBytes(If(Password, ""), Salt, KeyIterations)
                Aes.Key = KeyMaker.GetBytes(32)
            End Using
            Return Aes
        End Function

        ''' <summary>
        ''' The day (as an OA date) held in the preferences reference, which FUTUREApplication writes
        ''' as -1364900 - 1.3 * day.
        ''' </summary>
        Public Shared Function DateFromTCetc(PreferencesRef As Double) As Double
            Return (-1364900.0 - PreferencesRef) / 1.3
        End Function

        ''' <summary>
        ''' The licence category of a PIN for a computer id. The algorithm that turns a key into a
        ''' category is not part of this program, so no PIN is accepted: the result is 0, which grants
        ''' no licence level.
        ''' </summary>
        Public Shared Function CalculatedLicenseCategory(ComputerId As Double, PIN As Double) As Integer
            Return 0
        End Function

    End Class

    Public Module NumericConstants
        Public Const Million As Double = 1000000.0
    End Module

End Namespace
