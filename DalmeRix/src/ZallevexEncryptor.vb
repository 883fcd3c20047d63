Imports System.IO
Imports System.Security.Cryptography

''' <summary>
''' At-rest file format of the differential cache when EncryptionMethod is ZallevexDatasetEncryptor:
''' the DataSet's XML with its schema, encrypted with AES-256 (CBC, PKCS7). The file starts with a
''' fresh random 16-byte IV, followed by the cipher text. The key is derived in this class
''' (PBKDF2), so only this library reads the files back.
''' </summary>
Public NotInheritable Class ZallevexEncryptor

    Private Shared ReadOnly KeySalt As Byte() = System.Text.Encoding.UTF8.GetBytes("DalmeRix.DifferentialCache")
    Private Const KeyPhrase As String = "ZallevexDatasetEncryptor-v1"
    Private Const KeyIterations As Integer = 10000

    Private Shared Function CreateAes() As Aes
        Dim AesAlg As Aes = Aes.Create()
        Using Derive As New Rfc2898DeriveBytes(KeyPhrase, KeySalt, KeyIterations)
            AesAlg.Key = Derive.GetBytes(32)
        End Using
        AesAlg.Mode = CipherMode.CBC
        AesAlg.Padding = PaddingMode.PKCS7
        Return AesAlg
    End Function

    ''' <summary>
    ''' Overwrites FilePath. All tables of DS are written, with schema, so column types come back.
    ''' </summary>
    Public Shared Sub EncryptDataSetToFile(ByVal DS As DataSet, ByVal FilePath As String)
        Using AesAlg As Aes = CreateAes()
            AesAlg.GenerateIV()
            Using fs As New FileStream(FilePath, FileMode.Create, FileAccess.Write)
                fs.Write(AesAlg.IV, 0, AesAlg.IV.Length)
                Using cs As New CryptoStream(fs, AesAlg.CreateEncryptor(), CryptoStreamMode.Write)
                    DS.WriteXml(cs, XmlWriteMode.WriteSchema)
                    cs.FlushFinalBlock()
                End Using
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Reads a file written by EncryptDataSetToFile. A file that is not in this format throws
    ''' (CryptographicException or XmlException).
    ''' </summary>
    Public Shared Function DecryptDataSetFromFile(ByVal FilePath As String) As DataSet
        Dim DS As New DataSet
        Using AesAlg As Aes = CreateAes()
            Using fs As New FileStream(FilePath, FileMode.Open, FileAccess.Read)
                Dim IV(15) As Byte
                If fs.Read(IV, 0, IV.Length) <> IV.Length Then Throw New CryptographicException("Cache file too short: " & FilePath)
                AesAlg.IV = IV
                Using cs As New CryptoStream(fs, AesAlg.CreateDecryptor(), CryptoStreamMode.Read)
                    DS.ReadXml(cs, XmlReadMode.ReadSchema)
                End Using
            End Using
        End Using
        Return DS
    End Function

End Class
