' 160_KillCALROZO Module1.vb names its PROCESSENTRY32 with the namespace of its own program
' (KillCALROZO). Compiled into the runtime, that name is this class.
Namespace Global.KillCALROZO
    Friend Class PROCESSENTRY32
        Inherits Global.CALROZO.Module1.PROCESSENTRY32
        Public Sub New()
        End Sub
        Public Sub New(ByVal aData() As Byte)
            MyBase.New(aData)
        End Sub
    End Class
End Namespace
