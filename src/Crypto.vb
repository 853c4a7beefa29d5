Imports System.Security.Cryptography

Namespace Passwordstate

    ''' <summary>
    ''' The application's secret is kept in parts, in the appSettings keys SecretSplit1,
    ''' SecretSplit2 and on. Joined, they make the one secret whose SHA-256 hash is the key that the
    ''' application's encryption uses; it is held here for the application.
    ''' </summary>
    Public Module Crypto

        Public EncryptionKey As Byte()

        Public Sub JoinSplitSecrets()
            EncryptionKey = New SHA256Managed().ComputeHash(JoinSecretParts())
        End Sub

        ''' <summary>
        ''' The same, with a FIPS-validated implementation of SHA-256 only.
        ''' </summary>
        Public Sub JoinSplitSecrets_FIPS()
            EncryptionKey = New SHA256CryptoServiceProvider().ComputeHash(JoinSecretParts())
        End Sub

        Private Function JoinSecretParts() As Byte()
            Dim secret As New StringBuilder()
            Dim part As Integer = 1
            Do While ConfigurationManager.AppSettings("SecretSplit" & part) IsNot Nothing
                secret.Append(ConfigurationManager.AppSettings("SecretSplit" & part))
                part += 1
            Loop
            Return Encoding.UTF8.GetBytes(secret.ToString())
        End Function

    End Module

End Namespace
