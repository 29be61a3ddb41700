''' <summary>
''' Shows an image file as a message window that closes on a click or when
''' glbEingabeDialogeSchliessen becomes True elsewhere. Setting Bilddatei loads the picture, sizes
''' the form to it and centers it over fr. Load centers it again and starts a 100 ms timer that
''' polls that flag. FormClosed stops the timer, and Disposed releases the timer and the image.
''' </summary>
Public Class frmBildmeldung

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Clearing the shared flag first stops a close request left over from an earlier dialog from
    ''' closing this form on its first timer tick.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        glbEingabeDialogeSchliessen = False
    End Sub

#End Region

    Public Property Bilddatei() As String
        Get
            Return m_strBilddatei
        End Get
        Set(ByVal Value As String)
            Dim nTitelleisteHoehe As Integer

            ' Height of the title bar and borders: a 300 pixel form with a 270 pixel client area
            ' gives 30, which is added back when the form is sized to the image.
            nTitelleisteHoehe = Me.Height - Me.ClientRectangle.Height

            m_strBilddatei = Value
            Dim bildAlt As System.Drawing.Image = pbBildmeldung.Image
            ' The loaded bitmap is copied and then disposed by Using, so the picture box holds
            ' only the copy and the file is no longer held open.
            Using bild As New System.Drawing.Bitmap(Value)
                pbBildmeldung.Image = New System.Drawing.Bitmap(bild)
            End Using
            If bildAlt IsNot Nothing Then bildAlt.Dispose()
            ' Images larger than the current form are stretched into a fixed 320 x 240 form;
            ' otherwise a 200 x 150 image with a 30 pixel title bar gives a 200 x 180 form.
            If pbBildmeldung.Image.Height > Me.Height - nTitelleisteHoehe Or _
              pbBildmeldung.Image.Width > Me.Width Then
                pbBildmeldung.SizeMode = PictureBoxSizeMode.StretchImage
                Me.Size = New System.Drawing.Size(320, 240)
                pbBildmeldung.Size = Me.ClientRectangle.Size
            Else
                Me.Size = New System.Drawing.Size(pbBildmeldung.Image.Width, pbBildmeldung.Image.Height + nTitelleisteHoehe)
                pbBildmeldung.Size = Me.ClientRectangle.Size
            End If
            Me.Location = New System.Drawing.Point(fr.Left + CInt((fr.Width - Me.Width) / 2), fr.Top + CInt((fr.Height - Me.Height) / 2))
        End Set
    End Property

#Region "Member variables"
    Private m_strBilddatei As String
#End Region

    Private Sub pbBildmeldung_Click(ByVal sender As Object, _
                                    ByVal e As System.EventArgs) Handles pbBildmeldung.Click
        Me.Close()
    End Sub

    Private Sub pbBildmeldung_ParentChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbBildmeldung.ParentChanged
        If MouseUnsichtbar Then
            Call ShowCursor(0)
        End If
    End Sub

    Private Sub frmBildmeldung_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        ' Load starts the watch again if the form is shown again.
        VonAussenSchliessenUeberwachung.Enabled = False
    End Sub

    Private Sub frmBildmeldung_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        If pbBildmeldung.Image IsNot Nothing Then pbBildmeldung.Image.Dispose()
        VonAussenSchliessenUeberwachung.Dispose()
    End Sub

    Private Sub frmBildmeldung_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Location = New System.Drawing.Point(fr.Left + CInt((fr.Width - Me.Width) / 2), fr.Top + CInt((fr.Height - Me.Height) / 2))

        VonAussenSchliessenUeberwachung.Interval = 100
        VonAussenSchliessenUeberwachung.Enabled = True
    End Sub

    Private WithEvents VonAussenSchliessenUeberwachung As New System.Windows.Forms.Timer

    Private Sub VonAussenSchliessenUeberwachung_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles VonAussenSchliessenUeberwachung.Tick
        If glbEingabeDialogeSchliessen Then
            VonAussenSchliessenUeberwachung.Enabled = False
            Me.Close()
        End If

    End Sub

End Class
