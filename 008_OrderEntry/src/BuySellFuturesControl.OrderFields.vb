' Holds the futures order-entry control's field definitions and the handlers that keep its fields
' consistent with one another. The enums give indexes for order values and entry states, and
' ChangedOrderDetails takes a snapshot of an entry's editable values. The price handler is the
' densest part. For BSE, USE and INDIAINX it reads the exchange, the market of mobjOrderEntry, the
' book type and the price text. From these it decides whether the trigger box is a trigger,
' protection or stop price, and whether it is enabled. The other handlers manage text selection,
' panel visibility, the back-office lock under IVRS, the remark characters and the block-deal
' field lock-down.
Imports ContractSelector
Imports LoginBackOfficeIdControl
Imports BackOffice.DataProvider
Imports BackOffice.DataProvider.DataProvider


Partial Public Class BuySellFuturesControl
    Inherits BuySellControlBase
    Implements IBuySellControl

#Region "Class Variables"
    Delegate Sub ReturnOrderValuesEventHandler(ByVal pstrValues As String())
    Public Delegate Sub IVRS_UserChangedEventHandler(ByVal pstrUserLoginID As String)
    Public Delegate Sub SaveArbitrageOrderEventHandler(ByVal KeyPressed As System.Windows.Forms.Keys)
    Public Delegate Sub SetFocusToOrderBookEventHandler()

#End Region
    ''' <summary>
    ''' Members take implicit values from 0 (Token) to 31 (UserRemarks), so inserting or reordering
    ''' a member shifts the value of every member after it.
    ''' </summary>
    Public Enum FNOBuySellParameters
        Token
        NseToken
        Destination
        Market
        InstrumentType
        Symbol
        ExpiryDate
        StrikePrice
        OptionType
        Volume
        Price
        TriggerPrice
        GoodTillDate
        VolumeRemaining
        BuySellIndicator
        UserId
        LoginId
        BackOfficeId
        GoodTillCancel
        IOC
        ProClientIndicator
        ParticipantCode
        TransactionCode
        OrderId
        OrderNumber
        Source
        RowState
        OrderType
        ClientType
        Settlor
        DisclosedVolume
        UserRemarks
    End Enum
    ''' <summary>
    ''' Values start at 1, so a zero or default value matches neither state.
    ''' </summary>
    Public Enum ORDER_ENTRY_STATE
        ValidationRequired = 1
        SendForConfirmation = 2
    End Enum
    ''' <summary>
    ''' Implicit values run from 0 (BuySellIndicator) to 15 (Size), and their order fixes each
    ''' index.
    ''' </summary>
    Private Enum Parameters
        BuySellIndicator
        Exchange
        Symbol
        InstrumentType
        ExpiryDate
        StrikePrice
        OptionType
        Volume
        GoodTillDate
        DisclosedVolume
        Price
        TriggerPrice
        BackOfficeId
        OrderType
        InstitutionalClient
        Size
    End Enum
    Public Delegate Sub ForceFullOrderSentEventHandler(ByVal pstrMessage As String, ByVal pstrBuySellIndicator As String)

    ''' <summary>
    ''' Values are read once in the constructor and never reassigned, so later changes to the entry
    ''' object do not show here.
    ''' </summary>
    Public Structure ChangedOrderDetails
        Private lstrVolume As String
        Private lstrPrice As String
        Private lstrBookType As String
        Private lstrDisclosedVolume As String
        Private lstrTriggerPrice As String
        Private lstrGoodTillDate As String
        Private lstrGoodTillCancel As String


        Public Sub New(ByVal pobjOrderEntry As DerivativesOrderEntry)
            ' With Nothing passed, every field stays Nothing and every property returns Nothing.
            If pobjOrderEntry IsNot Nothing Then
                lstrVolume = pobjOrderEntry.Volume
                lstrPrice = pobjOrderEntry.Price
                lstrBookType = pobjOrderEntry.BookType
                lstrDisclosedVolume = pobjOrderEntry.DisclosedVolume
                lstrTriggerPrice = pobjOrderEntry.TriggerPrice
                lstrGoodTillDate = pobjOrderEntry.GoodTillDate
                lstrGoodTillCancel = pobjOrderEntry.GoodTillCancel
            End If

        End Sub

        Public ReadOnly Property Volume() As String
            Get
                Volume = lstrVolume
            End Get
        End Property
        Public ReadOnly Property Price() As String
            Get
                Price = lstrPrice
            End Get
        End Property
        ''' <summary>
        ''' Returns the entry's BookType, exposed under the name OrderType.
        ''' </summary>
        Public ReadOnly Property OrderType() As String
            Get
                OrderType = lstrBookType
            End Get
        End Property
        Public ReadOnly Property DisclosedVolume() As String
            Get
                DisclosedVolume = lstrDisclosedVolume
            End Get
        End Property
        Public ReadOnly Property TriggerPrice() As String
            Get
                TriggerPrice = lstrTriggerPrice
            End Get
        End Property
        Public ReadOnly Property GoodTillDate() As String
            Get
                GoodTillDate = lstrGoodTillDate
            End Get
        End Property
        Public ReadOnly Property GoodTillCancel() As String
            Get
                GoodTillCancel = lstrGoodTillCancel
            End Get
        End Property


    End Structure
    Public Enum MODES
        None
        Add
        Edit
        Arbitrage
    End Enum

    ''' <summary>
    ''' Does nothing while mblnClearingControls is set. Any exception raised inside, including CDbl
    ''' failing on non-numeric price text, is caught and ignored, so the labels and trigger box keep
    ''' whatever state was reached before the failure.
    ''' </summary>
    Private Sub HandlePriceChangeForProtectionPrice(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Not mblnClearingControls Then
            Try
                ' While the text is only "-", nothing changes, so CDbl never sees a lone sign.
                If Not txtPrice.Text.Trim = "-" Then
                    ' A second decimal point is removed by dropping the last character. For
                    ' example, "12.5." splits into three parts and becomes "12.5", and the caret
                    ' then moves to the end.
                    If txtPrice.Text.Length <> 0 AndAlso txtPrice.Text.Split("."c).Length > 2 Then
                        txtPrice.Text = txtPrice.Text.Substring(0, txtPrice.Text.Length - 1)
                        txtPrice.Select(txtPrice.Text.Length, txtPrice.Text.Length)
                    End If

                    ' Only these three exchanges get the protection logic; all others fall through
                    ' to the plain "Trg Prc" label.
                    If gobjUtilityEMS.GetExchangeId(cboExchange.Text) = Constants.General.EX_BSE_VALUE OrElse gobjUtilityEMS.GetExchangeId(cboExchange.Text) = gobjUtilityEMS.GetExchangeId(Constants.General.EX_USE) OrElse gobjUtilityEMS.GetExchangeId(cboExchange.Text) = gobjUtilityEMS.GetExchangeId(Constants.General.EX_INDIAINX) Then
                        ' For currency, or commodities whose DecimalLocator exceeds
                        ' MKT_DERIVATIVE_VALUE, a PF_CONV book type falls back to LIMIT before the
                        ' checks below run.
                        If (gobjUtilityEMS.GetMarketId(mobjOrderEntry.Market.Trim, "") = Constants.General.MKT_CURRENCY_VALUE OrElse (gobjUtilityEMS.GetMarketId(mobjOrderEntry.Market.Trim, "") = Constants.General.MKT_COMMODITIES_VALUE AndAlso mobjOrderEntry.DecimalLocator > Constants.General.MKT_DERIVATIVE_VALUE)) Then
                            If cboBookType.Text = Constants.General.ORDER_TYPE_PF_CONV Then
                                cboBookType.Text = Constants.General.ORDER_TYPE_LIMIT
                            End If
                        End If
                        ' True for empty text, "/", or text that parses to zero. For example,
                        ' "0.00" gives CDbl 0 and takes the protection branch.
                        If (txtPrice.Text.Trim.Length = 0 OrElse (txtPrice.Text.Trim = "/") OrElse Not (txtPrice.Text.Trim.Length > 0 AndAlso CDbl(txtPrice.Text) <> 0)) Then
                            ' Instruments whose name contains "SLBINS" keep their current label
                            ' and trigger state.
                            If Not ctlContractSelector.InstrumentName.Contains("SLBINS") Then
                                If cboBookType.Text = Constants.General.ORDER_TYPE_STOPLOSS_NONCONV OrElse cboBookType.Text = Constants.General.ORDER_TYPE_SL Then
                                    lblTriggerPrice.Text = "Trg Prc"
                                Else
                                    lblTriggerPrice.Text = "Prot %"
                                    ' An empty or zero price enables protection entry, which
                                    ' may be prefilled when default protection percentages
                                    ' are configured.
                                    If txtPrice.Text.Trim.Length = 0 OrElse txtPrice.Text.Trim = "/" OrElse CDbl(txtPrice.Text) = 0 Then
                                        txtTriggerPrice.Enabled = True
                                        If gblnUseDefaultProtectionPercentage Then
                                            CheckDefaultProtectionPercent()
                                        End If
                                    Else
                                        txtTriggerPrice.Text = ""
                                        txtTriggerPrice.Enabled = False
                                    End If
                                End If
                            End If
                        Else
                            If Not ctlContractSelector.InstrumentName.Contains("SLBINS") Then
                                lblTriggerPrice.Text = "Trg Prc"
                            End If
                            ' In Edit mode, or with stop-loss or limit book types, the trigger box
                            ' keeps its text and enabled state; any other book type clears and
                            ' disables it.
                            If mobjOrderEntry.Mode = MODES.Edit OrElse cboBookType.Text = Constants.General.ORDER_TYPE_STOPLOSS_NONCONV OrElse cboBookType.Text = Constants.General.ORDER_TYPE_SL OrElse cboBookType.Text = Constants.General.ORDER_TYPE_LIMIT Then

                            Else
                                txtTriggerPrice.Text = ""
                                txtTriggerPrice.Enabled = False
                            End If

                        End If
                        ' Runs after the branches above, so for BSE outside the SLB market an OCO
                        ' book type ends with "Stp Prc" and an enabled box, whatever label was set
                        ' earlier.
                        If (gobjUtilityEMS.GetExchangeId(cboExchange.Text) = Constants.General.EX_BSE_VALUE) AndAlso (gobjUtilityEMS.GetMarketId(mobjOrderEntry.Market.Trim, "") <> Constants.General.MKT_SLB_VALUE) Then
                            If cboBookType.Text = Constants.General.ORDER_TYPE_OCO Then
                                lblTriggerPrice.Text = "Stp Prc"
                                txtTriggerPrice.Enabled = True
                            End If
                        End If
                    Else
                        lblTriggerPrice.Text = "Trg Prc"
                    End If
                End If
            Catch ex As Exception

            End Try
        End If

    End Sub



    ''' <summary>
    ''' Re-raises the server message and buy/sell indicator as ForceFullOrderSent.
    ''' </summary>
    Private Sub OrderSentToServer(ByVal pstrMessage As String, ByVal pstrBuySellIndicator As String)
        RaiseEvent ForceFullOrderSent(pstrMessage, pstrBuySellIndicator)

    End Sub



    Private Sub txtPrice_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPrice.GotFocus
        ' For 4-decimal commodity prices, only the trailing gintHighlightedDecInMBPMW characters
        ' are selected. For example, "1234.5678" (9 chars) with a value of 2 gives Select(7, 2),
        ' which highlights "78". Every other case selects all the text.
        If gobjUtilityEMS.GetMarketId(mobjOrderEntry.Market, "") = Constants.General.MKT_COMMODITIES_VALUE AndAlso mobjOrderEntry.DecimalLocator = 4 Then
            If txtPrice.Text.Length > 5 Then
                If txtPrice.Text.Length > 5 AndAlso gintHighlightedDecInMBPMW > 0 AndAlso txtPrice.Text.Length >= gintHighlightedDecInMBPMW Then
                    txtPrice.Select((txtPrice.Text.Length - gintHighlightedDecInMBPMW), gintHighlightedDecInMBPMW)

                Else
                    txtPrice.SelectAll()
                End If
            Else
                txtPrice.SelectAll()
            End If
        Else
            txtPrice.SelectAll()
        End If

    End Sub

    ''' <summary>
    ''' Hides the good-till panel when the date picker is hidden and the GTD box is either hidden or
    ''' visible but disabled. This handler only hides the panel and never shows it again.
    ''' </summary>
    Private Sub dtpGoodTillDate_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlGoogTill.VisibleChanged, dtpGoodTillDate.VisibleChanged, txtGTD.VisibleChanged
        If txtGTD.Visible = True AndAlso txtGTD.Enabled = False AndAlso dtpGoodTillDate.Visible = False Then
            pnlGoogTill.Visible = False
        ElseIf txtGTD.Visible = False AndAlso dtpGoodTillDate.Visible = False Then
            pnlGoogTill.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Copies the IVRS login id into the back-office id control.
    ''' </summary>
    Private Sub IVRSUserChanged(ByVal pstrUserLoginID As String)
        ctlBackOfficeId.SetTxtBackOfficeId = pstrUserLoginID
    End Sub

    ''' <summary>
    ''' With IVRS configured, any enabling is undone at once. Setting Enabled to False raises this
    ''' event again, but the condition is then false, so the handler does not loop.
    ''' </summary>
    Private Sub ctlBackOfficeId_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctlBackOfficeId.EnabledChanged
        If gblnIVRS_Configured AndAlso ctlBackOfficeId.Enabled Then
            ctlBackOfficeId.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Drops typed "|", "~" and "^" characters. KeyPress fires only for keystrokes, so pasted text
    ''' is not filtered here.
    ''' </summary>
    Private Sub txtUserReason_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtUserRemarks.KeyPress
        If e.KeyChar = "|" OrElse e.KeyChar = "~" OrElse e.KeyChar = "^" Then
            e.Handled = True
        End If
    End Sub

    Private Sub pnlDisclosedVolume_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pnlDisclosedVolume.GotFocus
        txtDisclosedVolume.SelectAll()
    End Sub

    ''' <summary>
    ''' Checking the box forces the first book type, locks the book-type panel, shows and focuses
    ''' the broker code, and clears and disables disclosed volume and delivery. Unchecking
    ''' re-enables the book-type panel and disclosed volume, but delivery stays unchecked and
    ''' disabled.
    ''' </summary>
    Private Sub ChkBlockDeal_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkBlockDeal.CheckedChanged
        If chkBlockDeal.Checked Then
            cboBookType.SelectedIndex = 0
            pnlBookType.Enabled = False
            txtBrokerCode.Visible = True
            txtBrokerCode.Focus()
            txtDisclosedVolume.Text = ""
            txtDisclosedVolume.Enabled = False
            chkdelivery.Checked = False
            chkdelivery.Enabled = False
        Else
            pnlBookType.Enabled = True
            txtBrokerCode.Visible = False
            txtDisclosedVolume.Enabled = True
        End If
    End Sub

    Private Sub txtBrokerCode_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtBrokerCode.TextChanged
    End Sub


End Class
