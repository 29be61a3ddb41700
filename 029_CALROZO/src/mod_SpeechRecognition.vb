' Hosts a speech recognition engine whose recognized and rejected events are bound to handlers in
' this module, with module-level fields for speech lookup and login state; initializing and
' unloading both report success.
Imports System.Speech.Synthesis
Imports System.Speech.Recognition

Module mod_SpeechRecognition

    ''' <summary>
    ''' WithEvents lets the Handles clauses below bind to this engine's events.
    ''' </summary>
    Private WithEvents recognizer As New SpeechRecognitionEngine

    Dim htSpeech As New Hashtable
    Dim LoginCommand As String = ""
    Dim LogoutCommand As String = ""
    Dim LoginTime As Integer = -1
    Dim LoginTimeBackup As Date

    ''' <summary>
    ''' Always returns True.
    ''' </summary>
    Function InitSpeech() As Boolean

        InitSpeech = True

    End Function

    Public Function UnloadSpeech() As Boolean

        UnloadSpeech = True

    End Function

    Private Sub recognizer_SpeechRecognitionRejected(ByVal sender As Object, ByVal e As System.Speech.Recognition.SpeechRecognitionRejectedEventArgs) Handles recognizer.SpeechRecognitionRejected

    End Sub

    Private Sub recognizer_SpeechRecognized(ByVal sender As Object, ByVal e As System.Speech.Recognition.SpeechRecognizedEventArgs) Handles recognizer.SpeechRecognized


    End Sub

    Public Sub CheckSpeech(ByVal spoken_text As String, ByVal Confidence As Single)

    End Sub

End Module
