''' <summary>
''' Picks one expiry date out of the expiry dates of the script catalogue (ExpiryDates). The date
''' picked, or typed, is ExpiryDate (also Text); IsBlankExpiryAllow puts a blank choice first, and
''' SelectFirstExpiryDate picks the first date whenever the list is filled.
''' </summary>
Public Class ExpiryDateControl
    Inherits UserControl

    Private WithEvents cboExpiryDate As ComboBox
    Private mstrExpiryDates() As String
    Private mblnIsBlankExpiryAllow As Boolean

    Public Property CurrentDate As Date
    Public Property Format As String
    Public Property SelectFirstExpiryDate As Boolean

    Public Sub New()
        cboExpiryDate = New ComboBox
        cboExpiryDate.Dock = DockStyle.Fill
        Controls.Add(cboExpiryDate)
    End Sub

    Public Property ExpiryDates As String()
        Get
            Return mstrExpiryDates
        End Get
        Set(ByVal Value As String())
            mstrExpiryDates = Value
            FillExpiryDates()
        End Set
    End Property

    Public Property IsBlankExpiryAllow As Boolean
        Get
            Return mblnIsBlankExpiryAllow
        End Get
        Set(ByVal Value As Boolean)
            mblnIsBlankExpiryAllow = Value
            FillExpiryDates()
        End Set
    End Property

    Public Property ExpiryDate As String
        Get
            Return cboExpiryDate.Text
        End Get
        Set(ByVal Value As String)
            cboExpiryDate.Text = Value
        End Set
    End Property

    Public Overrides Property Text As String
        Get
            Return ExpiryDate
        End Get
        Set(ByVal Value As String)
            ExpiryDate = Value
        End Set
    End Property

    Private Sub FillExpiryDates()
        Dim strCurrent As String = cboExpiryDate.Text
        cboExpiryDate.Items.Clear()
        If mblnIsBlankExpiryAllow Then cboExpiryDate.Items.Add("")
        If mstrExpiryDates IsNot Nothing Then cboExpiryDate.Items.AddRange(mstrExpiryDates)
        If SelectFirstExpiryDate AndAlso cboExpiryDate.Items.Count > 0 Then
            cboExpiryDate.SelectedIndex = 0
        Else
            cboExpiryDate.Text = strCurrent
        End If
    End Sub

End Class
