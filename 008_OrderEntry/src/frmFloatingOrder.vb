' Hosts ctlBuySellControl in a floating window that shows orders for entry or editing, sized from
' the screen width given through SetMaxScreenBounds before the form loads. Addorder and EditOrder
' resize the window and the control to fit the order type and order count before passing the
' orders on. When the control reports a sent order the window hides, and a forced full order is
' relayed to the main MDI form's broadcast message. Closing is cancelled so the same instance is
' hidden and reused. The last location is saved by SaveWinSizenLoc and restored on load, from the
' SQL or SQLite settings store chosen by the gblnLDBSelf/gblnLDBAll flags.
Option Strict On

Public Class frmFloatingOrder
    Inherits GUI.cmpForm

#Region " Variable declaration "
    ''' <summary>
    ''' Must be set before Load, since Load, Addorder and EditOrder all derive widths from it.
    ''' </summary>
    Private mintMaxScreenWidth As Integer
    ''' <summary>
    ''' Captured when the window is closed, which here means hidden; SaveWinSizenLoc falls back to
    ''' the current location while X is still 0.
    ''' </summary>
    Dim mCurrFormLocation As Point
    ''' <summary>
    ''' True between a mouse press and its release; MouseMove drags only while it is set.
    ''' </summary>
    Dim mblnClick As Boolean = False
    Dim mouse_offset As Point
    Private mintLeft As Integer = 0
    Private mintRight As Integer = 0
    Private newLocation As Point
#End Region

    Public Sub New()
        InitializeComponent()
        AddHandler Me.MouseDown, AddressOf frmFloatingOrder_MouseDown
        AddHandler Me.MouseMove, AddressOf frmFloatingOrder_MouseMove
    End Sub

    Public WriteOnly Property SetMaxScreenBounds() As Integer
        Set(ByVal value As Integer)
            Me.mintMaxScreenWidth = value
        End Set
    End Property

    Private Sub frmFloatingOrder_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        AddHandler ctlBuySellControl.OrderSent, AddressOf HideOrderEntryControl
        AddHandler ctlBuySellControl.ForceFullOrderSent, AddressOf OrderSentShowBroadCastMsg
        ' Equal minimum and maximum fix the size until Addorder or EditOrder sets new bounds; a
        ' screen width of 1280 gives 1260 by 115.
        Me.MaximumSize = New System.Drawing.Size(mintMaxScreenWidth - 20, 115)
        Me.MinimumSize = New Size(mintMaxScreenWidth - 20, 115)

        SetSizeNLoc()

    End Sub

    Public Function CurrentKey() As String
        Return ctlBuySellControl.CurrentKey()
    End Function

    ''' <summary>
    ''' Returns the mode of the first order in the control, or 0 when it holds none; the modes are
    ''' listed in Addorder.
    ''' </summary>
    Public Function CurrentMode() As Integer

        Dim lobjOrdersInfoColl As OrderEntry.OrderInfoCollection
        lobjOrdersInfoColl = ctlBuySellControl.GetOrdersInfo

        If lobjOrdersInfoColl IsNot Nothing AndAlso lobjOrdersInfoColl.Count > 0 Then
            Return lobjOrdersInfoColl(0).Mode
        End If

        Return 0
    End Function

    Private Sub SetSizeNLoc()
        Dim lHashColl As Hashtable

        ' SaveWinSizenLoc makes the same flag test, so positions are read from the store they were
        ' saved to.
        If gblnLDBSelf = True OrElse gblnLDBAll = True Then
            lHashColl = UserWindowSettingsSQL.GetWindowsLocationAndSize(gobjUserScreenFieldsConn, gobjUtilityLoginDetails.UserId)
        Else
            lHashColl = UserWindowSettings.GetWindowsLocationAndSize(gobjSQLLiteUserScreenFieldsCon, gobjUtilityLoginDetails.UserId)
        End If

        ' Only the saved location is applied; the size stays as set in Load. With no saved entry
        ' the window goes to X 10, at the broadcast box's top less 2 when that box is shown,
        ' otherwise at Y 465.
        If Not lHashColl Is Nothing AndAlso lHashColl.ContainsKey("FRMFLOATINGORDER") Then
            Dim lobjWinLocNSize As GUI.WindowLocationAndSize = CType(lHashColl.Item("FRMFLOATINGORDER"), GUI.WindowLocationAndSize)
            Me.Location = lobjWinLocNSize.Location
            lobjWinLocNSize = Nothing
            lHashColl.Clear()
            lHashColl = Nothing
        ElseIf gblnShowSingleLineBroadCast = True Then
            Me.Location = New System.Drawing.Point(10, gfrmMDIMain.txtBroadcast.Top - 2)
        Else
            Me.Location = New System.Drawing.Point(10, 465)
        End If
    End Sub

    Public Sub SaveWinSizenLoc()
        Try
            Dim lHashColl As New Hashtable

            ' If the window was never closed, the current location is saved instead.
            If mCurrFormLocation.X = 0 Then mCurrFormLocation = Me.Location
            Dim lobjWinLocNSize As New GUI.WindowLocationAndSize("FRMFLOATINGORDER", mCurrFormLocation.X, _
                                                                mCurrFormLocation.Y, Me.Size.Width, _
                                                                Me.Size.Height)
            ' The key matches the one SetSizeNLoc looks up; any exception from the store is
            ' caught, so callers carry on.
            lHashColl.Add("FRMFLOATINGORDER", lobjWinLocNSize)

            If gblnLDBSelf = True OrElse gblnLDBAll = True Then
                UserWindowSettingsSQL.SaveWindowsLocationAndSize(gobjUserScreenFieldsConn, lHashColl, False)
            Else
                UserWindowSettings.SaveWindowsLocationAndSize(gobjSQLLiteUserScreenFieldsCon, lHashColl, False)
            End If

        Catch ex As Exception

        End Try

    End Sub

    Private Sub HideOrderEntryControl(ByVal pblnOrderSent As Boolean)
        Me.Hide()
    End Sub

    Public Sub OrderSentShowBroadCastMsg(ByVal pstrMessage As String, ByVal pstrBuySellIndicator As String)
        gfrmMDIMain.OrderSentShowBroadCastMsg(pstrMessage, pstrBuySellIndicator)
    End Sub

    Public Sub Addorder(ByVal pobjOrdersDetails As ArrayList)

        'If Me which actually is ctlBuySellControl is being displayed along with existing toolbars.
        'then don't modify any other attribute or aspect of Me which actually is ctlBuySellControl,
        'as we would show the last clicked order only by reading the OrderFilled arraylist

        'Mode - 1 -> CashMode
        'Mode - 2 -> MWMode
        'Mode - 3 -> Basket Mode

        If (Me.Visible = True AndAlso CurrentMode() = 2) = False Then

            ' CurrentMode reads the orders already in the control, before the new ones are added.
            Me.Text = "Order Entry"

            'Check if product is not Cash
            '  then the width should be 75 more than the maximum screen width

            ' [14773] 
            Dim lintWidth As Integer
            ' Cash is detected by comparing the class name of the first element only; with a
            ' screen width of 1280, cash gets 1265 and other products 1355.
            If CType(pobjOrdersDetails(0), Object).GetType.Name = GetType(CashOrderInfo).Name Then
                lintWidth = mintMaxScreenWidth - 15
            Else
                lintWidth = mintMaxScreenWidth + 75
            End If

            If pobjOrdersDetails.Count > 1 Then
                Dim lintHeight As Integer
                ' Each order row takes 88 pixels plus 35 overall, so 3 orders give 299; the
                ' control's height is set to match.
                lintHeight = (88 * pobjOrdersDetails.Count) + 35

                Me.MaximumSize = New System.Drawing.Size(lintWidth, lintHeight)
                Me.MinimumSize = New Size(lintWidth, lintHeight)
                Me.Size = New Size(lintWidth, lintHeight)

                ctlBuySellControl.Height = lintHeight
            Else

                Me.MaximumSize = New System.Drawing.Size(lintWidth, 100)
                Me.MinimumSize = New Size(lintWidth, 115)
                Me.Size = New Size(lintWidth, 100)

                ctlBuySellControl.Height = 100
            End If
            Me.Visible = True
            ctlBuySellControl.Width = lintWidth

            ' [14773]
            ' Suspend Layout before showing loading notice on form when opening a new order
            ctlBuySellControl.SuspendLayout()

            ' Errors while adding orders are caught so layout still resumes and focus still moves
            ' to the control.
            Try
                ctlBuySellControl.Visible = True
                ctlBuySellControl.AddOrder(pobjOrdersDetails)
            Catch
            End Try

            ' [14773]
            ctlBuySellControl.ResumeLayout()

            ctlBuySellControl.SetFocusOnControl()

        End If

    End Sub

    Public Sub EditOrder(ByVal pobjOrderInfo As OrderInfo)

        Me.Text = "Order Entry"

        'Check if product is not Cash
        '  then the width should be 75 more than the maximum screen width
        Dim lintWidth As Integer
        ' An exact type match, so only CashOrderInfo itself gets the narrower width: 1280 gives
        ' 1210, other products 1355.
        If pobjOrderInfo.GetType.Equals(GetType(CashOrderInfo)) Then
            lintWidth = mintMaxScreenWidth - 70
        Else
            lintWidth = mintMaxScreenWidth + 75
        End If


        Me.MaximumSize = New System.Drawing.Size(lintWidth, 100)
        Me.MinimumSize = New Size(lintWidth, 115)
        Me.Size = New Size(lintWidth, 115)
        ' An edit always shows one order, at a height of 115.
        ctlBuySellControl.Height = 115

        Me.Visible = True
        ctlBuySellControl.Visible = True
        ctlBuySellControl.Width = lintWidth
        ctlBuySellControl.SuspendLayout()
        ctlBuySellControl.EditOrder(pobjOrderInfo)
        ctlBuySellControl.ResumeLayout()

    End Sub


    Public Sub SetFocusToControl()
        Me.ctlBuySellControl.SetFocusOnControl()
    End Sub

    Private Sub frmFloatingOrder_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        ' Recorded before hiding so SaveWinSizenLoc can persist where the window was.
        mCurrFormLocation = Me.Location
        Me.SuspendLayout()

        ' Cancelling keeps the instance alive. The hide is queued through BeginInvoke, so it runs
        ' after this handler returns and ShiftBetweenPopupWindowsOnEscape is called while the
        ' window is still visible.
        e.Cancel = True
        ' Instead of destroying the form and suffering a painful recreation, just
        ' make it invisible.

        ''Close Order Entry Issue
        ctlBuySellControl.BeginInvoke(DirectCast(Sub() Me.Visible = False, System.Windows.Forms.MethodInvoker))
        ShiftBetweenPopupWindowsOnEscape(True)
        Me.ResumeLayout()

    End Sub

    ' The window has no caption bar to drag by: a press anywhere on it starts dragging, and the
    ' window follows the pointer, keeping the point pressed under it, until the button is released.
    Private Sub frmFloatingOrder_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        mblnClick = True
        ' The press point is in client coordinates and is stored negated; MouseMove adds it to the
        ' screen pointer position. For example, pressing at (30,12) with the pointer later at
        ' (500,400) puts the window at (470,388).
        mouse_offset = New Point(-e.X, -e.Y)
    End Sub

    Private Sub frmFloatingOrder_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If mblnClick AndAlso e.Button = MouseButtons.Left Then
            newLocation = Control.MousePosition
            newLocation.Offset(mouse_offset.X, mouse_offset.Y)
            Me.Location = newLocation
        End If
    End Sub

    Private Sub frmFloatingOrder_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseUp
        ' Ends the drag, so later moves without a fresh press don't move the window.
        mblnClick = False

    End Sub

    Protected Overrides Sub OnResize(ByVal e As EventArgs)
        MyBase.OnResize(e)
        ' Any resize returns the window to Normal state, so it can't stay minimized or maximized.
        Me.WindowState = FormWindowState.Normal
    End Sub

    Private Sub frmFloatingOrder_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' Escape closes, which only hides the window. Add, Subtract, Delete, F1 and F2 stay with
        ' this window; every other key goes to the main form's key handler.
        If e.KeyCode = Keys.Escape Then
            Close()
        ElseIf e.KeyCode <> Keys.Add AndAlso e.KeyCode <> Keys.Subtract AndAlso e.KeyCode <> Keys.Delete AndAlso e.KeyCode <> Keys.F1 AndAlso e.KeyCode <> Keys.F2 Then
            gfrmMDIMain.frmMDI_KeyDown(sender, e)
        End If

    End Sub

End Class
