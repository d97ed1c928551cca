Imports System.Net.Security
Imports System.Security.Cryptography.X509Certificates

''' <summary>
''' Members of a Module are shared, so the callback can be handed over with AddressOf without
''' creating any object.
''' </summary>
Module basSSL7
    ''' <summary>
    ''' クラウド(WebORCA)のサーバー証明書を受け入れる。ServicePointManager.ServerCertificateValidationCallback に渡す。
    ''' </summary>
    Public Function OnRemoteCertificateValidationCallback(ByVal sender As Object, ByVal certificate As X509Certificate,
                                                          ByVal chain As X509Chain, ByVal sslPolicyErrors As SslPolicyErrors) As Boolean
        Return True
    End Function
End Module
