Imports RecordSplitter
Imports Constants
Imports Utilities
Imports Infrastructure
''' <summary>
''' Checks one user alert's conditions against each incoming market-by-price or index message and
''' raises AlertHit for every condition that is met. Each hit updates the alert's own detail
''' objects, so hit counts and last-hit times carry over between calls.
''' </summary>
Public Class UserAlertThread

    ''' <summary>
    ''' Record Helper object created from the incoming packet
    ''' </summary>
    Private mobjRecordHelper As RecordSplitter.RecordHelper

    ''' <summary>
    ''' UserAlert object corresponsing to the incoming packet
    ''' </summary>
    Private mobjUserAlert As UserAlert

    ''' <summary>
    ''' Flag to check whether the message on which Thread is running is MBP or Indices.
    ''' </summary>
    Private mblnIS_MBP_Message As Boolean

    ''' <summary>
    ''' Message values are multiplied by this before comparison, so stored alert values are in the
    ''' same scaled units. For example, 123.45 becomes 1234500.
    ''' </summary>
    Private mintMultiplyingFactor As Integer = 10000

    ''' <summary>
    ''' Event to be raised when any alert is hit.
    ''' </summary>
    Public Event AlertHit(ByVal pstrAlertId As String, ByVal pstrPriceType As String, ByVal pstrType As String, ByVal pstrValueType As String, ByVal pstrValue As String, ByVal pstrValueHit As String, ByVal pstrTotalCount As String, ByVal pstrNoOfTimesHit As String, ByVal pstrLastHitAs As String, ByVal pstrRemarks As String, ByVal pstrKey As String, ByVal pstrSymbol As String)
    ''' <summary>
    ''' Parameterised constructor
    ''' </summary>
    ''' <param name="pobjUserAlert">USerAlert object used to initialise class member</param>
    Public Sub New(ByRef pobjUserAlert As UserAlert)
        ' Only the reference is kept. CheckValues later writes hit counts, hit times, arbitrage
        ' prices and circuit limits into this alert's details.
        mobjUserAlert = pobjUserAlert
    End Sub

    ''' <summary>
    ''' Beings comparison of values after successfully netting user alert index groups and incoming packet
    ''' </summary>
    Public Sub CheckValues(ByVal pstrKey As String, ByVal pstrMBPOrIndiceMessage As String)
        Dim strValue As String
        ' CompareValues reads this field rather than taking the message as a parameter, so it must
        ' be set before any comparison runs.
        mobjRecordHelper = New RecordHelper(pstrMBPOrIndiceMessage)

        ' Set the Message Type 
        If mobjRecordHelper.getField(0, 0) = Constants.MessageIdentifiers.MESSAGE_MARKET_BY_PRICE_TEXT Then
            mblnIS_MBP_Message = True
        ElseIf mobjRecordHelper.getField(0, 0) = Constants.MessageIdentifiers.MESSAGE_Concise_Index Then
            mblnIS_MBP_Message = False
        End If


        ' Loop for each type of condition in a group

        For Each objUserAlertDetails As UserAlertDetails In mobjUserAlert.UserAlertDetails
            Try
                ' A condition is tested only while its hit count is below the alert's Count. It
                ' must also either never have been hit (LastHitAt still holds the default date) or
                ' have been hit more than Interval seconds ago. For example, with Interval 60 and
                ' a hit at 10:00:00, it can next fire at 10:01:01.
                If objUserAlertDetails.NoOfTimesHit < mobjUserAlert.Count AndAlso (objUserAlertDetails.LastHitAt.ToString = "01/01/0001 00:00:00" OrElse DateDiff(DateInterval.Second, objUserAlertDetails.LastHitAt, Date.Now) > mobjUserAlert.Interval) Then
                    If (mblnIS_MBP_Message) Then

                        ' Cross Check the key with message's key
                        If mobjUserAlert.ToString() = pstrKey Then
                            ' check whethher Price Type is for LTP
                            If objUserAlertDetails.PriceType = Constants.UserAlertDetailBean.PRICETYPE_LTP_VALUE Then
                                strValue = mobjRecordHelper.getField(0, 8)
                                ' A blank or zero field skips the condition, so a zero value in
                                ' the message never produces a hit. A non-numeric field throws,
                                ' and the Catch below handles it.
                                If Not String.IsNullOrWhiteSpace(strValue) AndAlso CDec(strValue) <> 0 Then
                                    CompareValues(8, objUserAlertDetails)

                                End If
                                ' Check whether Price Type is for LTP Change Percentage
                            ElseIf objUserAlertDetails.PriceType = Constants.UserAlertDetailBean.PRICETYPE_LTPCHANGE_PERCENTAGE_VALUE Then
                                strValue = mobjRecordHelper.getField(0, 11)
                                If Not String.IsNullOrWhiteSpace(strValue) AndAlso CDec(strValue) <> 0 Then
                                    CompareValues(11, objUserAlertDetails)
                                End If
                                ' Check whether Price Type is for LTP Change (Absolute value)
                            ElseIf objUserAlertDetails.PriceType = Constants.UserAlertDetailBean.PRICETYPE_LTPCHANGE_VALUE Then
                                strValue = mobjRecordHelper.getField(0, 10)
                                If Not String.IsNullOrWhiteSpace(strValue) AndAlso CDec(strValue) <> 0 Then

                                    CompareValues(10, objUserAlertDetails)
                                End If

                                ' Check whether Price Type is for MBP's BUY Price Level 1
                            ElseIf objUserAlertDetails.PriceType = Constants.UserAlertDetailBean.PRICETYPE_MBPBUY_VALUE Then
                                strValue = mobjRecordHelper.getField(0, 16)
                                If Not String.IsNullOrWhiteSpace(strValue) AndAlso CDec(strValue) <> 0 Then

                                    CompareValues(16, objUserAlertDetails)
                                End If
                                ' Check whether Price Type is for MBP's SELL Price Level 1
                            ElseIf objUserAlertDetails.PriceType = Constants.UserAlertDetailBean.PRICETYPE_MBPSELL_VALUE Then
                                strValue = mobjRecordHelper.getField(0, 31)
                                If Not String.IsNullOrWhiteSpace(strValue) AndAlso CDec(strValue) <> 0 Then
                                    CompareValues(31, objUserAlertDetails)
                                End If

                                ' Check whether Price Type is for Volume Traded Quantity
                            ElseIf objUserAlertDetails.PriceType = Constants.UserAlertDetailBean.PRICETYPE_TRADEVOLUME_VALUE Then
                                strValue = mobjRecordHelper.getField(0, 7)
                                If Not String.IsNullOrWhiteSpace(strValue) AndAlso CDec(strValue) <> 0 Then

                                    CompareValues(7, objUserAlertDetails)
                                End If

                                ' Check whether Price Type is for Volume Traded in value
                            ElseIf objUserAlertDetails.PriceType = Constants.UserAlertDetailBean.PRICETYPE_TRADEVOLUMEVALUE_VALUE Then
                                strValue = mobjRecordHelper.getField(0, 53)
                                If Not String.IsNullOrWhiteSpace(strValue) AndAlso CDec(strValue) <> 0 Then

                                    CompareValues(53, objUserAlertDetails)
                                End If

                                ' Check whether Price Type is for Upper Circuit
                            ElseIf objUserAlertDetails.PriceType = Constants.UserAlertDetailBean.PRICETYPE_UPPERCIRCUIT_VALUE Then
                                ' The circuit condition overwrites the alert's Type and Value from
                                ' each message. If the limit field is blank, the limit from an
                                ' earlier message is kept.
                                objUserAlertDetails.Type = Constants.UserAlertDetailBean.TYPE_GREATER_EQUAL_VALUE
                                strValue = mobjRecordHelper.getField(0, 55)
                                If Not String.IsNullOrWhiteSpace(strValue) Then
                                    ' The limit is scaled here because CompareValues compares
                                    ' Value directly against the scaled message value.
                                    objUserAlertDetails.Value = CDbl(strValue) * mintMultiplyingFactor
                                End If

                                If objUserAlertDetails.Value <> 0 Then
                                    ' The last traded price (field 8) is compared against the
                                    ' upper circuit limit.
                                    CompareValues(8, objUserAlertDetails)
                                End If

                                ' Check whether Price Type is for Lower Circuit
                            ElseIf objUserAlertDetails.PriceType = Constants.UserAlertDetailBean.PRICETYPE_LOWERCIRCUIT_VALUE Then
                                objUserAlertDetails.Type = Constants.UserAlertDetailBean.TYPE_LESS_EQUAL_VALUE
                                strValue = mobjRecordHelper.getField(0, 56)
                                If Not String.IsNullOrWhiteSpace(strValue) Then
                                    objUserAlertDetails.Value = CDbl(strValue) * mintMultiplyingFactor
                                End If

                                If objUserAlertDetails.Value <> 0 Then
                                    ' The last traded price (field 8) is compared against the
                                    ' lower circuit limit.
                                    CompareValues(8, objUserAlertDetails)
                                End If
                                ' Check whether Price Type is ABSOLUTE Arbitrage
                            ElseIf objUserAlertDetails.PriceType = Constants.UserAlertDetailBean.PRICETYPE_ARBITRAG_VALUE Then
                                strValue = mobjRecordHelper.getField(0, 8)
                                If Not String.IsNullOrWhiteSpace(strValue) Then
                                    ' LTP will be ArbitragePrice1
                                    objUserAlertDetails.ArbitragePrice1 = CDbl(strValue)

                                    ' CStr of a number is never blank, so this test reduces to
                                    ' both legs being nonzero. The comparison waits until a
                                    ' message has supplied each leg.
                                    If Not String.IsNullOrWhiteSpace(CStr(objUserAlertDetails.ArbitragePrice1)) AndAlso CDec(objUserAlertDetails.ArbitragePrice1) <> 0 AndAlso Not String.IsNullOrWhiteSpace(CStr(objUserAlertDetails.ArbitragePrice2)) AndAlso CDec(objUserAlertDetails.ArbitragePrice2) <> 0 Then
                                        CompareValues(8, objUserAlertDetails, objUserAlertDetails.ArbitragePrice1 - objUserAlertDetails.ArbitragePrice2)
                                    End If
                                End If
                            ElseIf objUserAlertDetails.PriceType = Constants.UserAlertDetailBean.PRICETYPE_ARBITRAG_PERCENTAGE_VALUE Then
                                ' Check whether Price Type is Percentage Arbitrage
                                ' LTP will be ArbitragePrice1
                                strValue = mobjRecordHelper.getField(0, 8)
                                If Not String.IsNullOrWhiteSpace(strValue) Then
                                    objUserAlertDetails.ArbitragePrice1 = CDbl(strValue)
                                    If Not String.IsNullOrWhiteSpace(CStr(objUserAlertDetails.ArbitragePrice1)) AndAlso CDec(objUserAlertDetails.ArbitragePrice1) <> 0 AndAlso Not String.IsNullOrWhiteSpace(CStr(objUserAlertDetails.ArbitragePrice2)) AndAlso CDec(objUserAlertDetails.ArbitragePrice2) <> 0 Then

                                        ' The percentage is taken relative to leg 1 and scaled like
                                        ' every alert value. For example, (105 - 100) / 105 * 100 =
                                        ' 4.7619 is compared as 47619.
                                        CompareValues(8, objUserAlertDetails, ((objUserAlertDetails.ArbitragePrice1 - objUserAlertDetails.ArbitragePrice2) / objUserAlertDetails.ArbitragePrice1) * 100)
                                    End If
                                End If
                            End If


                        Else
                            ' Check whether Price Type is ABSOLUTE Arbitrage
                            If objUserAlertDetails.PriceType = Constants.UserAlertDetailBean.PRICETYPE_ARBITRAG_VALUE Then
                                strValue = mobjRecordHelper.getField(0, 8)
                                If Not String.IsNullOrWhiteSpace(strValue) Then
                                    ' LTP will be ArbitragePrice2
                                    objUserAlertDetails.ArbitragePrice2 = CDbl(strValue)

                                    If Not String.IsNullOrWhiteSpace(CStr(objUserAlertDetails.ArbitragePrice1)) AndAlso CDec(objUserAlertDetails.ArbitragePrice1) <> 0 AndAlso Not String.IsNullOrWhiteSpace(CStr(objUserAlertDetails.ArbitragePrice2)) AndAlso CDec(objUserAlertDetails.ArbitragePrice2) <> 0 Then
                                        CompareValues(8, objUserAlertDetails, objUserAlertDetails.ArbitragePrice1 - objUserAlertDetails.ArbitragePrice2)
                                    End If
                                End If
                            ElseIf objUserAlertDetails.PriceType = Constants.UserAlertDetailBean.PRICETYPE_ARBITRAG_PERCENTAGE_VALUE Then
                                ' Check whether Price Type is Percentage Arbitrage
                                ' LTP will be ArbitragePrice2
                                strValue = mobjRecordHelper.getField(0, 8)
                                If Not String.IsNullOrWhiteSpace(strValue) Then
                                    objUserAlertDetails.ArbitragePrice2 = CDbl(strValue)
                                    ' As value for percentage arbitrage is calculated on message's value, hence we check ArbitragePrice2 after setting the value of ArbitragePrice2
                                    If CDec(objUserAlertDetails.ArbitragePrice1) <> 0 AndAlso Not String.IsNullOrWhiteSpace(CStr(objUserAlertDetails.ArbitragePrice2)) AndAlso CDec(objUserAlertDetails.ArbitragePrice2) <> 0 Then

                                        CompareValues(8, objUserAlertDetails, ((objUserAlertDetails.ArbitragePrice1 - objUserAlertDetails.ArbitragePrice2) / objUserAlertDetails.ArbitragePrice1) * 100)
                                    End If
                                End If
                            End If
                        End If
                    Else
                        ' Check whether Price Type is for Index Value
                        If objUserAlertDetails.PriceType = Constants.UserAlertDetailBean.PRICETYPE_INDEX_VALUE Then
                            strValue = mobjRecordHelper.getField(0, 2)
                            If Not String.IsNullOrWhiteSpace(strValue) AndAlso CDec(strValue) <> 0 Then

                                CompareValues(2, objUserAlertDetails)

                            End If

                            ' Check whether Price Type is for index change value 
                        ElseIf objUserAlertDetails.PriceType = Constants.UserAlertDetailBean.PRICETYPE_INDEXCHANGE_VALUE Then
                            strValue = mobjRecordHelper.getField(0, 3)
                            If Not String.IsNullOrWhiteSpace(strValue) AndAlso CDec(strValue) <> 0 Then

                                CompareValues(3, objUserAlertDetails)

                            End If

                            ' Check whether Price type is for Index Change Percentage

                        ElseIf objUserAlertDetails.PriceType = Constants.UserAlertDetailBean.PRICETYPE_INDEXCHANGE_PERCENTAGE_VALUE Then

                            If Not String.IsNullOrWhiteSpace(mobjRecordHelper.getField(0, 2)) AndAlso mobjRecordHelper.getField(0, 2).Trim().Length > 0 AndAlso Not String.IsNullOrWhiteSpace(mobjRecordHelper.getField(0, 3)) AndAlso mobjRecordHelper.getField(0, 3).Trim().Length > 0 Then
                                ' The change is divided by the sum of change and index value. For
                                ' example, a change of 50 with an index value of 950 gives 50 /
                                ' 1000 * 100 = 5.
                                Dim strIndexChangePercentage As String = CStr(CDec(CDbl(mobjRecordHelper.getField(0, 3)) / Convert.ToDouble((CDec(mobjRecordHelper.getField(0, 3)) + CDec(mobjRecordHelper.getField(0, 2))))) * CDec(100))
                                CompareValues(3, objUserAlertDetails, UtilityValidateChar.GetExactPrecisionWithoutRounding(strIndexChangePercentage, 2))
                            End If
                        End If
                    End If
                End If
            Catch ex As Exception
                ' A failure is logged per condition, and the loop moves on to the next condition
                ' of the same alert.
                Logger.WriteLog("Error in Check Values for Symbol " & mobjUserAlert.Symbol & "  Price Type = " & objUserAlertDetails.PriceType & "  " & ex.Message)
                Logger.WriteLog("STACK TRACE FOR Symbol " & mobjUserAlert.Symbol & "  Price Type = " & objUserAlertDetails.PriceType & "  " & ex.StackTrace)

            End Try
        Next
    End Sub

    ''' <summary>
    ''' Compares UserAlert values with corresponding message values for arrived netted user alert
    ''' </summary>
    ''' <param name="pintPositionInMessage">Integer position of the field to be compared, to be used to retrieve value from record object for comparison</param>
    ''' <param name="pobjUserAlertDetails">The current UserAlertDetails object to check condition for</param>
    ''' <param name="pdblCalculatedValue">Optional value if comparison value is calculated by us, like for Arbitrage and Spread</param>
    Private Sub CompareValues(ByVal pintPositionInMessage As Integer, ByVal pobjUserAlertDetails As UserAlertDetails, Optional ByVal pdblCalculatedValue As Double = -1)
        Try
            Dim lngTempValue As Long
            ' If no calculated value is passed, the value is taken from the message
            If pdblCalculatedValue = -1 Then
                ' -1 marks the absence of a calculated value. In that case the field is read from
                ' the message and scaled, and assigning it to a Long rounds away any remaining
                ' fraction.
                lngTempValue = CDbl(mobjRecordHelper.getField(0, pintPositionInMessage)) * mintMultiplyingFactor
            Else
                lngTempValue = pdblCalculatedValue * mintMultiplyingFactor
            End If

            ' Check whether Condition is ==
            If pobjUserAlertDetails.Type = Constants.UserAlertDetailBean.TYPE_EQUAL_VALUE Then
                If lngTempValue = pobjUserAlertDetails.Value Then
                    ' The hit count and time are updated before the event is raised. Handlers
                    ' therefore see the new count, and the gate in CheckValues holds off repeats
                    ' for Interval seconds.
                    pobjUserAlertDetails.NoOfTimesHit += 1
                    pobjUserAlertDetails.LastHitAt = DateTime.Now
                    ' The alert value is divided back to message units. The hit value is passed as
                    ' compared, still scaled.
                    RaiseEvent AlertHit(pobjUserAlertDetails.AlertID, pobjUserAlertDetails.PriceType, pobjUserAlertDetails.Type, pobjUserAlertDetails.ValueType, CDbl(pobjUserAlertDetails.Value) / mintMultiplyingFactor, lngTempValue, mobjUserAlert.Count, pobjUserAlertDetails.NoOfTimesHit, pobjUserAlertDetails.LastHitAt, mobjUserAlert.Remarks, mobjUserAlert.ToString(), mobjUserAlert.Symbol)
                End If

                ' Check whether Condition is >=
            ElseIf pobjUserAlertDetails.Type = Constants.UserAlertDetailBean.TYPE_GREATER_EQUAL_VALUE Then
                If lngTempValue >= pobjUserAlertDetails.Value Then
                    pobjUserAlertDetails.NoOfTimesHit += 1
                    pobjUserAlertDetails.LastHitAt = DateTime.Now
                    RaiseEvent AlertHit(pobjUserAlertDetails.AlertID, pobjUserAlertDetails.PriceType, pobjUserAlertDetails.Type, pobjUserAlertDetails.ValueType, CDbl(pobjUserAlertDetails.Value) / mintMultiplyingFactor, lngTempValue, mobjUserAlert.Count, pobjUserAlertDetails.NoOfTimesHit, pobjUserAlertDetails.LastHitAt, mobjUserAlert.Remarks, mobjUserAlert.ToString(), mobjUserAlert.Symbol)

                End If
                ' Check whether Condition is <=
            ElseIf pobjUserAlertDetails.Type = Constants.UserAlertDetailBean.TYPE_LESS_EQUAL_VALUE Then
                If lngTempValue <= pobjUserAlertDetails.Value Then
                    pobjUserAlertDetails.NoOfTimesHit += 1
                    pobjUserAlertDetails.LastHitAt = DateTime.Now
                    RaiseEvent AlertHit(pobjUserAlertDetails.AlertID, pobjUserAlertDetails.PriceType, pobjUserAlertDetails.Type, pobjUserAlertDetails.ValueType, CDbl(pobjUserAlertDetails.Value) / mintMultiplyingFactor, lngTempValue, mobjUserAlert.Count, pobjUserAlertDetails.NoOfTimesHit, pobjUserAlertDetails.LastHitAt, mobjUserAlert.Remarks, mobjUserAlert.ToString(), mobjUserAlert.Symbol)
                End If
            End If

        Catch ex As Exception
            ' On failure no hit is recorded and no event is raised.
            Logger.WriteLog("Error in Compare Values " & ex.Message)
        End Try

    End Sub

End Class
