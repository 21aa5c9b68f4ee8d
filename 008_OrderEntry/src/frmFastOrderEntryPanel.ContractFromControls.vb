' Copies the fast order entry form's controls into the order object held in mobjDerOrderInfo, then
' validates that object and shows any resulting message. ValidateOrderContract() is the entry
' point: it calls SetValuesFromControlContract to refresh the object and then calls the
' ValidateOrderContract overload that takes error text and error type.
' SetValuesFromControlContract fills fields differently for new orders (Mode 1) and modifications
' (Mode 2). GetOrderTypeIdContract turns the book type caption into the order type code stored on
' the object.
Option Strict On
Imports Infrastructure

Partial Public Class frmFastOrderEntryPanel
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Any Mode other than 1 or 2 leaves the object untouched. Exceptions are logged and swallowed,
    ''' so a failure midway can leave the object partly updated with no signal to the caller.
    ''' </summary>
    Private Sub SetValuesFromControlContract()
        Try
            ' Only the new-order path sets BuySellIndicator, BackOfficeId, UserId and AdminUsId; a
            ' modification keeps the values the object already had.
            If mobjDerOrderInfo.Mode = 1 Then 'New Order
                mobjDerOrderInfo.Volume = txtVolume.Text.Trim()
                mobjDerOrderInfo.DisclosedVolume = txtDisclosedVolume.Text.Trim
                mobjDerOrderInfo.BuySellIndicator = mstrBuySellIndicator
                mobjDerOrderInfo.Price = txtPrice.Text.Trim
                ' The LTP table is keyed with "-" where the order key has "^". If the table is
                ' Nothing or the key is absent, LTP keeps its previous value.
                If LDB.CurrentMarketByPrice.mobjLTPDataHash IsNot Nothing Then
                    If LDB.CurrentMarketByPrice.mobjLTPDataHash.ContainsKey(mobjDerOrderInfo.Key.Replace("^", "-")) Then
                        mobjDerOrderInfo.LTP = CStr(CType(LDB.CurrentMarketByPrice.mobjLTPDataHash(mobjDerOrderInfo.Key.Replace("^", "-")), LDB.CurrentMarketByPrice.structLTPValues).LTP)
                    End If
                End If
                mobjDerOrderInfo.TriggerPrice = txtTriggerPrice.Text.Trim

                ' If SubUserDetail equals the typed text, a sub-user was picked and its back
                ' office id is used; otherwise the typed text is used as the id.
                If ctlBackOfficeId.SubUserDetail = ctlBackOfficeId.MyTextData Then
                    mobjDerOrderInfo.BackOfficeId = ctlBackOfficeId.SubUserBackOfficeId
                Else
                    mobjDerOrderInfo.BackOfficeId = ctlBackOfficeId.MyTextData
                End If

                mobjDerOrderInfo.UserId = CStr(ctlBackOfficeId.SubSelectedUserID)
                mobjDerOrderInfo.AdminUsId = CStr(gobjUtilityLoginDetails.UserId)

                ' Market names are compared trimmed and upper-cased. Derivative and currency
                ' orders also get OrderRetentionStatus and GoodTillDate cleared. The
                ' GoodTillCancel values set in this block are replaced by the book type check
                ' below.
                If mobjDerOrderInfo.Market.Trim.ToUpper = Constants.General.MKT_DERIVATIVE.ToUpper OrElse mobjDerOrderInfo.Market.Trim.ToUpper = Constants.General.MKT_CURRENCY.ToUpper Then
                    mobjDerOrderInfo.GoodTillCancel = Constants.General.GOOD_FOR_A_DAY
                    mobjDerOrderInfo.OrderRetentionStatus = ""
                    mobjDerOrderInfo.GoodTillDate = ""
                ElseIf mobjDerOrderInfo.Market.Trim.ToUpper = Constants.General.MKT_COMMODITIES.ToUpper Then
                    mobjDerOrderInfo.GoodTillCancel = Constants.General.GOOD_FOR_A_DAY
                End If
                mobjDerOrderInfo.ProClientIndicator = chkProClient.Checked
                mobjDerOrderInfo.ClientType = cboClientType.Text.Trim

                ' A PF kill book type stores its own caption as GoodTillCancel; every other book
                ' type gets GOOD_FOR_A_DAY.
                If cboBookType.Text = Constants.General.ORDER_TYPE_PF_KILL Then
                    mobjDerOrderInfo.GoodTillCancel = cboBookType.Text
                Else
                    mobjDerOrderInfo.GoodTillCancel = Constants.General.GOOD_FOR_A_DAY
                End If

                ' A BSE PF kill order is marked immediate-or-cancel with OrderType "0" instead of
                ' the mapped code. Every other combination uses the mapped code.
                If mobjDerOrderInfo.Exchange = Constants.General.EX_BSE AndAlso cboBookType.Text = Constants.General.ORDER_TYPE_PF_KILL Then
                    mobjDerOrderInfo.ImmediateOrCancel = True
                    mobjDerOrderInfo.OrderType = CType(0, String)
                Else
                    mobjDerOrderInfo.OrderType = GetOrderTypeIdContract(cboBookType.Text.Trim)
                End If

                mobjDerOrderInfo.UserRemarks = ""
                mobjDerOrderInfo.ParticipantCode = ""
            ElseIf mobjDerOrderInfo.Mode = 2 Then 'Modify Order 
                mobjDerOrderInfo.Volume = txtVolume.Text.Trim()
                mobjDerOrderInfo.DisclosedVolume = txtDisclosedVolume.Text.Trim
                mobjDerOrderInfo.Price = txtPrice.Text.Trim
                If LDB.CurrentMarketByPrice.mobjLTPDataHash IsNot Nothing Then
                    If LDB.CurrentMarketByPrice.mobjLTPDataHash.ContainsKey(mobjDerOrderInfo.Key.Replace("^", "-")) Then
                        mobjDerOrderInfo.LTP = CStr(CType(LDB.CurrentMarketByPrice.mobjLTPDataHash(mobjDerOrderInfo.Key.Replace("^", "-")), LDB.CurrentMarketByPrice.structLTPValues).LTP)
                    End If
                End If
                mobjDerOrderInfo.TriggerPrice = txtTriggerPrice.Text.Trim

                If mobjDerOrderInfo.Market.Trim.ToUpper = Constants.General.MKT_DERIVATIVE.ToUpper OrElse mobjDerOrderInfo.Market.Trim.ToUpper = Constants.General.MKT_CURRENCY.ToUpper Then
                    mobjDerOrderInfo.GoodTillCancel = ""
                    mobjDerOrderInfo.OrderRetentionStatus = ""
                ElseIf mobjDerOrderInfo.Market.Trim.ToUpper = Constants.General.MKT_COMMODITIES.ToUpper Then
                    mobjDerOrderInfo.GoodTillCancel = Constants.General.GOOD_FOR_A_DAY
                End If
                mobjDerOrderInfo.ProClientIndicator = chkProClient.Checked
                mobjDerOrderInfo.ClientType = cboClientType.Text.Trim

                ' This overwrites whatever the market block above set, so a modified order always
                ' ends with GOOD_FOR_A_DAY.
                mobjDerOrderInfo.GoodTillCancel = Constants.General.GOOD_FOR_A_DAY

                ' In modify mode the BSE PF kill case sets immediate-or-cancel but leaves
                ' OrderType at its existing value.
                If mobjDerOrderInfo.Exchange = Constants.General.EX_BSE AndAlso cboBookType.Text = Constants.General.ORDER_TYPE_PF_KILL Then
                    mobjDerOrderInfo.ImmediateOrCancel = True
                Else
                    mobjDerOrderInfo.OrderType = GetOrderTypeIdContract(cboBookType.Text.Trim)
                End If
                mobjDerOrderInfo.UserRemarks = ""
                mobjDerOrderInfo.ParticipantCode = ""
            End If
        Catch ex As Exception
            Logger.WriteLog("Fast OrderEntry SetValuesFromControlDerivative" & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Both the input and each constant are trimmed and upper-cased before comparing, so " limit "
    ''' matches ORDER_TYPE_LIMIT. Unmatched text is returned as given, untrimmed. If the input is
    ''' Nothing, the call to Trim throws and the catch returns Nothing.
    ''' </summary>
    Public Shared Function GetOrderTypeIdContract(ByVal pstrOrderType As String) As String
        Try
            Select Case pstrOrderType.Trim.ToUpper
                Case Constants.General.ORDER_TYPE_LIMIT.ToUpper
                    Return Constants.General.ORDER_TYPE_LIMIT_VALUE
                Case Constants.General.ORDER_TYPE_PF_CONV.ToUpper
                    Return Constants.General.ORDER_TYPE_PF_CONV_VALUE
                Case Constants.General.ORDER_TYPE_PF_KILL.ToUpper
                    Return Constants.General.ORDER_TYPE_PF_KILL_VALUE
                Case Constants.General.ORDER_TYPE_STOPLOSS_CONV.ToUpper
                    Return Constants.General.ORDER_TYPE_STOPLOSS_CON_VALUE
                Case Constants.General.ORDER_TYPE_STOPLOSS_NONCONV.ToUpper
                    Return Constants.General.ORDER_TYPE_STOPLOSS_NONCONV_VALUE
                ' The RL and SL captions map to the literal codes "1" and "3" rather than to named
                ' constants.
                Case Constants.General.ORDER_TYPE_RL.ToUpper
                    Return "1"
                Case Constants.General.ORDER_TYPE_SL.ToUpper
                    Return "3"
                Case Else
                    Return pstrOrderType
            End Select
        Catch ex As Exception
            Return pstrOrderType
        End Try
    End Function

    ''' <summary>
    ''' Returns the validator's result; any message box shown here is informational and does not
    ''' change that result.
    ''' </summary>
    Public Function ValidateOrderContract() As Boolean
        Dim lblnValidated As Boolean
        Dim lstrErrorDetails As String = ""
        Dim lintErrorType As Integer = 0

        ' This must run before validation so the checks see the current control values.
        SetValuesFromControlContract()

        'Send for validation

        lblnValidated = ValidateOrderContract(lstrErrorDetails, lintErrorType, False, False, True)
        ' Non-empty error text with error type 0 is shown with an exclamation icon, and with any
        ' other type it uses an information icon. Empty error text shows nothing.
        If Not lstrErrorDetails Is Nothing AndAlso lstrErrorDetails.Length > 0 AndAlso lintErrorType = 0 Then
            Call MessageBox_Show(Me, lstrErrorDetails, gstrMyTitle, "", MessageBoxIcon.Exclamation)
        ElseIf Not lstrErrorDetails Is Nothing AndAlso lstrErrorDetails.Length > 0 Then
            Call MessageBox_Show(Me, lstrErrorDetails, gstrMyTitle, "", MessageBoxIcon.Information)
        End If
        Return lblnValidated

    End Function

End Class
