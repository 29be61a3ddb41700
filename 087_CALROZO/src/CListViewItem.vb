''' <summary>
''' Builds a ListView row whose first column is a timestamp and whose subitems are the one-based
''' number, text, help file and picture link, in that order. The timestamp uses the
''' MeldesystemDateTime format when one is set, falling back to the short time if that format
''' throws; otherwise it shows the day and long time, adding milliseconds except on Windows CE.
''' </summary>
Public Class CListViewItem
    Inherits ListViewItem
    Public Tag As Object
    Public Sub New(ByVal Text As String, ByVal Zeitpunkt As Date, ByVal Tag As Integer, ByVal HelpFile As String, ByVal PictureLink As String)
        If (Not MeldesystemDateTime Is Nothing) AndAlso MeldesystemDateTime.Length > 0 Then
            Dim strDateTime As String = String.Empty
            Try
                strDateTime = Zeitpunkt.ToString(MeldesystemDateTime)
            Catch
                strDateTime = Zeitpunkt.ToShortTimeString
            End Try
            Me.Text = strDateTime
        Else
            If Environment.OSVersion.Platform = PlatformID.WinCE Then
                Me.Text = Zeitpunkt.Day.ToString & " - " & Zeitpunkt.ToLongTimeString
            Else
                Me.Text = Zeitpunkt.Day.ToString & " - " & Zeitpunkt.ToLongTimeString & "," & Zeitpunkt.Millisecond.ToString("000")
            End If
        End If
        ' Shown one-based: a Tag of 0 appears as "1", while Me.Tag keeps the zero-based value.
        SubItems.Add((Tag + 1).ToString)
        SubItems.Add(Text)
        SubItems.Add(HelpFile)
        SubItems.Add(PictureLink)
        ' Me.Tag is the public field declared in this class, which hides the inherited
        ' ListViewItem.Tag.
        Me.Tag = Tag
    End Sub
End Class
