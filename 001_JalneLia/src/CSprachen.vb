' Loads the display strings for one language from a text file into a case-insensitive lookup
' table, and resolves marked IDs against that table. Lines have the form ID#code=text, and only
' entries whose numeric code equals Sprache are kept. Sprache must therefore be set before
' ReLoad_Sprache is called. GetString reads whatever the last load stored.
Option Explicit On

Imports System.IO
Imports System.Text

Public Class CSprachen
    Private pr_Sprache As JalneLia.Lang
    ''' <summary>
    ''' Keys are lowercased IDs and values are the trimmed text after '='. The table is cleared at
    ''' the start of each load, but only once the file has been found.
    ''' </summary>
    Private pr_Sprache_Hash As Hashtable = New Hashtable


    Public Property Sprache As JalneLia.Lang
        Get
            Return pr_Sprache
        End Get
        Set(value As JalneLia.Lang)
            pr_Sprache = value
        End Set
    End Property

    Public Function ReLoad_Sprache(Filename As String) As Boolean
        Dim txt As String = ""
        Dim s As StreamReader = Nothing
        Try
            ' A missing file leaves the previously loaded table untouched.
            If Not File.Exists(Filename) Then
                Return False
            End If

            pr_Sprache_Hash.Clear()
            s = New StreamReader(Filename, Encoding.Default)

            While s.EndOfStream = False
                txt = s.ReadLine.Trim
                ' Lines of two characters or fewer, and lines starting with //, are skipped as
                ' blanks or comments.
                If txt.Length > 2 AndAlso txt.Substring(0, 2) <> "//" Then

                    Dim tID As String
                    Dim tVal As String
                    Dim tpos As Integer

                    tpos = txt.IndexOf("=")
                    If tpos <= 0 Then
                        '--> kein ID gefunden
                    Else
                        tID = txt.Substring(0, tpos).Trim
                        Dim tLen As Integer = txt.Length - tpos - 1
                        tVal = txt.Substring(tpos + 1, tLen).Trim
                        tpos = tID.IndexOf("#")
                        If tpos <= 0 Then
                            'kein Sprachcode
                        Else
                            tLen = tID.Length - tpos - 1
                            Dim tSprache As Integer
                            ' A non-numeric code throws here, and the outer Catch shows the
                            ' offending line and returns False with the table only partly filled.
                            tSprache = Convert.ToInt32(tID.Substring(tpos + 1, tLen).Trim)
                            tID = txt.Substring(0, tpos).Trim
                            ' Example: 'Btn_OK#1 = OK' is stored as key 'btn_ok' with value 'OK'
                            ' when Sprache is 1. A repeated ID triggers a message and keeps its
                            ' first value.
                            If tSprache = pr_Sprache Then
                                '-- die gewünschte Sprache
                                If pr_Sprache_Hash.ContainsKey(tID.ToLower) Then
                                    MsgBox("The Language-Entry '" & tID & "' is defined twice !")
                                Else
                                    Try
                                        pr_Sprache_Hash.Add(tID.ToLower, tVal)
                                    Catch ex As Exception

                                    End Try
                                End If

                            End If
                        End If
                    End If

                End If
            End While

            s.Close()
            s = Nothing

            Return True
        Catch ex As Exception
            MsgBox("Error Loading Languages...." & vbCrLf & txt & vbCrLf & ex.ToString)
            Return False
        Finally
            If s IsNot Nothing Then s.Close()
        End Try
    End Function

    Public Function GetString(Id As String) As String
        Try
            If String.IsNullOrEmpty(Id) Then
                Return ""
            End If
            If Id.Length = 0 Then
                Return ""
            End If
            If Id = "-" Then
                Return Id
            End If
            If Id.Trim = "" Then
                Return ""
            End If

            ' Only IDs prefixed with '*' are looked up. Anything else is literal text and is
            ' returned unchanged, so '*Btn_OK' resolves through the key 'btn_ok'.
            If Id.Substring(0, 1) = "*" Then
                Id = Id.Substring(1, Id.Length - 1)
            Else
                Return Id
            End If

            If pr_Sprache_Hash.ContainsKey(Id.ToLower) Then
                Return pr_Sprache_Hash(Id.ToLower)
            Else
                ' An unknown key yields a visible marker instead of throwing.
                Return "ERR: '" & Id & "'"
            End If
        Catch ex As Exception
            Return "Error getting Language-ID for " & Id
        End Try
    End Function

End Class
