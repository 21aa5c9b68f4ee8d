Imports System.Net.Sockets
Imports System.Text
Imports System.Threading
Imports Infrastructure

''' <summary>
''' The front end's TCP connection to a line server (DirectController). Lines go out ending in
''' vbLf; each line that comes in is raised by MessageReceived on the reading thread.
''' </summary>
Public Class ClientSocket

    ''' <summary>
    ''' Connect sets this and resets it to Nothing when it fails. ConnectedToServer and Close test
    ''' it for Nothing before they use it.
    ''' </summary>
    Private mobjClient As TcpClient
    ''' <summary>
    ''' Two threads use this stream: send writes to it while ReadLines reads from it on the
    ''' background thread.
    ''' </summary>
    Private mobjStream As NetworkStream
    Private mobjReadThread As Thread

    ''' <summary>
    ''' ReadLines raises this on its own background thread, so handlers run there and not on the UI
    ''' thread.
    ''' </summary>
    Public Event MessageReceived(ByVal pstrMessage As String)

    Public ReadOnly Property ConnectedToServer() As Boolean
        Get
            ' TcpClient.Connected reflects the last socket operation, so it can stay True after
            ' the server drops until a read or write fails.
            Return mobjClient IsNot Nothing AndAlso mobjClient.Connected
        End Get
    End Property

    ''' <summary>
    ''' Connects and starts reading. A failure is logged and returns False.
    ''' </summary>
    Public Function Connect(ByVal pstrIP As String, ByVal pintPort As Integer) As Boolean
        Try
            mobjClient = New TcpClient()
            mobjClient.Connect(pstrIP, pintPort)
            mobjStream = mobjClient.GetStream()
            mobjReadThread = New Thread(AddressOf ReadLines)
            ' As a background thread, the reader does not keep the process alive when the
            ' application exits.
            mobjReadThread.IsBackground = True
            mobjReadThread.Start()
            Return True
        Catch ex As Exception
            Logger.WriteLog("Error in connecting to " & pstrIP & ":" & pintPort & " : " & ex.Message)
            ' With the client back to Nothing, ConnectedToServer returns False after a failed
            ' attempt.
            mobjClient = Nothing
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Sends the message, with the line end when pblnAddDelimiter is True.
    ''' </summary>
    Public Function send(ByVal pstrMessage As String, ByVal pblnAddDelimiter As Boolean) As Boolean
        Try
            ' pstrMessage is passed ByVal, so adding the line end does not change the caller's
            ' string.
            If pblnAddDelimiter Then pstrMessage &= vbLf
            Dim lbytData() As Byte = Encoding.UTF8.GetBytes(pstrMessage)
            ' The lock keeps whole messages from callers on different threads from mixing their
            ' bytes. If Connect never succeeded, the stream is Nothing and the resulting exception
            ' makes send return False.
            SyncLock Me
                mobjStream.Write(lbytData, 0, lbytData.Length)
            End SyncLock
            Return True
        Catch ex As Exception
            Logger.WriteLog("Error in sending over socket : " & ex.Message)
            Return False
        End Try
    End Function

    Public Sub Close()
        If mobjClient IsNot Nothing Then mobjClient.Close()
    End Sub

    Private Sub ReadLines()
        Dim lbytBuffer(8191) As Byte
        Dim lchrChars(8191) As Char
        ' The decoder carries state between reads, so a UTF-8 character split across two reads is
        ' still decoded correctly.
        Dim lobjDecoder As Decoder = Encoding.UTF8.GetDecoder()
        Dim lobjPending As New StringBuilder()
        Try
            Do
                ' Read blocks until data arrives and returns 0 once the server closes the
                ' connection. Calling Close from another thread makes it throw, which the Catch
                ' below logs.
                Dim lintRead As Integer = mobjStream.Read(lbytBuffer, 0, lbytBuffer.Length)
                If lintRead <= 0 Then Exit Do
                lobjPending.Append(lchrChars, 0, lobjDecoder.GetChars(lbytBuffer, 0, lintRead, lchrChars, 0))
                Dim lstrText As String = lobjPending.ToString()
                ' Only text up to the last line feed is complete; the rest stays pending for the
                ' next read. For example, pending "A\nB\nC" gives an end of 3, raises "A" and "B",
                ' and keeps "C".
                Dim lintEnd As Integer = lstrText.LastIndexOf(vbLf)
                If lintEnd >= 0 Then
                    lobjPending.Remove(0, lintEnd + 1)
                    For Each lstrLine As String In lstrText.Substring(0, lintEnd).Split(New Char() {ChrW(10)})
                        ' A trailing carriage return is trimmed, so CRLF lines arrive clean and
                        ' blank lines raise nothing.
                        lstrLine = lstrLine.TrimEnd(ChrW(13))
                        If lstrLine <> "" Then RaiseEvent MessageReceived(lstrLine)
                    Next
                End If
            Loop
        Catch ex As Exception
            Logger.WriteLog("Error in reading from socket : " & ex.Message)
        End Try
        ' This is logged both when the stream ends and after a read error.
        Logger.WriteLog("Socket closed by the server.")
    End Sub

End Class
