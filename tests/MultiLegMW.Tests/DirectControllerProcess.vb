Imports System.Diagnostics
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports BSEINXDirectController
Imports DirectMessageController

''' <summary>
''' DirectController.exe started (TestHelpers) on free loopback ports, fed market pictures in
''' BSEINXDirectController's layout straight to its UDP port.
''' </summary>
Public Class DirectControllerProcess
    Implements IDisposable

    ''' <summary>
    ''' Initializers run in order before New: both ports are picked, then the process is started
    ''' with a config that names them and the multicast group as written.
    ''' </summary>
    Public ReadOnly TcpPort As Integer = FreePort()
    Private ReadOnly mintUdpPort As Integer = FreePort(SocketType.Dgram, ProtocolType.Udp)
    Private ReadOnly mobjProcess As Process = StartDirectController(DirectControllerConfig(TcpPort, "239.255.0.1", mintUdpPort))
    Private ReadOnly mobjFeed As New UdpClient()

    Public Sub New()
        ' Blocks until a TCP connection succeeds, then drops it, so tests begin only once the
        ' controller listens.
        ConnectWhenListening(TcpPort).Close()
    End Sub

    ''' <summary>A market picture of one contract: best buy and sell rates in hundredths.</summary>
    Public Sub Feed(ByVal code As Long, ByVal buy As Integer, ByVal sell As Integer)
        ' Rates are in hundredths with DecimalLocator 2, so buy 10025 shows as "100.25". One price
        ' point per side; LTP and previous close take the buy rate.
        Dim picture As New DirectMarketPictureBCastBase.SubStructure With {.InstrumentCode = code, .DecimalLocator = 2, .LTP = buy, .Volume = 10, .PreviousCloseRate = buy, .NoOfPricePoints = 1}
        picture.BuyPricePoints(0) = New DirectMarketPictureBCastBase.PricePoint With {.BestBidRate = buy, .TotalBidQty = 5, .NoOfBid = 1}
        picture.SellPricePoints(0) = New DirectMarketPictureBCastBase.PricePoint With {.BestBidRate = sell, .TotalBidQty = 5, .NoOfBid = 1}
        Dim packet = ExchangeFeed.BroadcastPackets.MarketPicture(BroadcastLayout.MARKET_PICTURE_BCAST, New DateTime(2026, 1, 2, 9, 15, 0), picture)
        ' The packet goes straight to the controller's UDP port on loopback, not to the multicast
        ' group.
        mobjFeed.Send(packet, packet.Length, New IPEndPoint(IPAddress.Loopback, mintUdpPort))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        mobjFeed.Close()
        ' Kills the process if it still runs and waits up to 5 s. An IOException from deleting its
        ' folder is swallowed, so Dispose does not throw.
        If Not mobjProcess.HasExited Then mobjProcess.Kill()
        mobjProcess.WaitForExit(5000)
        Try
            Directory.Delete(mobjProcess.StartInfo.WorkingDirectory, True)
        Catch ex As IOException
        End Try
    End Sub
End Class
