''' <summary>
''' The helpers the Visual Basic test projects share (each links this file): a free loopback port,
''' DirectController.exe started from a folder of its own, and the message boxes an action shows.
''' </summary>
Public Module TestHelpers
    Private ReadOnly mstrBin As String = IO.Path.GetDirectoryName(GetType(TestHelpers).Assembly.Location)

    ''' <summary>A loopback port that is free when asked (TCP unless told otherwise).</summary>
    Public Function FreePort(Optional ByVal penmType As Net.Sockets.SocketType = Net.Sockets.SocketType.Stream, Optional ByVal penmProtocol As Net.Sockets.ProtocolType = Net.Sockets.ProtocolType.Tcp) As Integer
        Using lobjSocket As New Net.Sockets.Socket(Net.Sockets.AddressFamily.InterNetwork, penmType, penmProtocol)
            lobjSocket.Bind(New Net.IPEndPoint(Net.IPAddress.Loopback, 0))
            Return CType(lobjSocket.LocalEndPoint, Net.IPEndPoint).Port
        End Using
    End Function

    Public Function NewFolder() As String
        Dim lstrFolder = IO.Path.Combine(IO.Path.GetTempPath(), GetType(TestHelpers).Assembly.GetName().Name & "." & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(lstrFolder)
        Return lstrFolder
    End Function

    Public Function DirectControllerConfig(ByVal pintTcpPort As Integer, ByVal pstrGroup As String, ByVal pintUdpPort As Integer) As String
        Return "<configuration><appSettings>" &
            "<add key=""ClientListenIP"" value=""127.0.0.1"" /><add key=""ClientListenPort"" value=""" & pintTcpPort & """ />" &
            "<add key=""IsBSEINX"" value=""True"" /><add key=""BSEINXMultiCastIP"" value=""" & pstrGroup & """ />" &
            "<add key=""BSEINXMultiCastInterfaceIP"" value=""127.0.0.1"" /><add key=""BSEINXMultiCastPort"" value=""" & pintUdpPort & """ />" &
            "</appSettings></configuration>"
    End Function

    Public Function Run(ByVal pstrExe As String, ByVal pstrArgs As String, ByVal pstrFolder As String) As Process
        Dim lobjStart As New ProcessStartInfo("mono", """" & pstrExe & """ " & pstrArgs)
        lobjStart.WorkingDirectory = pstrFolder
        lobjStart.UseShellExecute = False
        lobjStart.RedirectStandardOutput = True
        Return Process.Start(lobjStart)
    End Function

    ''' <summary>DirectController run from a folder of its own (its WorkingDirectory) with the given config file.</summary>
    Public Function StartDirectController(ByVal pstrConfig As String) As Process
        Dim lstrFolder = NewFolder()
        For Each lstrFile In {"DirectController.exe", "BSEINXDirectController.dll", "DirectMessageController.dll"}
            IO.File.Copy(IO.Path.Combine(mstrBin, lstrFile), IO.Path.Combine(lstrFolder, lstrFile))
        Next
        IO.File.WriteAllText(IO.Path.Combine(lstrFolder, "DirectController.exe.config"), pstrConfig)
        Return Run(IO.Path.Combine(lstrFolder, "DirectController.exe"), "", lstrFolder)
    End Function

    Public Function ConnectWhenListening(ByVal pintPort As Integer) As Net.Sockets.TcpClient
        Dim ldtEnd = DateTime.Now.AddSeconds(15)
        Do
            Try
                Return New Net.Sockets.TcpClient("127.0.0.1", pintPort)
            Catch ex As Net.Sockets.SocketException
                If DateTime.Now > ldtEnd Then Throw
                Threading.Thread.Sleep(100)
            End Try
        Loop
    End Function

    ''' <summary>
    ''' Runs the action and closes each message box it shows, returning their texts; a form it opens
    ''' is handed to pobjOpened once.
    ''' </summary>
    Public Function MessagesShownBy(ByVal pobjAction As Action, Optional ByVal pobjOpened As Action(Of Windows.Forms.Form) = Nothing) As List(Of String)
        Using lobjCatcher As New MessageBoxCatcher(pobjOpened)
            pobjAction()
            Return lobjCatcher.Texts
        End Using
    End Function
End Module

''' <summary>
''' While it lives, closes each message box as it shows, keeping its text in Texts, and hands each
''' other form that was not open when it was made to pobjOpened once, when it shows.
''' </summary>
Public Class MessageBoxCatcher
    Implements IDisposable

    Public ReadOnly Texts As New List(Of String)
    Private ReadOnly mobjOpened As Action(Of Windows.Forms.Form)
    Private ReadOnly mobjSeen As New List(Of Windows.Forms.Form)(Windows.Forms.Application.OpenForms.Cast(Of Windows.Forms.Form)())
    Private WithEvents mtmrTimer As New Windows.Forms.Timer With {.Interval = 100, .Enabled = True}

    Public Sub New(Optional ByVal pobjOpened As Action(Of Windows.Forms.Form) = Nothing)
        mobjOpened = pobjOpened
    End Sub

    Private Sub CloseMessageBoxes() Handles mtmrTimer.Tick
        For Each lfrmForm In Windows.Forms.Application.OpenForms.Cast(Of Windows.Forms.Form)().ToList()
            Dim lobjText = lfrmForm.GetType().GetField("msgbox_text", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
            If lobjText IsNot Nothing Then
                Texts.Add(CStr(lobjText.GetValue(lfrmForm)))
                lfrmForm.Close()
            ElseIf mobjOpened IsNot Nothing AndAlso lfrmForm.Visible AndAlso Not mobjSeen.Contains(lfrmForm) Then
                mobjSeen.Add(lfrmForm)
                mobjOpened(lfrmForm)
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        mtmrTimer.Dispose()
    End Sub
End Class
