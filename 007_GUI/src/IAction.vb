''' <summary>
''' Contract for an action carrying a numeric id, name and function name.
''' </summary>
Public Interface IAction

    Property ActionId() As Long

    Property Name() As String

    Property FunctionName() As String

End Interface
