''' <summary>
''' The market watch's formula builder: "Add Formula" on the grid's menu opens it for a new formula,
''' "Edit Formula" for the formula of the selected column, offering the watch's formula columns by
''' name; a formula saved on the server comes back as a column when the watch is loaded again.
''' </summary>
Partial Public Class frmMultiLegMW

    Private WithEvents mfrmFormulaBuilder As frmFormulaBuilder

    Private Sub frmMultiLegMW_LoadFormula(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        mctlMarketWatch.ContextMenuStrip.Items.Add("Add &Formula", Nothing, Sub() OpenFormulaBuilder())
        mctlMarketWatch.ContextMenuStrip.Items.Add("&Edit Formula", Nothing, Sub() EditFormula())
    End Sub

    ''' <summary>
    ''' With a formula column the builder loads that formula from the server (pre-edit), shows the
    ''' column's name and formula and saves it as an edit.
    ''' </summary>
    Public Function OpenFormulaBuilder(Optional ByVal pobjColumn As MWColumn = Nothing) As frmFormulaBuilder
        mfrmFormulaBuilder = New frmFormulaBuilder()
        If pobjColumn IsNot Nothing Then
            mfrmFormulaBuilder.FormulaID = CInt(pobjColumn.ID)
            mfrmFormulaBuilder.FormulaName = pobjColumn.Name
            mfrmFormulaBuilder.Formula = pobjColumn.FormulaText
        End If
        If mobjHelper IsNot Nothing Then
            For Each lobjColumn As MWColumn In mobjHelper.MW_Formula_Columns
                mfrmFormulaBuilder.FormulaColl(lobjColumn.Name) = New struFormula With {.strFormulaName = lobjColumn.Name, .strFormula = lobjColumn.FormulaText}
            Next
        End If
        mfrmFormulaBuilder.MdiParent = MdiParent
        mfrmFormulaBuilder.Show()
        Return mfrmFormulaBuilder
    End Function

    Public Function EditFormula() As frmFormulaBuilder
        If mctlMarketWatch.CurCol < 0 OrElse mctlMarketWatch.CurCol >= mctlMarketWatch.MaxCol Then Return Nothing
        Dim lobjColumn As MWColumn = mctlMarketWatch.MW_Columns_Array(mctlMarketWatch.CurCol)
        If lobjColumn.FormulaText.Trim = "" Then Return Nothing
        Return OpenFormulaBuilder(lobjColumn)
    End Function

    Private Sub mfrmFormulaBuilder_Save(ByVal lobjFormulaData As FormulaData) Handles mfrmFormulaBuilder.Save
        LoadMarketWatch()
    End Sub

End Class
