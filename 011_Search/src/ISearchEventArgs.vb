''' <summary>The scripts chosen in frmSearchContracts, as its SelectionFinished hands them to the caller.</summary>
Public Class ISearchEventArgs
    Inherits EventArgs

    Public ReadOnly Property Script As ScriptCollection

    Public Sub New(ByVal pobjScript As ScriptCollection)
        Script = pobjScript
    End Sub
End Class

''' <summary>Chosen scripts, in the order chosen (Item from 0).</summary>
Public Class ScriptCollection
    Inherits List(Of Utilities.IScript)
End Class
