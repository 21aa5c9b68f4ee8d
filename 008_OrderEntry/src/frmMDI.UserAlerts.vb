Imports System.IO
Imports Infrastructure

''' <summary>
''' User alerts: one UserAlertThread for each alert of the user in the alerts file, each handed the
''' market picture and index lines DirectController sends; the main window shows each hit in the broadcast line.
''' </summary>
Partial Public Class frmMDI

    ''' <summary>The alerts file that ships with the front end, beside its settings file.</summary>
    Public Const USER_ALERTS_FILE As String = "UserAlerts.txt"

    Private mobjUserAlertThreads As New List(Of UserAlertThread)

    ''' <summary>
    ''' Reads the user's alerts from the file, one condition a line:
    ''' UserId|Token|ExchangeId|MarketId|Symbol|Count|Interval|Remarks|AlertID|PriceType|Type|ValueType|Value
    ''' (Value scaled by 10000; lines alike in their first eight fields make one alert). Opens the
    ''' market depth of each alert's script and hands its market picture and index lines to the alerts.
    ''' </summary>
    Public Sub StartUserAlerts(ByVal pstrAlertsFile As String, ByVal plngUserId As Long)
        Dim lobjAlerts As New Dictionary(Of String, UserAlert)
        Try
            If Not File.Exists(pstrAlertsFile) Then Exit Sub
            For Each lstrLine As String In File.ReadAllLines(pstrAlertsFile)
                If lstrLine.Trim() = "" OrElse lstrLine.StartsWith("#") Then Continue For
                Dim lstrFields() As String = lstrLine.Split("|"c)
                If CLng(lstrFields(0)) <> plngUserId Then Continue For
                Dim lstrAlertKey As String = String.Join("|", lstrFields, 0, 8)
                If Not lobjAlerts.ContainsKey(lstrAlertKey) Then
                    Dim lobjAlert As New UserAlert(lstrFields(1) & "^" & lstrFields(2) & "^" & lstrFields(3))
                    lobjAlert.Symbol = lstrFields(4)
                    lobjAlert.Count = CInt(lstrFields(5))
                    lobjAlert.Interval = CInt(lstrFields(6))
                    lobjAlert.Remarks = lstrFields(7)
                    lobjAlerts.Add(lstrAlertKey, lobjAlert)
                    SendMessagesOverSocket("OPENMBP|" & plngUserId & "|" & gobjUtilityLoginDetails.LoginKeyValue & "|" & lobjAlert.ToString() & "^" & lstrFields(1) & "^X")
                End If
                Dim lobjDetails As New UserAlertDetails()
                lobjDetails.AlertID = lstrFields(8)
                lobjDetails.PriceType = lstrFields(9)
                lobjDetails.Type = lstrFields(10)
                lobjDetails.ValueType = lstrFields(11)
                lobjDetails.Value = CLng(lstrFields(12))
                lobjAlerts(lstrAlertKey).UserAlertDetails.Add(lobjDetails)
            Next
        Catch ex As Exception
            Logger.WriteLog("Error in reading user alerts from " & pstrAlertsFile & " : " & ex.Message)
        End Try

        For Each lobjAlert As UserAlert In lobjAlerts.Values
            Dim lobjThread As New UserAlertThread(lobjAlert)
            AddHandler lobjThread.AlertHit, AddressOf UserAlertThread_AlertHit
            mobjUserAlertThreads.Add(lobjThread)
        Next
        If mobjUserAlertThreads.Count > 0 AndAlso gobjDirectControllerSocket IsNot Nothing Then
            AddHandler gobjDirectControllerSocket.MessageReceived, AddressOf CheckUserAlerts
        End If
    End Sub

    ''' <summary>Hands a market picture or index line to each alert with the line's key (token^exchange^market).</summary>
    Private Sub CheckUserAlerts(ByVal pstrMessage As String)
        Dim lstrFields() As String = pstrMessage.Split("|"c)
        If lstrFields(0) <> Constants.MessageIdentifiers.MESSAGE_MARKET_BY_PRICE_TEXT AndAlso lstrFields(0) <> Constants.MessageIdentifiers.MESSAGE_Concise_Index Then Exit Sub
        Dim lstrKey As String = ""
        If lstrFields.Length > 4 Then lstrKey = lstrFields(4) & "^" & lstrFields(2) & "^" & lstrFields(3)
        For Each lobjThread As UserAlertThread In mobjUserAlertThreads
            lobjThread.CheckValues(lstrKey, pstrMessage)
        Next
    End Sub

    Private Sub UserAlertThread_AlertHit(ByVal pstrAlertId As String, ByVal pstrPriceType As String, ByVal pstrType As String, ByVal pstrValueType As String, ByVal pstrValue As String, ByVal pstrValueHit As String, ByVal pstrTotalCount As String, ByVal pstrNoOfTimesHit As String, ByVal pstrLastHitAs As String, ByVal pstrRemarks As String, ByVal pstrKey As String, ByVal pstrSymbol As String)
        ShowUserAlert("Alert " & pstrAlertId & " : " & pstrSymbol & " at " & CDbl(pstrValueHit) / 10000 & " reached " & pstrValue & _
                      " (" & pstrNoOfTimesHit & " of " & pstrTotalCount & ", " & pstrLastHitAs & ") " & pstrRemarks)
    End Sub

    ''' <summary>Shows the alert in the broadcast line. May be called from any thread.</summary>
    Public Sub ShowUserAlert(ByVal pstrMessage As String)
        If Me.InvokeRequired Then
            Me.BeginInvoke(New Action(Of String)(AddressOf ShowUserAlert), pstrMessage)
            Exit Sub
        End If
        txtBroadcast.ForeColor = Color.DarkGreen
        txtBroadcast.Text = pstrMessage
    End Sub

End Class
