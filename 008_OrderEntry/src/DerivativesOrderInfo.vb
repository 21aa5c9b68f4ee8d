' Holds the derivatives-specific details of an order on top of the base OrderInfo, such as
' contract, instrument, expiry, strike, segment and participant fields. Most string setters turn
' Nothing into "" and trim the text, so the getters return non-null trimmed values. The
' InstrumentName setter also writes the segment, and the Segment setter can overwrite it, so
' whichever of the two is assigned last decides the segment. GetFakeMessage builds a status line
' from the inherited Exchange and Mode values.
Option Explicit On

Imports Utilities
Imports Constants.General

Public Class DerivativesOrderInfo
    Inherits OrderInfo
    Private mobjContract As ContractBase
    Private mstrSymbol As String = ""
    Private mstrName As String = ""
    Private mblnDelivery As Boolean
    Private mstrInstrumentName As String = ""
    Private mstrExpiryDate As String = ""
    Private mstrStrikePrice As String = ""
    Private mstrOptionType As String = ""
    Private mstrGoodTillDate As String = ""
    Private mstrGoodTillCancel As String = ""
    Private mstrSegment As String = ""
    Private mblnProClientIndicator As Boolean
    Private mstrParticipantCode As String = ""
    Private mstrClientType As String = ""
    Private mstrSettlor As String = ""
    Private mstrUserRemarks As String = ""
    Private mstrRollOver As String = ""
    Private mintDecimalLocator As Integer
    Private mblnBlockDeal As Boolean
    ''' <summary>
    ''' Unlike most string fields here, this one and mstrField4 have no "" initializer, so they stay
    ''' Nothing until set.
    ''' </summary>
    Private mstrNLTBrokerId As String
    Private mblnIsExchChange As Boolean
    Private mstrField4 As String

    Public Property DecimalLocator() As Integer
        Get
            Return Me.mintDecimalLocator
        End Get
        Set(ByVal value As Integer)
            Me.mintDecimalLocator = value
        End Set
    End Property

    Public Property ContractInfo() As ContractBase
        Get
            Return Me.mobjContract
        End Get
        Set(ByVal Value As ContractBase)
            Me.mobjContract = Value
        End Set
    End Property

    Public Property Symbol() As String
        Get
            Return Me.mstrSymbol
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Value = ""
            Me.mstrSymbol = Value.Trim
        End Set
    End Property

    Public Property Delivery() As Boolean
        Get
            Return Me.mblnDelivery
        End Get
        Set(ByVal Value As Boolean)
            Me.mblnDelivery = Value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return Me.mstrName
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Value = ""
            Me.mstrName = Value.Trim
        End Set
    End Property


    Public Property InstrumentName() As String
        Get
            Return Me.mstrInstrumentName
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Value = ""
            Value = Value.Trim
            Me.mstrInstrumentName = Value
            ' Each recognised instrument type maps to one segment constant, for example a future
            ' on an index, stock or interest gives SGT_FUTURES. An unrecognised or empty name
            ' leaves mstrSegment unchanged, so an earlier Segment value survives.
            If Value = INSTRUMENT_TYPE_FUTURE_INDEX Or Value = INSTRUMENT_TYPE_FUTURE_STOCK Or Value = INSTRUMENT_TYPE_FUTURE_INT Then
                Me.mstrSegment = SGT_FUTURES
            ElseIf Value = INSTRUMENT_TYPE_OPTION_INDEX Or Value = INSTRUMENT_TYPE_OPTION_STOCK Then
                Me.mstrSegment = SGT_OPTIONS
            ElseIf Value = INSTRUMENT_TYPE_COMMODITY_CASH Then
                Me.mstrSegment = SGT_COMM_CASH
            ElseIf Value = INSTRUMENT_TYPE_COMMODITY_FUTURE Then
                Me.mstrSegment = SGT_COMM_FUTURES
            ElseIf Value = INSTRUMENT_TYPE_COMMODITY_OPTION Then
                Me.mstrSegment = SGT_COMM_OPTIONS
            End If
        End Set
    End Property

    Public Property ExpiryDate() As String
        Get
            Return Me.mstrExpiryDate
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Value = ""
            Me.mstrExpiryDate = Value.Trim()
        End Set
    End Property

    Public Property StrikePrice() As String
        Get
            Return Me.mstrStrikePrice
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Value = ""
            ' An empty or all-blank strike is stored as "" without conversion, because CDbl would
            ' throw on it.
            If Value.Trim.Length > 0 Then
                ' Any negative strike collapses to "-1", so " -5.5 " is stored as "-1", while "
                ' 100 " is stored as "100". Non-numeric text such as "abc" makes CDbl throw, and
                ' the field keeps its old value.
                If CDbl(Value) < 0 Then Value = "-1"
            End If
            Me.mstrStrikePrice = Value.Trim()
        End Set
    End Property

    Public Property OptionType() As String
        Get
            Return Me.mstrOptionType
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Value = ""
            Me.mstrOptionType = Value.Trim()
        End Set
    End Property

    Public Property GoodTillDate() As String
        Get
            Return Me.mstrGoodTillDate
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Value = ""
            Me.mstrGoodTillDate = Value.Trim()
        End Set
    End Property

    Public Property GoodTillCancel() As String
        Get
            Return Me.mstrGoodTillCancel
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Value = ""
            Me.mstrGoodTillCancel = Value.Trim()
        End Set
    End Property

    Public Property Segment() As String
        Get
            Return Me.mstrSegment
        End Get
        Set(ByVal Value As String)
            ' A numeric string is taken as a segment id and translated through
            ' gobjUtilityEMS.GetSegmentId. The IsNot Nothing test runs first because AndAlso skips
            ' IsNumeric when Value is Nothing.
            If Value IsNot Nothing AndAlso IsNumeric(Value) Then
                Me.mstrSegment = gobjUtilityEMS.GetSegmentId(Value)
            Else
                ' Non-numeric text is stored as given, without trimming, unlike the other string
                ' setters. Nothing becomes "".
                If Value Is Nothing Then Value = ""
                Me.mstrSegment = Value
            End If
        End Set
    End Property

    Public Property ProClientIndicator() As Boolean
        Get
            Return Me.mblnProClientIndicator
        End Get
        Set(ByVal Value As Boolean)
            Me.mblnProClientIndicator = Value
        End Set
    End Property

    Public Property ParticipantCode() As String
        Get
            Return Me.mstrParticipantCode
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Value = ""
            Me.mstrParticipantCode = Value.Trim()
        End Set
    End Property

    Public Property ClientType() As String
        Get
            Return Me.mstrClientType
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Value = ""
            Me.mstrClientType = Value.Trim()
        End Set
    End Property

    Public Property Settlor() As String
        Get
            Return Me.mstrSettlor
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Value = ""
            Me.mstrSettlor = Value.Trim()
        End Set
    End Property

    Public Property UserRemarks() As String
        Get
            Return Me.mstrUserRemarks
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Value = ""
            Me.mstrUserRemarks = Value.Trim()
        End Set
    End Property

    Public Property RollOver() As String
        Get
            Return Me.mstrRollOver
        End Get
        Set(ByVal Value As String)
            ' RollOver, NLTBrokerID and Field4 store the value exactly as passed, including
            ' Nothing and surrounding spaces.
            Me.mstrRollOver = Value
        End Set
    End Property

    Public Property BlockDeal() As Boolean
        Get
            Return Me.mblnBlockDeal
        End Get
        Set(ByVal Value As Boolean)
            Me.mblnBlockDeal = Value
        End Set
    End Property

    Public Property NLTBrokerID() As String
        Get
            Return Me.mstrNLTBrokerId
        End Get
        Set(ByVal Value As String)
            Me.mstrNLTBrokerId = Value
        End Set
    End Property

    Public Property IsExchangeChange() As Boolean
        Get
            Return Me.mblnIsExchChange
        End Get
        Set(ByVal Value As Boolean)
            Me.mblnIsExchChange = Value
        End Set
    End Property

    Public Property Field4() As String
        Get
            Return Me.mstrField4
        End Get
        Set(ByVal Value As String)
            Me.mstrField4 = Value
        End Set
    End Property

    ' To show a fake message from stack
    Public Function GetFakeMessage() As String
        ' The text is Exchange, then " : ", then a mode-specific suffix. For Exchange "X" in ADD
        ' mode the result is "X :  Order Submitted ", with two spaces after the colon because the
        ' suffix begins with a space.
        Dim objSb As New System.Text.StringBuilder
        objSb.Append(Me.Exchange)
        objSb.Append(" : ")
        ' ADD and MULTIORDADD share the same wording. A MULTIORDADD order is reported exactly like
        ' a single new order.
        If Me.Mode = enuMode.ADD Or Me.Mode = enuMode.MULTIORDADD Then
            objSb.Append(" Order Submitted ")
        ElseIf Me.Mode = enuMode.MODIFY Then
            objSb.Append(" Order Submitted For Modification ")
        End If
        Return objSb.ToString()
    End Function

End Class
