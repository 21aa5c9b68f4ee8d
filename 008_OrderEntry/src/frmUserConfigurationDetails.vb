''' <summary>
''' Shows an embedded user-configuration details control as an MDI child window. A caller sets the
''' list through the write-only property before the form loads, and the Load handler then passes the
''' control this form, the global data-access and business-logic objects, and that list;
''' ParentFormClosing lets the parent close this form.
''' </summary>
Public Class frmUserConfigurationDetails
#Region "Enums"
#End Region 'Enums


#Region "Variables"
    Private mobjListUserConfiguration As UserConfiguration.ListUserConfiguration
#End Region 'Variables


#Region "Properites"
    Public WriteOnly Property ListUserConfiguration() As UserConfiguration.ListUserConfiguration
        Set(ByVal Value As UserConfiguration.ListUserConfiguration)
            mobjListUserConfiguration = Value
        End Set
    End Property

#End Region 'Properites


#Region "Constructor"
#End Region 'Constructor


#Region "Methods"


#End Region 'Methods

#Region "Event Handlers"
    Public Sub ParentFormClosing()
        ' Raises the normal closing sequence for this form.
        Me.Close()
    End Sub

    Private Sub frmUserConfigurationDetails_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load


        ctlUserConfigurationDetails.GetParentForm = Me
        ctlUserConfigurationDetails.GetDataFromServer = gobjGetDataForStocks
        ctlUserConfigurationDetails.BusinessLayer = gobjBusinessLogic
        ctlUserConfigurationDetails.IsMdiChild = True
        ' If the property was never set before Load, the control receives Nothing here.
        ctlUserConfigurationDetails.ListUserConfiguration = mobjListUserConfiguration
    End Sub

#End Region 'Event Handlers


End Class
