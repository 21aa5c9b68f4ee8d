''' <summary>
''' The window of one multi-leg market watch: loads the watch from the servlet server into its
''' MultiLegMW grid through a MarketWatchHelper, takes the feed's line 61 ticks, adds rows from the
''' scrip add screen and deletes the selected row with the Delete key. Buy and Sell on the grid's
''' menu ask for an order on the selected row (OrderRequested).
''' </summary>
Public Class frmMultiLegMW
    Inherits GUI.cmpForm

    Private WithEvents mctlMarketWatch As MultiLegMW
    Private mobjHelper As MarketWatchHelper
    Private mlngMarketWatchId As Long = 1

    Public Event OrderRequested(ByVal sender As frmMultiLegMW, ByVal pstrBuySell As String)

    Public Sub New()
        MyBase.New()
        mctlMarketWatch = New MultiLegMW With {.Dock = DockStyle.Fill, .ContextMenuStrip = New ContextMenuStrip()}
        mctlMarketWatch.ContextMenuStrip.Items.Add("&Buy", Nothing, Sub() RaiseEvent OrderRequested(Me, Constants.General.BUY))
        mctlMarketWatch.ContextMenuStrip.Items.Add("&Sell", Nothing, Sub() RaiseEvent OrderRequested(Me, Constants.General.SELL))
        Controls.Add(mctlMarketWatch)
        Size = New Size(800, 300)
        MyText = "Market Watch"
        Text = MyText
    End Sub

    Public Property MarketWatchId() As Long
        Get
            Return mlngMarketWatchId
        End Get
        Set(ByVal value As Long)
            mlngMarketWatchId = value
        End Set
    End Property

    Public ReadOnly Property Helper() As MarketWatchHelper
        Get
            Return mobjHelper
        End Get
    End Property

    Public ReadOnly Property MarketWatchControl() As MultiLegMW
        Get
            Return mctlMarketWatch
        End Get
    End Property

    Private Sub frmMultiLegMW_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Try
            LoadMarketWatch()
        Catch ex As Exception
            CommonDialog.MyMessage.Show(ex.Message, "", MyText, CommonDialog.CustomDialogIcons.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' (Re)loads the watch, its columns (formula columns included), rows and their data.
    ''' </summary>
    Public Sub LoadMarketWatch()
        Dim lobjServer As DataForStocks.GetDataForStocks = DataForStocks.GetDataForStocks.GetInstance
        Dim lstrResponse As String = lobjServer.GetDataFromServer(Constants.MarketwatchConstants.URL_GET_ARBITRAGE_MARKET_WATCH, _
            New String() {Constants.MarketWatchTokenBean.f_MwId}, New String() {mlngMarketWatchId.ToString}, False, Nothing)
        mobjHelper = New MarketWatchHelper(lstrResponse, mctlMarketWatch)
        mobjHelper.GetDataFromServer = lobjServer
        MyText = "Market Watch - " & mobjHelper.Name
        Text = MyText
    End Sub

    ''' <summary>
    ''' A line 61 of the feed: its security's cells take the tick, and the formulas of the rows that
    ''' show it are computed again.
    ''' </summary>
    Public Sub ProcessBroadCast(ByVal pstrLine As String)
        If mobjHelper Is Nothing Then Exit Sub
        Dim llstRefs As ArrayList = mobjHelper.FillDatahash_BC_And_Attribute(-1, pstrLine)
        If llstRefs Is Nothing Then Exit Sub
        For Each lobjMWRef As MWRef In llstRefs
            SyncLock lobjMWRef
                If mobjHelper.evaluateRowFormulas(lobjMWRef) AndAlso mctlMarketWatch.IsActive Then
                    mobjHelper.PaintTick(lobjMWRef)
                End If
            End SyncLock
        Next
    End Sub

    ''' <summary>
    ''' The reply of the server to a row added by the scrip add screen.
    ''' </summary>
    Public Sub AddRowToMW(ByVal pstrMessage As String)
        If Not mobjHelper.AddRow(pstrMessage) Then
            MarketWatchHelper.AddRowErrorOccured("The row could not be added to " & mobjHelper.Name)
        End If
    End Sub

    ''' <summary>
    ''' Gives the scrip add screen the row number the new row takes.
    ''' </summary>
    Public Sub SendInfoOnRowAdd(ByRef pstrReturnInfo As String)
        pstrReturnInfo = mctlMarketWatch.MaxRow.ToString
    End Sub

    Public Sub OnValidationFinished()
        Activate()
        mctlMarketWatch.Focus()
    End Sub

    ''' <summary>
    ''' Deletes the selected row: the server drops its tokens, the feed is told to stop them.
    ''' </summary>
    Public Function DeleteCurrentRow() As Boolean
        Dim lintRow As Integer = mctlMarketWatch.CurRow
        If mobjHelper Is Nothing OrElse lintRow < 0 OrElse lintRow >= mctlMarketWatch.MaxRow Then Return False
        If Not mobjHelper.DeleteRow(lintRow, mctlMarketWatch.MW_Rows_Array(lintRow)) Then Return False
        mctlMarketWatch.RemoveRow(lintRow)
        Return True
    End Function

    Private Sub mctlMarketWatch_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles mctlMarketWatch.KeyDown
        If e.KeyCode = Keys.Delete Then DeleteCurrentRow()
    End Sub

    Private Sub frmMultiLegMW_Activated(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Activated
        mctlMarketWatch.IsActive = True
    End Sub

End Class
