''' <summary>
''' The user types of a login that the formula builder tells apart, compared with the login's
''' numeric UserType; they take the numbers between UserBean's employee (2) and NRI (6) types.
''' </summary>
Public Enum ClsEnumUserTypes
    Broker = 3
    SuperGroup = 4
    Group = 5
End Enum
