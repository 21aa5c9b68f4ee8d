''' <summary>
''' The client (back-office id) box of the order tickets: the id of the account an order is placed
''' for. An id set or typed is taken as the selected sub-user's id; BackOfficeIdChanged tells the
''' ticket that the account changed.
''' </summary>
Public Class BackOffice
    Inherits GUI.cmpUserControl

    Public Event BackOfficeIdChanged()

    ''' <summary>True when orders go out through a DMA broker.</summary>
    Public Shared IS_DMA As Boolean

    Private WithEvents txtBackOfficeId As New GUI.cmpTextbox
    Private mstrSubUserBackOfficeId As String = ""
    Private mstrSubUserDetail As String = ""
    Private mstrSubUserParticipantCode As String = ""

    Public Property LoginDetails As Utilities.UtilitiesHelper.UtilityLoginDetails
    Public Property CurrentDMA_Broker As String
    Public Property ShowAccountPrefix As Boolean
    Public Property SearchInstitutionalClientsOnly As Boolean
    Public Property CheckInstrumentFlag As Boolean
    Public Property IS_INOrderEntryPanel As Boolean
    Public Property UserId As Long

    Public Sub New()
        txtBackOfficeId.Dock = DockStyle.Fill
        Me.Controls.Add(txtBackOfficeId)
    End Sub

    ''' <summary>Enters an id as the selected sub-user's and raises BackOfficeIdChanged.</summary>
    Public WriteOnly Property SetTxtBackOfficeId() As String
        Set(ByVal value As String)
            If value Is Nothing Then value = ""
            txtBackOfficeId.Text = value
            SelectSubUser()
        End Set
    End Property

    ''' <summary>Shows a text (the broker's own id on pro orders) without selecting a sub-user.</summary>
    Public WriteOnly Property SetBackOfficeText() As String
        Set(ByVal value As String)
            txtBackOfficeId.Text = value
        End Set
    End Property

    Public WriteOnly Property ResetControlDisplay() As Boolean
        Set(ByVal value As Boolean)
            If value Then
                txtBackOfficeId.BackColor = SystemColors.Window
                txtBackOfficeId.ForeColor = SystemColors.WindowText
            End If
        End Set
    End Property

    Public ReadOnly Property MyTextData() As String
        Get
            Return txtBackOfficeId.Text
        End Get
    End Property

    Public ReadOnly Property SubUserDetail() As String
        Get
            Return mstrSubUserDetail
        End Get
    End Property

    Public ReadOnly Property SubUserBackOfficeId() As String
        Get
            Return mstrSubUserBackOfficeId
        End Get
    End Property

    Public ReadOnly Property SubUserParticipantCode() As String
        Get
            Return mstrSubUserParticipantCode
        End Get
    End Property

    ''' <summary>The user the order is placed by: the one set in UserId, else the logged-in user.</summary>
    Public ReadOnly Property SubSelectedUserID() As Long
        Get
            If UserId = 0 AndAlso LoginDetails IsNot Nothing Then Return CLng(LoginDetails.UserId)
            Return UserId
        End Get
    End Property

    ''' <summary>Puts the caret in the id box for the user to enter the client.</summary>
    Public Sub SearchUser()
        txtBackOfficeId.Focus()
        txtBackOfficeId.SelectAll()
    End Sub

    Private Sub SelectSubUser()
        Dim strId As String = txtBackOfficeId.Text.Trim
        If strId = mstrSubUserBackOfficeId AndAlso strId = mstrSubUserDetail Then Exit Sub
        mstrSubUserBackOfficeId = strId
        mstrSubUserDetail = strId
        RaiseEvent BackOfficeIdChanged()
    End Sub

    Private Sub txtBackOfficeId_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtBackOfficeId.TextChanged
        SelectSubUser()
    End Sub
End Class
