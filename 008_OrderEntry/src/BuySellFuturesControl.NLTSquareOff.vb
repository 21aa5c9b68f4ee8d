Partial Public Class BuySellFuturesControl

    ''' <summary>
    ''' Ticking NLT opens the NLT square-off for the ticket's quantity and price; the quantity, price
    ''' and broker it returns go into the ticket (and from there into the order, NLTBrokerID).
    ''' </summary>
    Private Sub chkBlockDeal_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkBlockDeal.Click
        If Not chkBlockDeal.Checked Then Exit Sub
        Dim lfrmNLTSquareOff As New frmNLTSquareOff(CInt(Val(txtVolume.Text)), CDec(Val(txtPrice.Text)))
        AddHandler lfrmNLTSquareOff.NLTDetail, AddressOf ReceiveNLTDetail
        lfrmNLTSquareOff.ShowDialog(Me.FindForm())
        lfrmNLTSquareOff.Dispose()
    End Sub

    Private Sub ReceiveNLTDetail(ByVal pobjNLTDetail As NLTSquareoffDetail)
        If pobjNLTDetail Is Nothing Then Exit Sub
        txtVolume.Text = pobjNLTDetail.SelectedQty
        txtPrice.Text = pobjNLTDetail.Price
        txtBrokerCode.Text = pobjNLTDetail.BrokerId
    End Sub

End Class
