''' <summary>
''' Hosts the multi-leg scrip entry control ctlScriptAdd in a tool window and relays its events to
''' the assigned multi-leg market watch held in mfrmActiveMW. Load wires the control's events to
''' this form's handlers and restores the saved location. setInitialInfo configures the legs and
''' height, and RefreshForm rebuilds the legs and focuses the last leg. setActiveMW must be assigned
''' before the control raises events, because the handlers use the market watch directly. Closing
''' only hides the form so the same instance is reused, while mblnIsEvntRaised pairs Enter presses
''' with validation results.
''' </summary>
Public Class frmScripAdd

    ''' <summary>
    ''' Market watch that receives added rows, validation results and row info; it is assigned
    ''' through setActiveMW.
    ''' </summary>
    Private mfrmActiveMW As frmMultiLegMW
    ''' <summary>
    ''' Location captured on Closing, so saveSizeNLocation stores where the form was when it was
    ''' last hidden.
    ''' </summary>
    Private mCurrFormLocation As Point
    ''' <summary>
    ''' Decides in ProcessCmdKey whether Enter starts a validation. It is set when validation
    ''' finishes or an error is shown, and cleared when a row is added or the form is refreshed.
    ''' </summary>
    Private mblnIsEvntRaised As Boolean = False

#Region "Diffent Events raised from scrip Add"
    Public Event ValidationFinished()
    Public Event AddRow(ByVal pstrMessage As String)
    Public Event InvalidSelection(ByVal pStrError As String)
    Public Event GetInfoOnRowAdd(ByRef pstrReturnInfo As String)

#End Region

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Public Property setActiveMW() As frmMultiLegMW
        Get
            Return mfrmActiveMW
        End Get
        Set(ByVal Value As frmMultiLegMW)
            mfrmActiveMW = Value
        End Set
    End Property

    Public ReadOnly Property getctlScript() As ScripAddMultiLeggedDummy
        Get
            Return ctlScriptAdd
        End Get
    End Property

    Private Sub frmScripAdd_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'REMOVE HANDLERS
        If Not ctlScriptAdd Is Nothing Then
            ' Removing each handler before adding it keeps exactly one subscription per event,
            ' even if Load runs again.
            RemoveHandler ctlScriptAdd.ValidationFinished, AddressOf OnValidationFinished
            'ADD HANDLERS
            AddHandler ctlScriptAdd.ValidationFinished, AddressOf OnValidationFinished

            RemoveHandler ctlScriptAdd.AddRow, AddressOf AddRowToMW
            AddHandler ctlScriptAdd.AddRow, AddressOf AddRowToMW

            RemoveHandler ctlScriptAdd.ErrorOccured, AddressOf OnErrorOccured
            AddHandler ctlScriptAdd.ErrorOccured, AddressOf OnErrorOccured

            ' InvalidSelection shares the error handler, so both kinds of problem show the same
            ' exclamation dialog.
            RemoveHandler ctlScriptAdd.InvalidSelection, AddressOf OnErrorOccured
            AddHandler ctlScriptAdd.InvalidSelection, AddressOf OnErrorOccured

            RemoveHandler ctlScriptAdd.GetInfoOnRowAdd, AddressOf OnSendInfoOnRowAdd
            AddHandler ctlScriptAdd.GetInfoOnRowAdd, AddressOf OnSendInfoOnRowAdd

            setSizeNLocation()
        End If
    End Sub

    Public Sub OnValidationFinished()
        mblnIsEvntRaised = True
        ' Results are forwarded only while the assigned market watch is still the globally active
        ' one, compared by window handle. Otherwise the form closes, which the Closing handler
        ' turns into a hide.
        If mfrmActiveMW.Handle.ToInt64 = gfrmActiveMarketWatch.Handle.ToInt64 Then
            mfrmActiveMW.OnValidationFinished()
        Else
            Me.Close()
        End If
    End Sub

    Public Sub AddRowToMW(ByVal pstrMessage As String)
        mfrmActiveMW.AddRowToMW(pstrMessage)
        ' Clearing the flag lets the next Enter start a fresh validation.
        mblnIsEvntRaised = False
    End Sub

    Public Sub OnErrorOccured(ByVal pStrError As String)
        ' With the flag set, the next Enter only resets it instead of validating again.
        mblnIsEvntRaised = True
        CommonDialog.MyMessage.Show(pStrError, gstrMyTitle, Me.Text, CommonDialog.CustomDialogIcons.DialogExclamation)
    End Sub

    Public Sub OnSendInfoOnRowAdd(ByRef pstrReturnInfo As String)
        ' When gblnMarketWatchLocal is off, pstrReturnInfo is returned exactly as the caller
        ' passed it.
        If gblnMarketWatchLocal Then

            mfrmActiveMW.SendInfoOnRowAdd(pstrReturnInfo)
        End If

    End Sub

    Public Sub setInitialInfo(ByVal pintNoOfLegs As Short, ByVal pobjExchList As ArrayList, _
    ByVal pobjMktList As ArrayList, ByVal pobjLegNames As ArrayList, ByVal plngMWID As Long)


        ctlScriptAdd.NumberOfLegs = pintNoOfLegs
        ctlScriptAdd.Exchanges = pobjExchList
        ctlScriptAdd.Markets = pobjMktList
        ctlScriptAdd.LegNames = pobjLegNames
        ' CInt throws OverflowException for ids outside the Integer range.
        ctlScriptAdd.MarketWatchId = CInt(plngMWID)
        ctlScriptAdd.BussinessLogic = gobjBusinessLogic

        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.SizableToolWindow

        ' The height grows with the leg count; for example, 3 legs give 35*3+40 = 145 pixels. The
        ' height is set while the border is sizable, and the form then ends up with a fixed
        ' border.
        Me.Height = 35 * pintNoOfLegs + 40

        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedToolWindow


    End Sub

    Public Sub AddScript(ByVal pstrMarket As String)
        'Changed the add Symbol Combo to Script Add Screen.
        RefreshForm()

    End Sub

    Public Sub RefreshForm()
        mblnIsEvntRaised = False
        ctlScriptAdd.ClearControls(True)
        ctlScriptAdd.AddLegs()
        'FOR SETTING ACTIVE LEG
        ctlScriptAdd.Focus()
        ' The last child of ctlScriptAdd is cast to ScriptAddControl. It focuses the exchange
        ' combo when the default exchange is always used, the symbol box for the equity market,
        ' and otherwise the contract selector. A failed cast or an empty control list is logged,
        ' not rethrown.
        Try
            If OrderEntry.BuySellControl.ALWAYS_USE_DEFAULT_EXCHANGE Then
                CType(ctlScriptAdd.Controls.Item(ctlScriptAdd.Controls.Count - 1), ScriptAddControl).cboExchange.Focus()
            ElseIf gobjUtilityEMS.GetMarketId(CType(ctlScriptAdd.Controls.Item(ctlScriptAdd.Controls.Count - 1), ScriptAddControl).Market, "") = Constants.General.MKT_EQUITY_VALUE Then
                Call CType(ctlScriptAdd.Controls.Item(ctlScriptAdd.Controls.Count - 1), ScriptAddControl).txtSymbol.Focus()
            Else
                Call CType(ctlScriptAdd.Controls.Item(ctlScriptAdd.Controls.Count - 1), ScriptAddControl).ctlContractSelector.SetFocusToSymbol()
            End If
        Catch ex As Exception
            Infrastructure.Logger.WriteLog("Error In Refress Form: " & ex.Message)
        End Try

    End Sub

    Private Sub frmScripAdd_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        mCurrFormLocation = Me.Location

        Me.Hide()
        ' ACTIVE MW
        If Not mfrmActiveMW.IsDisposed AndAlso mfrmActiveMW.Visible Then
            If mfrmActiveMW.Handle <> System.IntPtr.Zero Then
                Putfocus(mfrmActiveMW.Handle)
            End If
        End If
        ' Cancelling keeps the form alive, so Escape and OnValidationFinished only hide it.
        e.Cancel = True
    End Sub

    Private Sub setSizeNLocation()
        Dim objLocationnSize As GUI.WindowLocationAndSize
        Dim objtblwinSettings As Hashtable

        ' The SQL store is used when either LDB flag is set, and the SQLite store otherwise. Both
        ' are keyed by user id and "FRMSCRIPTADD".
        If gblnLDBSelf OrElse gblnLDBAll Then
            objtblwinSettings = UserWindowSettingsSQL.GetWindowsLocationAndSize( _
            gobjUserScreenFieldsConn, gobjUtilityLoginDetails.UserId, "FRMSCRIPTADD")
        Else
            objtblwinSettings = UserWindowSettings.GetWindowsLocationAndSize( _
            gobjSQLLiteUserScreenFieldsCon, gobjUtilityLoginDetails.UserId, "FRMSCRIPTADD")
        End If

        ' Only the location is restored, because the height comes from the leg count. Without
        ' saved settings, the form opens at (2,70).
        If objtblwinSettings IsNot Nothing AndAlso objtblwinSettings.ContainsKey("FRMSCRIPTADD") Then

            objLocationnSize = CType(objtblwinSettings.Item("FRMSCRIPTADD"), GUI.WindowLocationAndSize)
            Me.Location = objLocationnSize.Location

            objLocationnSize = Nothing
            objtblwinSettings.Clear()
            objtblwinSettings = Nothing

        Else
            Me.Location = New Point(2, 70)

        End If

    End Sub

    Public Sub saveSizeNLocation()
        Dim objLocationnSize As GUI.WindowLocationAndSize
        Dim objtblwinSettings As Hashtable
        Try

            objtblwinSettings = New Hashtable

            ' An X of 0 is treated as never captured, so the current location is used instead. A
            ' form actually placed at X=0 takes this path too.
            If CBool(mCurrFormLocation.X = 0) Then
                mCurrFormLocation = Me.Location
            End If


            ' A one-entry table holds the position and current size. Any exception while saving is
            ' caught and ignored.
            objLocationnSize = New GUI.WindowLocationAndSize("FRMSCRIPTADD", mCurrFormLocation.X, mCurrFormLocation.Y, Me.Size.Width, Me.Size.Height)
            objtblwinSettings.Add("FRMSCRIPTADD", objLocationnSize)

            If gblnLDBSelf OrElse gblnLDBAll Then
                UserWindowSettingsSQL.SaveWindowsLocationAndSize(gobjUserScreenFieldsConn, objtblwinSettings, False)
            Else
                UserWindowSettings.SaveWindowsLocationAndSize(gobjSQLLiteUserScreenFieldsCon, objtblwinSettings, False)
            End If
        Catch ex As Exception

        End Try
    End Sub

    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
        ' Enter alternates between validating and resetting the flag. Every key, including Enter
        ' and Escape, still goes on to the base ProcessCmdKey.
        If keyData = Keys.Enter Then
            If mblnIsEvntRaised = False Then
                ctlScriptAdd.validateNReturn()
                mblnIsEvntRaised = True
            Else
                mblnIsEvntRaised = False
            End If
        ElseIf keyData = Keys.Escape Then
            Me.Close()
        End If
        Return MyBase.ProcessCmdKey(msg, keyData)

    End Function


End Class
