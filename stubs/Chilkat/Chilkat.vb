' Stand-in for the Chilkat .NET library (not served by any registry here): Cert, PrivateKey, Rsa and
' PublicKey with only the members that CFDx calls. The work is done by the framework's X509 and RSA
' classes, and BouncyCastle.Cryptography decrypts the PKCS#8 key. Rsa.UnlockComponent is the
' library's licence check: it refuses every unlock code.
Imports Org.BouncyCastle.Crypto.Parameters
Imports Org.BouncyCastle.Security

Namespace Chilkat

    Public Class Cert
        Implements IDisposable

        Private oCert As X509Certificate2

        Public Property LastErrorText As String = ""
        Public Property LastErrorXml As String = ""

        Public Function LoadFromFile(path As String) As Boolean
            Try
                oCert = New X509Certificate2(File.ReadAllBytes(path))
                Return True
            Catch ex As Exception
                oCert = Nothing
                LastErrorText = "LoadFromFile: " & ex.Message
                LastErrorXml = New XElement("ChilkatLog", New XElement("LoadFromFile", New XElement("path", path), New XElement("error", ex.Message))).ToString
                Return False
            End Try
        End Function

        Public ReadOnly Property Expired As Boolean
            Get
                Return oCert IsNot Nothing AndAlso Date.Now > oCert.NotAfter
            End Get
        End Property

        Public ReadOnly Property ValidFrom As Date
            Get
                Return oCert.NotBefore
            End Get
        End Property

        Public ReadOnly Property ValidTo As Date
            Get
                Return oCert.NotAfter
            End Get
        End Property

        ''' <summary>
        ''' Hex digits of the serial number, most significant byte first.
        ''' </summary>
        Public ReadOnly Property SerialNumber As String
            Get
                Return oCert.SerialNumber
            End Get
        End Property

        Public ReadOnly Property SubjectDN As String
            Get
                Return oCert.Subject
            End Get
        End Property

        ''' <summary>
        ''' The subject's country (C) part.
        ''' </summary>
        Public ReadOnly Property SubjectC As String
            Get
                Dim partes As String() = oCert.SubjectName.Decode(X500DistinguishedNameFlags.UseNewLines).Split(vbLf.ToCharArray)
                Return partes.Select(Function(p) p.Trim).Where(Function(p) p.StartsWith("C=")).Select(Function(p) p.Substring(2)).FirstOrDefault
            End Get
        End Property

        ''' <summary>
        ''' The DER certificate as base64, broken into lines.
        ''' </summary>
        Public Function GetEncoded() As String
            Return Convert.ToBase64String(oCert.RawData, Base64FormattingOptions.InsertLineBreaks)
        End Function

        Public Function ExportPublicKey() As PublicKey
            Return New PublicKey(oCert.PublicKey.Key.ToXmlString(False))
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            oCert = Nothing
        End Sub
    End Class

    Public Class PublicKey
        Private ReadOnly xml As String

        Friend Sub New(keyXml As String)
            xml = keyXml
        End Sub

        Public Function GetXml() As String
            Return xml
        End Function
    End Class

    Public Class PrivateKey
        Private xml As String

        Public Property LastErrorXml As String = ""

        ''' <summary>
        ''' Decrypts an encrypted PKCS#8 key (DER) with the password.
        ''' </summary>
        Public Function LoadPkcs8EncryptedFile(path As String, password As String) As Boolean
            Try
                Dim llave = CType(PrivateKeyFactory.DecryptKey(password.ToCharArray, File.ReadAllBytes(path)), RsaPrivateCrtKeyParameters)
                Using oRsa As New RSACryptoServiceProvider
                    oRsa.ImportParameters(DotNetUtilities.ToRSAParameters(llave))
                    xml = oRsa.ToXmlString(True)
                End Using
                Return True
            Catch ex As Exception
                LastErrorXml = New XElement("ChilkatLog", New XElement("LoadPkcs8EncryptedFile", New XElement("path", path), New XElement("error", ex.Message))).ToString
                Return False
            End Try
        End Function

        Public Function GetXml() As String
            Return xml
        End Function
    End Class

    Public Class Rsa
        Private oRsa As New RSACryptoServiceProvider

        ''' <summary>
        ''' Set only by a test's own call, so that tests can run behind the licence check.
        ''' </summary>
        Public Shared Property UnlockedByTest As Boolean = False

        Public Property LastErrorText As String = ""
        Public Property Charset As String = "utf-8"
        Public Property EncodingMode As String = "base64"
        Public Property LittleEndian As Boolean = True

        ''' <summary>
        ''' The licence check: every unlock code is refused.
        ''' </summary>
        Public Function UnlockComponent(unlockCode As String) As Boolean
            If UnlockedByTest Then Return True
            LastErrorText = "UnlockComponent: the unlock code was refused, the component is not licensed."
            Return False
        End Function

        Public Function ImportPrivateKey(keyXml As String) As Boolean
            Return Importa(keyXml)
        End Function

        Public Function ImportPublicKey(keyXml As String) As Boolean
            Return Importa(keyXml)
        End Function

        Private Function Importa(keyXml As String) As Boolean
            Try
                oRsa.FromXmlString(keyXml)
                Return True
            Catch ex As Exception
                LastErrorText = "ImportKey: " & ex.Message
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Signs the text's bytes in Charset with the hash named by hashAlg ("SHA-256", "md-5") and
        ''' returns the signature in EncodingMode ("base64" or "hex").
        ''' </summary>
        Public Function SignStringENC(text As String, hashAlg As String) As String
            Dim firma As Byte() = oRsa.SignData(System.Text.Encoding.GetEncoding(Charset).GetBytes(text), NombreHash(hashAlg))
            If LittleEndian Then Array.Reverse(firma)
            Return If(EncodingMode = "hex", BitConverter.ToString(firma).Replace("-", ""), Convert.ToBase64String(firma))
        End Function

        Public Function VerifyStringENC(text As String, hashAlg As String, signature As String) As Boolean
            Try
                Dim firma As Byte() = If(EncodingMode = "hex", Enumerable.Range(0, signature.Length \ 2).Select(Function(i) Convert.ToByte(signature.Substring(i * 2, 2), 16)).ToArray, Convert.FromBase64String(signature))
                If LittleEndian Then Array.Reverse(firma)
                If oRsa.VerifyData(System.Text.Encoding.GetEncoding(Charset).GetBytes(text), NombreHash(hashAlg), firma) Then Return True
                LastErrorText = "VerifyStringENC: the signature does not match."
            Catch ex As Exception
                LastErrorText = "VerifyStringENC: " & ex.Message
            End Try
            Return False
        End Function

        Private Shared Function NombreHash(hashAlg As String) As String
            Return hashAlg.Replace("-", "").ToUpperInvariant
        End Function
    End Class

End Namespace
