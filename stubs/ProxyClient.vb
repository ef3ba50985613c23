' Small working replacement for the HTTP part of the Starksoft.Net.Proxy.PPC proxy client library,
' which no package registry serves. Only what the program calls is here: the factory and an HTTP
' proxy client that opens a tunnel with CONNECT.
Imports System.Net.Sockets
Imports System.Text

Namespace Starksoft.Net.Proxy.PPC
    Public Enum ProxyType
        Http
    End Enum

    Public Interface IProxyClient
        Function CreateConnection(ByVal destinationHost As String, ByVal destinationPort As Integer) As TcpClient
    End Interface

    Public Class ProxyClientFactory
        Public Function CreateProxyClient(ByVal type As ProxyType, ByVal proxyHost As String, ByVal proxyPort As Integer) As IProxyClient
            Return New HttpProxyClient(proxyHost, proxyPort, "", "")
        End Function

        Public Function CreateProxyClient(ByVal type As ProxyType, ByVal proxyHost As String, ByVal proxyPort As Integer, ByVal proxyUserName As String, ByVal proxyPassword As String) As IProxyClient
            Return New HttpProxyClient(proxyHost, proxyPort, proxyUserName, proxyPassword)
        End Function
    End Class

    Public Class HttpProxyClient
        Implements IProxyClient

        Private ReadOnly m_Host As String
        Private ReadOnly m_Port As Integer
        Private ReadOnly m_User As String
        Private ReadOnly m_Password As String

        Public Sub New(ByVal proxyHost As String, ByVal proxyPort As Integer, ByVal proxyUserName As String, ByVal proxyPassword As String)
            m_Host = proxyHost
            m_Port = proxyPort
            m_User = proxyUserName
            m_Password = proxyPassword
        End Sub

        ''' <summary>
        ''' Connects to the proxy and asks it for a tunnel to the destination. The reply is read only
        ''' up to its blank line, so whatever the tunnel sends later stays in the stream.
        ''' </summary>
        Public Function CreateConnection(ByVal destinationHost As String, ByVal destinationPort As Integer) As TcpClient Implements IProxyClient.CreateConnection
            Dim client As New TcpClient()
            client.Connect(m_Host, m_Port)
            Dim stream As NetworkStream = client.GetStream()
            Dim target As String = destinationHost & ":" & destinationPort
            Dim request As New StringBuilder()
            request.Append("CONNECT " & target & " HTTP/1.0" & vbCrLf)
            request.Append("Host: " & target & vbCrLf)
            If m_User <> "" Or m_Password <> "" Then
                Dim credentials As String = Convert.ToBase64String(Encoding.UTF8.GetBytes(m_User & ":" & m_Password))
                request.Append("Proxy-Authorization: Basic " & credentials & vbCrLf)
            End If
            request.Append(vbCrLf)
            Dim data() As Byte = Encoding.ASCII.GetBytes(request.ToString())
            stream.Write(data, 0, data.Length)

            Dim reply As New StringBuilder()
            Do Until reply.ToString().EndsWith(vbCrLf & vbCrLf) Or reply.ToString().EndsWith(vbLf & vbLf)
                Dim b As Integer = stream.ReadByte()
                If b = -1 Then
                    client.Close()
                    Throw New IO.IOException("The proxy closed the connection before it answered.")
                End If
                reply.Append(ChrW(b))
            Loop

            ' The status line reads e.g. "HTTP/1.0 200 Connection established".
            Dim statusParts() As String = reply.ToString().Split(New Char() {" "c}, 3)
            If statusParts.Length < 2 OrElse statusParts(1) <> "200" Then
                client.Close()
                Throw New IO.IOException("The proxy refused the tunnel to " & target & ": " & reply.ToString().Split(ChrW(13), ChrW(10))(0))
            End If
            Return client
        End Function
    End Class
End Namespace
