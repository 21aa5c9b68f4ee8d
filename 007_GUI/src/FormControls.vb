Imports RecordSplitter

''' <summary>
''' Routines a form runs over the controls of one of its containers (a tab page of detail fields).
''' </summary>
Public Module FormControls

    ''' <summary>Docks a panel into the form on the given side (a DockStyle) as a content of its docking manager, the content panel filling the rest.</summary>
    Public Sub ShowDockableMsgPnl(ByVal pobjForm As Form, ByVal pobjPanel As Control, ByVal pstrTitle As String, ByVal pintDockStyle As Integer, ByVal pobjContentPanel As Control, ByVal pobjDockManager As DockingManager)
        pobjPanel.Dock = CType(pintDockStyle, DockStyle)
        pobjContentPanel.Dock = DockStyle.Fill
        pobjContentPanel.BringToFront()
        pobjDockManager.Add(pobjPanel, pstrTitle)
    End Sub

    Public Sub EnableDisableControls(ByVal pobjControls As Control.ControlCollection, ByVal pblnEnable As Boolean)
        For Each objControl As Control In pobjControls
            objControl.Enabled = pblnEnable
        Next
    End Sub

    ''' <summary>Blanks the text boxes and combo boxes and clears the check boxes, in nested containers too.</summary>
    Public Sub ResetControls(ByVal pobjControls As Control.ControlCollection)
        For Each objControl As Control In pobjControls
            If TypeOf objControl Is TextBoxBase OrElse TypeOf objControl Is ComboBox Then
                objControl.Text = ""
            ElseIf TypeOf objControl Is CheckBox Then
                CType(objControl, CheckBox).Checked = False
            Else
                ResetControls(objControl.Controls)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Fills each text box, combo box and check box from the reply's data row, in the column named as
    ''' the control without its three-letter prefix (txtBINXToken from BINXToken) when the column-name
    ''' row holds it. A check box is checked for "1" or "true".
    ''' </summary>
    Public Sub FillConrolsWithValues(ByVal pobjControls As Control.ControlCollection, ByVal pintDataRow As Integer, ByVal pintNameRow As Integer, ByVal pobjRecordHelper As RecordHelper, ByVal pobjForm As Form)
        For Each objControl As Control In pobjControls
            Dim strColumn As String = Mid(objControl.Name, 4)
            Dim blnInput As Boolean = TypeOf objControl Is TextBoxBase OrElse TypeOf objControl Is ComboBox OrElse TypeOf objControl Is CheckBox
            If Not blnInput Then
                FillConrolsWithValues(objControl.Controls, pintDataRow, pintNameRow, pobjRecordHelper, pobjForm)
            ElseIf Array.IndexOf(pobjRecordHelper.getRecord(pintNameRow), strColumn) >= 0 Then
                Dim strValue As String = pobjRecordHelper.getFieldByName(pintDataRow, strColumn)
                If TypeOf objControl Is CheckBox Then
                    CType(objControl, CheckBox).Checked = (strValue = "1" OrElse strValue.ToLower = "true")
                Else
                    objControl.Text = strValue
                End If
            End If
        Next
    End Sub

End Module
