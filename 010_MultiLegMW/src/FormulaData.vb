''' <summary>
''' What the formula builder hands its host on Save and SaveLocal.
''' </summary>
Public Class FormulaData
    Public Id As Integer
    Public BackOfficeId As String
    Public NoOfLegs As Integer
    Public FormulaName As String
    Public Formula As String
End Class
