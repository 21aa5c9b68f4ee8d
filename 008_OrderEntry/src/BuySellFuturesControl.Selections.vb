' Drives the futures order-entry form's selection logic: a book-type change enables, clears,
' relabels, shows or hides the trigger-price field by exchange, market and entered price; a
' client-type change sets the back-office id; an exchange change refills the dependent lists.
' GetOrderType and GetOrderTypeId convert between stored order-type codes and display names, and
' SetOrderType uses them to pick the book type from the stored order in mode 2. The trigger label
' text "Prot %" acts as shared state, set in several places and read back later, so the order in
' which the label is assigned matters.
Imports GUI.Constants
Imports Constants

Partial Public Class BuySellFuturesControl
    Inherits BuySellControlBase
    Implements IBuySellControl

    Private Sub cboBookType_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboBookType.SelectedValueChanged

        ' Each selection starts with the price enabled, because the PF CONV branch below disables
        ' it and nothing else turns it back on.
        txtPrice.Enabled = True
        If (cboBookType.Text.Trim.ToUpper = ORDER_TYPE_LIMIT.ToUpper) Then
            txtTriggerPrice.Enabled = False
            txtTriggerPrice.Text = ""

            ' True for BSE or for whichever exchange id EX_USE resolves to.
            If gobjUtilityEMS.GetExchangeId(cboExchange.Text) = EX_BSE_VALUE OrElse gobjUtilityEMS.GetExchangeId(cboExchange.Text) = gobjUtilityEMS.GetExchangeId(EX_USE) Then
                ' An empty price, "/" or a numeric zero all count as no price; CDbl raises an
                ' exception on other non-numeric text.
                If (txtPrice.Text.Trim.Length = 0 OrElse txtPrice.Text.Trim = "/" OrElse (txtPrice.Text.Trim.Length > 0 AndAlso CDbl(txtPrice.Text) = 0)) Then
                    ' With no price, SLB markets keep the field disabled, while other markets
                    ' relabel it "Prot %" and enable it so a protection percentage can be typed.
                    If mobjBusinessLogic.EMS.GetMarketId(mobjOrderEntry.Market, "") = MKT_SLB_VALUE Then
                        txtTriggerPrice.Enabled = False
                    Else
                        lblTriggerPrice.Text = "Prot %"
                        txtTriggerPrice.Enabled = True
                    End If
                Else
                    ' Once a price is given the field is disabled in both markets; only the label
                    ' differs, and non-SLB markets also clear the value.
                    If mobjBusinessLogic.EMS.GetMarketId(mobjOrderEntry.Market, "") = MKT_SLB_VALUE Then
                        lblTriggerPrice.Text = "Prot %"
                        txtTriggerPrice.Enabled = False
                    Else
                        lblTriggerPrice.Text = "Trg Prc"
                        txtTriggerPrice.Text = ""
                        txtTriggerPrice.Enabled = False
                    End If
                End If
            Else
                ' Other exchanges keep whatever label and value they already had; only DGCX is
                ' relabelled and locked.
                If gobjUtilityEMS.GetExchangeId(cboExchange.Text) = EX_DGCX_VALUE Then
                    lblTriggerPrice.Text = "Prot %"
                    txtTriggerPrice.Enabled = False
                End If
            End If

        ElseIf (cboBookType.Text.Trim.ToUpper = ORDER_TYPE_PF_CONV.ToUpper) Then
            txtTriggerPrice.Enabled = True
            ' Price is forced to "0", so the test below turns on its exchange and market part:
            ' IIBX by name, or a commodities market on an exchange other than BSE and the EX_USE
            ' one.
            txtPrice.Text = "0"

            If (cboExchange.Text.Trim.ToUpper = "IIBX" OrElse (gobjUtilityEMS.GetExchangeId(cboExchange.Text) <> EX_BSE_VALUE AndAlso gobjUtilityEMS.GetExchangeId(cboExchange.Text) <> gobjUtilityEMS.GetExchangeId(EX_USE) AndAlso mobjBusinessLogic.EMS.GetMarketId(mobjOrderEntry.Market, "") = MKT_COMMODITIES_VALUE)) AndAlso (txtPrice.Text.Trim.Length = 0 OrElse txtPrice.Text.Trim = "/" OrElse (txtPrice.Text.Trim.Length > 0 AndAlso CInt(txtPrice.Text) = 0)) Then
                ' Without the global default, the contract's defaultProtPer is copied when
                ' non-empty; a missing contract or null value clears the field, and an empty
                ' string leaves it unchanged.
                If (Not gblnUseDefaultProtectionPercentage) Then
                    If (Not mobjOrderEntry.ContractInfo Is Nothing) Then
                        If (Not mobjOrderEntry.ContractInfo.defaultProtPer Is Nothing) Then
                            If (mobjOrderEntry.ContractInfo.defaultProtPer.Length > 0) Then
                                txtTriggerPrice.Text = mobjOrderEntry.ContractInfo.defaultProtPer
                            End If
                        Else
                            txtTriggerPrice.Text = ""
                        End If
                    Else
                        txtTriggerPrice.Text = ""
                    End If
                Else
                    ' The label is set to "Prot %" before this call so that the helper can fill
                    ' the field.
                    lblTriggerPrice.Text = "Prot %"
                    Call CheckDefaultProtectionPercent()
                End If

                ' The label is set again after either path, and the price stays locked because
                ' protection percent replaces the price here.
                lblTriggerPrice.Text = "Prot %"
                txtPrice.Enabled = False
            Else
                txtTriggerPrice.Text = ""
                lblTriggerPrice.Text = "Prot %"
            End If
            ' Commodities markets show the zero price with four decimals, overwriting the "0" set
            ' above.
            If mobjBusinessLogic.EMS.GetMarketId(mobjOrderEntry.Market, "") = MKT_COMMODITIES_VALUE Then
                txtPrice.Text = "0.0000"
            End If

        ElseIf (cboBookType.Text.Trim.ToUpper = ORDER_TYPE_PF_KILL.ToUpper) Then
            txtTriggerPrice.Enabled = False
            txtTriggerPrice.Text = ""
        ElseIf (cboBookType.Text.Trim.ToUpper = ORDER_TYPE_STOPLOSS_CONV.ToUpper) Then
            txtTriggerPrice.Enabled = False
            txtTriggerPrice.Text = ""
        ElseIf (cboBookType.Text.Trim.ToUpper = ORDER_TYPE_STOPLOSS_NONCONV.ToUpper) Then
            txtTriggerPrice.Enabled = True
            lblTriggerPrice.Text = "Trg Prc"
        ElseIf (cboBookType.Text.Trim.ToUpper = ORDER_TYPE_RL.ToUpper()) Then
            ' The label must read "Prot %" before the default lookup and the price test below,
            ' both of which check it.
            lblTriggerPrice.Text = "Prot %"

            If (Not gblnUseDefaultProtectionPercentage) Then
                If (Not mobjOrderEntry.ContractInfo Is Nothing) Then
                    If (Not mobjOrderEntry.ContractInfo.defaultProtPer Is Nothing) Then
                        If (mobjOrderEntry.ContractInfo.defaultProtPer.Length > 0) Then
                            txtTriggerPrice.Text = mobjOrderEntry.ContractInfo.defaultProtPer
                        End If
                    Else
                        txtTriggerPrice.Text = ""
                    End If
                Else
                    txtTriggerPrice.Text = ""
                End If
            Else
                Call CheckDefaultProtectionPercent()
            End If

            ' A positive numeric price disables the field; for example "250" locks it, while "0"
            ' or empty leaves it enabled.
            If (lblTriggerPrice.Text.ToString().Contains("Prot %") AndAlso Not String.IsNullOrEmpty(txtPrice.Text.Trim) AndAlso IsNumeric(txtPrice.Text.Trim()) AndAlso CDec(txtPrice.Text.Trim()) > 0) Then
                txtTriggerPrice.Enabled = False
            End If

            ' The Contains check keeps repeated RL selections from adding IOC more than once.
            If (Not cboGoodTillCancel.Items.Contains(PARAMORDERIOC)) Then
                cboGoodTillCancel.Items.Add(PARAMORDERIOC)
            End If


        ElseIf (cboBookType.Text.Trim.ToUpper = ORDER_TYPE_SL.ToUpper()) Then
            txtTriggerPrice.Enabled = True
            ' In mode 2 an existing trigger price is kept; other modes start with it blank.
            If (mobjOrderEntry.Mode <> 2) Then
                txtTriggerPrice.Text = ""
            End If
            lblTriggerPrice.Text = "Trg Prc"

        ElseIf (cboBookType.Text.Trim.ToUpper = ORDER_TYPE_OCO.ToUpper) Then
            txtTriggerPrice.Enabled = True
            ' OCO orders reuse the trigger field as the stop price.
            lblTriggerPrice.Text = "Stp Prc"
        Else
            txtTriggerPrice.Enabled = True
        End If

        ' BSE currency and derivative markets hide the trigger controls whenever the label reads
        ' "Prot %" and show them otherwise; other BSE markets keep their current visibility, and
        ' non-BSE exchanges always show them. This test reads the order's Exchange, not the combo
        ' text.
        If (mobjBusinessLogic.EMS.GetMarketId(mobjOrderEntry.Market, "") = MKT_CURRENCY_VALUE Or mobjBusinessLogic.EMS.GetMarketId(mobjOrderEntry.Market, "") = MKT_DERIVATIVE_VALUE) AndAlso mobjBusinessLogic.EMS.GetExchangeId(mobjOrderEntry.Exchange) = EX_BSE_VALUE Then
            If lblTriggerPrice.Text.ToString().Contains("Prot %") Then
                lblTriggerPrice.Visible = False
                txtTriggerPrice.Visible = False
                pnlTriggerPrice.Visible = False
            Else
                lblTriggerPrice.Visible = True
                txtTriggerPrice.Visible = True
                pnlTriggerPrice.Visible = True
            End If
        Else
            If mobjBusinessLogic.EMS.GetExchangeId(mobjOrderEntry.Exchange) <> EX_BSE_VALUE Then
                lblTriggerPrice.Visible = True
                txtTriggerPrice.Visible = True
                pnlTriggerPrice.Visible = True
            End If
        End If
    End Sub


    ''' <summary>
    ''' Fills the protection percent only in modes 1 and 3, for RL or PF CONV, when the label
    ''' already reads "Prot %" and no price is entered. The global default is written first, then a
    ''' numeric, non-zero contract defaultProtPer overrides it; for example a global 2 with contract
    ''' "1.5" ends as "1.5", and contract "0" leaves the global value.
    ''' </summary>
    Private Sub CheckDefaultProtectionPercent()
        If mobjOrderEntry.Mode = 1 OrElse mobjOrderEntry.Mode = 3 Then
            If (cboBookType.Text.Trim.ToUpper = ORDER_TYPE_RL.ToUpper() OrElse cboBookType.Text.Trim.ToUpper = ORDER_TYPE_PF_CONV.ToUpper()) Then
                If lblTriggerPrice.Text = "Prot %" Then
                    If (txtPrice.Text.Trim.Length = 0 OrElse txtPrice.Text.Trim = "/" OrElse (txtPrice.Text.Trim.Length > 0 AndAlso CDbl(txtPrice.Text) = 0)) Then
                        If gblnUseDefaultProtectionPercentage Then
                            txtTriggerPrice.Text = glngDefaultProtectionPercentage
                            ' A value of "0.0000" is treated as no default and cleared.
                            If txtTriggerPrice.Text = "0.0000" Then
                                txtTriggerPrice.Text = ""
                            End If
                        End If
                        If Not mobjOrderEntry Is Nothing AndAlso Not mobjOrderEntry.ContractInfo Is Nothing Then
                            If Not String.IsNullOrWhiteSpace(mobjOrderEntry.ContractInfo.defaultProtPer) AndAlso IsNumeric(mobjOrderEntry.ContractInfo.defaultProtPer) AndAlso CDec(mobjOrderEntry.ContractInfo.defaultProtPer) <> 0 Then
                                txtTriggerPrice.Text = mobjOrderEntry.ContractInfo.defaultProtPer
                                If txtTriggerPrice.Text = "0.0000" Then
                                    txtTriggerPrice.Text = ""
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Mode 2 leaves the client settings untouched.
    ''' </summary>
    Private Sub cboClientType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboClientType.SelectedIndexChanged
        If mobjOrderEntry.Mode <> 2 Then
            If (cboClientType.Text.Trim.ToUpper = OWN.ToUpper) Then
                ' OWN orders are booked under BROKER_ID and the panel is locked so it cannot be
                ' changed.
                ctlBackOfficeId.SetTxtBackOfficeId = BROKER_ID
                pnlBackOfficeId.Enabled = False
            Else
                ' Switching away from OWN clears a leftover BROKER_ID so it is not carried into a
                ' client order, and any other id is kept.
                If ctlBackOfficeId.SubUserBackOfficeId = BROKER_ID Then
                    ctlBackOfficeId.SetTxtBackOfficeId = ""
                End If
                pnlBackOfficeId.Enabled = True
                ctlBackOfficeId.ResetControlDisplay = True
            End If

            ' On the EX_USE_VALUE exchange, institution and others clear the id and limit the
            ' client search to institutional clients; any other type lifts that limit.
            If (gobjUtilityEMS.GetExchangeId(cboExchange.Text) = EX_USE_VALUE) Then
                If (cboClientType.Text.Trim.ToUpper = INSTITUTION.Trim.ToUpper OrElse cboClientType.Text.Trim.ToUpper = OTHERS.Trim.ToUpper()) Then
                    ctlBackOfficeId.SetTxtBackOfficeId = ""
                    ctlBackOfficeId.SearchInstitutionalClientsOnly = True
                Else
                    ctlBackOfficeId.SearchInstitutionalClientsOnly = False
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Maps a stored order-type code to its display name with a case-sensitive match; unknown
    ''' codes, including ones that are already names, come back unchanged.
    ''' </summary>
    Private Shared Function GetOrderType(ByVal pstrOrderType As String) As String

        Select Case pstrOrderType
            Case ORDER_TYPE_LIMIT_VALUE
                Return ORDER_TYPE_LIMIT
            Case ORDER_TYPE_PF_CONV_VALUE
                Return ORDER_TYPE_PF_CONV
            Case ORDER_TYPE_PF_KILL_VALUE
                Return ORDER_TYPE_PF_KILL
            Case ORDER_TYPE_STOPLOSS_CON_VALUE
                Return ORDER_TYPE_STOPLOSS_CONV
            Case ORDER_TYPE_STOPLOSS_NONCONV_VALUE
                Return ORDER_TYPE_STOPLOSS_NONCONV
            Case ORDER_TYPE_RollOver_VALUE
                Return ORDER_TYPE_RollOver
            Case ORDER_TYPE_OCO_VALUE
                Return ORDER_TYPE_OCO
            Case Else
                Return pstrOrderType
        End Select
    End Function

    ''' <summary>
    ''' Reverse of GetOrderType, matched case-insensitively after trimming, so " limit " and "LIMIT"
    ''' give the same code.
    ''' </summary>
    Private Shared Function GetOrderTypeId(ByVal pstrOrderType As String) As String
        Dim strOrderType As String
        Try
            '1] LIMIT 
            '2] PF CONV
            '3] PF_KILL 
            '4] Stop loss CONV - stop loss confirm
            '5] Stop loss Non CONV - Trigger 
            '6] RL 
            '7] SL  
            '8] Roll Over
            Select Case pstrOrderType.Trim.ToUpper
                Case ORDER_TYPE_LIMIT.ToUpper
                    strOrderType = ORDER_TYPE_LIMIT_VALUE

                Case ORDER_TYPE_PF_CONV.ToUpper
                    strOrderType = ORDER_TYPE_PF_CONV_VALUE

                Case ORDER_TYPE_PF_KILL.ToUpper
                    strOrderType = ORDER_TYPE_PF_KILL_VALUE

                Case ORDER_TYPE_STOPLOSS_CONV.ToUpper
                    strOrderType = ORDER_TYPE_STOPLOSS_CON_VALUE

                Case ORDER_TYPE_STOPLOSS_NONCONV.ToUpper
                    strOrderType = ORDER_TYPE_STOPLOSS_NONCONV_VALUE

                ' RL and SL use the literal codes "1" and "3" rather than named constants.
                Case ORDER_TYPE_RL.ToUpper
                    strOrderType = "1"

                Case ORDER_TYPE_SL.ToUpper
                    strOrderType = "3"

                Case ORDER_TYPE_RollOver.ToUpper
                    strOrderType = ORDER_TYPE_RollOver_VALUE

                Case ORDER_TYPE_OCO.ToUpper
                    strOrderType = ORDER_TYPE_OCO_VALUE

                ' Unknown names are returned as given, untrimmed.
                Case Else
                    strOrderType = pstrOrderType

            End Select
            Return strOrderType
        Catch ex As Exception
            ' Any exception, such as a null input failing on Trim, returns the input itself.
            Return pstrOrderType
        End Try

    End Function

    Private Sub BuySellFuturesControl_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Call ControlKeyDown(sender, e)
    End Sub

    Private Sub cboExchange_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboExchange.SelectedIndexChanged
        ' The flag gates the handler and is cleared before the expiry and list refills, so if
        ' those calls raise this event again it does not run a second time.
        If (mblnIsFireExchangeChangeEvent) Then
            Call VisibleInvisiblePanel(cboExchange.Text.Trim, mobjOrderEntry.Market)
            mblnIsFireExchangeChangeEvent = False
            Call SetExpiryDates(cboExchange.Text.Trim, mobjOrderEntry.Market)

            Call FillBookType(cboExchange.Text.Trim)
            Call FillGoodTillCancel(cboExchange.Text.Trim, mobjOrderEntry.Market)

            ' NMCE, BSE and INDIAINX default to a protection-percent label; every other exchange
            ' uses a trigger price.
            Select Case gobjUtilityEMS.GetExchangeId(cboExchange.Text)
                Case EX_NMCE_VALUE
                    lblTriggerPrice.Text = "Prot %"
                Case EX_BSE_VALUE
                    ' Changing the label to % for IRD Market Of BSE exchange
                    lblTriggerPrice.Text = "Prot %"
                Case EX_INDIAINX_VALUE
                    lblTriggerPrice.Text = "Prot %"
                Case Else
                    lblTriggerPrice.Text = "Trg Prc"
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Mode 1 always leaves the book type blank, and modes other than 1 and 2 also leave it blank
    ''' because strOrderType keeps its empty start value.
    ''' </summary>
    Private Sub SetOrderType()
        ' Aim of this function is sending the order type according to the entered price or trigger price
        Dim strOrderType As String = String.Empty
        Try
            If mobjOrderEntry.Mode = 1 Then
                strOrderType = ""
            ElseIf mobjOrderEntry.Mode = 2 Then 'amend only 
                ' For these exchanges only the trigger price decides: blank or zero gives RL,
                ' anything else gives SL, and a non-numeric trigger falls to the Catch.
                If gobjUtilityEMS.GetExchangeId(cboExchange.Text) = EX_NSE_VALUE OrElse gobjUtilityEMS.GetExchangeId(cboExchange.Text) = EX_NCDEX_VALUE OrElse gobjUtilityEMS.GetExchangeId(cboExchange.Text) = EX_INDIAINX_VALUE Then
                    If mobjOrderEntry.TriggerPrice.Trim = "" OrElse CDbl(mobjOrderEntry.TriggerPrice.Trim) = 0 Then
                        strOrderType = ORDER_TYPE_RL
                    Else
                        strOrderType = ORDER_TYPE_SL
                    End If
                Else
                    If gobjUtilityEMS.GetExchangeId(cboExchange.Text) = EX_NMCE_VALUE OrElse gobjUtilityEMS.GetExchangeId(cboExchange.Text) = EX_BSE_VALUE OrElse gobjUtilityEMS.GetExchangeId(cboExchange.Text) = gobjUtilityEMS.GetExchangeId(EX_USE) Then
                        ' The stored code is translated to its display name first, then adjusted
                        ' by the rules below.
                        strOrderType = GetOrderType(mobjOrderEntry.OrderType)

                        If mobjOrderEntry.MarketID <> MKT_SLB_VALUE Then
                            If mobjOrderEntry.OrderType = ORDER_TYPE_OCO_VALUE Then
                                strOrderType = ORDER_TYPE_OCO
                            End If
                        End If

                        If gobjUtilityEMS.GetExchangeId(cboExchange.Text) = EX_BSE_VALUE Then
                            ' On BSE an "IOC" result becomes SL, and the next step keeps SL only
                            ' on BSE, turning it into STOPLOSS_NONCONV on NMCE and the EX_USE
                            ' exchange.
                            If strOrderType = "IOC" Then
                                strOrderType = ORDER_TYPE_SL
                            End If
                        End If

                        If strOrderType = ORDER_TYPE_SL Then
                            ' For BSE Exchange Of Only SENSEX Market the Stop Loss Order type is SL(Default)
                            If gobjUtilityEMS.GetExchangeId(cboExchange.Text) <> EX_BSE_VALUE Then
                                strOrderType = ORDER_TYPE_STOPLOSS_NONCONV
                            End If
                        End If
                        'limit== RL
                        If strOrderType = ORDER_TYPE_LIMIT Then
                            strOrderType = ORDER_TYPE_RL
                        End If

                    ElseIf gobjUtilityEMS.GetExchangeId(cboExchange.Text) = EX_DGCX_VALUE Then

                        ' strOrderType is still empty here, so a blank or zero trigger gives LIMIT
                        ' and a non-zero trigger gives SL.
                        If mobjOrderEntry.TriggerPrice.Trim = "" OrElse CDbl(mobjOrderEntry.TriggerPrice.Trim) = 0 Then
                            If strOrderType = "" Then
                                strOrderType = ORDER_TYPE_LIMIT
                            Else
                                strOrderType = ORDER_TYPE_RL
                            End If
                        Else
                            strOrderType = ORDER_TYPE_SL
                        End If

                    End If
                End If

            End If
        Catch ex As Exception
            ' Any failure, such as a non-numeric trigger price, leaves the book type blank.
            strOrderType = ""
        Finally
            ' Runs on success and failure alike, so the combo always shows the computed value,
            ' blank included.
            cboBookType.Text = strOrderType
        End Try
    End Sub
End Class
