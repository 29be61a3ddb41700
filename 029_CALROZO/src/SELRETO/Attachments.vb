' Keeps an ordered list of attachment strings and lets For Each walk it through a private
' enumerator that indexes the same list, so changes made during a loop affect what the loop sees.
Namespace SELRETO
Public Class Attachments
    Implements IEnumerable

    Dim mvarAttachments As New ArrayList
    Private Class AttachmentEnumerator
        Implements IEnumerator

        Dim mvarAttachments As ArrayList
        Dim mvarPosition As Integer

#Region "IEnumerator implementation"
        Public Sub New(ByVal Attach As ArrayList)
            mvarAttachments = Attach
            Reset()
        End Sub

        Public ReadOnly Property Current() As Object Implements System.Collections.IEnumerator.Current
            Get
                ' Reading before the first MoveNext or after the last item raises an
                ' index-out-of-range error from ArrayList.
                Return mvarAttachments.Item(mvarPosition)
            End Get
        End Property

        Public Function MoveNext() As Boolean Implements System.Collections.IEnumerator.MoveNext
            mvarPosition += 1
            ' With an empty list, the first call gives 0 < 0, False.
            Return (mvarPosition < mvarAttachments.Count)
        End Function

        Public Sub Reset() Implements System.Collections.IEnumerator.Reset
            ' Starting at -1 makes the first MoveNext land on index 0.
            mvarPosition = -1
        End Sub
#End Region


    End Class

    Public ReadOnly Property Count() As Integer
        Get
            Return mvarAttachments.Count
        End Get
    End Property

    Public Sub Clear()
        mvarAttachments.Clear()
    End Sub
    Public Sub AddAttachment(ByVal Attach As String)
        mvarAttachments.Add(Attach)
    End Sub
    Public Sub RemovemAttachment(ByVal Attach As String)
        ' Only the first equal string is removed; an absent string changes nothing.
        mvarAttachments.Remove(Attach)
    End Sub

#Region "IEnumerable Implementation"

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return New AttachmentEnumerator(mvarAttachments)
    End Function

#End Region

End Class
End Namespace
