''' <summary>
''' Plain data classes mirroring REST reply fields: a device holds error entries and links, a
''' service its settings and links, a zone only its error flag.
''' </summary>
Public Class Link
    Public Property rel As String
    Public Property href As String
    Public Property method As String
End Class

''' <summary>
''' Square brackets let the keyword Error serve as class and property name.
''' </summary>
Public Class [Error]
    Public Property [error] As Integer
    Public Property timestamp As String
End Class

Public Class Device
    Public Property id As String
    Public Property address As String
    Public Property type As String
    Public Property subtype As String
    Public Property name As String
    Public Property state As String
    ''' <summary>
    ''' Errors and links start as empty lists, so a fresh Device can be looped over without a
    ''' Nothing check.
    ''' </summary>
    Public Property errors As New List(Of [Error])
    Public Property links As New List(Of Link)
End Class

Public Class Service
    Public Property intensity As String
    Public Property activeScene As String
    Public Property outOfTune As String
    Public Property temperature As String
    Public Property colour As String
    Public Property position As String
    Public Property state As String
    Public Property balance As String
    Public Property pattern As String
    Public Property direct As String
    Public Property indirect As String
    Public Property active As String
    Public Property links As New List(Of Link)
End Class

''' <summary>
''' Reply of rest/v1/zones/{zone}; only the error flag is read.
''' </summary>
Public Class Zone
    Public Property anyError As Boolean
End Class
