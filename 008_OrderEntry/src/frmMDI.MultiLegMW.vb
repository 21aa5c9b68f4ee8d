''' <summary>
''' The main window's part for the multi-leg market watch: its menu, its feed lines (each line 61
''' goes to every open watch) and its Open/Remove lines to DirectController.
''' </summary>
Partial Class frmMDI

    Private WithEvents mnuMarketWatch As ToolStripMenuItem
    Private WithEvents mnuMultiLegMW As ToolStripMenuItem

    Private Sub frmMDI_LoadMultiLegMW(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        mnuMultiLegMW = New ToolStripMenuItem("&Multi-leg Market Watch")
        mnuScripAdd = New ToolStripMenuItem("&Scrip Add")
        mnuMultiLegOrder = New ToolStripMenuItem("Multi-leg &Order Entry")
        mnuMarketWatch = New ToolStripMenuItem("Market &Watch", Nothing, mnuMultiLegMW, mnuScripAdd, mnuMultiLegOrder)
        mnuMain.Items.Add(mnuMarketWatch)
        If gobjDirectControllerSocket IsNot Nothing Then
            AddHandler gobjDirectControllerSocket.MessageReceived, AddressOf OnMarketWatchLine
            AddHandler gobjDirectControllerSocket.MessageReceived, AddressOf OnTouchLineLine
        End If
        AddHandler MultiLegMW.MarketWatchHelper.SendOpenCloseMessageToServer, AddressOf SendMarketWatchOpenClose
    End Sub

    Private Sub frmMDI_FormClosedMultiLegMW(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        If gobjDirectControllerSocket IsNot Nothing Then
            RemoveHandler gobjDirectControllerSocket.MessageReceived, AddressOf OnMarketWatchLine
            RemoveHandler gobjDirectControllerSocket.MessageReceived, AddressOf OnTouchLineLine
        End If
        RemoveHandler MultiLegMW.MarketWatchHelper.SendOpenCloseMessageToServer, AddressOf SendMarketWatchOpenClose
    End Sub

    Private Sub mnuMultiLegMW_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuMultiLegMW.Click
        Dim lfrmMarketWatch As New frmMultiLegMW()
        lfrmMarketWatch.MdiParent = Me
        AddHandler lfrmMarketWatch.OrderRequested, AddressOf OpenMarketWatchOrder
        lfrmMarketWatch.Show()
        gfrmActiveMarketWatch = lfrmMarketWatch
        ' The rows the watch loads with take the feed from now on; rows added later send their own Open.
        Dim lobjHelper As MultiLegMW.MarketWatchHelper = lfrmMarketWatch.Helper
        If lobjHelper IsNot Nothing AndAlso lobjHelper.MW_Datahash.Count > 0 Then
            SendMarketWatchOpenClose("Open|" & gobjUtilityLoginDetails.UserId & "|" & gobjUtilityLoginDetails.LoginKeyValue & "|" & lobjHelper.ID & "|" & _
                String.Join("~", lobjHelper.MW_Datahash.Keys.Cast(Of String)()))
        End If
    End Sub

    Private Sub frmMDI_MdiChildActivateMultiLegMW(ByVal sender As Object, ByVal e As EventArgs) Handles Me.MdiChildActivate
        If TypeOf ActiveMdiChild Is frmMultiLegMW Then gfrmActiveMarketWatch = CType(ActiveMdiChild, frmMultiLegMW)
    End Sub

    ''' <summary>
    ''' On the reading thread: a line 61 is handed to each open market watch on the window's thread.
    ''' </summary>
    Private Sub OnMarketWatchLine(ByVal pstrLine As String)
        If Not pstrLine.StartsWith("61|") OrElse Not IsHandleCreated Then Exit Sub
        BeginInvoke(New Action(Sub()
                                   For Each lfrmChild As Form In MdiChildren
                                       If TypeOf lfrmChild Is frmMultiLegMW Then CType(lfrmChild, frmMultiLegMW).ProcessBroadCast(pstrLine)
                                   Next
                               End Sub))
    End Sub

    ''' <summary>
    ''' "Open|user|key|watch|keys" and "Remove|...": the watch's keys are token^exchange^market, and
    ''' DirectController takes scripts of five parts, CommonToken^Exchange^Market^ScriptCode^0, the
    ''' token being the script code (as GetMBPMessageString builds them).
    ''' </summary>
    Private Sub SendMarketWatchOpenClose(ByRef pstrMessage As String)
        Dim larrFields() As String = pstrMessage.Split("|"c)
        If larrFields.Length > 4 Then
            larrFields(4) = String.Join("~", larrFields(4).Split("~"c).Select(Function(k) k & "^" & k.Split("^"c)(0) & "^0"))
        End If
        SendMessagesOverSocket(String.Join("|", larrFields))
    End Sub

    ''' <summary>
    ''' The price of a script of the active market watch ("Id^ExchangeId^MarketId", its row key):
    ''' side 1 (buy) the best sell price, side 2 the best buy price; 0 with no market watch.
    ''' </summary>
    Public Function GetCurrentlySelectedScriptPrice(ByVal pstrKey As String, ByVal pintSide As Integer) As String
        If gfrmActiveMarketWatch Is Nothing OrElse gfrmActiveMarketWatch.Helper Is Nothing Then Return "0"
        Return gfrmActiveMarketWatch.Helper.getPrice(pstrKey, pintSide = 1).ToString()
    End Function

End Class
