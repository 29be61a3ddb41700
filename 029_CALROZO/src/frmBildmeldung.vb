''' <summary>
''' Shows a picture notice read from the file path in Bilddatei, so that property must be set before
''' the form loads; with no path the picture box stays empty. The picture is loaded when the box's
''' parent changes, or on Load if it is still missing. It is copied into a new Bitmap so the file is
''' released when the Using ends, and that copy is disposed with the form. A click on the picture,
''' or glbEingabeDialogeSchliessen becoming true, closes the form, and title-bar double-clicks are
''' swallowed so their default action never runs.
''' </summary>
Public Class frmBildmeldung

    Public Sub New()
        'Diese Methode wird vom Windows Form-Designer benötigt.
        InitializeComponent()
    End Sub

    Private m_strBilddatei As String
    Public Property Bilddatei() As String
        Get
            Return m_strBilddatei
        End Get
        Set(ByVal Value As String)
            m_strBilddatei = Value
        End Set
    End Property

    Private Sub pbBildmeldung_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbBildmeldung.Click
        Close()
    End Sub

    Private Sub pbBildmeldung_ParentChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbBildmeldung.ParentChanged
        If String.IsNullOrEmpty(Bilddatei) Then Return
        Using bild As Image = Image.FromFile(Bilddatei)
            pbBildmeldung.Image = New Bitmap(bild)
        End Using
    End Sub

    Private Sub frmBildmeldung_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        If pbBildmeldung.Image IsNot Nothing Then pbBildmeldung.Image.Dispose()
    End Sub

    Private Sub frmBildmeldung_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If pbBildmeldung.Image Is Nothing Then pbBildmeldung_ParentChanged(pbBildmeldung, EventArgs.Empty)
        ' The timer polls glbEingabeDialogeSchliessen every 250 ms, so other code can close the
        ' notice; else it stays open until clicked.
        VonAussenSchliessenUeberwachung.Interval = 250
        VonAussenSchliessenUeberwachung.Start()
    End Sub

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Const WM_NCLBUTTONDBLCLK As Int32 = &HA3
        If m.Msg <> WM_NCLBUTTONDBLCLK Then MyBase.WndProc(m)
    End Sub

    Private Sub VonAussenSchliessenUeberwachung_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VonAussenSchliessenUeberwachung.Tick
        If glbEingabeDialogeSchliessen Then Me.Close()
    End Sub

End Class
