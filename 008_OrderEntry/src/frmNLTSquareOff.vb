' Dialog for entering a square-off quantity, price and broker ID, prefilled with the absolute
' carried-forward quantity and the price rounded to a whole number. Send validates the fields and
' stores them in an NLTSquareoffDetail, while Cancel clears it. Every close raises NLTDetail with
' the stored detail, which is Nothing unless Send passed validation.
Imports GUI
Imports Utilities

Public Class frmNLTSquareOff
    Inherits cmpForm


    Public Delegate Sub NLTDetailEventHandler(ByVal pobjNLTDetail As NLTSquareoffDetail)
    Public Event NLTDetail As NLTDetailEventHandler

    Private mintMaxQty As Integer
    Private mdecPrice As Integer

    Private mobjNLTDetail As NLTSquareoffDetail

    Public Sub New(ByVal pintCFQty As Integer, ByVal pdecPrice As Decimal)

        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        mintMaxQty = Math.Abs(pintCFQty)
        txtQty.Text = mintMaxQty
        ' Convert.ToInt32 rounds halves to even, so 100.5 becomes 100 and 101.5 becomes 102.
        mdecPrice = Convert.ToInt32(pdecPrice)
        txtPrice.Text = mdecPrice
    End Sub

    Private Sub frmNLTSquareOff_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AddHandler txtQty.KeyPress, AddressOf UtilityKeyEvents.TextBox_Numeric_KeyPress
        AddHandler txtPrice.KeyPress, AddressOf UtilityKeyEvents.TextBox_Numeric_KeyPress
    End Sub

    Private Sub btnSend_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSend.Click
        Dim lstrError As String = ""
        ' The ElseIf chain reports only the first failing check.
        If String.IsNullOrEmpty(txtQty.Text) Then
            lstrError = "Quantity can not be left blank! Please enter Quantity"
        ElseIf String.IsNullOrEmpty(txtPrice.Text) Then
            lstrError = "Price can not be left blank! Please enter Price"
        ElseIf String.IsNullOrEmpty(txtBrokerId.Text) Then
            lstrError = "Broker ID can not be left blank! Please enter Broker ID"
        ElseIf txtQty.Text > mintMaxQty Then
            lstrError = "Please Select a Quantity Smaller or equal to " & mintMaxQty
        ElseIf txtQty.Text = 0 Then
            lstrError = "Please Select a Quantity Greater then 0"
        End If

        If Not String.IsNullOrEmpty(lstrError) Then
            CommonDialog.MyMessage.Show(lstrError, gstrMyTitle, Me.Text, CommonDialog.CustomDialogIcons.Exclamation)
            Exit Sub
        End If

        mobjNLTDetail = New NLTSquareoffDetail
        mobjNLTDetail.SelectedQty = txtQty.Text.Trim : mobjNLTDetail.Price = txtPrice.Text.Trim : mobjNLTDetail.BrokerId = txtBrokerId.Text.Trim
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        mobjNLTDetail = Nothing : Me.Close()
    End Sub

    Private Sub frmNLTSquareOff_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Listeners can tell a cancel from a send because the detail is Nothing on cancel.
        RaiseEvent NLTDetail(mobjNLTDetail)
    End Sub
End Class

Public Class NLTSquareoffDetail
    Public Property SelectedQty As Integer
    Public Property Price As Decimal
    Public Property BrokerId As String
End Class
