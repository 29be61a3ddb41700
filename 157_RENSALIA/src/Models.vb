' Plain classes hold the state of an item as strings grouped by aspect. State ties an id to one
' object each for alarm, trouble, release, releases, omit, bypass, ready, set and test state. Root
' carries lists of State.
#Region "Classes"

Public Class ReleaseState
    Public Property state As String
End Class

''' <summary>
''' ReleasesState pairs an overall state with an informational value and a separate string for each
''' prevent case: unset, part set, part set night and full set.
''' </summary>
Public Class ReleasesState
    Public Property state As String
    Public Property informational As String
    Public Property preventUnset As String
    Public Property preventPartSet As String
    Public Property preventPartSetNight As String
    Public Property preventFullSet As String
End Class

Public Class OmitState
    Public Property state As String
End Class

Public Class BypassState
    Public Property state As String
End Class

Public Class ReadyState
    Public Property readyForUnset As String
    Public Property readyForPartSet As String
    Public Property readyForPartSetNight As String
    Public Property readyForFullSet As String
End Class

Public Class SetState
    Public Property state As String
End Class

Public Class TestState
    Public Property walk As String
    Public Property maintenance As String
End Class

Public Class State
    Public Property id As String
    Public Property alarmState As AlarmState
    Public Property troubleState As TroubleState
    Public Property releaseState As ReleaseState
    Public Property releasesState As ReleasesState
    Public Property omitState As OmitState
    Public Property bypassState As BypassState
    Public Property readyState As ReadyState
    Public Property setState As SetState
    Public Property testState As TestState
End Class

''' <summary>
''' Root exposes two lists of State, one named states and one named state. Both stay Nothing until
''' they are assigned, so code that reads them needs to check each one.
''' </summary>
Public Class Root
    Public Property states As List(Of State)
    Public Property state As List(Of State)
End Class

#End Region
