Partial Module ModLOGGING
    ''' <summary>
    ''' Nummern der Anmelde-Einträge im Bedienprotokoll (SysLog), wie frmRuntime sie schreibt.
    ''' </summary>
    Public Enum LOG_IDENTS
        ILLEGAL_LOGIN_ATTEMPT = 30
        VALID_LOGIN = 31
        INVALID_RIGHTS = 33
        INVALID_RIGHTS_RELOGIN = 34
    End Enum
End Module
