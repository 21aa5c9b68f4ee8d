''' <summary>
''' What an order screen needs in one object: the exchange/market/segment tables, the contract
''' master and the logged-in user. The front end holds one (gobjBusinessLogic).
''' </summary>
Public Class BusinessLogic

    Public ReadOnly Property EMS() As UtilitiesHelper.UtilityEMS
        Get
            Return UtilitiesHelper.UtilityEMS.GetInstance
        End Get
    End Property

    Public ReadOnly Property ScriptDetails() As UtilitiesHelper.UtilityScript
        Get
            Return UtilitiesHelper.UtilityScript.GetInstance
        End Get
    End Property

    Public ReadOnly Property LoginDetails() As UtilitiesHelper.UtilityLoginDetails
        Get
            Return UtilitiesHelper.UtilityLoginDetails.GETInstance
        End Get
    End Property

End Class
