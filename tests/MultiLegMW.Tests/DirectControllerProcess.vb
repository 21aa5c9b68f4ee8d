Imports System.Diagnostics
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports BSEINXDirectController
Imports DirectMessageController

''' <summary>
''' DirectController.exe run from a folder of its own on free loopback ports, fed market pictures
''' in BSEINXDirectController's layout straight to its UDP port.
''' </summary>
Public Class DirectControllerProcess
    Implements IDisposable

    Public ReadOnly TcpPort As Integer
    Private ReadOnly mintUdpPort As Integer
    Private ReadOnly mstrFolder As String = Path.Combine(Path.GetTempPath(), "MultiLegMW.Tests." & Guid.NewGuid().ToString("N"))
    Private ReadOnly mobjProcess As Process
    Private ReadOnly mobjFeed As New UdpClient()

    Public Sub New()
        TcpPort = FreePort(SocketType.Stream, ProtocolType.Tcp)
        mintUdpPort = FreePort(SocketType.Dgram, ProtocolType.Udp)
        Dim bin = Path.GetDirectoryName(GetType(DirectControllerProcess).Assembly.Location)
        Directory.CreateDirectory(mstrFolder)
        For Each file In {"DirectController.exe", "BSEINXDirectController.dll", "DirectMessageController.dll"}
            IO.File.Copy(Path.Combine(bin, file), Path.Combine(mstrFolder, file))
        Next
        IO.File.WriteAllText(Path.Combine(mstrFolder, "DirectController.exe.config"),
            "<configuration><appSettings>" &
            "<add key=""ClientListenIP"" value=""127.0.0.1""/><add key=""ClientListenPort"" value=""" & TcpPort & """/>" &
            "<add key=""IsBSEINX"" value=""true""/><add key=""BSEINXMultiCastIP"" value=""239.255.0.1""/>" &
            "<add key=""BSEINXMultiCastInterfaceIP"" value=""127.0.0.1""/><add key=""BSEINXMultiCastPort"" value=""" & mintUdpPort & """/>" &
            "</appSettings></configuration>")
        mobjProcess = Process.Start(New ProcessStartInfo("mono", """" & Path.Combine(mstrFolder, "DirectController.exe") & """") With {.WorkingDirectory = mstrFolder, .UseShellExecute = False})
        Dim deadline = DateTime.Now.AddSeconds(15)
        Do
            Try
                Using probe As New TcpClient("127.0.0.1", TcpPort)
                End Using
                Exit Do
            Catch ex As SocketException When DateTime.Now < deadline
                Threading.Thread.Sleep(100)
            End Try
        Loop
    End Sub

    Private Shared Function FreePort(ByVal type As SocketType, ByVal protocol As ProtocolType) As Integer
        Using socket As New Socket(AddressFamily.InterNetwork, type, protocol)
            socket.Bind(New IPEndPoint(IPAddress.Loopback, 0))
            Return CType(socket.LocalEndPoint, IPEndPoint).Port
        End Using
    End Function

    ''' <summary>A market picture of one contract: best buy and sell rates in hundredths.</summary>
    Public Sub Feed(ByVal code As Long, ByVal buy As Integer, ByVal sell As Integer)
        Dim picture As New DirectMarketPictureBCastBase.SubStructure With {.InstrumentCode = code, .DecimalLocator = 2, .LTP = buy, .Volume = 10, .PreviousCloseRate = buy, .NoOfPricePoints = 1}
        picture.BuyPricePoints(0) = New DirectMarketPictureBCastBase.PricePoint With {.BestBidRate = buy, .TotalBidQty = 5, .NoOfBid = 1}
        picture.SellPricePoints(0) = New DirectMarketPictureBCastBase.PricePoint With {.BestBidRate = sell, .TotalBidQty = 5, .NoOfBid = 1}
        Dim packet = ExchangeFeed.BroadcastPackets.MarketPicture(BroadcastLayout.MARKET_PICTURE_BCAST, New DateTime(2026, 1, 2, 9, 15, 0), picture)
        mobjFeed.Send(packet, packet.Length, New IPEndPoint(IPAddress.Loopback, mintUdpPort))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        mobjFeed.Close()
        If Not mobjProcess.HasExited Then mobjProcess.Kill()
        mobjProcess.WaitForExit(5000)
        Try
            Directory.Delete(mstrFolder, True)
        Catch ex As IOException
        End Try
    End Sub
End Class
