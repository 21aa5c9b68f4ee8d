Partial Public Class ContractSelector
    ''' <summary>The contract master shared by the selectors and the screens that fill lists from it.</summary>
    Public Shared mobjUtilityScip As Utilities.UtilitiesHelper.UtilityScript = Utilities.UtilitiesHelper.UtilityScript.GetInstance
End Class
