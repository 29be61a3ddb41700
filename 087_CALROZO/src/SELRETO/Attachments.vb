' Keeps an ordered list of attachment strings that callers can add to, remove from, clear, count
' and loop over with For Each. Looping hands the nested enumerator the same ArrayList the class
' holds, so the enumerator reads entries by position straight from that list.
Namespace SELRETO
Public Class Attachments : Implements System.Collections.IEnumerable

    Private mvarAttachments As ArrayList

    Public Sub New()
        mvarAttachments = New ArrayList()
    End Sub 'New

    Public ReadOnly Property Count() As Integer
        Get
            Count = mvarAttachments.Count
        End Get
    End Property 'Count

    Public Sub Clear()
        mvarAttachments.Clear()
    End Sub 'Clear

    Public Sub AddAttachment(ByVal Attach As String)
        mvarAttachments.Add(Attach)
    End Sub 'AddAttachment

    ''' <summary>
    ''' ArrayList.Remove deletes only the first equal string and does nothing when no entry matches.
    ''' </summary>
    Public Sub RemovemAttachment(ByVal Attach As String)
        mvarAttachments.Remove(Attach)
    End Sub 'RemovemAttachment

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        ' The enumerator shares the live list rather than a copy, so edits made during a loop
        ' change what it reads.
        Return New AttachmentEnumerator(mvarAttachments)
    End Function 'GetEnumerator

    Private Class AttachmentEnumerator : Implements System.Collections.IEnumerator

        Private mvarAttachments As ArrayList
        ''' <summary>
        ''' Starting at -1 means MoveNext must run before Current is read.
        ''' </summary>
        Private mvarPosition As Integer = -1

        Public Sub New(ByVal Attach As ArrayList)
            mvarAttachments = Attach
        End Sub 'New

        Public ReadOnly Property Current() As Object Implements System.Collections.IEnumerator.Current
            Get
                ' Reading before the first MoveNext or after the end indexes outside the list, and
                ' ArrayList throws ArgumentOutOfRangeException.
                Current = mvarAttachments(mvarPosition)
            End Get
        End Property 'Current

        Public Function MoveNext() As Boolean Implements System.Collections.IEnumerator.MoveNext
            mvarPosition += 1

            ' With two entries, the first two calls reach positions 0 and 1 and return True, and
            ' the third reaches 2 and returns False.
            If (mvarPosition >= mvarAttachments.Count) Then
                Return False
            Else
                Return True
            End If
        End Function 'MoveNext

        Public Sub Reset() Implements System.Collections.IEnumerator.Reset
            mvarPosition = -1
        End Sub 'Reset

    End Class 'AttachmentEnumerator

End Class 'Attachments
End Namespace
