Imports System.IO

Partial Public Class frmRuntime

    ''' <summary>
    ''' Laden des Fensters: das Hauptfenster füllt den Bildschirm und zeigt die Statusleiste,
    ''' dann kommen Meldesystem und Passwortklick (AddEventHandler) und die Protokollbilder.
    ''' Das Startbild baut der Haupttakt (glbMenüBildWechsel).
    ''' </summary>
    Private Sub frmRuntime_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        If Not m_bBildImBild Then
            Me.Bounds = Screen.PrimaryScreen.Bounds
            If Projekt.OhneStatusleiste = 0 Then
                m_statusleiste.Show(Me)
                m_statusleiste.Location = New Point(glb_DesktopX, glb_DesktopY)
            End If
        End If
        m_FormSize = Me.ClientSize
        ' Bildschirmbereich, in den Eingabedialoge sich setzen (GetScreenRect, frmAlphaCode)
        If Not m_bBildImBild Then
            glb_DesktopX = Me.Left
            glb_DesktopY = Me.Top
            glb_DesktopW = Me.Width
            glb_DesktopH = Me.Height
        End If
        AddEventHandler()
        GetProtokollbilder()
    End Sub

    ''' <summary>
    ''' Hintergrundbild aus einer Datei (BILD_nnn.png oder ChangePicture); fehlt die Datei, bleibt
    ''' das Bild ohne Hintergrund und ohne Beschriftungen.
    ''' </summary>
    Public Sub SetzeHintergrundbild(ByVal Dateiname As String)
        Dim neu As Bitmap = Nothing
        If File.Exists(Dateiname) Then
            Using geladen As New Bitmap(Dateiname)
                neu = New Bitmap(geladen)
            End Using
        End If
        ' Beschriftungen (BezeichnungHinzufügen) zeichnen über m_Graphics in das Hintergrundbild.
        If m_Graphics IsNot Nothing Then m_Graphics.Dispose()
        m_Graphics = Nothing
        If m_Hintergrundbild IsNot Nothing Then m_Hintergrundbild.Dispose()
        m_Hintergrundbild = neu
        If neu IsNot Nothing Then m_Graphics = Graphics.FromImage(neu)
        ' Farbschalter füllen in das Hintergrundbild: sie bekommen das neue.
        For Each c As Control In Me.Controls
            If TypeOf c Is CFormFarbschalter Then CType(c, CFormFarbschalter).SetzeHintergrundbild(m_Hintergrundbild)
        Next
        m_bmpOff = Nothing
        Me.Invalidate()
    End Sub

End Class
