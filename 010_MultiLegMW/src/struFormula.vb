''' <summary>
''' A saved formula offered to the formula builder by name; its text replaces "$name$" on save.
''' </summary>
Public Structure struFormula
    Public strFormulaName As String
    Public strFormula As String
End Structure
