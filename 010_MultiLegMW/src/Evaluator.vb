''' <summary>
''' The formula engine of the market watch. Each formula is parsed once into postfix elements
''' (numbers, variables "leg.Column", the operators + - * / and brackets, a leading - as negation);
''' Evaluate then computes every formula against a row's FormulaContext. A formula that can't be
''' parsed throws from New with the reason. A variable the context doesn't hold, or a blank value,
''' counts as 0, and a division by 0 gives 0, so a row whose prices have not arrived reads 0.
''' </summary>
Public Class Evaluator

    ''' <summary>
    ''' The token ToPostFix pushes for a leading minus, so negation stays apart from binary "-" in
    ''' Precedence and EvaluatePostFix; scanned words never become operators, so a variable can't
    ''' collide with it.
    ''' </summary>
    Private Const mstrNegate As String = "neg"
    ''' <summary>
    ''' One postfix list per formula, built once in New and walked again on every Evaluate call, so
    ''' a bad formula fails at construction and never during evaluation.
    ''' </summary>
    Private marrPostFix() As ArrayList

    Public Sub New(ByVal pstrFormulas() As String)
        ' An empty formula array gives an empty list, and Evaluate then returns an empty array.
        ReDim marrPostFix(0 To pstrFormulas.Length - 1)
        For lintIndex As Integer = 0 To pstrFormulas.Length - 1
            ' The first formula that fails to parse throws out of the constructor, so no evaluator
            ' is returned.
            marrPostFix(lintIndex) = ToPostFix(pstrFormulas(lintIndex))
        Next
    End Sub

    ''' <summary>
    ''' One list of Elements per formula, in the order the formulas were given.
    ''' </summary>
    Public ReadOnly Property PostFixElements() As ArrayList()
        Get
            ' The internal array itself is returned, so changing one of its lists changes what
            ' Evaluate computes.
            Return marrPostFix
        End Get
    End Property

    Public Function Evaluate(ByVal pobjContext As FormulaContext) As Element()
        ' Result index i belongs to formula index i.
        Dim larrResult(0 To marrPostFix.Length - 1) As Element
        For lintIndex As Integer = 0 To marrPostFix.Length - 1
            ' Each Double result is wrapped as a Number element.
            larrResult(lintIndex) = New Element(EvaluatePostFix(marrPostFix(lintIndex), pobjContext))
        Next
        Return larrResult
    End Function

    Private Shared Function EvaluatePostFix(ByVal plstElements As ArrayList, ByVal pobjContext As FormulaContext) As Double
        ' Operands are pushed; a binary operator pops the right operand first, so "5 3 -" gives
        ' 5-3=2, not -2.
        Dim lobjStack As New Stack(Of Double)
        For Each lobjElement As Element In plstElements
            Select Case lobjElement.Type
                Case Element.ElementType.Number
                    lobjStack.Push(lobjElement.DoubleValue)
                Case Element.ElementType.Variable
                    lobjStack.Push(VariableValue(lobjElement.VariableName, pobjContext))
                Case Else
                    If lobjElement.OperatorText = mstrNegate Then
                        ' Negation pops a single value.
                        lobjStack.Push(-lobjStack.Pop())
                    Else
                        Dim ldblRight As Double = lobjStack.Pop()
                        Dim ldblLeft As Double = lobjStack.Pop()
                        lobjStack.Push(Apply(lobjElement.OperatorText, ldblLeft, ldblRight))
                    End If
            End Select
        Next
        ' ToPostFix's operand/operator alternation checks leave exactly one value on the stack
        ' here.
        Return lobjStack.Pop()
    End Function

    Private Shared Function VariableValue(ByVal pstrName As String, ByVal pobjContext As FormulaContext) As Double
        ' With no context every variable reads 0.
        If pobjContext Is Nothing Then Return 0
        Dim lobjValue As Object = pobjContext.GetVarValue(pstrName)
        ' The context hands back the cell object; its number is the Value string.
        If TypeOf lobjValue Is MWData Then lobjValue = CType(lobjValue, MWData).Value
        ' A blank or non-numeric cell value, e.g. "" or "-", reads as 0.
        If lobjValue Is Nothing OrElse Not IsNumeric(lobjValue) Then Return 0
        Return CDbl(lobjValue)
    End Function

    Private Shared Function Apply(ByVal pstrOperator As String, ByVal pdblLeft As Double, ByVal pdblRight As Double) As Double
        Select Case pstrOperator
            Case "+"
                Return pdblLeft + pdblRight
            Case "-"
                Return pdblLeft - pdblRight
            Case "*"
                Return pdblLeft * pdblRight
            Case Else
                ' The Else branch is "/", the only other binary operator ToPostFix emits; 10/0
                ' gives 0 here rather than Infinity.
                If pdblRight = 0 Then Return 0
                Return pdblLeft / pdblRight
        End Select
    End Function

    Private Shared Function Precedence(ByVal pstrOperator As String) As Integer
        Select Case pstrOperator
            ' Negation binds tightest: "-a*b" becomes a neg b *.
            Case mstrNegate
                Return 3
            Case "*", "/"
                Return 2
            ' "+" and "-".
            Case Else
                Return 1
        End Select
    End Function

    ''' <summary>
    ''' Shunting-yard: "0.SellPrice-1.BuyPrice*2" gives 0.SellPrice 1.BuyPrice 2 * -.
    ''' </summary>
    Private Shared Function ToPostFix(ByVal pstrFormula As String) As ArrayList
        Dim llstOut As New ArrayList
        Dim lobjOperators As New Stack(Of String)
        ' True at the start, after an operator and after "("; set False after an operand, and ")"
        ' leaves it False.
        Dim lblnExpectOperand As Boolean = True
        Dim lintPos As Integer = 0
        ' A null, empty or whitespace-only formula is rejected.
        If pstrFormula Is Nothing OrElse pstrFormula.Trim = "" Then Throw New Exception("Formula is empty")

        Do While lintPos < pstrFormula.Length
            Dim lchr As Char = pstrFormula(lintPos)
            If Char.IsWhiteSpace(lchr) Then
                lintPos += 1
            ElseIf Char.IsLetterOrDigit(lchr) OrElse lchr = "."c OrElse lchr = "_"c Then
                If Not lblnExpectOperand Then Throw New Exception("Operator expected before " & pstrFormula.Substring(lintPos))
                Dim lintStart As Integer = lintPos
                Do While lintPos < pstrFormula.Length AndAlso (Char.IsLetterOrDigit(pstrFormula(lintPos)) OrElse pstrFormula(lintPos) = "."c OrElse pstrFormula(lintPos) = "_"c)
                    lintPos += 1
                Loop
                Dim lstrToken As String = pstrFormula.Substring(lintStart, lintPos - lintStart)
                Dim ldblNumber As Double
                ' The invariant culture reads "." as the decimal point on any locale; Float style
                ' also takes exponents, so "2e1" becomes 20.
                If Double.TryParse(lstrToken, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, ldblNumber) Then
                    llstOut.Add(New Element(ldblNumber))
                Else
                    ' A word that isn't a number is checked against the context only at evaluation
                    ' time.
                    llstOut.Add(New Element(Element.ElementType.Variable, lstrToken))
                End If
                lblnExpectOperand = False
            ElseIf lchr = "("c Then
                ' A bracket right after an operand, as in "2(", is rejected.
                If Not lblnExpectOperand Then Throw New Exception("Operator expected before (")
                lobjOperators.Push("(")
                lintPos += 1
            ElseIf lchr = ")"c Then
                If lblnExpectOperand Then Throw New Exception("Operand expected before )")
                ' Operators pop out until the matching "(", which is then discarded and never
                ' output.
                Do While lobjOperators.Count > 0 AndAlso lobjOperators.Peek() <> "("
                    llstOut.Add(New Element(Element.ElementType.Operator, lobjOperators.Pop()))
                Loop
                ' The stack emptied without meeting "(", so there is one ")" too many.
                If lobjOperators.Count = 0 Then Throw New Exception("Unmatched )")
                lobjOperators.Pop()
                lintPos += 1
            ElseIf "+-*/".IndexOf(lchr) >= 0 Then
                Dim lstrOperator As String = lchr
                ' A "-" where an operand is expected is negation; "+", "*" or "/" there fails, so
                ' "-5" parses and "+5" does not.
                If lblnExpectOperand Then
                    If lchr <> "-"c Then Throw New Exception("Operand expected before " & lchr)
                    ' Nothing is popped for negation, so "--a" gives a neg neg.
                    lstrOperator = mstrNegate
                Else
                    ' The >= makes equal-precedence operators left-associative: "8-3-2" gives 8 3
                    ' - 2 -, which is 3.
                    Do While lobjOperators.Count > 0 AndAlso lobjOperators.Peek() <> "(" AndAlso Precedence(lobjOperators.Peek()) >= Precedence(lstrOperator)
                        llstOut.Add(New Element(Element.ElementType.Operator, lobjOperators.Pop()))
                    Loop
                End If
                lobjOperators.Push(lstrOperator)
                lblnExpectOperand = True
                lintPos += 1
            Else
                ' Any other character, such as "%" or "^", stops parsing.
                Throw New Exception("Unknown character " & lchr & " in formula")
            End If
        Loop
        ' A trailing operator, as in "1+", is caught here.
        If lblnExpectOperand Then Throw New Exception("Formula ends without an operand")
        Do While lobjOperators.Count > 0
            ' A "(" still on the stack never met its ")".
            If lobjOperators.Peek() = "(" Then Throw New Exception("Unmatched (")
            llstOut.Add(New Element(Element.ElementType.Operator, lobjOperators.Pop()))
        Loop
        Return llstOut
    End Function

End Class
