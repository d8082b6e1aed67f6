' Stand-in for MessagingToolkit.QRCode's QRCodeEncoder (not served by any registry here): only the
' members that CFDx.CrearLogoCBB uses. The encoding and drawing are handed on to QRCoder.
Imports QRCoder

Namespace MessagingToolkit.QRCode.Codec

    Public Class QRCodeEncoder

        ' Byte mode is the only one CrearLogoCBB asks for, and QRCoder picks it for UTF-8 text.
        Public Enum ENCODE_MODE
            [BYTE]
        End Enum

        ' Names match QRCoder's ECCLevel members, which Encode maps them to.
        Public Enum ERROR_CORRECTION
            L
            M
            Q
            H
        End Enum

        Public Property QRCodeEncodeMode As ENCODE_MODE = ENCODE_MODE.[BYTE]
        Public Property QRCodeErrorCorrect As ERROR_CORRECTION = ERROR_CORRECTION.M
        Public Property QRCodeScale As Integer = 4
        ' 0 lets the size grow with the text; any other value fixes it, and a text that does not
        ' fit throws.
        Public Property QRCodeVersion As Integer = 0

        Public Function Encode(content As String, encoding As System.Text.Encoding) As System.Drawing.Bitmap
            Dim nivel As QRCodeGenerator.ECCLevel = [Enum].Parse(GetType(QRCodeGenerator.ECCLevel), QRCodeErrorCorrect.ToString)
            Dim utf8 As Boolean = encoding.WebName = "utf-8"
            Using generador As New QRCodeGenerator()
                Dim datos As QRCodeData = generador.CreateQrCode(content, nivel, utf8, False, QRCodeGenerator.EciMode.Default, If(QRCodeVersion = 0, -1, QRCodeVersion))
                Return New QRCoder.QRCode(datos).GetGraphic(QRCodeScale)
            End Using
        End Function

    End Class

End Namespace
