Namespace UtilitiesHelper

    ''' <summary>
    ''' The logged-in user, shared by every screen. The front end's start fills it from its settings;
    ''' LoginKeyValue ends every order sent and UserType is numeric text (Constants.UserBean).
    ''' </summary>
    Public Class UtilityLoginDetails

        Private Shared mobjInstance As UtilityLoginDetails = Nothing

        Private Sub New()
        End Sub

        Public Shared ReadOnly Property GETInstance() As UtilityLoginDetails
            Get
                If mobjInstance Is Nothing Then
                    mobjInstance = New UtilityLoginDetails()
                End If
                Return mobjInstance
            End Get
        End Property

        Public Property UserId As Long
        Public Property UserLoginId As String = ""
        Public Property LoginKeyValue As String = ""
        Public Property UserType As String = ""
        Public Property HasSubUsers As Boolean
        Public Property UserBackOfficeId As String = ""
        Public Property DMA_Brokers As String()
        Public Property InstitutionalClient As Boolean

    End Class

End Namespace
