''' <summary>
''' The control family the forms are built from. Each Skip*Override flag opts a control out of the
''' application-wide look; a panel, label or check box whose SkipBackColorOverride (SkipForeColorOverride)
''' is False takes its parent's BackColor (ForeColor) as it changes: a ticket's side colour, white text.
''' </summary>
Public Class cmpLabel
    Inherits Label
    Public Property SkipBackColorOverride As Boolean
    Public Property SkipFontOverride As Boolean
    Public Property SkipForeColorOverride As Boolean

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Adding the label to the designer's container means it is disposed when that container is
    ''' disposed.
    ''' </summary>
    Public Sub New(ByVal container As IContainer)
        container.Add(Me)
    End Sub

    Protected Overrides Sub OnParentBackColorChanged(ByVal e As EventArgs)
        ' This runs on every change of the parent's BackColor, so an earlier copy doesn't stop the
        ' next one from being picked up.
        If Not SkipBackColorOverride Then BackColor = Parent.BackColor
        ' The base call raises ParentBackColorChanged after the colour is copied, so handlers of
        ' that event already see the parent's colour.
        MyBase.OnParentBackColorChanged(e)
    End Sub

    Protected Overrides Sub OnParentForeColorChanged(ByVal e As EventArgs)
        If Not SkipForeColorOverride Then ForeColor = Parent.ForeColor
        MyBase.OnParentForeColorChanged(e)
    End Sub
End Class

Public Class cmpTextbox
    Inherits TextBox

    Public Sub New()
    End Sub

    Public Sub New(ByVal container As IContainer)
        container.Add(Me)
    End Sub
End Class

Public Class cmpPanel
    Inherits Panel
    Public Property SkipBackColorOverride As Boolean
    Public Property SkipForeColorOverride As Boolean

    Public Sub New()
    End Sub

    Public Sub New(ByVal container As IContainer)
        container.Add(Me)
    End Sub

    Protected Overrides Sub OnParentBackColorChanged(ByVal e As EventArgs)
        ' As in cmpLabel, the panel re-copies the parent's colour on each change; nested cmpPanels
        ' then pass the colour down one level at a time, since each copy fires the child's own
        ' parent-changed notification.
        If Not SkipBackColorOverride Then BackColor = Parent.BackColor
        MyBase.OnParentBackColorChanged(e)
    End Sub

    Protected Overrides Sub OnParentForeColorChanged(ByVal e As EventArgs)
        If Not SkipForeColorOverride Then ForeColor = Parent.ForeColor
        MyBase.OnParentForeColorChanged(e)
    End Sub
End Class

Public Class cmpCheckbox
    Inherits CheckBox
    Public Property SkipBackColorOverride As Boolean
    Public Property SkipFontOverride As Boolean
    Public Property SkipForeColorOverride As Boolean

    Public Sub New()
    End Sub

    Public Sub New(ByVal container As IContainer)
        container.Add(Me)
    End Sub

    Protected Overrides Sub OnParentBackColorChanged(ByVal e As EventArgs)
        If Not SkipBackColorOverride Then BackColor = Parent.BackColor
        MyBase.OnParentBackColorChanged(e)
    End Sub

    Protected Overrides Sub OnParentForeColorChanged(ByVal e As EventArgs)
        If Not SkipForeColorOverride Then ForeColor = Parent.ForeColor
        MyBase.OnParentForeColorChanged(e)
    End Sub
End Class

Public Class cmpGroupBox
    Inherits GroupBox
    Public Property SkipBackColorOverride As Boolean
    Public Property SkipFontOverride As Boolean
    Public Property SkipForeColorOverride As Boolean

    Public Sub New()
    End Sub

    Public Sub New(ByVal container As IContainer)
        container.Add(Me)
    End Sub
End Class

Public Class cmpButton
    Inherits Button
    Public Property ChangeBackGroundImageAtRunTime As Boolean
    Public Property OverrideForeColor As Boolean

    Public Sub New()
    End Sub

    Public Sub New(ByVal container As IContainer)
        container.Add(Me)
    End Sub
End Class

''' <summary>
''' A combo box that can be made read-only while it keeps its enabled look: the user can't change
''' its selection, code still can.
''' </summary>
Public Class cmpCombobox
    Inherits ComboBox
    Private mblnReadOnly As Boolean
    ''' <summary>
    ''' -1 is the ComboBox value for no selection, so a read-only box that never had a selection is
    ''' held at none.
    ''' </summary>
    Private mintLastIndex As Integer = -1

    Public Sub New()
    End Sub

    Public Sub New(ByVal container As IContainer)
        container.Add(Me)
    End Sub

    Public Property IS_ReadOnly As Boolean
        Get
            Return mblnReadOnly
        End Get
        Set(ByVal value As Boolean)
            mblnReadOnly = value
            ' The current selection is captured when the flag is set, so a later user pick can be
            ' undone back to it.
            mintLastIndex = SelectedIndex
        End Set
    End Property

    Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
        ' Marking key presses handled stops typed characters from editing or searching the text
        ' while read-only.
        If mblnReadOnly Then e.Handled = True
        MyBase.OnKeyPress(e)
    End Sub

    Protected Overrides Sub OnDropDown(ByVal e As EventArgs)
        ' Re-capturing on drop-down makes any selection set by code since then the value to
        ' restore, rather than the one from when IS_ReadOnly was set.
        If mblnReadOnly Then mintLastIndex = SelectedIndex
        MyBase.OnDropDown(e)
    End Sub

    Protected Overrides Sub OnSelectionChangeCommitted(ByVal e As EventArgs)
        ' E.g. read-only at index 2, the user picks 4: SelectedIndex is put back to 2 and the base
        ' is skipped, so SelectionChangeCommitted subscribers never see the pick. Setting
        ' SelectedIndex from code does not raise that event again.
        If mblnReadOnly AndAlso SelectedIndex <> mintLastIndex Then
            SelectedIndex = mintLastIndex
            Return
        End If
        MyBase.OnSelectionChangeCommitted(e)
    End Sub
End Class

''' <summary>
''' A combo box whose typed text is completed from Choices (its items that are not blank).
''' </summary>
Public Class AutoCompleteTextBox
    Inherits cmpCombobox

    Public Sub New()
        ' With ListItems as the source, suggestions come from Items, so whatever Choices or
        ' ChoiceswithBlank load is what completes the typed text.
        AutoCompleteMode = Windows.Forms.AutoCompleteMode.SuggestAppend
        AutoCompleteSource = Windows.Forms.AutoCompleteSource.ListItems
    End Sub

    Public Property Choices As String()
        Get
            Dim lstrChoices As New List(Of String)
            For Each lobjItem As Object In Items
                ' Blank items are left out, so the leading "" of ChoiceswithBlank is never
                ' returned and Choices.Length counts only real entries.
                If lobjItem.ToString() <> "" Then lstrChoices.Add(lobjItem.ToString())
            Next
            Return lstrChoices.ToArray()
        End Get
        Set(ByVal value As String())
            Items.Clear()
            ' Assigning Nothing leaves the list empty.
            If value IsNot Nothing Then Items.AddRange(value)
        End Set
    End Property

    ''' <summary>
    ''' The choices with a blank first item, so that nothing may be chosen.
    ''' </summary>
    Public Property ChoiceswithBlank As String()
        Get
            ' Reading gives the list without its blank, so reading this and assigning it back to
            ' ChoiceswithBlank still yields exactly one blank first item.
            Return Choices
        End Get
        Set(ByVal value As String())
            Items.Clear()
            Items.Add("")
            If value IsNot Nothing Then Items.AddRange(value)
        End Set
    End Property
End Class

Public Class cmpTabPage
    Inherits TabPage
    Public Property ShowCloseButton As Boolean

    Public Sub New()
    End Sub

    Public Sub New(ByVal container As IContainer)
        container.Add(Me)
    End Sub

    ''' <summary>
    ''' This reads and writes Text directly; no separate value is kept.
    ''' </summary>
    Public Property MyText As String
        Get
            Return Text
        End Get
        Set(ByVal value As String)
            Text = value
        End Set
    End Property
End Class

''' <summary>
''' An owner-drawn tab control that writes each page's caption with TabTextAlignment and raises
''' SelectedTabPageChange when the page changes.
''' </summary>
Public Class cmpTabControl
    Inherits TabControl
    Public Property Active As Boolean
    Public Property TabTextAlignment As StringAlignment = StringAlignment.Center
    Public Event SelectedTabPageChange As SelectedTabPageChangeEventHandler

    Public Sub New()
    End Sub

    Public Sub New(ByVal container As IContainer)
        container.Add(Me)
    End Sub

    Protected Overrides Sub OnDrawItem(ByVal e As DrawItemEventArgs)
        Using format As New StringFormat()
            format.Alignment = TabTextAlignment
            format.LineAlignment = StringAlignment.Center
            ' Each caption is centred vertically in the tab's bounds and placed horizontally by
            ' TabTextAlignment. OnDrawItem runs only while DrawMode is an owner-draw mode.
            e.Graphics.DrawString(TabPages(e.Index).Text, Font, SystemBrushes.ControlText, RectangleF.op_Implicit(e.Bounds), format)
        End Using
        ' The base raises DrawItem after the caption is drawn, so DrawItem handlers paint over it.
        MyBase.OnDrawItem(e)
    End Sub

    Protected Overrides Sub OnSelectedIndexChanged(ByVal e As EventArgs)
        ' The base raises SelectedIndexChanged first, so its handlers run before
        ' SelectedTabPageChange. SelectedTab is Nothing when no page is selected.
        MyBase.OnSelectedIndexChanged(e)
        RaiseEvent SelectedTabPageChange(Me, New TabPageChangeEventArgs(SelectedTab))
    End Sub
End Class

Public Class cmpUserControl
    Inherits UserControl
    Public Property SkipOverride As Boolean
End Class

Public Class cmpForm
    Inherits Form
    ''' <summary>The logical caption (tab header, message title), apart from Text.</summary>
    Public Property MyText As String
    Public Property IS_OpenInTab As Boolean
    Public Property SkipForeColorOverride As Boolean
    ''' <summary>The form's docking manager, there once IS_DockObjReq is set.</summary>
    Protected dockmanger As DockingManager

    Public Property IS_DockObjReq As Boolean
        Get
            ' Whether docking is required is derived from the manager's presence rather than
            ' stored separately.
            Return dockmanger IsNot Nothing
        End Get
        Set(ByVal value As Boolean)
            ' Setting True again keeps the existing manager and its contents; setting False drops
            ' it, and a later True creates a new, empty one.
            If value AndAlso dockmanger Is Nothing Then dockmanger = New DockingManager
            If Not value Then dockmanger = Nothing
        End Set
    End Property
End Class
