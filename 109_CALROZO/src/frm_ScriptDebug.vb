''' <summary>
''' Keeps one shared data-grid debug form, created on first request and reused until KillInstance
''' clears it; other modes get none.
''' </summary>
Public Class frm_ScriptDebug

    Shared instances As New ArrayList

    Public Modus As Integer
    Dim executionName As String
    Private Shared instance As frm_ScriptDebug
    Private Shared instance1 As frm_ScriptDebug
    Private Shared instance2 As frm_ScriptDebug
    Private Shared instance3 As frm_ScriptDebug

    ''' <summary>
    ''' Only ModeDataGrid yields a form; any other mode returns Nothing, so callers must check the
    ''' result.
    ''' </summary>
    Public Shared Function GetInstance(ByVal mode As ScriptDebugMode) As frm_ScriptDebug
        If mode = ScriptDebugMode.ModeDataGrid Then
            If instance Is Nothing Then
                instance = New frm_ScriptDebug
            End If
            Return instance
        End If

        Return Nothing
    End Function


    Public Shared Function HasInstance(ByVal mode As ScriptDebugMode) As Boolean

        If mode = ScriptDebugMode.ModeDataGrid Then
            Return Not (instance Is Nothing)
        End If

        Return False
    End Function


    Public Shared Sub KillInstance(ByVal mode As ScriptDebugMode)
        ' Clears the data-grid form whatever mode is passed, so the next GetInstance call builds a
        ' new one.
        instance = Nothing
    End Sub

    ''' <summary>
    ''' Private, so forms are created only through GetInstance.
    ''' </summary>
    Private Sub New()
        MyBase.New()

        'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

    End Sub
End Class
