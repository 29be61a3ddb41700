' Keeps an ordered list of attachment strings and lets For Each walk it through a private
' index-based enumerator.
Namespace SELRETO
Public Class Attachments
    Implements IEnumerable

    Private _attachments As ArrayList

    Public Sub New()
        _attachments = New ArrayList
    End Sub

    Public ReadOnly Property Count() As Integer
        Get
            Return _attachments.Count
        End Get
    End Property

    Public Sub Clear()
        _attachments.Clear()
    End Sub

    Public Sub AddAttachment(ByVal Attach As String)
        _attachments.Add(Attach)
    End Sub

    Public Sub RemovemAttachment(ByVal Attach As String)
        ' Only the first equal string is removed; a string not in the list leaves it unchanged.
        _attachments.Remove(Attach)
    End Sub

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return New AttachmentEnumerator(_attachments)
    End Function

#Region "Enumerator"

    Private Class AttachmentEnumerator
        Implements IEnumerator

        Private _temp As Object
        Private _index As Integer

        Public Sub New(ByVal attachmentsl As ArrayList)
            ' The enumerator keeps a reference to the collection's own list, so later adds or
            ' removes show up during enumeration.
            _temp = attachmentsl
            _index = -1
            Reset()
        End Sub

        Public ReadOnly Property Current() As Object Implements IEnumerator.Current
            Get
                ' MoveNext must return True first, since the index starts at -1.
                Return _temp(_index)
            End Get
        End Property

        Public Function MoveNext() As Boolean Implements IEnumerator.MoveNext
            ' With three items the index steps -1→0→1→2, then 2 < 2 ends it; an empty list stops
            ' at once.
            If _index < _temp.Count() - 1 Then
                _index = _index + 1
                Return True
            End If
            Return False
        End Function

        Public Sub Reset() Implements IEnumerator.Reset
            _index = -1
        End Sub

    End Class

#End Region

End Class
End Namespace
