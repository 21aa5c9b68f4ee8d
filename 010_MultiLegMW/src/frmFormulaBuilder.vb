' Provides a dialog for composing a formula from leg-qualified columns, operators and references
' to other named formulas, then validating it and either sending it to a server or handing it to
' the owner for local storage. The load handler fills the pickers and, for an existing server
' formula, fetches its stored values first. The save handler expands "$name$" references into
' their bracketed formulas, runs the expanded text through the validator, and reports the highest
' leg index seen. The result then goes out through the Save or SaveLocal event. Closing raises
' Cancel and detaches from the user search form.
Imports GUI
Imports CommonDialog
Imports System.Web
Imports Search
Imports Utilities
Imports System.ComponentModel

Public Class frmFormulaBuilder : Inherits cmpForm

#Region " Variable Declaration "

    ''' <summary>
    ''' Highest leg index offered in the leg picker; the load loop adds 0 through this value
    ''' inclusive, so 10 entries.
    ''' </summary>
    Private mintLegs As Integer = 9
    Private mobjGetDataForStocks As DataForStocks.GetDataForStocks
    ''' <summary>
    ''' A value of -1 marks a new formula: it selects the add URL rather than the edit URL, skips
    ''' the pre-edit fetch, and enables the name-uniqueness check on local saves.
    ''' </summary>
    Private mIntFormulaID As Integer = -1
    Private mstrFormulaName As String
    Private mstrFormula As String
    ''' <summary>
    ''' Set by ValidateFormula to the highest leg index found in the formula, so it must be reset to
    ''' 0 before each validation.
    ''' </summary>
    Private mintNoOfLegs As Integer
    Private mintRowState As Integer
    Private mstrBackOfficeId As String
    Private mobjUtilityLoginDetails As UtilitiesHelper.UtilityLoginDetails
    Private mobjFrmUserSearch As frmUserSearch
    Private mblnLoadFromLocal As Boolean
    ''' <summary>
    ''' List of FormulaData entries; used only on local saves to reject a new formula whose trimmed
    ''' name matches an existing one, ignoring case.
    ''' </summary>
    Private mobjFormulaColl As ArrayList
    Public Shared mblnIS_Use As Boolean
#End Region

#Region " Public Structure And Classes "

    ''' <summary>
    ''' One picker entry: Name is the token written into the formula, and text is what the combo
    ''' shows because DisplayMember is set to "text".
    ''' </summary>
    Public Structure Column
        Private mPositionInBC As Integer
        Private mName As String
        Private mDisplay As String
        Public Sub New(ByVal pPositionInBroadCast As Integer, ByVal pName As String, ByVal pDisplay As String)
            mPositionInBC = pPositionInBroadCast
            mName = pName
            mDisplay = pDisplay
        End Sub
        Public ReadOnly Property text() As String
            Get
                Return mDisplay
            End Get
        End Property
        Public ReadOnly Property Name() As String
            Get
                Return mName
            End Get
        End Property
        Public ReadOnly Property PositionInBC() As Integer
            Get
                Return mPositionInBC
            End Get
        End Property
    End Structure

#End Region

#Region "Public Class ListColoumn"

    Partial Public Class ListColoumn
        Private Shared mColumns() As Column
    End Class

#End Region

#Region "Private Class ListOpretar"

    Partial Private Class ListOpretar
        Private Shared mOpretar() As Column
        Private Sub New()
        End Sub
    End Class

#End Region

#Region " Events Posted "

    Public Event SaveLocal(ByVal lobjFormulaData As FormulaData)
    Public Event Save(ByVal lobjFormulaData As FormulaData)
    Public Event Cancel()

#End Region

#Region " Public Properties"

    Public Property FormulaID() As Integer
        Get
            Return mIntFormulaID
        End Get
        Set(ByVal value As Integer)
            mIntFormulaID = value
        End Set
    End Property
    Public Property FormulaName() As String
        Get
            Return mstrFormulaName
        End Get
        Set(ByVal Value As String)
            mstrFormulaName = Value
        End Set
    End Property
    Public Property Formula() As String
        Get
            Return mstrFormula
        End Get
        Set(ByVal Value As String)
            mstrFormula = Value
        End Set
    End Property
    Public Property NoOfLegs() As Integer
        Get
            Return mintNoOfLegs
        End Get
        Set(ByVal Value As Integer)
            mintNoOfLegs = Value
        End Set
    End Property
    Public Property RowState() As Integer
        Get
            Return mintRowState
        End Get
        Set(ByVal Value As Integer)
            mintRowState = Value
        End Set
    End Property
    Public Property LoadFromLocal() As Boolean
        Get
            Return mblnLoadFromLocal
        End Get
        Set(ByVal value As Boolean)
            mblnLoadFromLocal = value
        End Set
    End Property
    Public Property BackOfficeId() As String
        Get

            Return mstrBackOfficeId

        End Get
        Set(ByVal value As String)

            mstrBackOfficeId = value

        End Set
    End Property
    Public WriteOnly Property FormulaCollection() As ArrayList
        Set(ByVal value As ArrayList)
            'This collection is used when panel is loaded from local. 
            mobjFormulaColl = value
        End Set
    End Property

    ''' <summary>
    ''' Named formulas that the current formula may reference; their names fill the formula-name
    ''' picker, and save replaces each "$name$" with its bracketed formula text.
    ''' </summary>
    Public dctFormulaColl As New Dictionary(Of String, struFormula)

    Public Property FormulaColl() As Dictionary(Of String, struFormula)
        Get
            Return dctFormulaColl
        End Get
        Set(ByVal value As Dictionary(Of String, struFormula))
            dctFormulaColl = value
        End Set
    End Property

#End Region

#Region " Constructor "

    Public Sub New()

        MyBase.New()
        InitializeComponent()

    End Sub

#End Region

#Region " Form Level Events "

    ''' <summary>
    ''' Shared singletons must be fetched before the pre-edit call and PopulateControlWithValues,
    ''' because both of them use the data service or the login details.
    ''' </summary>
    Private Sub frmFormulaBuilder_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        mobjGetDataForStocks = DataForStocks.GetDataForStocks.GetInstance()
        mobjUtilityLoginDetails = UtilitiesHelper.UtilityLoginDetails.GETInstance
        BackOffice1.LoginDetails = mobjUtilityLoginDetails

        For intLeg As Integer = 0 To mintLegs
            cboLegs.Items.Add(intLeg)
        Next

        ' Only an existing server formula is fetched again; if that fetch fails, the form closes
        ' before any of the other pickers are filled.
        If FormulaID <> -1 Then
            If mblnLoadFromLocal = False Then
                If Not CallPreEdit() Then
                    Me.Close()
                    Exit Sub
                End If
            End If
        End If
        cboOperator.DisplayMember = "text"
        For intIndex As Int16 = 0 To frmFormulaBuilder.ListOpretar.listOpretar.Length - 1
            cboOperator.Items.Add(frmFormulaBuilder.ListOpretar.listOpretar(intIndex))
        Next


        cboColoumns.DisplayMember = "text"

        For intIndex As Int16 = 0 To frmFormulaBuilder.ListColoumn.listColumn.Length - 1
            cboColoumns.Items.Add(frmFormulaBuilder.ListColoumn.listColumn(intIndex))
        Next


        cboFormulaName.DisplayMember = "text"

        If dctFormulaColl IsNot Nothing Then
            For Each value As KeyValuePair(Of String, struFormula) In dctFormulaColl
                cboFormulaName.Items.Add(value.Value.strFormulaName)
            Next
        End If
        ' Runs after CallPreEdit, so for an existing formula the text boxes and leg selection end
        ' up holding this form's property values.
        PopulateControlWithValues()

        If mobjFrmUserSearch Is Nothing Then
            mobjFrmUserSearch = New frmUserSearch
        End If

        ' For a new formula, brokers get the user search button so they can pick whose back-office
        ' id to use, while group and super-group users may type a name. Every other case locks the
        ' back-office control and the name.
        If mIntFormulaID = -1 AndAlso mobjUtilityLoginDetails.UserType = ClsEnumUserTypes.Broker Then
            btnUserSearch.Visible = True
        ElseIf mIntFormulaID = -1 AndAlso (mobjUtilityLoginDetails.UserType = ClsEnumUserTypes.SuperGroup OrElse mobjUtilityLoginDetails.UserType = ClsEnumUserTypes.Group) Then
            'if super group or group and adding a new formula then let them select from a user or put their own Id
            txtFormulaName.Enabled = True
            btnUserSearch.Visible = False
        Else
            btnUserSearch.Visible = False
            Me.BackOffice1.Enabled = False
            Me.txtFormulaName.Enabled = False
        End If
        ' Attached on each load and detached in the Closing handler, so the search form calls back
        ' only while this form is open.
        AddHandler mobjFrmUserSearch.SelectionFinished, AddressOf Me.ReceiveSelectedUser

    End Sub

#End Region

#Region " Form Methods "

    ''' <summary>
    ''' Resets the controls to blank defaults for a new formula (id -1) and the user's own
    ''' back-office id; otherwise it copies in the stored name, formula, leg count and back-office
    ''' id.
    ''' </summary>
    Private Sub PopulateControlWithValues()

        If mIntFormulaID = -1 Then
            txtFormula.Text = ""
            Me.txtFormulaName.Text = ""
            cboOperator.SelectedIndex = 0
            cboColoumns.SelectedIndex = 0
            cboLegs.SelectedIndex = 0
            Me.BackOffice1.SetTxtBackOfficeId = mobjUtilityLoginDetails.UserBackOfficeId
        Else
            txtFormula.Text = mstrFormula
            Me.txtFormulaName.Text = mstrFormulaName
            cboLegs.SelectedIndex = mintNoOfLegs
            Me.BackOffice1.SetTxtBackOfficeId = mstrBackOfficeId
        End If

    End Sub

#End Region

#Region " Control Events "

    ''' <summary>
    ''' Appends a "leg.column" token; for example, leg 2 with a column named Close appends
    ''' "2.Close". This is the form that ValidateFormula later requires.
    ''' </summary>
    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddCol.Click
        Dim objColumn As Column = DirectCast(cboColoumns.SelectedItem, Column)
        Dim StrNewText As String
        StrNewText = cboLegs.Text & "." & objColumn.Name
        txtFormula.Text = txtFormula.Text & StrNewText
    End Sub

    Private Sub btnAddOperator_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddOperator.Click

        txtFormula.Text = txtFormula.Text & cboOperator.Text

    End Sub

    ''' <summary>
    ''' Wraps the chosen formula name in "$" markers. Typed "$" characters are blocked in the
    ''' KeyPress handler, so references can enter the text only through this button.
    ''' </summary>
    Private Sub btnAddFormulaName_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddFormulaName.Click
        If cboFormulaName.SelectedItem IsNot Nothing AndAlso cboFormulaName.SelectedItem.ToString.Length > 0 Then
            txtFormula.Text = txtFormula.Text & "$" & DirectCast(cboFormulaName.SelectedItem.ToString, String) & "$"
        End If
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click

        If txtFormulaName.Text.Trim = "" Then
            MyMessage.Show("Please insert Formula Name", , Me.MyText, CustomDialogIcons.cdiExclamation)
            Exit Sub
        End If

        ' Reset so that ValidateFormula's running maximum starts fresh for this save.
        mintNoOfLegs = 0

        Dim lstrFormula As String = txtFormula.Text

        ' Expands references before validation. For example, with a stored formula Spread =
        ' "1.Close-2.Close", the text "$Spread$*2" becomes "(1.Close-2.Close)*2".
        If dctFormulaColl IsNot Nothing Then
            For Each varVariable As KeyValuePair(Of String, struFormula) In dctFormulaColl
                If lstrFormula.Contains("$" & varVariable.Value.strFormulaName & "$") Then
                    lstrFormula = lstrFormula.Replace("$" & varVariable.Value.strFormulaName & "$", "(" & varVariable.Value.strFormula & ")")
                End If
            Next
        End If

        If ValidateFormula(lstrFormula) Then
            Try
                Dim objFormulaData As New FormulaData
                objFormulaData.Id = mIntFormulaID
                objFormulaData.BackOfficeId = Me.BackOffice1.SubUserBackOfficeId
                ' The leg index is zero-based, so a formula whose highest leg is 2 is stored with
                ' 3 legs.
                objFormulaData.NoOfLegs = mintNoOfLegs + 1
                objFormulaData.FormulaName = Me.txtFormulaName.Text
                ' The unexpanded text, with its "$" references intact, is what gets stored and
                ' sent as the third field; the expanded text is used only for the formula
                ' parameter.
                objFormulaData.Formula = Me.txtFormula.Text

                If mblnLoadFromLocal = False Then
                    Dim strResult As String
                    ' Slots 0 through 9 exist, but only some are filled: 0 to 3 and 6 always, and
                    ' 4 and 5 only on edit. The rest stay Nothing.
                    Const cintParam As Int16 = 9
                    Dim aryTags(cintParam) As String
                    Dim aryValues(cintParam) As String
                    aryTags(0) = Constants.UserConstants.PARAMUSERBACKOFFICEID
                    aryValues(0) = Me.BackOffice1.SubUserBackOfficeId
                    aryTags(1) = Constants.Formula.f_Name
                    aryValues(1) = Me.txtFormulaName.Text
                    aryTags(6) = Constants.Formula.f_Field3

                    ' Both formula texts are URL-encoded because they can contain operator
                    ' characters such as "+" and "&".
                    aryValues(6) = HttpUtility.UrlEncode(Me.txtFormula.Text)


                    aryTags(2) = Constants.Formula.f_FormuLa
                    aryValues(2) = HttpUtility.UrlEncode(lstrFormula)
                    aryTags(3) = Constants.Formula.f_NoofleGs
                    aryValues(3) = mintNoOfLegs + 1
                    Dim strURL As String
                    If mIntFormulaID = -1 Then
                        strURL = Constants.UserConstants.URL_ADD_Formula
                    Else
                        strURL = Constants.UserConstants.URL_EDIT_FORMULA
                        aryTags(4) = Constants.Formula.f_RowState
                        aryValues(4) = mintRowState
                        aryTags(5) = Constants.Formula.f_Id
                        aryValues(5) = mIntFormulaID
                    End If
                    strResult = mobjGetDataForStocks.GetDataFromServer(strURL, aryTags, aryValues, False, Nothing)

                    ' Field (0,0) of the reply holds an error code, and any value above 0 means
                    ' failure, with field (0,1) giving the message. Conversion errors fall to the
                    ' Catch, which closes the form.
                    Dim objParsed As RecordSplitter.RecordHelper = New RecordSplitter.RecordHelper(strResult)
                    Dim intError As Int16 = Convert.ToInt16(objParsed.getField(0, 0))

                    If intError > 0 Then
                        MyMessage.Show(objParsed.getField(0, 1), , Me.MyText, CustomDialogIcons.cdiExclamation)
                        Exit Sub
                    Else
                        RaiseEvent Save(objFormulaData)
                        ' Closes through the button, which also raises Cancel from the Closing
                        ' handler after Save.
                        btnClose.PerformClick()
                    End If


                Else

                    ' The duplicate check applies only to new formulas, so an edit may keep its
                    ' own name. Unlike the server path, the form stays open after SaveLocal.
                    If mIntFormulaID = -1 Then
                        For intIndex As Int32 = 0 To mobjFormulaColl.Count - 1
                            If CType(mobjFormulaColl(intIndex), FormulaData).FormulaName.Trim.ToUpper = txtFormulaName.Text.Trim.ToUpper Then
                                MyMessage.Show("Formula Name Already Exists.", , MyText, CustomDialogIcons.cdiInformation)
                                Exit Sub
                            End If
                        Next
                    End If
                    RaiseEvent SaveLocal(objFormulaData)


                End If

            Catch ex As Exception
                ' Any exception during a save is reported and then the form is closed.
                MyMessage.Show("Error : " & ex.Message & " occured while saving formula", , Me.MyText, CustomDialogIcons.cdiExclamation)
                Me.Close()
            End Try

        Else
            MyMessage.Show("Error while saving formula.", , MyText, CustomDialogIcons.cdiExclamation)
        End If
    End Sub

    ''' <summary>
    ''' Fetches the stored formula by id before editing. The reply has the error code and message in
    ''' record 0 and the data in record 1.
    ''' </summary>
    Private Function CallPreEdit() As Boolean

        ' The function returns True only when no exception occurs and the server reports no error.
        ' When the server reports an error the form is hidden and False is returned.
        CallPreEdit = False

        Try

            Dim strResult As String
            Const cintParam As Int16 = 4
            Dim aryTags(cintParam) As String
            Dim aryValues(cintParam) As String
            aryTags(0) = Constants.Formula.f_Id
            aryValues(0) = mIntFormulaID
            strResult = mobjGetDataForStocks.GetDataFromServer(Constants.UserConstants.URL_PRE_EDIT_Formula, aryTags, aryValues, False, Nothing)
            Dim lsarePaser As RecordSplitter.RecordHelper = New RecordSplitter.RecordHelper(strResult)
            Dim lintError As Int16 = Convert.ToInt16(lsarePaser.getField(0, 0))

            If lintError > 0 Then
                MyMessage.Show(lsarePaser.getField(0, 1), , Me.MyText, CustomDialogIcons.cdiExclamation)
                Me.Hide()
                Return False
            Else

                ' Record 1 fields read here: 0 id, 2 name, 3 formula text, 4 highest leg index, 13
                ' row state and 14 back-office id.
                Dim strRecord() As String = lsarePaser.getRecord(1)
                txtFormula.Text = strRecord(3)
                txtFormulaName.Text = strRecord(2)
                ' The leg picker is rebuilt to run from 0 to the stored highest leg index, so it
                ' replaces the 0-to-9 list added earlier.
                cboLegs.Items.Clear()
                For intIndex As Integer = 0 To CInt(strRecord(4))
                    cboLegs.Items.Add(intIndex)
                Next
                mintRowState = Convert.ToInt16(strRecord(13))
                mIntFormulaID = Convert.ToInt32(strRecord(0))
                Me.BackOffice1.SetTxtBackOfficeId = strRecord(14)
            End If
            Return True
        Catch ex As Exception
            MyMessage.Show("Error : " & ex.Message & " occured trying to get list of Formulas", , Me.MyText, CustomDialogIcons.cdiExclamation)
            CallPreEdit = False
        End Try
        Return CallPreEdit

    End Function

    ''' <summary>
    ''' Parses the formula with Evaluator and checks every element that carries a variable name.
    ''' Each one must be "leg.column" with exactly one dot, a numeric leg, and a column matching a
    ''' Name in the column picker. Any failure is shown as a message and returns False. As a side
    ''' effect it raises mintNoOfLegs to the largest leg seen.
    ''' </summary>
    Private Function ValidateFormula(Optional ByVal pstrFormula As String = Nothing) As Boolean

        ' A one-element array, because Evaluator takes an array of formula strings.
        Dim strFormula(0) As String
        If pstrFormula Is Nothing Then
            strFormula(0) = txtFormula.Text
        Else
            strFormula(0) = pstrFormula
        End If
        Try

            Dim lobjFormula1 As Evaluator = New Evaluator(strFormula)
            Dim p() As Element = Nothing
            Dim length As Integer = 0
            Dim aryPostFix() As ArrayList = lobjFormula1.PostFixElements


            ' Collects the postfix elements into a flat array p, growing it with ReDim Preserve.
            For i As Integer = 0 To aryPostFix.Length - 1

                If Not IsNothing(p) Then
                    length = p.Length + (aryPostFix(i).Count - 1)
                Else
                    length = aryPostFix(i).Count - 1
                End If
                ReDim Preserve p(length)
                For PostfixIndex As Integer = 0 To aryPostFix(0).Count - 1
                    p(PostfixIndex) = aryPostFix(0)(PostfixIndex)

                Next
            Next

            For Curentpostion As Integer = 0 To p.Length - 1
                If Not IsNothing(p(Curentpostion).VariableName) Then

                    Dim Variable As String = p(Curentpostion).VariableName
                    Dim arrVariable() As String = Split(Variable, ".")
                    Dim blr As Boolean = False
                    ' UBound 1 means exactly two parts. "Close" alone or "1.2.Close" goes to the
                    ' "Leg is not specified" branch.
                    If UBound(arrVariable) = 1 Then

                        'Finding No of Leg in Formula
                        If mintNoOfLegs < CDbl(arrVariable(0)) Then
                            ' Running maximum; for example, "1.Close+3.Open" leaves mintNoOfLegs
                            ' at 3 if it started at 0. A non-numeric leg makes CDbl throw, and the
                            ' Catch below turns that into False.
                            mintNoOfLegs = CInt(arrVariable(0))
                        End If
                        'END

                        For i As Integer = 0 To cboColoumns.Items.Count - 1
                            ' Column names are checked against the picker's items, so the column
                            ' picker must be filled before any save.
                            Dim Col As Column = CType(cboColoumns.Items(i), Column)
                            If Col.Name.ToString.Trim = arrVariable(1).ToString.Trim Then
                                blr = True
                                Exit For
                            End If

                        Next
                        If blr = False Then
                            Throw New Exception("Column is not Proper " & arrVariable(1))
                        Else
                            blr = False
                        End If
                    Else
                        Throw New Exception("Leg is not specified in Column " & Variable)
                    End If
                End If

            Next

        Catch ex As Exception
            MyMessage.Show(ex.Message, , Me.MyText, CustomDialogIcons.cdiExclamation)
            ValidateFormula = False
            Exit Function
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Lets the owner hide the user search button even when the load handler would show it.
    ''' </summary>
    Public Sub HideUserSelection()
        btnUserSearch.Visible = False
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click

        Me.Close()

    End Sub

    ''' <summary>
    ''' The same search form instance is reused, cleared and limited to one selection each time it
    ''' is opened.
    ''' </summary>
    Private Sub btnUserSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUserSearch.Click
        mobjFrmUserSearch.MultiSelect = False
        mobjFrmUserSearch.Clear()
        mobjFrmUserSearch.MdiParent = Me.MdiParent
        mobjFrmUserSearch.Show()
    End Sub

    ''' <summary>
    ''' Takes the first selected user (Collection is 1-based) and copies its back-office id and user
    ''' id into the back-office control.
    ''' </summary>
    Private Sub ReceiveSelectedUser(ByVal sender As Object, ByVal e As UserSearchEventArgs)
        Try
            If e IsNot Nothing AndAlso e.Users IsNot Nothing Then
                Dim objUsers As Collection = e.Users
                If objUsers.Count > 0 Then
                    Dim objUser As SearchedUser = CType(objUsers.Item(1), SearchedUser)
                    Me.BackOffice1.SetTxtBackOfficeId() = objUser.BackOfficeId
                    Me.BackOffice1.UserId = objUser.Id
                End If
            End If
        Catch ex As Exception
            MyMessage.Show(ex.Message, , Me.Text, CustomDialogIcons.cdiExclamation)
        Finally
            ' The Finally hides the search form whether or not the copy succeeded; the call is
            ' late-bound because sender is typed as Object.
            If sender IsNot Nothing Then
                sender.Hide()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Raises Cancel on every close, including the one that follows a successful server save.
    ''' </summary>
    Private Sub frmFormulaBuilder_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        RaiseEvent Cancel()
        If mobjFrmUserSearch IsNot Nothing Then
            RemoveHandler mobjFrmUserSearch.SelectionFinished, AddressOf Me.ReceiveSelectedUser
        End If
    End Sub


    Private Sub txtFormula_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txtFormula.KeyDown
        If e.KeyCode = Keys.D4 Then
            e.Handled = False
        End If
    End Sub

    ''' <summary>
    ''' Rejects typed "$" so that the reference markers used by save expansion are only ever
    ''' produced by the formula-name button.
    ''' </summary>
    Private Sub txtFormula_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtFormula.KeyPress
        If e.KeyChar = "$" Then
            e.Handled = True
        End If
    End Sub

#End Region
End Class
