''' <summary>
''' Handler signature receiving the sender and a TabPageChangeEventArgs instance.
''' </summary>
Public Delegate Sub SelectedTabPageChangeEventHandler(ByVal sender As Object, ByVal e As TabPageChangeEventArgs)
