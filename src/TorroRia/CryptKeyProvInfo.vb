' Declares two value types laid out like Win32 CryptoAPI structures for native interop, compiled
' only when the NET_1_1 symbol is undefined.
#If Not NET_1_1 Then
Namespace TorroRia

    Public Structure CERT_NAME_BLOB
        Dim cbData As Integer
        Dim pbData As IntPtr
    End Structure


    Public Structure CRYPT_KEY_PROV_INFO
        ''' <summary>
        ''' LPWStr marshals each name as a pointer to null-terminated UTF-16 text, matching the
        ''' native field layout.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPWStr)> _
        Public pwszContainerName As String
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPWStr)> _
        Public pwszProvName As String
        Public dwProvType As UInt32
        Public dwFlags As UInt32
        Public cProvParam As UInt32
        Public rgProvParam As IntPtr
        Public dwKeySpec As UInt32
    End Structure

End Namespace
#End If
