' The mode and state values the tickets compare with an order's Mode and OrderEntryState. They
' follow CashOrderEntry.MODES (None 0, Add 1, Edit 2, Arbitrage 3) and ORDER_ENTRY_STATE
' (ValidationRequired 1, SendForConfirmation 2, OrderEntered 3).

Public Enum BuySellModes
    NEW_ORDER = 1
    MODIFY = 2
    ARBITRAGE_INTERNAL = 3
End Enum

Public Class OrderEntryBase
    Public Enum OrderMode
        Arbitrage = 3
    End Enum
End Class

Public Enum OrderMode
    Edit = 2
    Modify = 2
End Enum

' Enter acts while the order waits for validation, the Ctrl key when it waits for confirmation.
Public Enum OrderState
    Modify = 1
    Create = 2
End Enum

Public Enum Mode
    AddOrder = 1
    ModifyOrder = 2
    AddConstantOrder = 3
End Enum

Public Enum CopyMode
    Add = 1
    Modify = 2
    Copy = 3
End Enum

Public Enum enmSaveMode
    CreateOrder = 1
    CreateOrderWithoutConfirmation = 2
    CreateTradingPosition = 3
End Enum

Public Enum enmOrderEntryState
    Modification = 1
    Arbitrage = 2
    Confirmation = 3
End Enum

Public Enum OrderEntryStateConstants
    _FILL_ORDER = 1
    _SAVE_ORDER = 2
End Enum

Public Enum EMode
    Simulation = 1
    Update = 2
    OrderConversion = 3
End Enum

' Order type ids (Constants.General.ORDER_TYPE_RL_VALUE, ORDER_TYPE_SL_VALUE).
Public Enum OrderTypes
    Regular = 1
    SL = 3
End Enum

Public Enum enuMode
    ADD = 1
    MODIFY = 2
    MULTIORDADD = 3
End Enum

' The ticket's field slots, equal to DerivativesOrderEntry.FNOBuySellParameters.
Public Enum FuturesConstants
    Exchange = 2
    Symbol = 5
    Volume = 9
    Price = 10
    Triggerprice = 11
    GoodTillDate = 12
    BackofficeId = 17
    GoodTillCancel = 18
    ProClient = 20
    ParticipantCode = 21
    ClientBookType = 27
    ClientType = 28
    DisclosedVolume = 30
End Enum
