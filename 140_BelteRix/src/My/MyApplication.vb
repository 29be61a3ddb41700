Namespace My

    ' The program is frm_main, started with "<kanal> <projectpath> IP=host[:port] TOKEN=...".
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.BelteRix.frm_main
        End Sub
    End Class

End Namespace
