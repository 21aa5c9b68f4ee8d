' Loads the multicast and client-listen settings from the appSettings section of
' DirectController.exe.config in the startup folder, shows them for editing, validates the edits
' and writes them back. On load the interface combo is filled with the host's IPv4 addresses
' before the saved values are read, and the saved interface is added if it is missing so it can be
' selected. Update validates, overwrites the value attribute of each matching key, saves the file
' and closes the form. The checkbox enables the group holding the multicast fields. Errors are
' logged rather than raised.
Imports System.Configuration
Imports System.Net
Imports Infrastructure

Public Class frmMulticastSettings

    Private Sub frmMulticastSettings_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ReadMulticastSetting()
    End Sub
    Private Sub ReadMulticastSetting()
        Dim inxIP, cinterfaceIP As String
        Dim inxport As Integer
        Dim cListenPort As Integer
        Dim isBSEINX As Boolean
        Dim cListenIP As String
        Dim filepathforSettings As String
        Try
            ' This must run first because it clears the combo; run afterwards, it would drop the
            ' saved interface added below and reset the selection to index 0.
            LoadInterfaceIP()
            inxIP = ""
            cListenIP = ""
            cinterfaceIP = ""
            filepathforSettings = System.Windows.Forms.Application.StartupPath + "/DirectController.exe.config"
            Dim xmlConfig As New System.Configuration.ConfigXmlDocument
            ' With no resolver, external DTD or entity references in the file are not fetched
            ' while loading.
            xmlConfig.XmlResolver = Nothing
            xmlConfig.Load(System.Windows.Forms.Application.StartupPath + "\DirectController.exe.config")

            ' If appSettings is missing, SelectSingleNode returns Nothing and the exception goes
            ' to the Catch, leaving the controls as they were. A child such as an XML comment has
            ' no key attribute, so it throws and stops the loop, and later keys keep their
            ' defaults.
            Dim childNodes As Xml.XmlNodeList = xmlConfig.SelectSingleNode("configuration/appSettings").ChildNodes
            Dim ienum As IEnumerator = childNodes.GetEnumerator()
            While ienum.MoveNext = True
                ' Keys are matched after trimming and upper-casing, so " isbseinx" also matches.
                ' If a key appears twice, the last value wins.
                If (DirectCast(ienum.Current, Xml.XmlNode).Attributes("key").Value.Trim().ToUpper() = "BSEINXMultiCastIP".ToUpper()) Then
                    inxIP = DirectCast(ienum.Current, Xml.XmlNode).Attributes("value").Value
                ElseIf (DirectCast(ienum.Current, Xml.XmlNode).Attributes("key").Value.Trim().ToUpper() = "BSEINXMultiCastPort".ToUpper()) Then
                    ' The implicit string-to-Integer conversion turns "5000" into 5000, but a
                    ' value like "abc" throws and aborts the rest of the read.
                    inxport = DirectCast(ienum.Current, Xml.XmlNode).Attributes("value").Value
                ElseIf (DirectCast(ienum.Current, Xml.XmlNode).Attributes("key").Value.Trim().ToUpper() = "ClientListenIP".ToUpper()) Then
                    cListenIP = DirectCast(ienum.Current, Xml.XmlNode).Attributes("value").Value
                ElseIf (DirectCast(ienum.Current, Xml.XmlNode).Attributes("key").Value.Trim().ToUpper() = "ClientListenPort".ToUpper()) Then
                    cListenPort = DirectCast(ienum.Current, Xml.XmlNode).Attributes("value").Value
                ElseIf (DirectCast(ienum.Current, Xml.XmlNode).Attributes("key").Value.Trim().ToUpper() = "IsBSEINX".ToUpper()) Then
                    ' The value must parse as a Boolean, for example "True". If the key is absent,
                    ' the flag stays False.
                    isBSEINX = DirectCast(ienum.Current, Xml.XmlNode).Attributes("value").Value
                ElseIf (DirectCast(ienum.Current, Xml.XmlNode).Attributes("key").Value.Trim().ToUpper() = "BSEINXMultiCastInterfaceIP".ToUpper()) Then
                    cinterfaceIP = DirectCast(ienum.Current, Xml.XmlNode).Attributes("value").Value
                End If
            End While
            If isBSEINX = True Then
                ckbBSEINXMulticast.Checked = True
            Else
                ckbBSEINXMulticast.Checked = False
            End If
            ' Called directly because assigning Checked its current value raises no
            ' CheckedChanged, so the group would otherwise keep its designer state.
            DisablePanel()
            txtCurrMulticastIP.Text = inxIP
            ' A missing port key shows as "0".
            txtCurrMulticastPort.Text = inxport
            ' The saved interface (the loopback, say) is shown even when the host lookup does not list it.
            If cinterfaceIP <> "" AndAlso Not cboCurrInterfaceIP.Items.Contains(cinterfaceIP) Then cboCurrInterfaceIP.Items.Add(cinterfaceIP)
            cboCurrInterfaceIP.SelectedItem = cinterfaceIP.ToString
            txtClientListenIP.Text = cListenIP
            txtClientListenPort.Text = cListenPort

        Catch ex As Exception
            Logger.WriteLog("Error In read Multicastsetting :" + ex.Message)
        End Try
    End Sub

    Private Sub LoadInterfaceIP()
        Try
            ' Only InterNetwork (IPv4) addresses of the local host name are offered. If the lookup
            ' throws, the combo is left untouched and only a log entry is written.
            Dim IHE As IPHostEntry = Dns.GetHostEntry(Dns.GetHostName())
            cboCurrInterfaceIP.Items.Clear()
            For Each ip As IPAddress In IHE.AddressList
                If ip.AddressFamily = Sockets.AddressFamily.InterNetwork Then
                    cboCurrInterfaceIP.Items.Add(ip.ToString)
                End If
            Next

            If cboCurrInterfaceIP.Items.Count > 0 Then
                cboCurrInterfaceIP.SelectedIndex = 0
            Else
                cboCurrInterfaceIP.Items.Add("0.0.0.0")
                cboCurrInterfaceIP.SelectedIndex = 0
            End If
        Catch ex As Exception
            Logger.WriteLog("Error while loading LoadInterfaceIP : " & ex.Message)
        End Try
    End Sub

    Private Sub WriteMulticastSetting()
        Dim inxIP, inxInterfacIP, validationmsg, cListenIP, filepathforSettings As String
        Dim inxport As Integer
        Dim cListenPort As Integer
        Dim isBSEINX As Boolean
        Try
            validationmsg = ""
            inxIP = ""
            isBSEINX = ckbBSEINXMulticast.Checked
            cListenIP = ""
            inxInterfacIP = ""

            ' Only the first failing check is reported. The three multicast checks apply only
            ' while the checkbox is ticked, and the interface check is skipped when nothing is
            ' selected. The client listen checks always apply.
            If ckbBSEINXMulticast.Checked = True AndAlso (IsValidIPAddress(txtCurrMulticastIP.Text) = False) Then
                validationmsg = "Enter valid BSEINX MulticastAddress!"
            ElseIf ckbBSEINXMulticast.Checked = True AndAlso (IsNumeric(txtCurrMulticastPort.Text) = False) Then
                validationmsg = "Enter valid BSEINX MulticastPort!"
            ElseIf ckbBSEINXMulticast.Checked = True AndAlso (cboCurrInterfaceIP.SelectedItem IsNot Nothing AndAlso IsValidIPAddress(cboCurrInterfaceIP.SelectedItem.ToString) = False) Then
                validationmsg = "Enter valid BSEINX InterfaceAddress!"
            ElseIf IsValidIPAddress(txtClientListenIP.Text) = False Then
                validationmsg = "Enter valid Client Listen Address!"
            ElseIf IsNumeric(txtClientListenPort.Text) = False Then
                validationmsg = "Enter valid Client ListenPort!"
            End If

            If validationmsg = "" Then
                inxIP = txtCurrMulticastIP.Text
                ' When the checkbox is off and the port text is not numeric, inxport stays 0 and
                ' the port entry in the file is left unchanged. IsNumeric also accepts "12.5",
                ' which converts to 12.
                If IsNumeric(txtCurrMulticastPort.Text) Then inxport = txtCurrMulticastPort.Text
                inxInterfacIP = cboCurrInterfaceIP.SelectedItem
                cListenIP = txtClientListenIP.Text
                ' This passed IsNumeric above, but no range is checked, so "70000" is stored as
                ' is.
                cListenPort = txtClientListenPort.Text
                filepathforSettings = System.Windows.Forms.Application.StartupPath + "/DirectController.exe.config"
                Dim xmlConfig As New System.Configuration.ConfigXmlDocument
                xmlConfig.XmlResolver = Nothing
                xmlConfig.Load(System.Windows.Forms.Application.StartupPath + "\DirectController.exe.config")
                ' Only keys already in the file are updated. A setting whose key is absent is
                ' silently not written.
                Dim childNodes As Xml.XmlNodeList = xmlConfig.SelectSingleNode("configuration/appSettings").ChildNodes
                Dim ienum As IEnumerator = childNodes.GetEnumerator()
                While ienum.MoveNext = True
                    If (DirectCast(ienum.Current, Xml.XmlNode).Attributes("key").Value.Trim().ToUpper() = "BSEINXMultiCastIP".ToUpper()) Then
                        DirectCast(ienum.Current, Xml.XmlNode).Attributes("value").Value = inxIP
                    ElseIf (DirectCast(ienum.Current, Xml.XmlNode).Attributes("key").Value.Trim().ToUpper() = "BSEINXMultiCastPort".ToUpper()) Then
                        If IsNumeric(txtCurrMulticastPort.Text) Then DirectCast(ienum.Current, Xml.XmlNode).Attributes("value").Value = inxport
                    ElseIf (DirectCast(ienum.Current, Xml.XmlNode).Attributes("key").Value.Trim().ToUpper() = "ClientListenIP".ToUpper()) Then
                        DirectCast(ienum.Current, Xml.XmlNode).Attributes("value").Value = cListenIP
                    ElseIf (DirectCast(ienum.Current, Xml.XmlNode).Attributes("key").Value.Trim().ToUpper() = "ClientListenPort".ToUpper()) Then
                        DirectCast(ienum.Current, Xml.XmlNode).Attributes("value").Value = cListenPort
                    ElseIf (DirectCast(ienum.Current, Xml.XmlNode).Attributes("key").Value.Trim().ToUpper() = "IsBSEINX".ToUpper()) Then
                        ' The Boolean is stored as "True" or "False", which the read path converts
                        ' back.
                        DirectCast(ienum.Current, Xml.XmlNode).Attributes("value").Value = isBSEINX
                    ElseIf (DirectCast(ienum.Current, Xml.XmlNode).Attributes("key").Value.Trim().ToUpper() = "BSEINXMultiCastInterfaceIP".ToUpper()) Then
                        DirectCast(ienum.Current, Xml.XmlNode).Attributes("value").Value = inxInterfacIP
                    End If
                End While
                ' The file is saved to the same path it was read from, and the form closes only
                ' after the save succeeds.
                xmlConfig.Save(System.Windows.Forms.Application.StartupPath + "\DirectController.exe.config")
                MessageBox.Show("Setting save successfully")
                Me.Close()
            Else
                ' On a validation failure the form stays open, so the user can correct the field.
                MessageBox.Show(validationmsg)
            End If
        Catch ex As Exception
            ' Any failure before Save leaves the file unchanged and the form open.
            Logger.WriteLog("Error In read Multicastsetting :" + ex.Message)
            MessageBox.Show("Error In read Multicastsetting :" + ex.Message)
        End Try
    End Sub

    Private Sub btnUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdate.Click
        WriteMulticastSetting()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Function IsValidIPAddress(ByVal strIPAddress As String) As Boolean
        ' Purpose: Checks whether a string has four parts
        ' with each a numeric value from 0 to 255

        On Error GoTo errorHandler
        Dim arrIPAddress As Object
        Dim lngN As Long
        Dim lngCount As Long

        arrIPAddress = Split(strIPAddress, ".", -1, CompareMethod.Text)
        If IsArray(arrIPAddress) Then
            For lngN = LBound(arrIPAddress) To UBound(arrIPAddress)
                lngCount = lngCount + 1
                arrIPAddress(lngN) = CByte(arrIPAddress(lngN))
            Next
            ' This line is reached only if every part converted to a byte.
            IsValidIPAddress = (lngCount = 4)
        End If
errorHandler:
    End Function

    ''' <summary>
    ''' Runs both on CheckedChanged and when called directly from ReadMulticastSetting.
    ''' </summary>
    Private Sub DisablePanel() Handles ckbBSEINXMulticast.CheckedChanged
        If ckbBSEINXMulticast.Checked = True Then
            grpINXMulticastSettings.Enabled = True
        Else
            grpINXMulticastSettings.Enabled = False
        End If
    End Sub

End Class
