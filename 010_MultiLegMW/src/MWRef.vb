Imports Constant.GridConstants

''' <summary>
''' One security of the market watch, keyed token^exchange^market: its line 61 fields as cells
''' (MWDataArray, by field position) and the rows that show it, with the leg each row shows it in
''' (Rows and LegIDs are parallel lists).
''' </summary>
Public Class MWRef
    Private Const mintBuyPrice As Integer = 16
    Private Const mintSellPrice As Integer = 19
    Private Const mintBuyQuantity As Integer = 15
    Private Const mintSellQuantity As Integer = 18

    Public MWDataArray() As MWData
    Public Rows As New ArrayList
    Public LegIDs As New ArrayList

    Public Sub New(ByVal parrFields() As String)
        ReDim MWDataArray(0 To parrFields.Length - 1)
        For lintField As Integer = 0 To parrFields.Length - 1
            MWDataArray(lintField) = New MWData(parrFields(lintField), If(IsNumeric(parrFields(lintField)), DataType.MON, DataType.STR))
        Next
    End Sub

    ''' <summary>
    ''' Writes a tick's fields into the cells in place (the grid holds the same objects). A cell's
    ''' state becomes Up or Down when its number rose or fell, NoChange otherwise; the state it had
    ''' goes to PreviousState. Returns True when any value changed.
    ''' </summary>
    Public Function setAttributes(ByVal parrFields() As String, ByRef pstrMessage As String) As Boolean
        Dim lblnChanged As Boolean = False
        If parrFields.Length > MWDataArray.Length Then ReDim Preserve MWDataArray(0 To parrFields.Length - 1)
        For lintField As Integer = 0 To parrFields.Length - 1
            Dim lobjData As MWData = MWDataArray(lintField)
            If lobjData Is Nothing Then
                lobjData = New MWData
                MWDataArray(lintField) = lobjData
            End If
            Dim lstrNew As String = parrFields(lintField)
            lobjData.PreviousState = lobjData.State
            If lstrNew <> lobjData.Value Then
                If IsNumeric(lstrNew) AndAlso IsNumeric(lobjData.Value) Then
                    lobjData.State = If(CDbl(lstrNew) > CDbl(lobjData.Value), CellState.Up, If(CDbl(lstrNew) < CDbl(lobjData.Value), CellState.Down, CellState.NoChange))
                Else
                    lobjData.State = CellState.NoChange
                End If
                lobjData.Value = lstrNew
                lblnChanged = True
            Else
                lobjData.State = CellState.NoChange
            End If
        Next
        Return lblnChanged
    End Function

    ''' <summary>
    ''' The price a buy order would meet, the best sell price; for a sell, the best buy price.
    ''' </summary>
    Public Function getPrice(ByVal pblnIsBuy As Boolean) As Double
        Return FieldValue(If(pblnIsBuy, mintSellPrice, mintBuyPrice))
    End Function

    Public Function getQuantity(ByVal pblnIsBuy As Boolean) As Integer
        Return CInt(FieldValue(If(pblnIsBuy, mintSellQuantity, mintBuyQuantity)))
    End Function

    Private Function FieldValue(ByVal pintField As Integer) As Double
        If MWDataArray Is Nothing OrElse pintField >= MWDataArray.Length OrElse MWDataArray(pintField) Is Nothing Then Return 0
        If Not IsNumeric(MWDataArray(pintField).Value) Then Return 0
        Return CDbl(MWDataArray(pintField).Value)
    End Function
End Class
