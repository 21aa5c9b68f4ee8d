''' <summary>
''' One item of a formula in postfix order: a number, a variable ("leg.Column") or an operator. The
''' Evaluator also hands back an Element per formula as its result, the value in DoubleValue.
''' </summary>
Public Class Element

    Public Enum ElementType
        Number
        Variable
        [Operator]
    End Enum

    Private menmType As ElementType
    Private mdblValue As Double
    Private mstrVariableName As String
    Private mstrOperator As String

    Public Sub New(ByVal pdblValue As Double)
        menmType = ElementType.Number
        mdblValue = pdblValue
    End Sub

    Public Sub New(ByVal penmType As ElementType, ByVal pstrText As String)
        menmType = penmType
        If penmType = ElementType.Variable Then
            mstrVariableName = pstrText
        Else
            mstrOperator = pstrText
        End If
    End Sub

    Public ReadOnly Property Type() As ElementType
        Get
            Return menmType
        End Get
    End Property

    Public ReadOnly Property DoubleValue() As Double
        Get
            Return mdblValue
        End Get
    End Property

    ''' <summary>
    ''' Nothing unless the element is a variable.
    ''' </summary>
    Public ReadOnly Property VariableName() As String
        Get
            Return mstrVariableName
        End Get
    End Property

    Public ReadOnly Property OperatorText() As String
        Get
            Return mstrOperator
        End Get
    End Property

End Class
