' Serializable record for one index entry, identified by a caret-joined key. Most setters replace
' null or blank input with "0", and DisplayPosition coerces unknown values to Hide. The fields are
' public, so assigning them directly skips all of this normalization. The Label setter reads the
' current name, so Name should be set before Label.
Namespace UtilitiesHelper
<Serializable()> _
Public Class Indices
    Public mstrId As String = ""
    Public mstrSource As String = "0"
    Public mstrSegment As String = "0"
    Public mstrLabel As String = ""
    Public mstrName As String = ""
    Public mintDisplayPosition As IndicePosition = IndicePosition.Hide
    Public mstrValue As String = "0"
    Public mstrChangeValue As String = "0"

    ''' <summary>
    ''' Int16 flag exposed through isUpDownn; it starts at 3.
    ''' </summary>
    Public mblnIsUp As Int16 = 3

    Public Property Id As String
        Get
            Return mstrId
        End Get
        Set(ByVal value As String)
            mstrId = value
        End Set
    End Property

    ''' <summary>
    ''' Built from the current field values. For example, Source "1", Segment "2" and Name "X" give
    ''' "1^2^X". A blank Source or Segment shows up as "0" here once it has passed through its
    ''' setter.
    ''' </summary>
    Public ReadOnly Property Key As String
        Get
            Return mstrSource & "^" & mstrSegment & "^" & mstrName
        End Get
    End Property

    Public Property Source As String
        Get
            Return mstrSource
        End Get
        Set(ByVal value As String)
            If (value Is Nothing OrElse value.Trim.Length = 0) Then
                value = "0"
            End If
            mstrSource = value
        End Set
    End Property
    Public Property Segment As String
        Get
            Return mstrSegment
        End Get
        Set(ByVal value As String)
            If (value Is Nothing OrElse value.Trim.Length = 0) Then
                value = "0"
            End If
            mstrSegment = value
        End Set
    End Property

    Public Property Label As String
        Get
            Return mstrLabel
        End Get
        Set(ByVal value As String)
            ' A blank label or "0" falls back to the name as it is now. If Name is set later,
            ' Label does not update.
            If (value Is Nothing OrElse value.Trim.Length = 0 OrElse value = "0") Then
                mstrLabel = mstrName
            Else
                mstrLabel = value
            End If
        End Set
    End Property

    Public Property Name As String
        Get
            Return mstrName
        End Get
        Set(ByVal value As String)
            mstrName = value
        End Set
    End Property

    Public Property DisplayPosition As Integer
        Get
            Return mintDisplayPosition
        End Get
        Set(ByVal value As Integer)
            ' Any value other than 0, 1 or 2 is stored as Hide. For example, 5 becomes 2.
            If (value <> IndicePosition.Left AndAlso value <> IndicePosition.Right AndAlso value <> IndicePosition.Hide) Then
                value = IndicePosition.Hide
            End If
            mintDisplayPosition = value
        End Set
    End Property


    Public Property Value As String
        Get
            Return mstrValue
        End Get
        Set(ByVal value As String)
            ' Blank or null values become "0", so Value and ChangeValue never return an empty
            ' string through their setters.
            If (value Is Nothing OrElse value.Trim.Length = 0) Then
                value = "0"
            End If
            mstrValue = value
        End Set
    End Property


    Public Property ChangeValue As String
        Get
            Return mstrChangeValue
        End Get
        Set(ByVal value As String)
            If (value Is Nothing OrElse value.Trim.Length = 0) Then
                value = "0"
            End If
            mstrChangeValue = value
        End Set
    End Property

    Public Property isUpDownn() As Int16
        Get
            Return mblnIsUp
        End Get
        Set(ByVal value As Int16)
            mblnIsUp = value
        End Set
    End Property

    Public Enum IndicePosition
        Left = 0
        Right = 1
        Hide = 2
    End Enum
End Class
End Namespace
