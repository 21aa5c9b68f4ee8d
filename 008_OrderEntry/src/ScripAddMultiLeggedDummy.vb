''' <summary>
''' The legs of the scrip add screen, one ScriptAddControl each. validateNReturn checks that every
''' leg names a security, asks the server to add the row (AddArbitrageMarketWatchTokens) and hands
''' its reply on through AddRow.
''' </summary>
Public Class ScripAddMultiLeggedDummy
    Inherits GUI.cmpUserControl

    Public Event ValidationFinished()
    Public Event AddRow(ByVal pstrMessage As String)
    Public Event ErrorOccured(ByVal pStrError As String)
    Public Event InvalidSelection(ByVal pStrError As String)
    ''' <summary>
    ''' This is ByRef so a handler can supply the row number that validateNReturn sends.
    ''' </summary>
    Public Event GetInfoOnRowAdd(ByRef pstrReturnInfo As String)

    Public Property BussinessLogic As Utilities.BusinessLogic
    ''' <summary>
    ''' Exchanges, Markets and LegNames are indexed by leg and need at least NumberOfLegs entries,
    ''' or AddLegs throws.
    ''' </summary>
    Public Property NumberOfLegs As Short = 1
    Public Property Exchanges As New ArrayList
    Public Property Markets As New ArrayList
    Public Property LegNames As New ArrayList
    Public Property MarketWatchId As Integer
    Public Property RowNo As Integer

    ''' <summary>Builds one ScriptAddControl per leg, the first leg at the top.</summary>
    Public Sub AddLegs()
        Controls.Clear()
        ' Adding the last leg first is what puts leg 0 at the top, and GetLegs reverses the
        ' collection to restore leg order.
        For lintLeg As Integer = NumberOfLegs - 1 To 0 Step -1
            Dim lctlLeg As New ScriptAddControl With {.Dock = DockStyle.Top}
            lctlLeg.SetLeg(CStr(LegNames(lintLeg)), CStr(Exchanges(lintLeg)), CStr(Markets(lintLeg)))
            Controls.Add(lctlLeg)
        Next
    End Sub

    ''' <summary>The legs in order (the controls stand last leg first).</summary>
    Public Function GetLegs() As ScriptAddControl()
        ' AddLegs clears Controls first, so the collection holds only the leg controls.
        Return Controls.OfType(Of ScriptAddControl)().Reverse().ToArray()
    End Function

    Public Sub ClearControls(ByVal pblnAll As Boolean)
        For Each lctlLeg As ScriptAddControl In GetLegs()
            lctlLeg.ClearControls()
        Next
    End Sub

    Public Sub validateNReturn()
        Dim larrLegs() As ScriptAddControl = GetLegs()
        ' Names and values are matched by position: three header fields first, then three per leg.
        Dim llstNames As New List(Of String) From {Constants.MarketWatchTokenBean.f_MwId, "rowcount", Constants.MarketWatchTokenBean.f_RowNo}
        Dim lstrRowNo As String = ""
        RaiseEvent GetInfoOnRowAdd(lstrRowNo)
        ' An empty reply keeps the current RowNo; any other text must be numeric for CInt.
        If lstrRowNo <> "" Then RowNo = CInt(lstrRowNo)
        Dim llstValues As New List(Of String) From {MarketWatchId.ToString, larrLegs.Length.ToString, RowNo.ToString}
        For lintLeg As Integer = 0 To larrLegs.Length - 1
            Dim llngToken As Long = larrLegs(lintLeg).GetToken()
            ' A token of 0 means the leg names no security, so checking stops at the first such
            ' leg, before any server call.
            If llngToken = 0 Then
                RaiseEvent InvalidSelection("Select a security for leg " & larrLegs(lintLeg).lblLegName.Text)
                Exit Sub
            End If
            ' Each field name gets the leg index as a suffix, for example f_Token & "0" for leg 0.
            ' Two legs send 3 + 6 = 9 pairs.
            llstNames.AddRange({Constants.MarketWatchTokenBean.f_Token & lintLeg, Constants.MarketWatchTokenBean.f_ExId & lintLeg, Constants.MarketWatchTokenBean.f_SegmentId & lintLeg})
            llstValues.AddRange({llngToken.ToString, larrLegs(lintLeg).ExchangeId, larrLegs(lintLeg).MarketId})
        Next
        Dim lstrReply As String
        Try
            lstrReply = gobjGetDataForStocks.GetDataFromServer(Constants.MarketwatchConstants.URL_ADD_ARBITRAGE_MARKET_WATCH_TOKENS, llstNames.ToArray, llstValues.ToArray, False, Nothing)
        Catch ex As Exception
            ' A failed request is reported through ErrorOccured, and AddRow is not raised.
            RaiseEvent ErrorOccured(ex.Message)
            Exit Sub
        End Try
        Dim lobjReply As New RecordSplitter.RecordHelper(lstrReply)
        ' The first field of the first record must be the success flag; otherwise the second field
        ' carries the server's message.
        If lobjReply.getField(0, 0) <> Constants.General.SUCCESS_FLAG Then
            RaiseEvent ErrorOccured(lobjReply.getField(0, 1))
            Exit Sub
        End If
        ' ValidationFinished comes before AddRow, which is handed the whole reply.
        RaiseEvent ValidationFinished()
        RaiseEvent AddRow(lstrReply)
    End Sub
End Class
