' Holds one order's fields as strings, normalized by setters that trim input, turn Nothing into an
' empty string and map certain coded values through Constants.General or gobjUtilityEMS. Exchange
' and market are stored as text but read back as numeric IDs through ExchangeID and MarketID,
' which Key and BookType depend on, so Exchange and Market should be assigned before BookType is
' set or Key is read. ValidateTransactionPwd makes a result depend on a non-blank global
' transaction password, prompting for it when it is absent. OrderInfoCollection is a typed list of
' OrderInfo objects with range-checked removal and indexing.
Imports System.ComponentModel

Public Class OrderInfo
#Region "Member Variables"
    Private mintMode As Int32
    Private mlngToken As Int64
    Private mstrBuySellIndicator As String = ""
    Private mstrExchange As String = ""
    Private mstrMarket As String = ""
    Private mstrVolume As String = ""
    Private mstrVolumeRemaining As String = ""
    Private mstrDisclosedVolume As String = ""
    Private mstrVolumeTraded As String = ""
    Private mstrPrice As String = ""
    Private mstrLtp As String = ""
    Private mstrTriggerPrice As String = ""
    Private mstrProtectionPercentage As String = ""
    Private mstrBackOfficeId As String = ""
    Private mstrUserId As String = ""
    Private mstrAdminUsId As String = ""
    Private mstrLoginId As String = ""
    Private mstrOrderType As String = ""
    Private mstrBookType As String = ""
    Private mstrKey As String = ""
    ''' <summary>
    ''' Unlike most string fields, mstrMWLegID, mstrExcelFlag and mstrOrderRemarks have no
    ''' initializer, so their getters return Nothing until a value is assigned.
    ''' </summary>
    Private mstrMWLegID As String
    Private mstrOrderRetentionStatus As String = ""
    Private mblnImmediateOrCancel As Boolean
    Private mstrOrderId As String = ""
    Private mstrOrderNumber As String = ""
    Private mstrRowState As String = ""
    Private mstrTransactionCode As String = ""
    Private mstrSource As String = ""
    Private mblnUsedForBulkOrders As Boolean = False
    Private mstrExcelFlag As String
    Private mstrOrderRemarks As String
#End Region

    Public Property Mode() As Int32
        Get
            Return mintMode
        End Get
        Set(Value As Int32)
            mintMode = Value
        End Set
    End Property

    ''' <summary>
    ''' Token drives Key: a token of zero or less makes Key empty.
    ''' </summary>
    Public Property Token() As Int64
        Get
            Return mlngToken
        End Get
        Set(Value As Int64)
            mlngToken = Value
        End Set
    End Property
    Public Property UsedForBulkOrders() As Boolean
        Get
            Return mblnUsedForBulkOrders
        End Get
        Set(ByVal Value As Boolean)
            mblnUsedForBulkOrders = Value
        End Set
    End Property

    Public Property BuySellIndicator() As String
        Get
            Return mstrBuySellIndicator
        End Get
        Set(Value As String)
            ' Nothing is treated as empty; input that equals BUY_VALUE or SELL_VALUE after
            ' trimming is replaced by BUY or SELL, and anything else is kept trimmed.
            If Value Is Nothing Then Value = ""
            If Value.Trim = Constants.General.BUY_VALUE Then
                mstrBuySellIndicator = Constants.General.BUY
            ElseIf Value.Trim = Constants.General.SELL_VALUE Then
                mstrBuySellIndicator = Constants.General.SELL
            Else
                mstrBuySellIndicator = Value.Trim
            End If
        End Set
    End Property

    ''' <summary>
    ''' Destination and Exchange read and write the same mstrExchange field, so setting either
    ''' overwrites the other; a numeric string is converted through GetExchangeString, and any other
    ''' text, including Nothing turned into empty, is stored untrimmed.
    ''' </summary>
    Public Property Destination() As String
        Get
            Return mstrExchange
        End Get
        Set(Value As String)
            If Value IsNot Nothing AndAlso IsNumeric(Value) Then
                mstrExchange = gobjUtilityEMS.GetExchangeString(Value)
            Else
                If Value Is Nothing Then Value = ""
                mstrExchange = Value
            End If
        End Set
    End Property
    Public Property Exchange() As String
        Get
            Return mstrExchange
        End Get
        Set(Value As String)
            If Value IsNot Nothing AndAlso IsNumeric(Value) Then
                mstrExchange = gobjUtilityEMS.GetExchangeString(Value)
            Else
                If Value Is Nothing Then Value = ""
                mstrExchange = Value
            End If
        End Set
    End Property

    Public Property Market() As String
        Get
            Return mstrMarket
        End Get
        Set(Value As String)
            ' Same rule as Exchange: numeric input goes through GetMarketString, and other text is
            ' stored as given, without trimming.
            If Value IsNot Nothing AndAlso IsNumeric(Value) Then
                mstrMarket = gobjUtilityEMS.GetMarketString(Value)
            Else
                If Value Is Nothing Then Value = ""
                mstrMarket = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns the stored value directly when it is numeric, otherwise asks GetExchangeId to
    ''' resolve the text; CInt then requires that result to convert to an integer, or the read
    ''' throws.
    ''' </summary>
    Public ReadOnly Property ExchangeID() As Int32
        Get
            If mstrExchange IsNot Nothing AndAlso IsNumeric(mstrExchange) Then
                Return CInt(mstrExchange)
            Else
                Return CInt(gobjUtilityEMS.GetExchangeId(mstrExchange))
            End If
        End Get
    End Property
    ''' <summary>
    ''' Mirrors ExchangeID for the market, passing an empty second argument to GetMarketId. The
    ''' BookType setter reads this property, so Market must be assigned first.
    ''' </summary>
    Public ReadOnly Property MarketID() As Int32
        Get
            If mstrMarket IsNot Nothing AndAlso IsNumeric(mstrMarket) Then
                Return CInt(mstrMarket)
            Else
                Return CInt(gobjUtilityEMS.GetMarketId(mstrMarket, ""))
            End If
        End Get
    End Property

    Public Property VolumeTraded() As String
        Get
            Return mstrVolumeTraded
        End Get
        Set(Value As String)
            ' Empty, Nothing, or a value that trims to "0" is stored as empty, so a zero volume is
            ' never kept as "0"; e.g. " 0 " becomes "" while " 50 " becomes "50", and "00" is kept
            ' because only the exact text "0" is matched.
            If String.IsNullOrEmpty(Value) OrElse Value.Trim = "0" Then Value = ""
            mstrVolumeTraded = Value.Trim
        End Set
    End Property

    ''' <summary>
    ''' Follows the same zero-to-empty rule as VolumeTraded.
    ''' </summary>
    Public Property Volume() As String
        Get
            Return mstrVolume
        End Get
        Set(Value As String)
            If String.IsNullOrEmpty(Value) OrElse Value.Trim() = "0" Then Value = ""
            mstrVolume = Value.Trim()
        End Set
    End Property

    Public Property VolumeRemaining() As String
        Get
            Return mstrVolumeRemaining
        End Get
        Set(Value As String)
            If String.IsNullOrEmpty(Value) OrElse Value.Trim = "0" Then Value = ""
            mstrVolumeRemaining = Value.Trim
        End Set
    End Property

    Public Property DisclosedVolume() As String
        Get
            Return mstrDisclosedVolume
        End Get
        Set(Value As String)
            ' Unlike the volume setters, a disclosed volume of "0" is kept as "0".
            If Value Is Nothing Then Value = ""
            mstrDisclosedVolume = Value.Trim
        End Set
    End Property

    Public Property Price() As String
        Get
            Return mstrPrice
        End Get
        Set(Value As String)
            If Value Is Nothing Then Value = ""
            ' A bare "/" is replaced by "0.00" before the value is stored; e.g. " / " trims to
            ' "/", so "0.00" is stored.
            If Value.Trim = "/" Then Value = "0.00"
            mstrPrice = Value.Trim
        End Set
    End Property

    Public Property LTP() As String
        Get
            Return mstrLtp
        End Get
        Set(Value As String)
            If Value Is Nothing Then Value = ""
            ' Follows the same "/" to "0.00" rule as Price.
            If Value.Trim = "/" Then Value = "0.00"
            mstrLtp = Value.Trim
        End Set
    End Property

    Public Property TriggerPrice() As String
        Get
            Return mstrTriggerPrice
        End Get
        Set(Value As String)
            If Value Is Nothing Then Value = ""
            mstrTriggerPrice = Value.Trim
        End Set
    End Property

    Public Property ProtectionPercentage() As String
        Get
            Return mstrProtectionPercentage
        End Get
        Set(Value As String)
            If Value Is Nothing Then Value = ""
            mstrProtectionPercentage = Value.Trim
        End Set
    End Property

    Public Property BackOfficeId() As String
        Get
            Return mstrBackOfficeId
        End Get
        Set(Value As String)
            If Value Is Nothing Then Value = ""
            mstrBackOfficeId = Value.Trim
        End Set
    End Property

    Public Property OrderRetentionStatus() As String
        Get
            Return mstrOrderRetentionStatus
        End Get
        Set(Value As String)
            If Value Is Nothing Then Value = ""
            ' These comparisons use the untrimmed value, so only an exact EOSESS_VALUE,
            ' EOTODY_VALUE or EOSTLM_VALUE is mapped to its name; a padded code matches none of
            ' them and is stored trimmed as it is.
            If Value = Constants.General.EOSESS_VALUE Then
                mstrOrderRetentionStatus = Constants.General.EOSESS
            ElseIf Value = Constants.General.EOTODY_VALUE Then
                mstrOrderRetentionStatus = Constants.General.EOTODY
            ElseIf Value = Constants.General.EOSTLM_VALUE Then
                mstrOrderRetentionStatus = Constants.General.EOSTLM
            Else
                mstrOrderRetentionStatus = Value.Trim
            End If
        End Set
    End Property

    Public Property OrderId() As String
        Get
            Return mstrOrderId
        End Get
        Set(Value As String)
            If Value Is Nothing Then Value = ""
            mstrOrderId = Value.Trim
        End Set
    End Property

    Public Property OrderNumber() As String
        Get
            Return mstrOrderNumber
        End Get
        Set(Value As String)
            If Value Is Nothing Then Value = ""
            mstrOrderNumber = Value.Trim
        End Set
    End Property

    Public Property OrderRemarks() As String
        Get
            Return mstrOrderRemarks
        End Get
        Set(Value As String)
            If Value Is Nothing Then Value = ""
            mstrOrderRemarks = Value.Trim
        End Set
    End Property

    Public Property RowState() As String
        Get
            Return mstrRowState
        End Get
        Set(Value As String)
            If Value Is Nothing Then Value = ""
            mstrRowState = Value.Trim
        End Set
    End Property

    Public Property TransactionCode() As String
        Get
            Return mstrTransactionCode
        End Get
        Set(Value As String)
            If Value Is Nothing Then Value = ""
            mstrTransactionCode = Value.Trim
        End Set
    End Property

    Public Property Source() As String
        Get
            Return mstrSource
        End Get
        Set(Value As String)
            If Value Is Nothing Then Value = ""
            mstrSource = Value.Trim
        End Set
    End Property

    Public Property ImmediateOrCancel() As Boolean
        Get
            Return mblnImmediateOrCancel
        End Get
        Set(Value As Boolean)
            mblnImmediateOrCancel = Value
        End Set
    End Property

    Public Property UserId() As String
        Get
            Return mstrUserId
        End Get
        Set(Value As String)
            If Value Is Nothing Then Value = ""
            mstrUserId = Value.Trim
        End Set
    End Property
    Public Property AdminUsId() As String
        Get
            Return mstrAdminUsId
        End Get
        Set(Value As String)
            If Value Is Nothing Then Value = ""
            mstrAdminUsId = Value.Trim
        End Set
    End Property

    Public Property LoginId() As String
        Get
            Return mstrLoginId
        End Get
        Set(Value As String)
            If Value Is Nothing Then Value = ""
            mstrLoginId = Value.Trim
        End Set
    End Property


    Public Property OrderType() As String
        Get
            Return mstrOrderType
        End Get
        Set(Value As String)
            If Value Is Nothing Then Value = ""
            mstrOrderType = Value.Trim
        End Set
    End Property

    Public Property BookType() As String
        Get
            Return mstrBookType
        End Get
        Set(Value As String)
            ' The branch depends on MarketID at the moment of assignment, so setting BookType
            ' before Market uses whatever market was stored earlier. For the MKT_OFS_VALUE market
            ' the value is kept unchanged; otherwise the RL and SL codes are mapped to their
            ' names. Here the value is neither trimmed nor defaulted, so Nothing is stored as
            ' Nothing.
            If Me.MarketID = Constants.General.MKT_OFS_VALUE Then
                mstrBookType = Value
            Else
                If Value = Constants.General.ORDER_TYPE_RL_VALUE Then
                    mstrBookType = Constants.General.ORDER_TYPE_RL
                ElseIf Value = Constants.General.ORDER_TYPE_SL_VALUE Then
                    mstrBookType = Constants.General.ORDER_TYPE_SL
                Else
                    mstrBookType = Value
                End If
            End If
        End Set
    End Property

    Public Property Key() As String
        Get
            ' The key is rebuilt on every read from the token, exchange ID and market ID joined by
            ' "^"; e.g. token 1234 with IDs 1 and 2 gives "1234^1^2". A token of zero or less
            ' gives "". In both cases the getter overwrites mstrKey, so a value passed to the
            ' setter is replaced on the next read.
            If mlngToken > 0 Then
                mstrKey = mlngToken & "^" & gobjUtilityEMS.GetExchangeId(mstrExchange) & "^" & gobjUtilityEMS.GetMarketId(mstrMarket, "")
            Else
                mstrKey = ""
            End If
            Return mstrKey
        End Get
        Set(Value As String)
            mstrKey = Value
        End Set
    End Property
    Public Property MWLegID() As String
        Get
            Return mstrMWLegID
        End Get
        Set(value As String)
            mstrMWLegID = value
        End Set
    End Property
    Public Property ExcelFlag() As String
        Get
            Return mstrExcelFlag
        End Get
        Set(ByVal Value As String)
            mstrExcelFlag = Value
        End Set
    End Property


    ''' <summary>
    ''' Shows frmLockTerminal in transaction-password mode only when gstrTransactionPwd is blank,
    ''' and disposes the form after the modal dialog closes. The result depends only on rechecking
    ''' that global afterwards, so it is True without any dialog whenever the password was already
    ''' set.
    ''' </summary>
    Public Function ValidateTransactionPwd() As Boolean
        If String.IsNullOrWhiteSpace(gstrTransactionPwd) Then
            Dim frmPwd = New frmLockTerminal()
            frmPwd.TransactionPwdValidation = True
            frmPwd.ShowDialog()
            frmPwd.Dispose()
            frmPwd = Nothing
        End If
        If String.IsNullOrWhiteSpace(gstrTransactionPwd) Then
            Return False
        End If
        Return True
    End Function

End Class

''' <summary>
''' Typed wrapper over the inner List of CollectionBase; each added OrderInfo is stored by
''' reference, so later changes to that object show through the collection.
''' </summary>
Public Class OrderInfoCollection
    Inherits CollectionBase
    Public Sub Add(ByRef pobjOrderInfo As OrderInfo)
        Me.List.Add(pobjOrderInfo)
    End Sub
    Public Sub Remove(ByVal pintIndex As Int32)
        ' An out-of-range index, which includes any index on an empty collection, raises a plain
        ' Exception with "Index not Valid" before the list's own ArgumentOutOfRangeException can
        ' occur.
        If pintIndex < 0 OrElse pintIndex > Count - 1 Then Throw New Exception("Index not Valid")
        Me.List.RemoveAt(pintIndex)
    End Sub
    Default Public ReadOnly Property Item(ByVal pintIndex As Int32) As OrderInfo
        Get
            If pintIndex < 0 OrElse pintIndex > Count - 1 Then Throw New Exception("Index not Valid")
            ' Uses the same range check as Remove; within this class only Add inserts items, and
            ' it accepts only OrderInfo, so the DirectCast matches what Add stores.
            Return DirectCast(List(pintIndex), OrderInfo)
        End Get
    End Property
End Class
