#Region "TIDStore"

''' <summary>
''' Represents one entry in the TID store
''' </summary>
Public Class TIDStoreEntry

    Friend TID As String

    Friend Status As TIDStatus

    ''' <summary>
    ''' Unsigned, so an index can never be negative.
    ''' </summary>
    Friend index As UInteger

End Class
#End Region
