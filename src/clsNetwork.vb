Imports System.Net

Public Class clsNetwork

    ''' <summary>
    ''' The first IPv4 address of this machine, as text; "" when it has none.
    ''' </summary>
    Public Shared Function GetMachineIPAddress() As String
        For Each address As IPAddress In Dns.GetHostAddresses(Environment.MachineName)
            If address.AddressFamily = Sockets.AddressFamily.InterNetwork Then Return address.ToString
        Next
        Return ""
    End Function

End Class
