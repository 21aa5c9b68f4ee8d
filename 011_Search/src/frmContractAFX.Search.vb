' Searches contracts by symbol, instrument, expiry, option type and token, lists the matches, and
' loads the full record of a chosen contract into the controls of tapAFXContract. A search starts
' from the Find button or from ShowContracts; both go through FillListView, which sends the
' criteria to a search servlet, inserts a header record into the reply and passes it to
' FillContractListBox. Choosing a row with the Get button, a double-click or Enter runs
' GetSelectedContractDetails. That method stores the row's id in mlngAFXContractId, FetchAllData
' reads the details into mobjRecordHelper, and FillConrolsWithValues copies them into the
' controls. Load must run first, because it sets mobjUtilityScrip and mobjGetDataForStock, which
' the search and detail calls use.
Imports Constants
Imports Infrastructure
Imports Infrastructure.Interfaces
Imports Infrastructure.Delegates
Imports RecordSplitter
Imports GUI
Imports DataForStocks
Imports Utilities.UtilitiesHelper
Imports CommonDialog
Imports InheritedList
Imports ExpiryDateControl
Imports Constants.General
Partial Public Class frmContractAFX
    Inherits cmpForm

#Region "Member Variables"

    ''' <summary>
    ''' Gives each search criterion its slot in the name and value arrays that FillListView builds;
    ''' SIZE comes after the last criterion, at 5.
    ''' </summary>
    Public Enum FetchParameters
        Symbol
        InstrumentType
        ExpiryDate
        OptionType
        ContractID
        SIZE
    End Enum

#End Region

#Region "Constants and Enumns"

#End Region

#Region "General Constants"

#End Region

#Region "Form Load"

    ''' <summary>
    ''' Gets the shared data and script helpers, then fills the expiry list and symbol choices for
    ''' the exchange and market pair used across the form. The detail controls and the Get button
    ''' stay disabled until a search fills the list.
    ''' </summary>
    Private Sub frmContractAFX_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        mobjGetDataForStock = GetDataForStocks.GetInstance

        mobjUtilityScrip = UtilityScript.GetInstance
        ' These expiry dates cover every symbol of the market; txtSymbol_LostFocus later replaces
        ' them with the dates for the typed symbol.
        ctlExpiryDate.ExpiryDates = mobjUtilityScrip.FetchScriptExpiryDates(EX_BSE_VALUE, MKT_ITP_VALUE)
        txtSymbol.Choices = mobjUtilityScrip.GetScriptSymbols(EX_BSE_VALUE, MKT_ITP_VALUE, "", "", False, False)

        btnGetSelectedContract.Enabled = False
        EnableDisableControls(tapAFXContract.Controls, False)
        ShowDockableMsgPnl(Me, pnlFindContract, "IIBXContracts Search", 3, pnlAllControls, dockmanger)

    End Sub

#End Region


#Region "Properties"

    ''' <summary>
    ''' Holds the contract id that FetchAllData fetches by; setting it alone starts no fetch.
    ''' </summary>
    Public Property Id() As Long
        Get
            Return mlngAFXContractId
        End Get
        Set(ByVal Value As Long)
            mlngAFXContractId = Value
        End Set
    End Property

#End Region

#Region "Functions & Subs"

    Private Sub InitializeComponentCustom()

        Call Utilities.UtilityKeyEvents.MapSpecialKeyPressEvent(Controls)

    End Sub

    ''' <summary>
    ''' Clears only the detail controls; the search fields and the list keep their contents, unlike
    ''' in ResetSearchPanel.
    ''' </summary>
    Private Sub ResetAllControls()
        Call ResetControls(tapAFXContract.Controls)
    End Sub

    ''' <summary>
    ''' Clears the detail controls and every search field, reloads the full symbol list, and shows
    ''' the docked contents again after ShowContracts hid them.
    ''' </summary>
    Public Sub ResetSearchPanel()

        Call ResetControls(tapAFXContract.Controls)
        txtSymbol.Text = ""
        txtSymbol.Choices = mobjUtilityScrip.GetScriptSymbols(EX_BSE_VALUE, MKT_ITP_VALUE, "", "", False, False)
        txtInstrumentName.Text = ""
        txtOptionType.Text = ""
        txtToken.Text = ""
        ctlExpiryDate.Text = ""
        dockmanger.ShowAllContents()
    End Sub

    ''' <summary>
    ''' Fetches one contract's full record by mlngAFXContractId into mobjRecordHelper and returns
    ''' True on success. An id of zero or below returns False with no server call. A thrown error or
    ''' a reply starting with "1" shows a message and returns False, and mobjRecordHelper keeps its
    ''' earlier record.
    ''' </summary>
    Private Function FetchAllData() As Boolean
        If mlngAFXContractId <= 0 Then Return False

        Me.Cursor = Cursors.WaitCursor

        Dim strResponse As String
        ' Only slot 0 is filled here; the other three slots stay Nothing.
        Dim arrParamNames(3) As String
        Dim arrParamValues(3) As String

        arrParamNames(0) = Constants.AFXContractBean.f_Id
        arrParamValues(0) = mlngAFXContractId

        Try
            strResponse = mobjGetDataForStock.GetDataFromServer(Constants.AFXContractBean.SERVLET_NAME_GET_AFX_CONTRACT_DETAILS, arrParamNames, arrParamValues, False, Nothing)
        Catch exp As Exception
            WriteLog("Error in frmContractAFX inside FetchAllData" + exp.Message)
            MyMessage.Show(exp.Message, "", Text, CustomDialogIcons.smiError)
            Return False
        Finally
            Me.Cursor = Cursors.Default
        End Try

        ' A leading "1" means the server reported an error, and the text after that character is
        ' shown as the message.
        If strResponse.Substring(0, 1) = "1" Then
            Me.Cursor = Cursors.Default
            MyMessage.Show(strResponse.Substring(1), "", Text, CustomDialogIcons.smiError)
            Return False
        End If

        mobjRecordHelper = New RecordHelper(strResponse)

        Me.Cursor = Cursors.Default
        Return True
    End Function

    ''' <summary>
    ''' Rebuilds the columns, then adds one ContractItem for each record from ROW_DATA_START up to
    ''' the last record, reading its fields by name. An exception is only logged, and any rows added
    ''' before it stay in the list.
    ''' </summary>
    Private Sub FillContractListBox(ByRef pobjRecordHelper As RecordSplitter.RecordHelper)
        lstContract.SuspendLayout()
        lstContract.Items.Clear()

        Try
            Call FillUserHeader()
            ' Records before ROW_DATA_START are not contract rows. With ROW_DATA_START records or
            ' fewer, only the columns are set and the list stays empty.
            If pobjRecordHelper.numberOfRecords > Constants.General.ROW_DATA_START Then
                For i As Integer = Constants.General.ROW_DATA_START To pobjRecordHelper.numberOfRecords - 1
                    Dim lngAFXContractId As String = pobjRecordHelper.getFieldByName(i, Constants.AFXContractBean.f_Id)
                    Dim lngToken As String = pobjRecordHelper.getFieldByName(i, Constants.AFXContractBean.f_Token)
                    Dim strInstrument As String = pobjRecordHelper.getFieldByName(i, Constants.AFXContractBean.f_InstrumentName)
                    Dim strContractCode As String = pobjRecordHelper.getFieldByName(i, Constants.AFXContractBean.f_ContractCode)
                    Dim strExpiryDate As String = pobjRecordHelper.getFieldByName(i, Constants.AFXContractBean.f_ExpiryDate)
                    Dim strStrickPrice As String = pobjRecordHelper.getFieldByName(i, Constants.AFXContractBean.f_StrikePrice)
                    Dim strOptionType As String = pobjRecordHelper.getFieldByName(i, Constants.AFXContractBean.f_OptionType)

                    ' The token is read second but is passed last to the ContractItem constructor.
                    lstContract.Items.Add(New ContractItem(lngAFXContractId, strContractCode, strInstrument, strExpiryDate, strStrickPrice, strOptionType, lngToken))
                Next
            End If
            lstContract.ResumeLayout()
        Catch exp As Exception
            WriteLog("Error in frmContractAFX inside FillContractListBox" + exp.Message)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub btnGetSelectedContract_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetSelectedContract.Click
        Call GetSelectedContractDetails()
    End Sub

    Private Sub btnFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFind.Click

        FillListView()

    End Sub

    Private Sub btnClearAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearAll.Click

        Call ResetAllControls()

    End Sub

    ''' <summary>
    ''' A width of 0 keeps the Id column out of view.
    ''' </summary>
    Private Sub FillUserHeader()
        lstContract.Columns.Clear()

        lstContract.Columns.Add("Id", 0, HorizontalAlignment.Left)
        lstContract.Columns.Add("Contract Code", 100, HorizontalAlignment.Left)
        lstContract.Columns.Add("Instrument", 120, HorizontalAlignment.Left)
        lstContract.Columns.Add("Expiry Date", 100, HorizontalAlignment.Right)
        lstContract.Columns.Add("Strike Price", 50, HorizontalAlignment.Right)
        lstContract.Columns.Add("Option Type", 50, HorizontalAlignment.Center)
        lstContract.Columns.Add("Token", 50, HorizontalAlignment.Left)
    End Sub

    ''' <summary>
    ''' A second click on the same column sorts with AltSort and resets mintSelectedCol to -1. For
    ''' example, clicking column 2 three times sorts normally, then with AltSort, then normally
    ''' again.
    ''' </summary>
    Private Sub lstContract_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lstContract.ColumnClick
        Dim lsc As New InheritedList.InheritedList.SortClass

        Try
            lsc.column = e.Column
            If mintSelectedCol = e.Column Then
                lsc.AltSort = True
                mintSelectedCol = -1
            Else
                mintSelectedCol = e.Column
            End If
            lstContract.ListViewItemSorter = lsc

        Catch exp As Exception
            WriteLog("Error in frmContractAFC inside lstContract_ColumnClick" + exp.Message)
        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Lets other code open the form on a contract: it fills the criteria, hides the docked
    ''' contents, runs the search, then selects and loads the first row. If nothing matches, it
    ''' clears the detail controls. A token of 0 leaves the token box empty, so an empty string is
    ''' sent instead of "0".
    ''' </summary>
    Public Sub ShowContracts(ByVal pstrSymbol As String, ByVal pstrInstrument As String, ByVal pstrExpiryDate As String, ByVal pstrOptionType As String, ByVal plngToken As Long)
        Try
            txtSymbol.Text = pstrSymbol
            txtInstrumentName.Text = pstrInstrument
            ctlExpiryDate.ExpiryDate = pstrExpiryDate
            txtOptionType.Text = pstrOptionType
            If plngToken = 0 Then
                txtToken.Text = ""
            Else
                txtToken.Text = plngToken
            End If

            dockmanger.HideAllContents()

            ' The list is cleared before the search, so if FillListView leaves early (empty symbol
            ' or a failed call), Count is 0 below and the detail controls are reset.
            lstContract.Items.Clear()
            FillListView()

            If lstContract.Items.Count > 0 Then
                lstContract.Items(0).Selected = True
                GetSelectedContractDetails()
            Else
                ResetAllControls()
            End If

        Catch exp As Exception
            WriteLog("Error in frmContractAFX inside ShowContracts" + exp.Message)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Needs a symbol; the other criteria may be empty and are then sent as empty strings. The
    ''' picked expiry is turned into the long form by GetLongExpiryDateForScript before it is sent.
    ''' </summary>
    Public Sub FillListView()

        ' The arrays have eight slots. The FetchParameters values 0 to 4 pick the filled slots,
        ' and slots 5 to 7 stay Nothing.
        Dim arrParamNames(7) As String
        Dim arrParamValues(7) As String
        Dim strResponse As String
        Dim strFinalString As String

        strResponse = ""
        Me.Cursor = Cursors.WaitCursor
        Try
            If txtSymbol.Text = "" Then
                MyMessage.Show("Please enter the Symbol", "", Text, CustomDialogIcons.smiExclamation)
                txtSymbol.Focus()
                Exit Sub
            End If


            arrParamNames(FetchParameters.Symbol) = SearchConstants.PARAMSYMBOL
            arrParamValues(FetchParameters.Symbol) = txtSymbol.Text

            arrParamNames(FetchParameters.InstrumentType) = SearchConstants.PARAMINSTRUMENTTYPE
            arrParamValues(FetchParameters.InstrumentType) = txtInstrumentName.Text

            arrParamNames(FetchParameters.ExpiryDate) = SearchConstants.PARAMEXPIRYDATE
            arrParamValues(FetchParameters.ExpiryDate) = mobjUtilityScrip.GetLongExpiryDateForScript(EX_BSE_VALUE, ctlExpiryDate.ExpiryDate, MKT_ITP_VALUE)

            arrParamNames(FetchParameters.OptionType) = SearchConstants.PARAMOPTIONTYPE
            arrParamValues(FetchParameters.OptionType) = txtOptionType.Text

            arrParamNames(FetchParameters.ContractID) = SearchConstants.PARAMCONTRACTID
            arrParamValues(FetchParameters.ContractID) = txtToken.Text

            Try
                strResponse = mobjGetDataForStock.GetDataFromServer(Constants.AFXContractBean.SERVLET_NAME_AFX_CONTRACTS_SEARCH, arrParamNames, arrParamValues, False, Nothing)
            Catch exp As Exception
                WriteLog("Error in frmContractAFX inside btnFind_Click" + exp.Message)
                lstContract.Items.Clear()
                MyMessage.Show(exp.Message, "", Text, CustomDialogIcons.smiError)
                Exit Sub
            Finally
                Me.Cursor = Cursors.Default
            End Try

            ' A leading "1" marks a server error, and "NULL" at positions 2 to 5 marks no match;
            ' both show the text from position 2. A server call that threw has already shown its
            ' error and left this Sub.
            If strResponse.Substring(0, 1) = "1" OrElse strResponse.Substring(2, 4).ToUpper = "NULL" Then
                lstContract.Items.Clear()
                MyMessage.Show(strResponse.Substring(2), "", Text, CustomDialogIcons.smiError)
            Else
                Dim objRecordHelper As RecordHelper
                ' The reply is read by field name, so a header record of seven names is added
                ' right after the text before the first "~". For example, "0~A|B" becomes
                ' "0~7|~BINXID|…|BINXOptionType~A|B".
                strFinalString = strResponse.Substring(0, strResponse.IndexOf("~")) + "~7|~BINXID|BINXToken|BINXInstrumentName|BINXContractCode|BINXExpiryDate|BINXStrikePrice|BINXOptionType" + strResponse.Substring(strResponse.IndexOf("~"))
                objRecordHelper = New RecordHelper(strFinalString)
                ' The Get button is enabled only once a search reply has been turned into list
                ' rows.
                btnGetSelectedContract.Enabled = True
                FillContractListBox(objRecordHelper)
            End If
        Catch exp As Exception
            WriteLog("Error in frmContractAFX inside btnFind_Click" + exp.Message)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Loads the first selected row's record into the detail controls and enables the tab. With no
    ''' row selected, it only shows a prompt. Errors from the fetch or the fill are shown to the
    ''' user and are not logged.
    ''' </summary>
    Public Sub GetSelectedContractDetails()
        Try
            If lstContract.SelectedItems.Count = 0 Then
                MyMessage.Show("Please select some contract first.", "", Text, CustomDialogIcons.smiExclamation)
                Exit Sub
            End If

            If lstContract.SelectedItems.Count > 0 Then
                tapAFXContract.Enabled = True
                ' The cast works because FillContractListBox adds every row as a ContractItem.
                Dim objContractItem As ContractItem = CType(lstContract.SelectedItems(0), ContractItem)
                mlngAFXContractId = objContractItem.Id
                If FetchAllData() Then
                    Call FillConrolsWithValues(tapAFXContract.Controls, Constants.General.ROW_DATA_START, Constants.General.ROW_COLUMN_NAME, mobjRecordHelper, Me)

                End If
            End If
        Catch exp As Exception
            Me.Cursor = Cursors.Default
            MyMessage.Show(exp.Message, "", Text, CustomDialogIcons.smiError)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub


    Private Sub frmContractAFX_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub


    Private Sub lstContract_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstContract.DoubleClick
        Call GetSelectedContractDetails()
    End Sub

    ''' <summary>
    ''' Enter acts through the Get button's click handler, so it gives the same result as a
    ''' double-click on a row.
    ''' </summary>
    Private Sub lstContract_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lstContract.KeyDown
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Enter Then
            btnGetSelectedContract.PerformClick()
        End If
    End Sub

    ''' <summary>
    ''' Loads the expiry dates for the typed symbol and instrument when the focus leaves the symbol
    ''' box. The Nothing check covers focus changes that happen before Load has set the helper.
    ''' </summary>
    Private Sub txtSymbol_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSymbol.LostFocus
        If Not mobjUtilityScrip Is Nothing Then
            ctlExpiryDate.ExpiryDates = mobjUtilityScrip.GetExpiryDates(EX_BSE_VALUE, MKT_ITP_VALUE, txtSymbol.Text, txtInstrumentName.Text, False, False)
        End If

    End Sub

#End Region

End Class
