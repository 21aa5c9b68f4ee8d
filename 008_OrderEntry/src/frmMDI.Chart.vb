Partial Class frmMDI

    ''' <summary>
    ''' Opens a chart of one contract (its token, exchange id and market id as the feed names them):
    ''' the contract's market watch lines (61) are asked of DirectController and each line it sends
    ''' goes to the chart, which groups them into one-minute bars.
    ''' </summary>
    Public Function OpenChart(ByVal pstrToken As String, ByVal pstrExchangeId As String, ByVal pstrMarketId As String, ByVal pstrName As String) As Chart.frmChart
        Dim lfrmChart As New Chart.frmChart()
        lfrmChart.SetContract(pstrToken, pstrExchangeId, pstrMarketId, pstrName, 1)
        lfrmChart.MdiParent = Me
        If gobjDirectControllerSocket IsNot Nothing Then
            Dim lobjReceiver As ClientSocket.MessageReceivedEventHandler = AddressOf lfrmChart.UpdateRealTime
            AddHandler gobjDirectControllerSocket.MessageReceived, lobjReceiver
            AddHandler lfrmChart.FormClosed, Sub(sender As Object, e As FormClosedEventArgs) RemoveHandler gobjDirectControllerSocket.MessageReceived, lobjReceiver
        End If
        SendMessagesOverSocket("OPEN|" & gobjUtilityLoginDetails.UserId & "|" & gobjUtilityLoginDetails.LoginKeyValue & "|1|" & _
            pstrToken & "^" & pstrExchangeId & "^" & pstrMarketId & "^" & pstrToken & "^0")
        lfrmChart.Show()
        Return lfrmChart
    End Function

End Class
