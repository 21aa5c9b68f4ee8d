''' <summary>
''' The window placements of the user's forms, keyed by UCase(form name), and the switch that says
''' whether they are saved.
''' </summary>
Public Class FormDetails
    Public Shared Property WindowsLocationAndSize As Hashtable
    Public Shared Property SaveWindowsLocationAndSize As Boolean
End Class
