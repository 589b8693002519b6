' Stand-in for the SQL Server Express instance .\SQLEXPRESS, which can't be had here.
' It answers SQL Server's instance lookup (SSRP) on UDP 127.0.0.1:1434 with its TCP port, speaks on
' 127.0.0.1:1433 the part of TDS 7.x (Microsoft's [MS-TDS]) that the site uses, and hands every
' statement to MariaDB through MySqlConnector. Usage: SqlExpress <MariaDB socket path>
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

Module Program
    Public SocketMariaDb As String

    Sub Main(args As String())
        SocketMariaDb = args(0)
        Dim ssrp As New Thread(AddressOf RispondiSsrp) With {.IsBackground = True}
        ssrp.Start()
        Dim ascolto As New TcpListener(IPAddress.Loopback, 1433)
        ascolto.Start()
        Console.WriteLine("SqlExpress stand-in on 127.0.0.1:1433, MariaDB at " & SocketMariaDb)
        Do
            Dim cliente = ascolto.AcceptTcpClient()
            Dim t As New Thread(Sub() Call New Sessione(cliente).Servi()) With {.IsBackground = True}
            t.Start()
        Loop
    End Sub

    ' SSRP: CLNT_UCAST_INST (0x04) followed by the instance name; the answer SVR_RESP (0x05) names the TCP port.
    Private Sub RispondiSsrp()
        Using udp As New UdpClient(New IPEndPoint(IPAddress.Loopback, 1434))
            Do
                Dim da As New IPEndPoint(IPAddress.Any, 0)
                Dim richiesta = udp.Receive(da)
                If richiesta.Length < 1 OrElse richiesta(0) <> 4 Then Continue Do
                Dim istanza = Encoding.ASCII.GetString(richiesta, 1, richiesta.Length - 1).TrimEnd(ChrW(0))
                If Not istanza.Equals("SQLEXPRESS", StringComparison.OrdinalIgnoreCase) Then Continue Do
                Dim testo = Encoding.ASCII.GetBytes("ServerName;" & Dns.GetHostName() & ";InstanceName;SQLEXPRESS;IsClustered;No;Version;15.0.2000.5;tcp;1433;;")
                Dim risposta(testo.Length + 2) As Byte
                risposta(0) = 5
                BitConverter.GetBytes(CUShort(testo.Length)).CopyTo(risposta, 1)
                testo.CopyTo(risposta, 3)
                udp.Send(risposta, risposta.Length, da)
            Loop
        End Using
    End Sub
End Module
