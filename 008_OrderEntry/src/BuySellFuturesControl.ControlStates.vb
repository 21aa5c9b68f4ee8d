' Order-entry form logic for futures and options: per-exchange field visibility, enabled/disabled
' states, numeric key filtering, focus placement and buy/sell colouring. Most behaviour branches
' on exchange and market ids resolved from the control's display names or from
' ctlContractSelector, compared against the shared EX_ and MKT_ constants. ExpDateChanged loads
' the chosen contract, asks the main window for the currently selected script's orders and feeds
' each into AddOrder. setFocusOnControl uses the shared RETAIN_CLIENT and
' BACKOFFICE_ID_OF_PREVIOUS_ORDER state to pre-fill the back-office id. SetBuySellIndicator must
' be used to change side so that the colours and button caption follow.
Imports CommonFunctionalities.PortfolioCommon
Imports CommonFunctionalities
Imports Constants.General

Imports Utilities
Partial Public Class BuySellFuturesControl
	Inherits BuySellControlBase
	Implements IBuySellControl

#Region "Public Members"
#End Region

#Region "Functions"
	''' <summary>
	''' Key filter for numeric boxes: every key is rejected first and then re-allowed only if it is
	''' on the whitelist. A second "." is always refused, so with text "12.5", typing "." is
	''' dropped.
	''' </summary>
	Private Sub TextBox_Numeric_KeyPress_withMinusPlus(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
		' Only INDIAINX commodity spread contracts also accept "/" and "-". Every other contract
		' gets the plain digits, backspace, "." and tab set.
		If Me.mobjBusinessLogic.EMS.GetExchangeId(Me.mobjOrderEntry.Exchange) = Constants.General.EX_INDIAINX_VALUE AndAlso Me.mobjBusinessLogic.EMS.GetMarketId(Me.mobjOrderEntry.Market, "") = Constants.General.MKT_COMMODITIES_VALUE AndAlso Not Me.mobjOrderEntry.ContractInfo Is Nothing AndAlso Me.mobjOrderEntry.ContractInfo.IsSpreadContract Then
			If Not e.Handled Then
				e.Handled = True
				If IsNumeric(e.KeyChar) OrElse e.KeyChar = Chr(Keys.Back) OrElse e.KeyChar = "." OrElse e.KeyChar = Chr(9) OrElse e.KeyChar = "/" OrElse e.KeyChar = "-" Then
					e.Handled = False
					' With a symbol shorter than six characters and a key other than "-", only
					' duplicate dots are blocked. Otherwise only a second "-" is blocked, so in
					' that case extra dots pass.
					If Me.ctlContractSelector.Symbol.Length < 6 AndAlso e.KeyChar <> "-" Then
						e.Handled = False
						If e.KeyChar = "." AndAlso InStr(DirectCast(sender, TextBox).Text, ".") > 0 Then
							e.Handled = True
						End If
						If e.KeyChar = "-" AndAlso InStr(DirectCast(sender, TextBox).Text, "-") > 0 Then
							e.Handled = True
						End If
					Else
						If e.KeyChar = "-" AndAlso InStr(DirectCast(sender, TextBox).Text, "-") > 0 Then
							e.Handled = True
						End If
					End If
				End If
			End If
		Else
			If Not e.Handled Then
				e.Handled = True
				If IsNumeric(e.KeyChar) OrElse e.KeyChar = Chr(Keys.Back) OrElse e.KeyChar = "." OrElse e.KeyChar = Chr(9) Then
					e.Handled = False
					If e.KeyChar = "." AndAlso InStr(DirectCast(sender, TextBox).Text, ".") > 0 Then
						e.Handled = True
					End If
				End If
			End If
		End If
	End Sub

	Private Sub ExpDateChanged(ByVal sender As Object, ByVal e As EventArgs)
		Try
			' New StackTrace(1) leaves out this frame, so the search below matches only when the
			' handler is already further up the stack. Nested raises caused by its own work, such
			' as AddOrder or Focus, then skip the reload.
			Dim objStack As StackTrace = New StackTrace(1)
			' The contract load runs only when the text of the callers' stack (this frame left out)
			' does not contain "BuySellFuturesControl.ExpDateChanged".
			If objStack.ToString.IndexOf("BuySellFuturesControl.ExpDateChanged") = -1 Then
				' Bulk-order mode never loads orders from the expiry change.
				If Not mobjOrderEntry.UsedForBulkOrders Then
					Dim intOrderCount As Integer = 1
					Dim strExpiryDate As String
					Dim strStrikePrice As String
					Dim objContract As Utilities.ContractBase
					' The LDB flags choose where strike, expiry and contract come from: the SQL
					' script helper or the business-logic script details. Both take the same
					' selector values in the same order.
					If gblnLDBAll OrElse gblnLDBSelf Then
						strStrikePrice = UtilitiesHelper.UtilityScritSql.GetActualStrikePrice(Me.ctlContractSelector.DisplayStrikePrice, Me.ctlContractSelector.MarketId)
						strExpiryDate = gobjUtilitySQLScript.GetLongExpiryDateForScript(Me.ctlContractSelector.ExchangeId, Me.ctlContractSelector.ExpiryDate, Me.ctlContractSelector.MarketId)
						objContract = DirectCast(gobjUtilitySQLScript.GetScript(Me.ctlContractSelector.ExchangeId, Me.ctlContractSelector.MarketId, Me.ctlContractSelector.Symbol, Me.ctlContractSelector.InstrumentName, strExpiryDate, strStrikePrice, Me.ctlContractSelector.OptionType), Utilities.ContractBase)
					Else
						strStrikePrice = UtilitiesHelper.UtilityScript.GetActualStrikePrice(Me.ctlContractSelector.DisplayStrikePrice, Me.ctlContractSelector.MarketId)
						strExpiryDate = mobjBusinessLogic.ScriptDetails.GetLongExpiryDateForScript(Me.ctlContractSelector.ExchangeId, Me.ctlContractSelector.ExpiryDate, Me.ctlContractSelector.MarketId)
						objContract = DirectCast(mobjBusinessLogic.ScriptDetails.GetScript(Me.ctlContractSelector.ExchangeId, Me.ctlContractSelector.MarketId, Me.ctlContractSelector.Symbol, Me.ctlContractSelector.InstrumentName, strExpiryDate, strStrikePrice, Me.ctlContractSelector.OptionType), Utilities.ContractBase)
					End If
					If Not objContract Is Nothing Then
						' A sell asks the main window for two orders, any other side for one.
						If UCase(Me.mobjOrderEntry.BuySellIndicator) = "SELL" Then
							intOrderCount = 2
						End If
						' The lookup key is the contract id, exchange id and market id joined by
						' "^", so contract 101 on exchange 1 and market 2 gives "101^1^2".
						Dim strStockKey As String = objContract.Id & "^" & objContract.ExchangeId & "^" & objContract.MarketId
						Dim objOrderCollection As ArrayList = gfrmMDIMain.GetCurrentlySelectedScript(strStockKey, intOrderCount, 0, False, strStockKey, False)
						If Not objOrderCollection Is Nothing Then
							Dim intCounter As Integer
							For intCounter = 0 To objOrderCollection.Count - 1
								AddOrder(DirectCast(objOrderCollection.Item(intCounter), DerivativesOrderInfo), "", False)
							Next
						End If
						objContract = Nothing
					End If
					Me.chkRetainClient.Visible = RETAIN_CLIENT
					If RETAIN_CLIENT AndAlso BACKOFFICE_ID_OF_PREVIOUS_ORDER.Trim.Length > 0 Then
						Me.chkRetainClient.Checked = True
						Me.ctlBackOfficeId.SetTxtBackOfficeId = BACKOFFICE_ID_OF_PREVIOUS_ORDER
					End If
					DirectCast(sender, GUI.cmpCombobox).Focus()
				End If
			End If
			objStack = Nothing
		Catch ex As Exception

		End Try
	End Sub

	''' <summary>
	''' A retained client id is applied only without IVRS, in non-modify mode, and when a previous
	''' back-office id exists.
	''' </summary>
	Public Sub setFocusOnControl()
		chkRetainClient.Visible = RETAIN_CLIENT
		If gblnIVRS_Configured = False AndAlso (RETAIN_CLIENT AndAlso BACKOFFICE_ID_OF_PREVIOUS_ORDER.Trim.Length > 0 AndAlso Me.mobjOrderEntry.Mode <> OrderEntry.OrderMode.Modify) Then
			' "BROKER" (any case) or a pro-client tick clears the id. Otherwise a configured
			' account prefix wins over the previous id, and only the previous id also ticks Retain
			' Client.
			If BACKOFFICE_ID_OF_PREVIOUS_ORDER.Trim.ToUpper <> "BROKER" AndAlso Not Me.chkProClient.Checked Then
				If gstrAccountPrefix.Length > 0 Then
					ctlBackOfficeId.SetTxtBackOfficeId = gstrAccountPrefix
				Else
					chkRetainClient.Checked = True
					ctlBackOfficeId.SetTxtBackOfficeId = BACKOFFICE_ID_OF_PREVIOUS_ORDER
				End If
			Else
				Me.ctlBackOfficeId.SetTxtBackOfficeId = ""
			End If

		End If
		' gstrSetFocusOnControl is matched trimmed and upper-cased, so "quantity " still focuses
		' volume. Unknown values move focus nowhere.
		If gstrSetFocusOnControl.Trim.ToUpper = "QUANTITY" Then
			Me.txtVolume.SelectAll()
			Me.txtVolume.Focus()
		ElseIf gstrSetFocusOnControl.Trim.ToUpper = "PRICE" Then
			If Me.mobjOrderEntry.DecimalLocator > MKT_DERIVATIVE_VALUE Then
				If txtPrice.Text.Length > 5 AndAlso CType(txtPrice.Text, Double) >= gintHighlightedDecInMBPMW Then
					' Selects the last gintHighlightedDecInMBPMW characters. For "1234.5678" with
					' 4, it selects from index 5 for 4 characters, giving "5678".
					txtPrice.Select(txtPrice.Text.Length - gintHighlightedDecInMBPMW, gintHighlightedDecInMBPMW)
				Else
					txtPrice.Focus()
				End If
			Else
				Me.txtPrice.Focus()
			End If
		ElseIf gstrSetFocusOnControl.Trim.ToUpper = "LOGINID" Then
			Me.ctlBackOfficeId.Focus()
		ElseIf gstrSetFocusOnControl.Trim.ToUpper = "BOOK TYPE" Then
			Me.cboBookType.Focus()
		End If
	End Sub

	Private Sub EnableDisableControls(ByVal pblnEnable As Boolean)
		' A BSE order in modify mode with an empty traded volume keeps the exchange combo enabled
		' even when the rest is being disabled.
		If Me.ctlContractSelector.ExchangeId() = EX_BSE_VALUE AndAlso Me.mobjOrderEntry.Mode = OrderEntry.OrderMode.Modify AndAlso String.IsNullOrEmpty(Me.mobjOrderEntry.VolumeTraded) Then
			Me.cboExchange.Enabled = True
		Else
			Me.cboExchange.Enabled = pblnEnable
		End If
		txtVolume.Enabled = pblnEnable
		' SLB leaves the price box untouched. Its trigger box is forced off unless the trigger
		' label reads "Trg Prc".
		If Me.ctlContractSelector.MarketId <> MKT_SLB_VALUE Then
			Me.txtPrice.Enabled = pblnEnable
		End If
		If Me.ctlContractSelector.MarketId = MKT_SLB_VALUE AndAlso Not Me.lblTriggerPrice.Text.Contains("Trg Prc") Then
			Me.txtTriggerPrice.Enabled = False
		Else
			Me.txtTriggerPrice.Enabled = pblnEnable
		End If
		Me.cboBookType.Enabled = pblnEnable
		Me.pnlBrokerCode.Enabled = pblnEnable
		' DGCX never allows the client type to be changed.
		If gobjUtilityEMS.GetExchangeId(Me.cboExchange.Text) = EX_DGCX_VALUE Then
			cboClientType.Enabled = False
		Else
			cboClientType.Enabled = pblnEnable
		End If
		txtDisclosedVolume.Enabled = pblnEnable
		chkRetainClient.Enabled = pblnEnable
		pnlBackOfficeId.Enabled = pblnEnable
		cboGoodTillCancel.Enabled = pblnEnable
		dtpGoodTillDate.Enabled = pblnEnable
		txtParticipantCode.Enabled = pblnEnable
		txtUserRemarks.Enabled = pblnEnable
		btnSaveOrder.Visible = pblnEnable
		' btnSaveModifiedOrder is hidden only when enabling. Disabling leaves its visibility as it
		' was.
		If pblnEnable = True Then
			btnSaveModifiedOrder.Visible = Not pblnEnable
		End If
		Me.pnlGoogTill.Enabled = pblnEnable
		Me.pnlProClient.Enabled = pblnEnable
		pnlProClient.Enabled = pblnEnable
		' For new orders the pro-client panel follows PRO_CLIENT_INDICATOR instead of pblnEnable
		' when enabling.
		If Me.mobjOrderEntry.Mode <> OrderEntry.OrderMode.Modify AndAlso pblnEnable Then
			Me.pnlProClient.Enabled = PRO_CLIENT_INDICATOR
		End If
	End Sub


	''' <summary>
	''' Shows or hides optional panels and selector fields per exchange, after mapping the display
	''' names to ids. Exchanges outside the listed ones keep the previous layout, apart from order
	''' retention, which is always shown.
	''' </summary>
	Private Sub VisibleInvisiblePanel(ByVal pstrExchange As String, ByVal pstrMarket As String)
		Me.pnlOrderRetention.Visible = True
		Dim strExchange As String = gobjUtilityEMS.GetExchangeId(pstrExchange)
		Dim strMarket As String = gobjUtilityEMS.GetMarketId(pstrMarket, "")

		If strExchange = EX_NSE_VALUE OrElse strExchange = EX_BSE_VALUE Then
			If strExchange <> EX_NSE_VALUE Then
				Me.pnlClientType.Visible = True
			Else
				Me.pnlClientType.Visible = False
			End If
			pnlProClient.Visible = True
			pnlDisclosedVolume.Visible = True
			pnlGoogTill.Visible = False
			If strMarket = MKT_CURRENCY_VALUE Then
				pnlParticipantCode.Visible = False
			Else
				pnlParticipantCode.Visible = True
			End If
			Me.ctlContractSelector.ShowStrikePrice = True
			Me.ctlContractSelector.ShowOptionType = True
			' Derivatives refine the NSE/BSE defaults: NSE adds participant code and good-till,
			' BSE hides participant code.
			If strMarket = MKT_DERIVATIVE_VALUE Then
				If strExchange = EX_NSE_VALUE Then
					pnlParticipantCode.Visible = True
					pnlGoogTill.Visible = True
				ElseIf strExchange = EX_BSE_VALUE Then
					pnlParticipantCode.Visible = False
				End If
			End If
		ElseIf strExchange = EX_NCDEX_VALUE Then
			Me.pnlClientType.Visible = False
			pnlProClient.Visible = True
			pnlParticipantCode.Visible = True
			pnlDisclosedVolume.Visible = True
			pnlGoogTill.Visible = True
			Me.ctlContractSelector.ShowStrikePrice = True
			Me.ctlContractSelector.ShowOptionType = True
		ElseIf strExchange = EX_NMCE_VALUE Then
			pnlGoogTill.Visible = True
			pnlProClient.Visible = True
			pnlParticipantCode.Visible = False
			pnlClientType.Visible = True
			pnlDisclosedVolume.Visible = False
			Me.ctlContractSelector.ShowStrikePrice = False
			Me.ctlContractSelector.ShowOptionType = False
		ElseIf strExchange = EX_INDIAINX_VALUE OrElse strExchange = EX_DGCX_VALUE Then
			pnlGoogTill.Visible = True
			pnlProClient.Visible = True
			' For INDIAINX and DGCX, participant code is shown only for institutional clients.
			pnlParticipantCode.Visible = mblnInstitutionalClient
			pnlClientType.Visible = True
			pnlDisclosedVolume.Visible = True
			Me.ctlContractSelector.ShowStrikePrice = True
			Me.ctlContractSelector.ShowOptionType = True
		End If
	End Sub

	''' <summary>
	''' Toggles the fields that stay editable when changing an order, together with the
	''' save-modified button. The two exchange-specific rules at the end run after the general
	''' settings and override them.
	''' </summary>
	Private Sub EnableDisableEditableControls(ByVal pblnEnable As Boolean)
		txtVolume.Enabled = pblnEnable
		If Me.ctlContractSelector.MarketId <> MKT_SLB_VALUE Then
			txtPrice.Enabled = pblnEnable
		End If
		If Me.ctlContractSelector.MarketId = MKT_SLB_VALUE AndAlso Not Me.lblTriggerPrice.Text.Contains("Trg Prc") Then
			Me.txtTriggerPrice.Enabled = False
		Else
			Me.txtTriggerPrice.Enabled = pblnEnable
		End If
		Me.btnSaveModifiedOrder.Enabled = pblnEnable
		btnSaveModifiedOrder.Visible = pblnEnable
		txtDisclosedVolume.Enabled = pblnEnable
		Me.txtUserRemarks.Enabled = pblnEnable

		Me.cboGoodTillCancel.Enabled = pblnEnable
		Me.pnlGoogTill.Enabled = pblnEnable
		' An INDIAINX commodity RL order locks the book type and clears and disables the trigger
		' price, whatever pblnEnable is.
		If Me.ctlContractSelector.ExchangeId() = EX_INDIAINX_VALUE AndAlso Me.ctlContractSelector.MarketId = MKT_COMMODITIES_VALUE AndAlso Me.cboBookType.Text = ORDER_TYPE_RL Then
			Me.cboBookType.Enabled = False
			Me.txtTriggerPrice.Text = ""
			Me.txtTriggerPrice.Enabled = False

		Else
			Me.cboBookType.Enabled = pblnEnable
		End If

		' A BSE non-SLB OCO order relabels the trigger as a stop price and forces it enabled even
		' when pblnEnable is False.
		If Me.ctlContractSelector.ExchangeId() = EX_BSE_VALUE AndAlso Me.ctlContractSelector.MarketId <> MKT_SLB_VALUE AndAlso Me.cboBookType.Text = ORDER_TYPE_OCO Then
			Me.lblTriggerPrice.Text = "Stp Prc"
			Me.cboBookType.Enabled = False
			Me.txtTriggerPrice.Enabled = True
		End If
	End Sub

	''' <summary>
	''' Stores the side before recolouring, because SetBuySellIndicatorColor reads it from
	''' mobjOrderEntry.
	''' </summary>
	Public Sub SetBuySellIndicator(ByVal pstrBuySellIndicator As String)
		mobjOrderEntry.BuySellIndicator = pstrBuySellIndicator
		SetBuySellIndicatorColor()
	End Sub


	''' <summary>
	''' Buy turns the form and selector navy and sell turns them red; matching is case-insensitive.
	''' Any other indicator changes neither colour nor caption. Layout is suspended around the
	''' changes, and colours are assigned only when they differ from the current ones.
	''' </summary>
	Private Sub SetBuySellIndicatorColor()
		Me.SuspendLayout()
		Me.ctlContractSelector.SuspendLayout()
		If mobjOrderEntry.BuySellIndicator.ToUpper() = BUY.ToUpper() Then
			If Me.BackColor.Name <> Color.Navy.Name Then
				Me.BackColor = Color.Navy
				Me.ctlContractSelector.BackColor = Color.Navy
			End If
			' SLBINS instruments label the save button Borrow for buy and Lend for sell.
			If ctlContractSelector.InstrumentName.Contains("SLBINS") Then
				Me.btnSaveOrder.Text = "Borrow"
			Else
				Me.btnSaveOrder.Text = "Buy"
			End If

		ElseIf mobjOrderEntry.BuySellIndicator.ToUpper() = SELL.ToUpper() Then
			If Me.BackColor.Name <> Color.Red.Name Then
				Me.BackColor = Color.Red
				Me.ctlContractSelector.BackColor = Color.Red
			End If
			If ctlContractSelector.InstrumentName.Contains("SLBINS") Then
				Me.btnSaveOrder.Text = "Lend"
			Else
				Me.btnSaveOrder.Text = "Sell"
			End If

		End If
		Me.ctlContractSelector.ResumeLayout()
		Me.ResumeLayout()
	End Sub
#End Region

End Class
