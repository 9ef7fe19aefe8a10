Imports System.Net
Imports System.Net.Sockets

''' <summary>What frmMain hands to each asynchronous UDP receive: the listening client and its end point.</summary>
Friend Class UDPState
    Public UdpClient As UdpClient
    Public RemoteEndPoint As IPEndPoint
End Class
