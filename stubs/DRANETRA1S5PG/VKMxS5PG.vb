' Stand-in for the 32-bit COM driver "DRANETRA1S5PG.VKMxS5PG" (SIMATIC S5 AS511 PG, not to be had) that
' 071_DRANETRAGeneric bridges to as DRANETRA_5.dll; its ProgID is this class's full name. It holds the
' S5's data words in this process instead of a serial line: a job given in row 0 of the 2 x 300
' array is answered on the next call in row 1, whose word 9 counts the answers, as the COM driver did.
' Row 0: 1 job type (2 read, 3 write), 23 data block, 24 offset, 25 count, data from 30.
Public Class VKMxS5PG
    Private ReadOnly m_Speicher As New Dictionary(Of Integer, Short())
    Private m_Auftrag() As Short
    Private m_Zaehler As Short

    Public Sub DRANETRA_Init(ByRef iVDF() As Short)
        m_Auftrag = Nothing
    End Sub

    Public Sub DRANETRA_Auftrag(ByRef iVKKDat(,) As Short, ByRef sServerName As String, ByRef sTopicName As String, ByRef sGlobalName As String)
        If m_Auftrag Is Nothing Then
            ReDim m_Auftrag(299)
            For i As Integer = 0 To 299
                m_Auftrag(i) = iVKKDat(0, i)
            Next
            Exit Sub
        End If
        If Not m_Speicher.ContainsKey(m_Auftrag(23)) Then m_Speicher(m_Auftrag(23)) = New Short(2047) {}
        Dim Baustein() As Short = m_Speicher(m_Auftrag(23))
        For i As Integer = 0 To m_Auftrag(25) - 1
            If m_Auftrag(1) = 3 Then Baustein(m_Auftrag(24) + i) = m_Auftrag(30 + i) Else m_Auftrag(30 + i) = Baustein(m_Auftrag(24) + i)
        Next
        m_Zaehler = CShort((m_Zaehler + 1) Mod 30000)
        m_Auftrag(9) = m_Zaehler
        For i As Integer = 0 To 299
            iVKKDat(1, i) = m_Auftrag(i)
        Next
        m_Auftrag = Nothing
    End Sub

    Public Sub DRANETRA_Beenden(ByRef iVKKInit() As Short)
        m_Auftrag = Nothing
    End Sub
End Class
