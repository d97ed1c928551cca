''' <summary>
''' basORCA_API7.sslCreator の型。クラウド接続用のSSLストリーム生成クラス。
''' </summary>
Public Class SslStreamCreator7
End Class
