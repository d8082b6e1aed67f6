Imports System.IO
Imports System.Security.Cryptography
Imports Org.BouncyCastle.Crypto.Parameters
Imports Org.BouncyCastle.Pkcs
Imports Org.BouncyCastle.Security

''' <summary>
''' Reads the issuer's encrypted PKCS#8 private key (.key, DER). BouncyCastle does the decryption.
''' </summary>
Public Class opensslkey

    ''' <summary>
    ''' Returns the decrypted private key as base64 DER (PKCS#8 PrivateKeyInfo).
    ''' </summary>
    Public Shared Function DevuelveDecodeDERKey(KeyFile As String, Pass As String) As String
        Dim llave = PrivateKeyFactory.DecryptKey(Pass.ToCharArray, File.ReadAllBytes(KeyFile))
        Return Convert.ToBase64String(PrivateKeyInfoFactory.CreatePrivateKeyInfo(llave).GetDerEncoded)
    End Function

    ''' <summary>
    ''' Returns the decrypted private key as RSAKeyValue XML.
    ''' </summary>
    Public Shared Function DevuelveXMLDeLlavePrivada(KeyFile As String, Pass As String) As String
        Dim llave As RsaPrivateCrtKeyParameters = PrivateKeyFactory.DecryptKey(Pass.ToCharArray, File.ReadAllBytes(KeyFile))
        Using oRsa As New RSACryptoServiceProvider
            oRsa.ImportParameters(DotNetUtilities.ToRSAParameters(llave))
            Return oRsa.ToXmlString(True)
        End Using
    End Function

End Class
