' Stand-in for SQL Server (named instance CYROFEN) and the SQL Server Browser service.
' Listens for TDS clients (System.Data.SqlClient) on TCP 127.0.0.1:<port>, answers Browser
' requests for the instance CYROFEN on UDP 127.0.0.1:1434 with that port, and runs the
' statements on SQLite: one SQLite file per database in the data folder.
'
' Usage: mono SqlServerStandIn.exe [port] [dataFolder]   (defaults: 1433, current folder)
' Prints "ready" on standard output once both listeners are bound.

Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

Module Program

    Public Const InstanceName As String = "CYROFEN"

    Function Main(ByVal args As String()) As Integer
        Dim intPort As Integer = 1433
        Dim strDataFolder As String = Environment.CurrentDirectory
        If args.Length > 0 Then intPort = Integer.Parse(args(0))
        If args.Length > 1 Then strDataFolder = IO.Path.GetFullPath(args(1))
        IO.Directory.CreateDirectory(strDataFolder)

        Dim tlListener As New TcpListener(IPAddress.Loopback, intPort)
        tlListener.Start()

        Dim ucBrowser As New UdpClient(New IPEndPoint(IPAddress.Loopback, 1434))
        Dim thBrowser As New Thread(Sub() RunBrowser(ucBrowser, intPort))
        thBrowser.IsBackground = True
        thBrowser.Start()

        Console.WriteLine("ready")
        Console.Out.Flush()

        Dim intSession As Integer = 50
        Do
            Dim tcClient As TcpClient = tlListener.AcceptTcpClient()
            intSession += 1
            Dim session As New TdsSession(tcClient, strDataFolder, intSession)
            Dim thSession As New Thread(AddressOf session.Run)
            thSession.IsBackground = True
            thSession.Start()
        Loop
    End Function

    ' SQL Server Resolution Protocol: CLNT_UCAST_INST (0x04) names one instance; the answer is
    ' SVR_RESP (0x05).
    Private Sub RunBrowser(ByVal ucBrowser As UdpClient, ByVal intPort As Integer)
        Do
            Dim epFrom As New IPEndPoint(IPAddress.Any, 0)
            Dim abRequest As Byte() = ucBrowser.Receive(epFrom)
            Dim strName As String = Encoding.ASCII.GetString(abRequest, 1, abRequest.Length - 1).TrimEnd(Chr(0))
            If abRequest(0) = 4 AndAlso String.Equals(strName, InstanceName, StringComparison.OrdinalIgnoreCase) Then
                Dim strInfo As String = "ServerName;" & Environment.MachineName & ";InstanceName;" & InstanceName & _
                    ";IsClustered;No;Version;11.0.0.0;tcp;" & intPort.ToString() & ";;"
                Dim abInfo As Byte() = Encoding.ASCII.GetBytes(strInfo)
                Dim abResponse(abInfo.Length + 2) As Byte
                abResponse(0) = 5
                abResponse(1) = CByte(abInfo.Length And &HFF)
                abResponse(2) = CByte(abInfo.Length >> 8)
                Array.Copy(abInfo, 0, abResponse, 3, abInfo.Length)
                ucBrowser.Send(abResponse, abResponse.Length, epFrom)
            End If
        Loop
    End Sub

End Module
