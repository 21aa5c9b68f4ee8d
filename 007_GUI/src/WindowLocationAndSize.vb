''' <summary>
''' Holds a named window's position and dimensions, built from separate coordinates and lengths in
''' the constructor. Each property reads and writes its backing field directly, without validation.
''' </summary>
Public Class WindowLocationAndSize
    Private mobjLocation As Point
    Private mobjSize As Size
    Private mstrName As String
    ''' <summary>
    ''' Starts False, and the Location and Size setters leave it unchanged, so callers must set it
    ''' themselves.
    ''' </summary>
    Private mblnStateChanged As Boolean = False

    Public Sub New(ByVal name As String, ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer)
        mstrName = name
        mobjLocation = New Point(x, y)
        mobjSize = New Size(width, height)
    End Sub

    Public Property Name As String
        Get
            Name = mstrName
        End Get
        Set(ByVal Value As String)
            mstrName = Value
        End Set
    End Property

    Public Property Location As Point
        Get
            ' Point is a value type, so callers get a copy; changing the stored position needs
            ' assigning a whole new Point.
            Location = mobjLocation
        End Get
        Set(ByVal Value As Point)
            mobjLocation = Value
        End Set
    End Property

    Public Property Size As Size
        Get
            Size = mobjSize
        End Get
        Set(ByVal Value As Size)
            mobjSize = Value
        End Set
    End Property

    Public Property StateChanged As Boolean
        Get
            StateChanged = mblnStateChanged
        End Get
        Set(ByVal Value As Boolean)
            mblnStateChanged = Value
        End Set
    End Property

End Class
