' Caches IScript objects by string key and evicts entries that have not been read or added for a
' set number of minutes. InitializeCollection must run first: until then AddScript does nothing
' and GetScript returns Nothing. Each entry is wrapped in a Script holder that stores the object
' and its last-access time. GetScript refreshes that time, so entries that keep being used stay
' cached. A timer periodically starts HandleGCInCollection on a worker task. Every read, write and
' sweep takes the same lock, so the timer's sweep never runs at the same time as caller access.
Imports System.Timers
Imports System.Threading
Imports System.Threading.Tasks


Public Class GlobalCollection

#Region "Private Variables"

    ''' <summary>
    ''' Keyed cache; each value pairs the cached object with the time it was last added or read.
    ''' </summary>
    Private mobjScriptCollecction As System.Collections.Generic.Dictionary(Of String, Script)
    Private mobjTimer As System.Timers.Timer
    ''' <summary>
    ''' Shared lock for AddScript, GetScript and the sweep, because the sweep runs on a task started
    ''' from the timer.
    ''' </summary>
    Private ReadOnly mobjSyncRoot As New Object
    ''' <summary>
    ''' Idle age in minutes at which the sweep removes an entry; it is read on every sweep, so
    ''' changing it takes effect on the next tick.
    ''' </summary>
    Private lintClearCollectionTime As Integer = 5
    ''' <summary>
    ''' Sweep interval in minutes; it is read only when the timer is created.
    ''' </summary>
    Private lintTimerTick As Integer = 5

#End Region

#Region "Public Properties"

    Public Property ClearCollectionTimeInMinute As Integer
        Get
            Return lintClearCollectionTime
        End Get
        Set(ByVal value As Integer)
            lintClearCollectionTime = value
        End Set
    End Property

    Public Property TimerTickInMinuts As Integer
        Get
            Return lintTimerTick
        End Get
        Set(ByVal value As Integer)
            lintTimerTick = value
        End Set
    End Property

#End Region

#Region "Collection Initilaization"

    ''' <summary>
    ''' Safe to call more than once: both the dictionary and the timer are created only if they do
    ''' not exist yet.
    ''' </summary>
    Public Sub InitializeCollection()

        If (mobjScriptCollecction Is Nothing) Then
            mobjScriptCollecction = New Dictionary(Of String, Script)
        End If

        If (mobjTimer Is Nothing) Then
            ' The interval is converted to milliseconds. The default of 5 gives 60000 * 5 = 300000
            ' ms. Setting TimerTickInMinuts after this call does not change a running timer.
            mobjTimer = New System.Timers.Timer(60000 * lintTimerTick)
            RemoveHandler mobjTimer.Elapsed, AddressOf GCHandledOccure
            AddHandler mobjTimer.Elapsed, AddressOf GCHandledOccure
            mobjTimer.Start()
        End If

    End Sub
#End Region

#Region "Handle Collection GC"

    ''' <summary>
    ''' Only the first add for a key is stored. A later add with the same key is ignored and does
    ''' not refresh that entry's time.
    ''' </summary>
    Public Sub AddScript(ByVal pstrKey As String, ByVal pobjScript As IScript)
        SyncLock mobjSyncRoot
        If (Not mobjScriptCollecction Is Nothing) Then
            If (Not mobjScriptCollecction.ContainsKey(pstrKey)) Then
                Dim lobjLastAccess As New Script
                lobjLastAccess.Script = pobjScript
                lobjLastAccess.Time = DateTime.Now
                mobjScriptCollecction.Add(pstrKey, lobjLastAccess)
            End If
        End If
        End SyncLock
    End Sub

    ''' <summary>
    ''' Returns the cached object and resets its last-access time to now, which delays its eviction.
    ''' Returns Nothing if the key is missing or the cache is not initialized.
    ''' </summary>
    Public Function GetScript(ByVal pstrKey As String) As IScript
        SyncLock mobjSyncRoot
        If (Not mobjScriptCollecction Is Nothing) Then
            If (mobjScriptCollecction.ContainsKey(pstrKey)) Then
                Dim lobjLastAccess As New Script
                lobjLastAccess = mobjScriptCollecction.Item(pstrKey)
                mobjScriptCollecction.Item(pstrKey).Time = DateTime.Now
                Return (lobjLastAccess.Script)
            End If
        End If
        End SyncLock
        Return Nothing
    End Function

    Public Sub HandleGCInCollection()
        SyncLock mobjSyncRoot
        If (Not mobjScriptCollecction Is Nothing) Then
            ' Loops over a ToList snapshot because removing keys from a Dictionary while
            ' enumerating it directly would throw.
            For Each lobjData As KeyValuePair(Of String, Script) In mobjScriptCollecction.ToList()
                Dim lTime As DateTime = lobjData.Value.Time
                Dim ltimeDiff As TimeSpan = DateTime.Now.Subtract(lTime)
                ' With the default of 5, an entry last touched 5 or more minutes before this sweep
                ' is removed; one touched 4.9 minutes ago stays.
                If (ltimeDiff.TotalMinutes >= ClearCollectionTimeInMinute) Then
                    mobjScriptCollecction.Remove(lobjData.Key)
                End If
            Next
        End If
        End SyncLock
    End Sub

    Private Sub GCHandledOccure(ByVal sender As Object, ByVal e As ElapsedEventArgs)
        ' Runs the sweep on a task so the timer thread does not wait for the lock.
        Task.Factory.StartNew(Sub()
                                  HandleGCInCollection()
                              End Sub)
    End Sub

#End Region

End Class

''' <summary>
''' Cache entry pairing a cached IScript with the time it was last added or read.
''' </summary>
Public Class Script
    Private lobjScript As IScript
    Private ldtTime As DateTime

    Public Property Script As IScript
        Get
            Return lobjScript
        End Get
        Set(ByVal value As IScript)
            lobjScript = value
        End Set
    End Property

    Public Property Time As DateTime
        Get
            Return ldtTime
        End Get
        Set(ByVal value As DateTime)
            ldtTime = value
        End Set
    End Property
End Class
