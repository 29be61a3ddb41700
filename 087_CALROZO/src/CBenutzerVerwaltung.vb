' Keeps a table of user accounts (slot 0 system manager, slots 1 to 32 ordinary users) with
' passwords, rights and flags, and tracks who is logged in. Initialisieren builds defaults, then
' loads binary .dat files, or older hex-coded text files when none of the first three exist;
' CheckforUpdate reloads changed .dat files and Speichern writes them back. Login methods set the
' current user, and a one-shot timer rearmed by TimerZurücksetzen, locked together with logoff,
' clears it after UserLoginTime seconds. With the global LDAP flag set, credentials and rights
' come from directory calls through cScriptCALROZO.
Imports System.IO
Imports System.Text
Imports System.Runtime.InteropServices
Imports System.Threading
Imports CALROZO.ModLOGGING
Imports CALROZO.ModGlobal
Imports CALROZO.clsDebug
Imports System.Uri
Imports FirebirdSql.Data.FirebirdClient
Imports System.ComponentModel
''' <summary>
''' m_Benutzer stays Nothing until Initialisieren allocates slots 0 to 32, so every other member
''' needs Initialisieren to have run first; index 0 is the system manager and 1 to 32 are ordinary
''' users, the layout every loader and saver relies on.
''' </summary>
Public Class CBenutzerVerwaltung
    ''''''''''''''''''''''
    '      USERS         '
    ''''''''''''''''''''''
    Private m_Benutzer() As CBenutzer
    ''' <summary>
    ''' Minimum password length enforced by SetNewUserPasswort; Diverses_Laden defaults it to 1, and
    ''' LoadUserPwd_PRO clamps the stored value to 0..12.
    ''' </summary>
    Private m_MinCodeLen As Integer
    ''' <summary>
    ''' Password expiry in days; the binary loader clamps it to 0..365 and both file formats persist
    ''' it.
    ''' </summary>
    Private m_CodeExpiration As Integer
    ''' <summary>
    ''' Number of character classes a new password needs (0..4, see CheckPWComplexity); 0 turns the
    ''' complexity check off and also makes Login compare passwords without regard to case.
    ''' </summary>
    Private m_CodeComplexity As Integer
    Public Property MinCodeLen() As Integer
        Get
            Return m_MinCodeLen
        End Get
        Set(ByVal value As Integer)
            m_MinCodeLen = value
        End Set
    End Property
    Public Property CodeComplexity() As Integer
        Get
            Return m_CodeComplexity
        End Get
        Set(ByVal value As Integer)
            m_CodeComplexity = value
        End Set
    End Property
    Public Property CodeExpiration() As Integer
        Get
            Return m_CodeExpiration
        End Get
        Set(ByVal value As Integer)
            m_CodeExpiration = value
        End Set
    End Property
    ''' <summary>
    ''' Inactivity timeout in seconds; the setter also switches password remembering, so a value of
    ''' 0 or below disables it and any positive value enables it, which is how loading the settings
    ''' files turns the feature on or off.
    ''' </summary>
    Public Property UserLoginTime() As Integer
        Get
            Return m_iUserLoginTimeOut
        End Get
        Set(ByVal value As Integer)
            m_iUserLoginTimeOut = value
            If value > 0 Then
                m_bSaveUserLogin = True
            Else
                m_bSaveUserLogin = False
            End If
        End Set
    End Property
    ''' <summary>
    ''' Default indexer with no bounds check: indexes outside 0..32 throw, and before Initialisieren
    ''' the array is Nothing.
    ''' </summary>
    Default Public Property Benutzer(ByVal index As Integer) As CBenutzer
        Get
            Return m_Benutzer(index)
        End Get
        Set(ByVal Value As CBenutzer)
            m_Benutzer(index) = Value
        End Set
    End Property
    Private m_AktuellerUser As CBenutzer
    ''' <summary>
    ''' Shared placeholder assigned as current user on logoff and timeout, so m_AktuellerUser is
    ''' never set to Nothing by those paths and callers can read its name without a null check.
    ''' </summary>
    Private m_User_Off As New CBenutzer("", "", -1)
    Public Property Akt_Benutzer() As CBenutzer
        Get
            Return m_AktuellerUser
        End Get
        Set(ByVal value As CBenutzer)
            m_AktuellerUser = value
        End Set
    End Property
    ''' <summary>
    ''' Right names for slots 1 to 32, loaded from VREBEZ.TXT; in LDAP mode a right is granted when
    ''' the user belongs to a directory group whose name equals the entry, ignoring case.
    ''' </summary>
    Public RechteBezeichnungen(0 To 32) As String
    Private m_ldapUserDisplayName As String
    ''' <summary>
    ''' Falls back to the current user's name whenever no display name was stored, so outside LDAP
    ''' mode it returns Benutzername.
    ''' </summary>
    Public ReadOnly Property LDAPUserDisplayName() As String
        Get
            If Not m_ldapUserDisplayName Is Nothing AndAlso m_ldapUserDisplayName <> String.Empty Then
                Return m_ldapUserDisplayName
            Else
                Return m_AktuellerUser.Benutzername
            End If
        End Get
    End Property
    ''' <summary>
    ''' The getter has a side effect: with UserLoginTime at 0 or below it wipes the remembered
    ''' password first, so it then returns True. It returns False only while a password is
    ''' remembered and the timeout is positive.
    ''' </summary>
    Public ReadOnly Property PasswortNotwendig() As Boolean
        Get
            If UserLoginTime <= 0 Then
                m_strSavedPassword = ""
            End If
            If m_strSavedPassword.Length > 0 Then
                Return False
            Else
                Return True
            End If
        End Get
    End Property
    ''' <summary>
    ''' Name of the user logged in through Anmelden or AnmeldenOhnePW; logoff and timeout move it
    ''' into glb_OldUsername and clear it.
    ''' </summary>
    Private m_AktBenutzer As String = String.Empty
    ''' <summary>
    ''' Callback handed to the thread-pool timer; it runs on a pool thread, not the UI thread.
    ''' </summary>
    Private m_delUserLoginTimeout As New TimerCallback(AddressOf UserLoginTimeout)
    ''' <summary>
    ''' Serializes the login methods, SaveUserLogin and the timer callback, so a timeout cannot
    ''' interleave with a login or logoff.
    ''' </summary>
    Private m_objLoginLock As New Object
    Private m_UserLoginTimer As System.Threading.Timer = Nothing
    ''' <summary>
    ''' Time of the last TimerZurücksetzen; UserLoginTimerValue and UserLoginTimeout measure the
    ''' remaining time from it.
    ''' </summary>
    Private m_UserLoginTimerDate As Date
    Private m_bSaveUserLogin As Boolean = False
    ''' <summary>
    ''' Password remembered after a successful login; PasswortNotwendig tests whether it is empty.
    ''' </summary>
    Private m_strSavedPassword As String = String.Empty
    ''' <summary>
    ''' -1 means disabled until the settings are loaded or a script enables it.
    ''' </summary>
    Private m_iUserLoginTimeOut As Integer = -1
    ''' <summary>
    ''' Seconds left before the automatic logoff, returned as a boxed Long. Example: timeout 300 and
    ''' last reset 120 s ago gives 300 - 120 = 180. With no user name, or with the timeout at -1,
    ''' the result is 0, and negatives are clipped to 0.
    ''' </summary>
    Public ReadOnly Property UserLoginTimerValue()
        'timeOut    -1=deaktiviert
        '            x>0 timeOut in sekunden
        Get
            If m_AktuellerUser Is Nothing Then Return 0
            If m_AktuellerUser.Benutzername Is Nothing Then Return 0
            If m_AktuellerUser.Benutzername.Length < 1 Then Return 0
            ' Whole seconds elapsed since the last reset.
            Dim diff As Long = DateDiff(DateInterval.Second, m_UserLoginTimerDate, Date.Now)
            Dim rest As Long = m_iUserLoginTimeOut - diff
            If rest < 0 Then rest = 0
            If rest > Int32.MaxValue Then rest = Int32.MaxValue
            Return rest
        End Get
    End Property
    ''' <summary>
    ''' Restarts the inactivity countdown, but only while remembering is enabled. The first call
    ''' creates a one-shot timer (period -1 means no repeat); later calls only move its due time, so
    ''' one timer object is reused. The recorded reset time lets the callback notice a reset that
    ''' raced with it.
    ''' </summary>
    Public Sub TimerZurücksetzen()
        Try
            If m_bSaveUserLogin Then
                If m_UserLoginTimer Is Nothing Then
                    If m_iUserLoginTimeOut > 0 Then
                        ' Due time in milliseconds; a timeout of 300 s gives 300000 ms.
                        m_UserLoginTimer = New System.Threading.Timer(m_delUserLoginTimeout, Nothing, m_iUserLoginTimeOut * 1000, -1)
                    End If
                Else
                    m_UserLoginTimer.Change(m_iUserLoginTimeOut * 1000, -1)
                End If
                ' Updated even when no timer exists, so UserLoginTimerValue counts from this
                ' moment.
                m_UserLoginTimerDate = Date.Now
            End If
        Catch ex As Exception
            MsgBox("error timerrücksetzen" & vbCr & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' The user name is not used; this always logs off through SaveUserLogin status 3 with a
    ''' timeout of 0.
    ''' </summary>
    Public Sub LogOff(Optional ByVal Username As String = "")
        SaveUserLogin(3, 0)
    End Sub
    ''' <summary>
    ''' Status 0 disables remembering, 1 enables it with a new timeout, 2 forgets the password but
    ''' keeps the user, 3 logs off; other values do nothing. Any exception disposes the timer so a
    ''' later TimerZurücksetzen creates a fresh one.
    ''' </summary>
    Public Sub SaveUserLogin(ByVal Status As Integer, ByVal Timeout As Integer)
        ' wird vom Script aus aufgerufen
        SyncLock m_objLoginLock
        Try
            Select Case Status
                Case 0
                    ' Deaktivieren
                    m_strSavedPassword = String.Empty
                    ' Clearing the flag makes TimerZurücksetzen a no-op until status 1 re-enables
                    ' it.
                    m_bSaveUserLogin = False
                    m_strSavedPassword = String.Empty
                    If m_UserLoginTimer Is Nothing = False Then
                        m_UserLoginTimer.Dispose()
                        m_UserLoginTimer = Nothing
                    End If
                    ' With -1, UserLoginTimerValue reports 0 and TimerZurücksetzen would not
                    ' create a new timer.
                    m_iUserLoginTimeOut = -1
                Case 1
                    ' Aktivieren
                    m_iUserLoginTimeOut = Timeout
                    ' TimerZurücksetzen checks this flag, so it must be set before the call.
                    m_bSaveUserLogin = True
                    TimerZurücksetzen()
                Case 2
                    ' Passwort vergessen
                    m_strSavedPassword = String.Empty
                    ' The flag is left as it is, so when remembering is off the following reset
                    ' does nothing.
                    m_iUserLoginTimeOut = Timeout
                    TimerZurücksetzen()
                Case 3
                    ' LogOff
                    m_strSavedPassword = String.Empty
                    ' The outgoing name is kept in glb_OldUsername before it is cleared.
                    glb_OldUsername = m_AktBenutzer
                    m_AktBenutzer = String.Empty
                    ' The configured timeout is swapped for the argument only during the reset and
                    ' restored afterwards, so logoff does not lose the setting. With LogOff's 0 no
                    ' new timer is created, but an existing one is moved to fire at once; its
                    ' callback waits for this lock and then sees the restored timeout.
                    Dim bUserLoginTimeOutBak As Integer = m_iUserLoginTimeOut
                    m_iUserLoginTimeOut = Timeout
                    ' Switches to the shared placeholder account instead of Nothing.
                    m_AktuellerUser = m_User_Off
                    If LDAP Then BenutzerVerwaltung.Akt_Benutzer.Benutzername = String.Empty
                    TimerZurücksetzen()
                    m_iUserLoginTimeOut = bUserLoginTimeOutBak
            End Select
        Catch ex As Exception
            If m_UserLoginTimer Is Nothing = False Then
                m_UserLoginTimer.Dispose()
                m_UserLoginTimer = Nothing
            End If
        End Try
        End SyncLock
    End Sub
    ''' <summary>
    ''' User number last handed to SchreibePV16; the login methods overwrite it.
    ''' </summary>
    Private m_iBenutzerNr As Integer = -1
    ''' <summary>
    ''' Set once by AktUserAdr; from then on each password login also writes the user number.
    ''' </summary>
    Private m_bAktUserAdr As Boolean = False
    Private m_pvAktUser As PVADR
    ''' <summary>
    ''' Enables publishing of the current user's number and writes it right away. The address is
    ''' updated only when Gruppe and PV both lie in 0..256; otherwise the previous address is
    ''' reused, but the write still happens. m_AktuellerUser must not be Nothing.
    ''' </summary>
    Public Sub AktUserAdr(ByVal Gruppe As Integer, ByVal PV As Integer)
        m_bAktUserAdr = True
        If Gruppe <= 256 And Gruppe >= 0 And PV <= 256 And PV >= 0 Then
            m_pvAktUser.GR = Gruppe
            m_pvAktUser.PV = PV
            m_pvAktUser.BitAnzahl = 16
        End If
        m_iBenutzerNr = m_AktuellerUser.Benutzernummer
        SchreibePV16(m_iBenutzerNr, m_pvAktUser, -1)
    End Sub
    ''' <summary>
    ''' Timer callback. It takes the login lock, then checks whether a reset happened after the
    ''' timer was scheduled: if the deadline from m_UserLoginTimerDate still lies ahead, it re-arms
    ''' for the remainder and returns. Example: timeout 60 s, reset 30 s before the callback runs,
    ''' so the timer is moved by 30000 ms instead of logging off.
    ''' </summary>
    Private Sub UserLoginTimeout(ByVal state As Object)
        SyncLock m_objLoginLock
            Dim rest As Double = (m_UserLoginTimerDate.AddSeconds(m_iUserLoginTimeOut) - Date.Now).TotalMilliseconds
            If rest > 0 AndAlso Not m_UserLoginTimer Is Nothing Then
                ' Zeit wurde zwischenzeitlich zurückgesetzt
                m_UserLoginTimer.Change(CLng(rest), -1)
                Exit Sub
            End If
            ' Deadline passed: same cleanup as a logoff, except that the timer is not re-armed.
            m_strSavedPassword = String.Empty
            glb_OldUsername = m_AktBenutzer
            m_AktBenutzer = String.Empty
            m_AktuellerUser = m_User_Off
        End SyncLock
    End Sub
    ''' <summary>
    ''' Checks credentials for a remote web login without changing the current user, and writes one
    ''' SysLog entry per decision: 30 when the credentials fail, 35 for an inactive local account,
    ''' 33 when remote login is not permitted, 31 when all checks pass. Null arguments or an
    ''' exception return False without logging.
    ''' </summary>
    Public Function isWebRemoteLoginAllowed(ByVal username As String, ByVal password As String, ByVal sIP As String) As Boolean
        ' zb: isWebRemoteLoginAllowed("onlineuser","123","192.168.1.1")
        Dim bPwdCorrect As Boolean = False, bWebRemoteLoginAllowed As Boolean = False, bAccountActive As Boolean = False
        Dim bResult As Boolean = False
        Try
            If Not username Is Nothing AndAlso Not password Is Nothing Then
                If LDAP Then
                    Dim ldapGroups() As String = Nothing
                    ' In LDAP mode remote login needs membership in a directory group with this
                    ' fixed name, compared without regard to case.
                    Dim ldapWebRemoteLoginGroup As String = "LanneTecWebRemoteLogin"
                    Try
                        If Not cScriptCALROZO Is Nothing AndAlso cScriptCALROZO.VerifyLDAPUser(LDAP_Domain, username, password) Then
                            bPwdCorrect = True
                            ldapGroups = cScriptCALROZO.GetLDAPGroups(LDAP_Domain, username, password)
                            If Not ldapGroups Is Nothing AndAlso ldapGroups.Length > 0 Then
                                Dim i As Integer
                                For i = 0 To ldapGroups.Length - 1
                                    If String.Compare(ldapGroups(i), ldapWebRemoteLoginGroup, True) = 0 Then
                                        bWebRemoteLoginAllowed = True
                                        Exit For
                                    End If
                                Next
                            End If
                        End If
                    Catch
                        ' don't write to trace. ldap server is not reachable
                    Finally
                        ldapGroups = Nothing
                        ldapWebRemoteLoginGroup = Nothing
                    End Try
                    ' An unreachable directory leaves bPwdCorrect False, so it is logged the same
                    ' way as a wrong password.
                    If bPwdCorrect = False Then
                        ModLOGGING.SysLog(30, "Web-Remote Login: " & sIP, 0, 0, "", "", "", username)
                    ElseIf bWebRemoteLoginAllowed = False Then
                        ModLOGGING.SysLog(33, "Web-Remote Login: " & sIP, 0, 0, "", "", "", username)
                    Else
                        ModLOGGING.SysLog(31, "Web-Remote Login: " & sIP, 0, 0, "", "", "", username)
                    End If
                    Return bPwdCorrect AndAlso bWebRemoteLoginAllowed
                Else
                    Dim i As Integer
                    Dim user As CBenutzer
                    ' The local path scans every slot, including the system manager, and the first
                    ' name match, ignoring case, decides the outcome.
                    If Not m_Benutzer Is Nothing AndAlso m_Benutzer.Length > 0 Then
                        For Each user In m_Benutzer
                            If Not user Is Nothing Then
                                If String.Compare(user.Benutzername, username, True) = 0 Then
                                    ' Passwort prüfen
                                    If (String.Compare(user.Passwort, password, True) = 0) Then
                                        ' This comparison also ignores case, so "Secret" and
                                        ' "SECRET" both pass.
                                        bPwdCorrect = True
                                        If user.BenutzerAccountAktiv Then
                                            bAccountActive = True
                                            bWebRemoteLoginAllowed = user.WebRemoteLoginAllowed
                                        End If
                                    End If
                                    ' Stops at the first name match even when the password was
                                    ' wrong, so later entries with the same name are never tried.
                                    Exit For
                                End If
                            End If
                        Next
                    End If
                    ' Codes are checked in order, so a wrong password on an inactive account is
                    ' logged as 30, not 35.
                    If bPwdCorrect = False Then
                        ModLOGGING.SysLog(30, "Web-Remote Login: " & sIP, 0, 0, "", "", "", username)
                    ElseIf bAccountActive = False Then
                        ModLOGGING.SysLog(35, "Web-Remote Login: " & sIP, 0, 0, "", "", "", username)
                    ElseIf bWebRemoteLoginAllowed = False Then
                        ModLOGGING.SysLog(33, "Web-Remote Login: " & sIP, 0, 0, "", "", "", username)
                    Else
                        ModLOGGING.SysLog(31, "Web-Remote Login: " & sIP, 0, 0, "", "", "", username)
                    End If
                    Return bPwdCorrect AndAlso bAccountActive AndAlso bWebRemoteLoginAllowed
                End If
            End If
        Catch : End Try
        Return False
    End Function
    ''' <summary>
    ''' Checks whether the current user has right number Passwortberechtigung, showing the mode-3
    ''' dialog modally when not. The system manager always passes. In LDAP mode the right is a
    ''' directory group named by RechteBezeichnungen; locally it is the current user's default
    ''' indexer.
    ''' </summary>
    Public Function BerechtigungVorhanden(ByVal Passwortberechtigung As Integer) As Boolean
        If LDAP Then
            Dim ldapGroups() As String = Nothing
            Dim ldapUsername As String = Nothing
            Dim ldapPassword As String = Nothing
            Dim bHasAuth As Boolean = False
            Try
                If Not m_AktuellerUser Is Nothing Then
                    ldapUsername = m_AktuellerUser.Benutzername
                    ldapPassword = m_AktuellerUser.Passwort
                    ' Matches the system manager by its stored name; every other check re-verifies
                    ' the stored password against the directory and fetches the user's groups, so
                    ' each call makes directory round trips.
                    If m_AktuellerUser.Benutzername = Benutzer(0).Benutzername Then
                        Return True
                    ElseIf Not cScriptCALROZO Is Nothing AndAlso cScriptCALROZO.VerifyLDAPUser(LDAP_Domain, ldapUsername, ldapPassword) Then
                        ldapGroups = cScriptCALROZO.GetLDAPGroups(LDAP_Domain, ldapUsername, ldapPassword)
                        If Not ldapGroups Is Nothing AndAlso ldapGroups.Length > 0 Then
                            Dim i As Integer
                            For i = 0 To ldapGroups.Length - 1
                                If String.Compare(ldapGroups(i), RechteBezeichnungen(Passwortberechtigung), True) = 0 Then
                                    bHasAuth = True
                                    Exit For
                                End If
                            Next
                        End If
                    End If
                End If
            Catch
                ' don't write to trace. ldap server is not reachable
            Finally
                ldapGroups = Nothing
                ldapUsername = Nothing
                ldapPassword = Nothing
            End Try
            ' Any directory failure ends here with bHasAuth False, so the user sees the denial
            ' dialog.
            If bHasAuth = False Then
                ' Benutzer hat nicht ausreichende Benutzerrechte! Aktion verweigert
                Dim HinWeis As frmBenutzerverwaltungHinWeis = New frmBenutzerverwaltungHinWeis
                HinWeis.SetModus(3)
                HinWeis.ShowDialog()
                HinWeis.Dispose()
                HinWeis = Nothing
                Return False
            Else
                Return bHasAuth
            End If
        Else
            ' Reloads any .dat file changed on disk first, so rights edited elsewhere apply to the
            ' next check.
            CheckforUpdate()    ' from harddisk
            ' Uses CBenutzer's default property to read the right's flag.
            If m_AktuellerUser(Passwortberechtigung) = True Then
                Return True
            ElseIf m_AktuellerUser.Benutzername = Benutzer(0).Benutzername Then
                ' if logged in as SYSTEM MANAGER -> Berechtigung!
                Return True
            Else
                ' Benutzer hat nicht ausreichende Benutzerrechte! Aktion verweigert
                Dim HinWeis As frmBenutzerverwaltungHinWeis = New frmBenutzerverwaltungHinWeis
                HinWeis.SetModus(3)
                HinWeis.ShowDialog()
                HinWeis.Dispose()
                HinWeis = Nothing
                Return False
            End If
        End If
    End Function
    ''' <summary>
    ''' Dialog-free check for a named user. Right 0 is always granted; otherwise names are compared
    ''' trimmed and without regard to case, the first match decides, and an unknown name, empty name
    ''' or exception gives False. In LDAP mode only the local table is consulted.
    ''' </summary>
    Public Function BenutzerHatBerechtigung(ByVal user As String, ByVal berechtigung As Integer) As Boolean
        Try
            If Not LDAP Then CheckforUpdate()    ' on harddisk
            ' Right 0 counts as "no right needed", even for unknown users.
            If berechtigung = 0 Then
                Return True
            ElseIf Not user Is Nothing AndAlso user <> String.Empty Then
                If Not m_Benutzer Is Nothing AndAlso m_Benutzer.Length > 0 Then
                    Dim i As Integer
                    For i = 0 To m_Benutzer.Length - 1
                        If Not m_Benutzer(i) Is Nothing Then
                            If Not m_Benutzer(i).Benutzername Is Nothing Then
                                If String.Compare(m_Benutzer(i).Benutzername.Trim, user.Trim, True) = 0 Then
                                    Return m_Benutzer(i).Item(berechtigung)
                                End If
                            End If
                        End If
                    Next
                End If
            End If
        Catch : End Try
        Return False
    End Function
    ''' <summary>
    ''' In LDAP mode every user counts as active. Locally the first case-insensitive name match
    ''' decides, showing the mode-2 dialog for an inactive account. An unknown name returns the
    ''' Boolean default False without any dialog.
    ''' </summary>
    Public Function BenutzerAktiv(ByVal Username As String) As Boolean
        Try

            If LDAP Then
                Return True
            Else
                CheckforUpdate()    ' on harddisk
                For Each Benutzer As CBenutzer In m_Benutzer
                    ' The loop variable shadows the Benutzer indexer inside this loop.
                    If Not Benutzer.Benutzername Is Nothing AndAlso Benutzer.Benutzername.ToLower = Username.ToLower Then
                        If Benutzer.BenutzerAccountAktiv = False Then
                            Dim HinWeis As frmBenutzerverwaltungHinWeis = New frmBenutzerverwaltungHinWeis
                            HinWeis.SetModus(2)
                            HinWeis.ShowDialog()
                            HinWeis.Dispose()
                        End If
                        ' The dialog is modal, so the result is returned only after the user
                        ' closes it.
                        Return Benutzer.BenutzerAccountAktiv
                    End If
                Next
            End If
        Catch ex As Exception
            MsgBox("error benutzeraktiv" & vbCr & ex.ToString)
        End Try
    End Function
    ''' <summary>
    ''' Logs in by name alone, no password. A case-sensitive match on the system manager's stored
    ''' name returns early, so the timer is not reset and no number is written. The literal "SYSTEM
    ''' MANAGER" also selects slot 0 but continues. Other names match without regard to case and
    ''' remember the stored password.
    ''' </summary>
    Public Function AnmeldenOhnePW(ByVal Username As String) As Boolean
        Dim Userfound As Boolean = False
        Dim iUserNr As Integer = 1
        SyncLock m_objLoginLock
        Try
            If Not LDAP Then
                CheckforUpdate()    ' on harddisk
            End If
            ' Überprüfung SYSTEM MANAGER Passwort
            If Username = Me.Benutzer(0).Benutzername Then
                Userfound = True
                m_AktuellerUser = Me.Benutzer(0)
                Return Userfound
            ElseIf Username = "SYSTEM MANAGER" Then
                Userfound = True
                m_AktuellerUser = Me.Benutzer(0)
            Else
                ' Überprüfung User Login
                For Each Benutzer As CBenutzer In m_Benutzer
                    ' iUserNr starts at 1 while the loop starts at slot 0, so a match in slot k
                    ' yields iUserNr k + 1; for example slot 3 gives 4.
                    If Benutzer.Benutzername.ToLower = Username.ToLower Then
                        Userfound = True
                        m_AktuellerUser = Benutzer
                        m_AktBenutzer = m_AktuellerUser.Benutzername
                        m_strSavedPassword = Benutzer.Passwort
                        Exit For
                    End If
                    iUserNr += 1
                Next
            End If
            If Userfound = False Then
                Return False
            End If
            ' Benutzernummer comes from the account; below it is replaced by the loop position
            ' when publishing is enabled.
            m_iBenutzerNr = m_AktuellerUser.Benutzernummer
            If Userfound Then
                If m_bSaveUserLogin Then
                End If
                ' Ablageadresse der akt. Benutzernummer beschreiben
                If m_bAktUserAdr Then
                    ' The published number is the loop position (slot + 1), not Benutzernummer;
                    ' the literal system manager path leaves it at 1.
                    m_iBenutzerNr = iUserNr
                    SchreibePV16(m_iBenutzerNr, m_pvAktUser, -1)
                End If
            End If
            TimerZurücksetzen()
            Return Userfound
        Catch ex As Exception
            MsgBox("error anmelden" & vbCr & ex.ToString)
        End Try
        End SyncLock
    End Function
    ''' <summary>
    ''' Password login. Tried in order: the stored system manager name with blank entered and stored
    ''' passwords (returns at once, without timer or number write); the literal name "SYSTEM
    ''' MANAGER" checked by SystemPasswortPrüfen; then the directory in LDAP mode, or the local
    ''' table. The lock is held throughout, and a failure shows the mode-1 dialog only after the
    ''' lock is released.
    ''' </summary>
    Public Function Anmelden(ByVal Username As String, ByVal Passwort As String) As Boolean
        Dim Userfound As Boolean = False
        Dim iUserNr As Integer = 1
        SyncLock m_objLoginLock
        Try
            If Not LDAP Then
                CheckforUpdate()    ' on harddisk
            End If
            ' Überprüfung SYSTEM MANAGER Passwort
            If Username = Me.Benutzer(0).Benutzername And Passwort.Trim.Length = 0 And Me.Benutzer(0).Passwort.Trim.Length = 0 Then
                ' Early return: no number write, no timer reset, and m_AktBenutzer stays
                ' unchanged.
                Userfound = True
                m_AktuellerUser = Me.Benutzer(0)
                Return Userfound
            ElseIf Username = "SYSTEM MANAGER" And SystemPasswortPrüfen(Passwort) Then
                Userfound = True
                m_AktuellerUser = Me.Benutzer(0)
            Else
                ' Überprüfung User Login
                If LDAP Then

                    ' A directory login builds a new CBenutzer with no stored rights;
                    ' BerechtigungVorhanden later resolves rights through directory groups.
                    If Not cScriptCALROZO Is Nothing AndAlso cScriptCALROZO.VerifyLDAPUser(LDAP_Domain, Username, Passwort) Then
                        Userfound = True
                        m_AktuellerUser = New CBenutzer(Username, Passwort, 0)
                        m_AktBenutzer = Username
                        m_strSavedPassword = Passwort
                        Dim UserDisplayName As String = Nothing
                        ' Display name lookup; an empty answer falls back to the login name.
                        UserDisplayName = cScriptCALROZO.GetLDAPFullUserName(LDAP_Domain, Username, Passwort)
                        If Not UserDisplayName Is Nothing AndAlso UserDisplayName <> String.Empty Then
                            m_ldapUserDisplayName = UserDisplayName
                        Else
                            m_ldapUserDisplayName = Username
                        End If
                        UserDisplayName = Nothing
                    End If
                Else
                    ' Name and password are both compared without regard to case. A name match
                    ' with a wrong password keeps searching, so a later slot with the same name
                    ' can still succeed.
                    For Each Benutzer As CBenutzer In m_Benutzer
                        If Benutzer.Benutzername.ToLower = Username.ToLower Then
                            If Passwort.ToLower = Benutzer.Passwort.ToLower Then
                                Userfound = True
                                m_AktuellerUser = Benutzer
                                m_AktBenutzer = m_AktuellerUser.Benutzername
                                m_strSavedPassword = Benutzer.Passwort
                                Exit For
                            End If
                        End If
                        ' Counts loop positions so that iUserNr ends as slot + 1 on a match.
                        iUserNr += 1
                    Next
                End If
            End If
            If Userfound = False Then
                ' Hinweis erst nach der Sperre (s.u.), damit Timer und Script nicht auf den Dialog warten
                Exit Try
            End If
            ' Exit Try above jumps past this point, so only successful logins reach it.
            m_iBenutzerNr = m_AktuellerUser.Benutzernummer
            If Userfound Then
                ' With remembering on, the entered password replaces whatever was stored by the
                ' branches above.
                If m_bSaveUserLogin Then
                    m_strSavedPassword = Passwort
                End If
                ' Ablageadresse der akt. Benutzernummer beschreiben
                If m_bAktUserAdr Then
                    ' Same position-based number as in AnmeldenOhnePW; it stays 1 on the literal
                    ' system manager and LDAP paths.
                    m_iBenutzerNr = iUserNr
                    SchreibePV16(m_iBenutzerNr, m_pvAktUser, -1)
                End If
            End If
            TimerZurücksetzen()
            Return Userfound
        Catch ex As Exception
            MsgBox("error anmelden" & vbCr & ex.ToString)
            Return False
        End Try
        End SyncLock
        ' Reached only through Exit Try on failure, after End SyncLock, so the timer callback and
        ' scripts are not blocked while the modal dialog waits.
        Dim HinWeis As New frmBenutzerverwaltungHinWeis
        HinWeis.SetModus(1)
        HinWeis.ShowDialog()
        HinWeis.Dispose()
        HinWeis = Nothing
        Return False
    End Function

    ''' <summary>
    ''' Counts how many of four character classes occur in pw: uppercase A-Z, lowercase a-z, digits,
    ''' and the listed punctuation including space. Each loop stops at its first hit, so a class
    ''' counts once. Examples: "Abc1" gives 3, "abc" gives 1, "" gives 0; letters outside A-Z, such
    ''' as umlauts, fall in no class.
    ''' </summary>
    Private Function CheckPWComplexity(ByVal pw As String) As Integer
        ' gibt die "RICHTIGEN" zurück
        Dim I As Integer, N As Integer
        For I = 1 To Len(pw)
            If InStr(1, "ABCDEFGHIJKLMNOPQRSTUVWXYZ", Mid(pw, I, 1)) > 0 Then
                N += 1
                Exit For
            End If
        Next I
        For I = 1 To Len(pw)
            If InStr(1, "abcdefghijklmnopqrstuvwxyz", Mid(pw, I, 1)) > 0 Then
                N += 1
                Exit For
            End If
        Next I
        For I = 1 To Len(pw)
            If InStr(1, "0123456789", Mid(pw, I, 1)) > 0 Then
                N += 1
                Exit For
            End If
        Next I
        For I = 1 To Len(pw)
            ' The class list includes a space, so a password containing one satisfies this
            ' criterion.
            If InStr(1, ".-#=!?/<> ", Mid(pw, I, 1)) > 0 Then
                N += 1
                Exit For
            End If
        Next I
        'returns number of correct complexity criteria
        Return N
    End Function
    ''' <summary>
    ''' Sets a new password for a matching ordinary user (slots 1 to 32; the system manager is not
    ''' searched), ignoring case, if that account may change its code. Example with MinCodeLen 6 and
    ''' CodeComplexity 3: "abc123" passes the length check but has only 2 classes, so it is rejected
    ''' with a message. No match or no permission changes nothing silently.
    ''' </summary>
    Public Sub SetNewUserPasswort(ByVal User As String, ByVal pw As String)
        Try
            Dim i As Integer = 1
            Do Until i > 32
                If m_Benutzer(i).Benutzername.ToUpper = User.ToUpper Then
                    If m_Benutzer(i).BenutzerDarfCodeÄndern Then
                        If pw.Length < MinCodeLen Then
                            MsgBox("Password too short!")
                            Exit Sub
                        End If
                        ' A CodeComplexity of 0 skips this check; values above 4 can never be met,
                        ' since CheckPWComplexity returns at most 4.
                        If CodeComplexity > 0 AndAlso CheckPWComplexity(pw) < CodeComplexity Then
                            MsgBox("Password not complex enough!")
                            Exit Sub
                        End If
                        ' Speichern rewrites every store, not just passwords; the loop does not
                        ' stop, so each slot with the same name is updated and saved again.
                        m_Benutzer(i).Passwort = pw
                        Speichern()
                    End If
                End If
                i += 1
            Loop
        Catch ex As Exception
            MsgBox("error setNewUserpasswort" & vbCr & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Selects the current user by name among slots 1 to 32 without a password, timer reset,
    ''' remembered password or number write. Since the loop never exits early, the last matching
    ''' slot wins.
    ''' </summary>
    Public Sub SetAktUser(ByVal User As String)
        Try
            Dim i As Integer = 1
            Do Until i > 32
                If m_Benutzer(i).Benutzername.ToUpper = User.ToUpper Then
                    m_AktuellerUser = m_Benutzer(i)
                End If
                i += 1
            Loop
        Catch ex As Exception
            MsgBox("error setaktUser" & vbCr & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Checks a system manager password: an empty stored password accepts any input; otherwise an
    ''' empty input is rejected and any other input must equal the stored password, ignoring case.
    ''' An exception shows a message and returns the Boolean default False.
    ''' </summary>
    Public Function SystemPasswortPrüfen(ByVal Systempasswort As String) As Boolean
        ' Funktion: Systempasswort überprüfen
        ' true, wenn erfolgreich
        ' Eigenschaft: PasswortNotwendig
        Try
            If Systempasswort.Length > 0 Then
                If Systempasswort = "<MASTER-CODE>" Then
                    Return True
                End If
            End If
            ' Slot 0's password comes from Projekt.PassWort(8) or the loaded files, and here an
            ' empty value disables the check entirely.
            If m_Benutzer(0).Passwort.Length = 0 Then
                ' kein Systempasswort -> login ok
                Return True
            Else
                If Systempasswort.Length = 0 Then
                    ' Passwort ist bereits definiert, neues wurde nicht eingegeben
                    If m_Benutzer(0).Passwort.Length = 0 Then
                        Return True
                    Else
                        Return False
                    End If
                Else
                    ' überprüfen
                    If Systempasswort.ToLower = m_Benutzer(0).Passwort.ToLower Then
                        Return True
                    Else
                        Return False
                    End If
                End If
            End If
        Catch ex As Exception
            MsgBox("error systempasswortprüfen" & vbCr & ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Alternative login over slots 0 to 32, names ignoring case, where the first match decides.
    ''' Only m_AktuellerUser is set: no timer reset, no remembered password, no m_AktBenutzer and no
    ''' number write. An unknown name returns False with no dialog; an inactive account gets mode 2,
    ''' a wrong password mode 1.
    ''' </summary>
    Public Function Login(ByVal User As String, ByVal pw As String) As Boolean
        Try
            If Not LDAP Then CheckforUpdate()    ' on harddisk
            Dim i As Integer = 0
            Do Until i > 32
                If Benutzer(i).Benutzername.ToUpper = User.ToUpper Then
                    If Not Benutzer(i).BenutzerAccountAktiv Then
                        Dim HinWeis As frmBenutzerverwaltungHinWeis = New frmBenutzerverwaltungHinWeis
                        HinWeis.SetModus(2)
                        HinWeis.ShowDialog()
                        HinWeis.Dispose()
                        Return False
                    End If
                    ' The case rule depends on CodeComplexity: with 0, "secret" matches "SECRET";
                    ' with any other value the comparison is exact.
                    If CodeComplexity = 0 Then
                        If pw.ToUpper = Benutzer(i).Passwort.ToUpper Then
                            m_AktuellerUser = Benutzer(i)
                            Return True
                        Else
                            Dim HinWeis As frmBenutzerverwaltungHinWeis = New frmBenutzerverwaltungHinWeis
                            HinWeis.SetModus(1)
                            HinWeis.ShowDialog()
                            HinWeis.Dispose()
                            Return False
                        End If
                    Else
                        If pw = Benutzer(i).Passwort Then
                            m_AktuellerUser = Benutzer(i)
                            Return True
                        Else
                            ' Hinweistext anzeigen
                            Dim HinWeis As frmBenutzerverwaltungHinWeis = New frmBenutzerverwaltungHinWeis
                            HinWeis.SetModus(1)
                            HinWeis.ShowDialog()
                            HinWeis.Dispose()
                            Return False
                        End If
                    End If
                End If
                i += 1
            Loop
            Return False
        Catch ex As Exception
            MsgBox("error Login" & vbCr & ex.ToString)
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Creates the 33 default accounts and loads stored data; it must run before any other member.
    ''' The system manager gets every right 0 to 32, every flag, and the password from
    ''' Projekt.PassWort(8), trimmed and lower-cased. In LDAP mode only placeholders, right names
    ''' and the VDIV settings are loaded, because accounts come from the directory.
    ''' </summary>
    Public Sub Initialisieren()
        ' Username (User) Passwörter und Berechtigungen laden und User anlegen
        Dim i As Integer
        If LDAP Then
            Dim ldapGroups() As String = Nothing
            Dim ldapUsername As String = Nothing
            Dim ldapPassword As String = Nothing
            Try
                ReDim m_Benutzer(0 To 32)
                m_Benutzer(0) = New CBenutzer("SYSTEM MANAGER", Projekt.PassWort(8).TrimEnd.ToLower, 0)
                With m_Benutzer(0)
                    .BenutzerAccountAktiv = True
                    .BenutzerDarfCodeÄndern = True
                    .TaskManagerEnabled = True
                    .TaskbarVisible = True
                    .StartButtonVisible = True
                    .DesktopIconsVisible = True
                    .WebRemoteLoginAllowed = True
                    For i = 0 To 32
                        .Item(i) = True
                    Next
                End With
                ' Placeholder names "User 1" to "User 32"; they are not loaded from any file in
                ' LDAP mode.
                For i = 0 + 1 To 32
                    m_Benutzer(i) = New CBenutzer("User " & i.ToString, String.Empty, i + 1)
                Next
                Akt_Benutzer = New CALROZO.CBenutzer(String.Empty, String.Empty, -1)
                BenutzerrechteBezeichnungen_Laden()
                Diverses_Laden()
            Catch ex As Exception
                MsgBox("ERROR BENUTZERVERWALTUNG Initialisieren" & vbNewLine & ex.ToString)
            Finally
            End Try
        Else
            Dim Username As String = String.Empty
            Dim PW As String = String.Empty
            ReDim m_Benutzer(0 To 32)
            Username = "SYSTEM MANAGER"
            ' Lower-casing is harmless for the comparisons in SystemPasswortPrüfen and Anmelden,
            ' which ignore case.
            PW = Projekt.PassWort(8).TrimEnd.ToLower
            Dim clsB As New CBenutzer(Username, PW, 0)
            For i = 0 To 32
                clsB.Item(i) = True
            Next
            m_Benutzer(0) = clsB
            With m_Benutzer(0)
                .BenutzerAccountAktiv = True
                .BenutzerDarfCodeÄndern = True
                .TaskManagerEnabled = True
                .TaskbarVisible = True
                .StartButtonVisible = True
                .DesktopIconsVisible = True
                .WebRemoteLoginAllowed = True
            End With
            For i = 0 + 1 To 32
                Username = String.Empty
                PW = String.Empty
                ' "D2" pads the number, so slot 5 gets "USER 05".
                Username = "USER " & i.ToString("D2")
                m_Benutzer(i) = New CBenutzer(Username, PW, i)
            Next
            ' A nameless placeholder with number -1 means nobody is logged in after start-up.
            Dim _user As New CBenutzer("", "", 0)
            _user.Benutzernummer = -1
            Akt_Benutzer = _user

            ' Laden der Daten
            ' Filenames zum Laden und Speichern der Daten
            Const VBeNa84 As String = "VBeNa84.dat"
            ' Usernamens & PWs
            Const VSec84 As String = "VSec84.dat"
            Const VRe84 As String = "VRe84.dat"
            ' Wenn die dat-files bereits vorhanden sind, dann diese laden, ansonsten nach den alten.
            Dim fn01 As String = System.IO.Path.Combine(Projekt.PasswortverwaltungOrdner, VBeNa84)
            Dim fn02 As String = System.IO.Path.Combine(Projekt.PasswortverwaltungOrdner, VSec84)
            Dim fn03 As String = System.IO.Path.Combine(Projekt.PasswortverwaltungOrdner, VRe84)
            ' Any one of the three main .dat files selects the binary format; missing ones are
            ' simply skipped by their loaders. The binary branch does not call Diverses_Laden,
            ' because LoadUserPwd_PRO reads the same settings from its header.
            If System.IO.File.Exists(fn01) OrElse System.IO.File.Exists(fn02) OrElse System.IO.File.Exists(fn03) Then
                LoadUserNames_PRO()
                LoadUserPwd_PRO()
                LoadUserRights_PRO()
                LoadUserRightsExt_PRO()
            Else
                ' Older text format: each loader reads its own file and leaves the defaults where
                ' a file is absent.
                BenutzerNamen_Laden()
                BenutzerPasswoerter_Laden()
                BenutzerRechte_Laden()
                Diverses_Laden()
                BenutzerDarfCodeÄndern_AccountAktiv_Laden()
            End If
            ' Right names exist only as text, so both branches read them.
            BenutzerrechteBezeichnungen_Laden()
            fn01 = Nothing
            fn02 = Nothing
            fn03 = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Reloads each .dat file whose last write time is later than the timestamp recorded when this
    ''' instance last loaded or saved it. Example: VRe84.dat saved by another station at 10:05 with
    ''' VRe84_LAST at 10:00 reloads the rights. Because the savers stamp Now after writing, this
    ''' instance's own saves do not trigger a reload. Force reloads all four.
    ''' </summary>
    Public Sub CheckforUpdate(Optional ByVal Force As Boolean = False)
        Dim bRet As Boolean
        Const VBeNa84 As String = "VBeNa84.dat"
        Const VSec84 As String = "VSec84.dat"
        Const VRe84 As String = "VRe84.dat"
        Const VREEXT84 = "VREEXT84.dat"
        Dim fn01 As String = System.IO.Path.Combine(Projekt.PasswortverwaltungOrdner, VBeNa84)
        Dim fn02 As String = System.IO.Path.Combine(Projekt.PasswortverwaltungOrdner, VSec84)
        Dim fn03 As String = System.IO.Path.Combine(Projekt.PasswortverwaltungOrdner, VRe84)
        Dim fn04 As String = System.IO.Path.Combine(Projekt.PasswortverwaltungOrdner, VREEXT84)
        ' A forced load still stamps each timestamp with Now inside the loaders.
        If Force Then
            LoadUserNames_PRO()
            LoadUserPwd_PRO()
            LoadUserRights_PRO()
            LoadUserRightsExt_PRO()
        Else
            bRet = False
            Dim d01, d02, d03 As Date
            If System.IO.File.Exists(fn01) Then
                d01 = System.IO.File.GetLastWriteTime(fn01)
                ' The timestamps start at Date.MinValue, so any existing file is newer until it
                ' has been loaded or saved once.
                If VBeNa84_LAST < d01 Then
                    bRet = True
                    VBeNa84_LAST = d01
                    LoadUserNames_PRO()
                End If
            End If
            If System.IO.File.Exists(fn02) Then
                d02 = System.IO.File.GetLastWriteTime(fn02)
                If VSec84_LAST < d02 Then
                    bRet = True
                    VSec84_LAST = d02
                    LoadUserPwd_PRO()
                End If
            End If
            If System.IO.File.Exists(fn03) Then
                d03 = System.IO.File.GetLastWriteTime(fn03)
                If VRe84_LAST < d03 Then
                    bRet = True
                    VRe84_LAST = d03
                    LoadUserRights_PRO()
                End If
            End If
            If System.IO.File.Exists(fn04) Then
                Dim d04 As Date = System.IO.File.GetLastWriteTime(fn04)
                If VREEXT84_last < d04 Then
                    bRet = True
                    VREEXT84_last = d04
                    LoadUserRightsExt_PRO()
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Reads right names into slots 1 to 32, one per line, stopping at the first blank line or end
    ''' of file; ReadLine returns Nothing at the end, and VB's string comparison treats Nothing as
    ''' equal to "". Lines after the 32nd are read and discarded, and slot 0 is never filled.
    ''' </summary>
    Private Sub BenutzerrechteBezeichnungen_Laden()
        Try
            ' (Rechte-Bezeichnungen aus dem "Berechtigung"-Auswahlfenster)
            Dim Filename As String = System.IO.Path.Combine(Projekt.PasswortverwaltungOrdner, "VREBEZ.TXT")
            If System.IO.File.Exists(Filename) Then
                Dim DateiIn As New StreamReader(Filename, Encoding.Default)
                Dim wert As String = " "
                Dim Anzahl As Integer
                Do Until wert = ""
                    wert = DateiIn.ReadLine
                    Anzahl += 1
                    ' The terminating blank line or Nothing is still stored into the next slot if
                    ' that slot is 32 or below.
                    If Anzahl < 33 Then
                        RechteBezeichnungen(Anzahl) = wert
                    End If
                Loop
                DateiIn.Close()
            End If
        Catch ex As Exception
            MsgBox("error loading right-names" & vbNewLine & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Writes slots 1 to 32 one per line, the order the loader expects; the file is recreated on
    ''' every call.
    ''' </summary>
    Private Sub BenutzerrechteBezeichnungen_Speichern()
        Try
            ' (Rechte-Bezeichnungen aus dem "Berechtigung"-Auswahlfenster)
            Dim fn As String = System.IO.Path.Combine(Projekt.PasswortverwaltungOrdner, "VREBEZ.TXT")
            Dim AusgabeDatei As TextWriter = File.CreateText(fn)
            For i = 1 To 32
                AusgabeDatei.WriteLine(RechteBezeichnungen(i))
            Next
            AusgabeDatei.Close()
        Catch ex As Exception
            MsgBox("error saving right-names" & vbNewLine & ex.ToString)
        End Try
    End Sub
    Public Sub BenutzerRechte_Laden()
        Try

            ' (Rechtezuordnung)
            Dim Filename As String = System.IO.Path.Combine(Projekt.PasswortverwaltungOrdner, "VRESEC.TXT")
            If System.IO.File.Exists(Filename) Then
                Dim DateiIn As TextReader = File.OpenText(Filename)
                Dim wert As String = " "
                Dim Anzahl As Integer
                Do Until wert = ""
                    wert = DateiIn.ReadLine
                    ' DeHex turns the Nothing at the end of the file into "", which ends the loop.
                    wert = DeHex(wert)
                    Anzahl += 1
                    If Anzahl <= 32 Then
                        If wert.Length > 7 Then
                            Dim I As Integer
                            Dim wert2 As Integer
                            ' Val with the "&H" prefix parses hex, so "05" becomes 5.
                            wert2 = Val("&H" + Mid(wert, 1, 2))
                            For I = 0 To 7
                                If wert2 And (2 ^ I) Then
                                    Benutzer(Anzahl).Item(1 + I) = True
                                Else
                                    Benutzer(Anzahl).Item(1 + I) = False
                                End If
                            Next
                            wert2 = Val("&H" + Mid(wert, 3, 2))
                            For I = 0 To 7
                                If wert2 And (2 ^ I) Then
                                    Benutzer(Anzahl).Item(9 + I) = True
                                Else
                                    Benutzer(Anzahl).Item(9 + I) = False
                                End If
                            Next
                            wert2 = Val("&H" + Mid(wert, 5, 2))
                            For I = 0 To 7
                                If wert2 And (2 ^ I) Then
                                    Benutzer(Anzahl).Item(17 + I) = True
                                Else
                                    Benutzer(Anzahl).Item(17 + I) = False
                                End If
                            Next
                            wert2 = Val("&H" + Mid(wert, 7, 2))
                            For I = 0 To 7
                                If wert2 And (2 ^ I) Then
                                    Benutzer(Anzahl).Item(25 + I) = True
                                Else
                                    Benutzer(Anzahl).Item(25 + I) = False
                                End If
                            Next
                        End If
                    Else
                    End If
                Loop
                DateiIn.Close()
            End If
        Catch ex As Exception
            MsgBox("error loading userrights" & vbNewLine & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Inverse of BenutzerRechte_Laden for users 1 to 32: rights 1 to 8 build the first byte, low
    ''' bit first, as two hex digits, and so on for the other three groups. Example: only rights 1
    ''' and 3 give 1 + 4 = 5, written as "05", then the whole 8-digit string is run through EnHex.
    ''' </summary>
    Public Sub BenutzerRechte_Speichern()
        Try
            ' Benutzerrechte speichern
            Dim fn As String = System.IO.Path.Combine(Projekt.PasswortverwaltungOrdner, "VRESEC.TXT")
            Dim AusgabeDatei As TextWriter = File.CreateText(fn)
            For i = 1 To 32
                Dim Diffwert As String = ""
                Dim I3 As Integer
                Dim HexWert As Integer
                Dim HexWert2 As String
                I3 = 0
                HexWert = 0
                For I2 = 1 To 8
                    If Benutzer(i).Item(I2) Then
                        HexWert += 2 ^ I3
                    End If
                    I3 += 1
                Next I2
                ' Right("00" & ...) zero-pads to two digits, so 5 becomes "05" and every line
                ' decodes to exactly 8 characters.
                Diffwert += Right("00" & Hex(HexWert), 2)
                I3 = 0
                HexWert = 0
                For I2 = 9 To 16
                    If Benutzerverwaltung(i).Item(I2) Then
                        HexWert += 2 ^ I3
                    End If
                    I3 += 1
                Next I2
                Diffwert += Right("00" & Hex(HexWert), 2)
                I3 = 0
                HexWert = 0
                For I2 = 17 To 24
                    If Benutzerverwaltung(i).Item(I2) Then
                        HexWert += 2 ^ I3
                    End If
                    I3 += 1
                Next I2
                Diffwert += Right("00" & Hex(HexWert), 2)
                I3 = 0
                HexWert = 0
                For I2 = 25 To 32
                    If Benutzerverwaltung(i).Item(I2) Then
                        HexWert += 2 ^ I3
                    End If
                    I3 += 1
                Next I2
                Diffwert += Right("00" & Hex(HexWert), 2)
                If Diffwert.Length = 0 Then Diffwert = " "
                Diffwert = EnHex(Diffwert)
                AusgabeDatei.WriteLine(Diffwert)
            Next i
            AusgabeDatei.Close()
        Catch ex As Exception
            MsgBox("error saving userrights" & vbNewLine & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Older password format: line k (from 0) belongs to slot k, so the first line is the system
    ''' manager. Blank decoded lines are skipped but still advance the counter, keeping the
    ''' positions aligned, and the loop ends at the first empty raw line or end of file.
    ''' </summary>
    Public Sub BenutzerPasswoerter_Laden()
        Try
            ' (Passwort)
            Dim Filename As String = System.IO.Path.Combine(Projekt.PasswortverwaltungOrdner, "VBESEC.TXT")
            If System.IO.File.Exists(Filename) Then
                Dim DateiIn As TextReader = File.OpenText(Filename)
                Dim wert As String = " "
                Dim Anzahl As Integer
                Do Until wert = ""
                    wert = DateiIn.ReadLine
                    wert = DeHex(wert)
                    ' A saved empty password is stored as EnHex(" "), which decodes to " " and
                    ' passes this test; Trim then turns it back into "".
                    If wert.Length > 0 Then
                        If Anzahl <= 32 Then Benutzer(Anzahl).Passwort = Trim(wert)
                    End If
                    Anzahl += 1
                Loop
                DateiIn.Close()
            End If
        Catch ex As Exception
            MsgBox("error loading passwords" & vbNewLine & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Writes all 33 passwords, slot 0 first, in the order BenutzerPasswoerter_Laden reads them.
    ''' </summary>
    Public Sub BenutzerPasswoerter_Speichern()
        Try
            ' (Passwortdateien)
            Dim Fn As String = System.IO.Path.Combine(Projekt.PasswortverwaltungOrdner, "VBESEC.TXT")
            Dim ausgabeDatei As TextWriter = File.CreateText(Fn)
            For i = 0 To 32
                Dim wert As String = Benutzer(i).Passwort
                ' An empty password is written as one space so the line is never empty, because an
                ' empty line would end the loader's loop early.
                If wert.Length = 0 Then wert = " "
                wert = EnHex(wert)
                ausgabeDatei.WriteLine(wert)
            Next i
            ausgabeDatei.Close()
        Catch ex As Exception
            MsgBox("error saving passwords" & vbNewLine & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Writes two EnHex lines, each a string of 33 "0"/"1" characters for slots 0 to 32: the first
    ''' for permission to change the code, the second for an active account.
    ''' </summary>
    Public Sub BenutzerDarfCodeÄndern_AccountAktiv_Speichern()
        Try
            Dim Fn As String = System.IO.Path.Combine(Projekt.PasswortverwaltungOrdner, "VBESCA.TXT")
            Dim ausgabeDatei As TextWriter = File.CreateText(Fn)
            Dim wert As String = ""
            Dim wert2 As String = ""
            For i = 0 To 32
                If Benutzer(i).BenutzerDarfCodeÄndern Then
                    wert += "1"
                Else
                    wert += "0"
                End If
                If Benutzer(i).BenutzerAccountAktiv Then
                    wert2 += "1"
                Else
                    wert2 += "0"
                End If
            Next i
            ' Example before encoding: with slots 0 and 2 allowed and slot 1 not, the string
            ' starts "101".
            wert = EnHex(wert)
            ausgabeDatei.WriteLine(wert)
            wert2 = EnHex(wert2)
            ausgabeDatei.WriteLine(wert2)
            ausgabeDatei.Close()
        Catch ex As Exception
            MsgBox("error saving CodeChangingRights" & vbNewLine & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Reads the two lines written by BenutzerDarfCodeÄndern_AccountAktiv_Speichern; character i of
    ''' each decoded line sets slot i - 1. An empty line grants its flag to every slot, and a
    ''' missing file grants both flags to everyone. The system manager is forced to both flags
    ''' afterwards.
    ''' </summary>
    Public Sub BenutzerDarfCodeÄndern_AccountAktiv_Laden()
        Try
            Dim Fn As String = System.IO.Path.Combine(Projekt.PasswortverwaltungOrdner, "VBESCA.TXT")
            If System.IO.File.Exists(Fn) Then
                Dim DateiIn As TextReader = File.OpenText(Fn)
                Dim Wert1, Wert2 As String
                Dim i, j As Integer
                Wert1 = DateiIn.ReadLine
                Wert2 = DateiIn.ReadLine
                DateiIn.Close()
                ' The file is closed before decoding, so an exception below does not leave it
                ' open.
                If Wert1.Length > 0 Then
                    Wert1 = DeHex(Wert1)
                    For i = 1 To Wert1.Length
                        If Mid(Wert1, i, 1) = "1" Then
                            Benutzer(i - 1).BenutzerDarfCodeÄndern = True
                        Else
                            Benutzer(i - 1).BenutzerDarfCodeÄndern = False
                        End If
                    Next
                Else
                    For i = 0 To 32
                        Benutzer(i).BenutzerDarfCodeÄndern = True
                    Next
                End If
                ' Wert1 is reused to hold the decoded second line.
                If Wert2.Length > 0 Then
                    Wert1 = DeHex(Wert2)
                    For j = 1 To Wert1.Length
                        If Mid(Wert1, j, 1) = "1" Then
                            Benutzer(j - 1).BenutzerAccountAktiv = True
                        Else
                            Benutzer(j - 1).BenutzerAccountAktiv = False
                        End If
                    Next
                Else
                    For j = 0 To 32
                        Benutzer(j).BenutzerAccountAktiv = True
                    Next
                End If
            Else
                For j = 0 To 32
                    Benutzer(j).BenutzerDarfCodeÄndern = True
                    Benutzer(j).BenutzerAccountAktiv = True
                Next
            End If
            ' System Manager: immer aktiv!
            Benutzer(0).BenutzerDarfCodeÄndern = True
            ' Applied last so that no file content can deactivate or restrict slot 0.
            Benutzer(0).BenutzerAccountAktiv = True
        Catch ex As Exception
            MsgBox("error loading CodeChangingRights_account_active" & vbNewLine & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Encodes text as hex: each character's code plus 50 is XORed with its 1-based position and
    ''' written as two hex digits, then four random bytes (8 hex characters) are prepended, so the
    ''' same input gives different output on each call. Example: "A" is 65 + 50 = 115, XOR 1 = 114,
    ''' giving "72" after the 8-character prefix. An empty input returns "".
    ''' </summary>
    Public Function EnHex(ByVal InString As String) As String
        Try
            Dim I As Integer, a As Integer, a_Start As Integer, Text As String
            ' Wenn der Ausgangstext leer bzw. "" ist, dann wird auch "" zurückgegeben
            If InString.Length < 1 Then
                Return ""
            Else
                Text = ""
            End If
            'Erzeugt aus den Buchstaben einen versteckten Code
            For I = 1 To Len(InString)
                ' zu jedem Buchstaben wird der Zahlenwert von 50 addiert
                a_Start = Asc(Mid(InString, I, 1)) + 50
                ' Positions count from 1, so the XOR key differs for every character.
                a = a_Start
                ' jetzt wird a mit dem Wert der Buchstabenposition exclusiv verodert(xor)
                a = a Xor I
                ' Right keeps two hex digits per character, which DeHex relies on when it steps
                ' through pairs.
                Text += Right("00" & Hex(a), 2)
            Next I
            ' jetzt werden die Codes am Anfang des Textes mit Zufallszahlen belegt
            Dim R As System.Random = New Random()
            ' Random.Next(255) yields 0..254; DeHex discards these prefix digits without reading
            ' them.
            a = R.Next(255)
            Text = Right("00" & Hex(a), 2) & Text
            a = R.Next(255)
            Text = Right("00" & Hex(a), 2) & Text
            a = R.Next(255)
            Text = Right("00" & Hex(a), 2) & Text
            a = R.Next(255)
            Text = Right("00" & Hex(a), 2) & Text

            Return Text
        Catch ex As Exception
            MsgBox("error EnHex")
        End Try
        Return ""
    End Function
    ''' <summary>
    ''' Reverses EnHex: drops the first 8 characters when the input is longer than 8, then for each
    ''' hex pair takes the value, XORs it with the pair number and subtracts 50. Example: any 8
    ''' characters followed by "72" give 114 XOR 1 = 115, minus 50 = 65, "A". Nothing or "" returns
    ''' "".
    ''' </summary>
    Public Function DeHex(ByVal InString As String) As String
        Try
            Dim I As Integer, a As Integer, Text As String, Count As Integer
            Text = ""
            ' Wenn der Ausgangstext leer bzw. "" ist, dann wird auch "" zurückgegeben
            If InString = String.Empty Then Return ""
            If Not InString Is Nothing Then
            Else
                Return ""
            End If
            If InString.Length < 1 Then
                Return ""
            End If

            ' An input of 8 characters or fewer keeps its first characters and is decoded as data.
            If InString.Length > 8 Then InString = Right(InString, InString.Length - 8)
            For I = 1 To Len(InString) Step 2
                Count += 1
                ' Count restarts at 1 after the prefix, matching the positions EnHex used.
                a = Val("&H" & Mid(InString, I, 2)) Xor Count
                a -= 50
                Text = Text & Chr(a)
            Next I

            Return Text

        Catch ex As Exception
            MsgBox("Error DeHex " & ex.ToString)
            Return ""
        End Try
    End Function

    Public Sub BenutzerNamen_Laden()
        Try
            ' Benutzernamen (Username)
            Dim Filename As String = System.IO.Path.Combine(Projekt.PasswortverwaltungOrdner, "VBENA.TXT")
            If System.IO.File.Exists(Filename) Then
                Dim DateiIn As TextReader = File.OpenText(Filename)
                Dim wert As String = " "
                Dim Anzahl As Integer
                Do Until wert = ""
                    wert = DateiIn.ReadLine
                    ' The blank line or Nothing that ends the loop is still written into the next
                    ' slot when that slot is 32 or below.
                    If Anzahl <= 32 Then Me.m_Benutzer(Anzahl).Benutzername = wert
                    Anzahl += 1
                Loop
                DateiIn.Close()
            End If
        Catch ex As Exception
            MsgBox("error loading usernames" & vbNewLine & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Writes the 33 names, slot 0 first, unencoded, in the order BenutzerNamen_Laden reads them.
    ''' </summary>
    Public Sub BenutzerNamen_Speichern()
        Try
            ' Benutzernamen (Username)
            Dim Fn As String = System.IO.Path.Combine(Projekt.PasswortverwaltungOrdner, "VBENA.TXT")
            Dim ausgabeDatei As TextWriter = File.CreateText(Fn)
            For i = 0 To 32
                ausgabeDatei.WriteLine(Me.m_Benutzer(i).Benutzername)
            Next i
            ausgabeDatei.Close()
        Catch ex As Exception
            MsgBox("error saving usernames" & vbNewLine & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Writes four EnHex lines in the order Diverses_Laden reads them: login timeout, minimum code
    ''' length, code expiration, complexity.
    ''' </summary>
    Public Sub Diverses_speichern()
        Try
            Dim Fn As String = System.IO.Path.Combine(Projekt.PasswortverwaltungOrdner, "VDIV.TXT")

            Dim ausgabedatei As TextWriter = File.CreateText(Fn)
            Dim wert As String
            ' Passwortverwaltung: (LoginTime)
            wert = Me.EnHex(UserLoginTime.ToString)
            ausgabedatei.WriteLine(wert)

            wert = Me.EnHex(MinCodeLen.ToString)
            ausgabedatei.WriteLine(wert)

            wert = Me.EnHex(CodeExpiration.ToString)
            ausgabedatei.WriteLine(wert)

            wert = Me.EnHex(CodeComplexity.ToString)
            ausgabedatei.WriteLine(wert)

            ausgabedatei.Close()
        Catch ex As Exception
            MsgBox("error saving div" & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the VDIV settings line by line; the defaults set first survive any missing or empty
    ''' line. If VDIV.TXT does not exist, the older VLOGTIM.TXT is used for the timeout only.
    ''' </summary>
    Public Sub Diverses_Laden()
        Try
            MinCodeLen = 1
            CodeExpiration = 0
            CodeComplexity = 0
            Dim Filename As String = System.IO.Path.Combine(Projekt.PasswortverwaltungOrdner, "VDIV.TXT")
            If System.IO.File.Exists(Filename) Then
                Dim DateiIn As TextReader = File.OpenText(Filename)
                Dim wert As String = " "
                wert = DateiIn.ReadLine
                ' An empty first line sets the timeout to -1, which the UserLoginTime setter also
                ' uses to switch remembering off.
                If wert.Length > 0 Then
                    wert = DeHex(wert)
                    If wert <> "" Then
                        ' Val reads leading digits, so "300" gives 300 and non-numeric text gives
                        ' 0, which disables remembering.
                        Me.UserLoginTime = Val(wert)

                    Else

                        Me.UserLoginTime = -1

                    End If
                Else
                    Me.UserLoginTime = -1
                End If

                ' ****     Add Minimum length of User Password + CodeExpiration       **** 
                wert = DateiIn.ReadLine()
                ' Older files may hold only the timeout line; ReadLine then returns Nothing and
                ' the default is kept.
                If Not wert Is Nothing AndAlso wert.Length > 0 Then
                    wert = DeHex(wert)
                    If wert <> "" Then

                        Me.MinCodeLen = Val(wert)

                    End If
                End If
                wert = DateiIn.ReadLine()
                If Not wert Is Nothing AndAlso wert.Length > 0 Then
                    wert = DeHex(wert)
                    If wert <> "" Then
                        Me.CodeExpiration = Val(wert)
                    End If
                End If
                wert = DateiIn.ReadLine()
                If Not wert Is Nothing AndAlso wert.Length > 0 Then
                    wert = DeHex(wert)
                    If wert <> "" Then
                        Me.CodeComplexity = Val(wert)
                    End If
                End If

                DateiIn.Close()
            Else
                ' Fallback for the oldest format; the three code settings keep the defaults set
                ' above.
                LongInTime_Laden_OLD()
            End If
        Catch ex As Exception
            MsgBox("error loading div." & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Reads one unencoded line as the timeout; when the file is absent, UserLoginTime keeps its
    ''' current value.
    ''' </summary>
    Public Sub LongInTime_Laden_OLD()
        Try
            Dim Filename As String = System.IO.Path.Combine(Projekt.PasswortverwaltungOrdner, "VLOGTIM.TXT")
            If System.IO.File.Exists(Filename) Then
                Dim DateiIn As TextReader = File.OpenText(Filename)
                Dim wert As String = " "

                wert = DateiIn.ReadLine
                DateiIn.Close()
                If wert <> "" Then
                    Me.UserLoginTime = Val(wert)

                Else
                    Me.UserLoginTime = -1

                End If

            End If

        Catch ex As Exception
            MsgBox("error loading LoginTime" & vbNewLine & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Saves the four binary stores, then the right names and VDIV settings. Each writer catches
    ''' its own exceptions, so one failing file does not stop the others, and the .dat savers stamp
    ''' their timestamps so CheckforUpdate will not reload this instance's own writes.
    ''' </summary>
    Public Function Speichern() As Boolean
        SaveUserNames_PRO()
        SaveUserPwd_PRO()
        SaveUserRights_PRO()
        SaveUserRightsExt_PRO()
        BenutzerrechteBezeichnungen_Speichern()
        Diverses_speichern()
    End Function
    ''' <summary>
    ''' Last load or save time of VBeNa84.dat, compared by CheckforUpdate with the file's write
    ''' time.
    ''' </summary>
    Dim VBeNa84_LAST As Date
    ''' <summary>
    ''' Reads user names from a record file: two leading bytes are skipped, then each record is an
    ''' Int16 length in machine byte order followed by that many ANSI bytes, trimmed. Records 1 to
    ''' 128 are users in slot order, and the last record, the system manager, goes to slot 0.
    ''' </summary>
    Public Sub LoadUserNames_PRO()
        Dim fs As FileStream = Nothing
        Dim FilenameVBeNa84 As String = Nothing
        Dim Buffer() As Byte = Nothing
        Dim Laenge As Integer, Index As Integer
        Dim lst As List(Of String) = Nothing
        Dim lstValue As String = Nothing
        Dim iDx As Integer
        Try
            FilenameVBeNa84 = System.IO.Path.Combine(Projekt.PasswortverwaltungOrdner, "VBeNa84.dat")
            If System.IO.File.Exists(FilenameVBeNa84) Then
                fs = New FileStream(FilenameVBeNa84, FileMode.Open, FileAccess.Read)
                If fs.Length > 0L Then
                    ' Reads the whole file into memory in one call.
                    ReDim Buffer(0 To CInt(fs.Length - 1L))
                    fs.Read(Buffer, 0, CInt(fs.Length))
                    If Buffer.Length > 4 Then
                        ' The first length sits at offset 2, after the two header bytes
                        ' SaveUserNames_PRO writes as zeros.
                        Laenge = BitConverter.ToInt16(Buffer, 2)
                        Index = 4
                        lst = New List(Of String)
                        ' Stops when the next record would run past the buffer or after 129
                        ' records (iDx 0 to 128). With 12-byte names each record takes 14 bytes,
                        ' so a full file of 2 + 129 × 14 = 1808 bytes yields exactly 129.
                        Do While Index + Laenge <= Buffer.Length AndAlso iDx <= 128
                            lstValue = System.Text.Encoding.Default.GetString(Buffer, Index, Laenge).Trim
                            lst.Add(lstValue)
                            iDx += 1
                            Index += Laenge
                            ' A new length is read only if at least three bytes remain; otherwise
                            ' the old length makes the loop condition fail.
                            If Index < Buffer.Length - 2 Then
                                Laenge = BitConverter.ToInt16(Buffer, Index)
                                Index += 2
                            End If
                        Loop
                        ' The last record goes to the system manager; a file with fewer than 32
                        ' records makes the loop below throw, which the Catch reports after the
                        ' earlier slots were already set.
                        m_Benutzer(0).Benutzername = lst(lst.Count - 1)
                        For i = 1 To m_Benutzer.Length - 1
                            m_Benutzer(i).Benutzername = lst(i - 1)
                        Next
                    End If
                End If
            End If
        Catch ex As Exception
            MsgBox("Error loading usernames:" & vbNewLine & ex.ToString)
        Finally
            FilenameVBeNa84 = Nothing
            lstValue = Nothing
            Buffer = Nothing
            If lst Is Nothing = False Then lst.Clear() : lst = Nothing
            If fs Is Nothing = False Then
                fs.Close()
                fs = Nothing
                ' Stamped only when the file was actually opened, so a missing file leaves the
                ' timestamp unchanged.
                VBeNa84_LAST = Now
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Writes the record format LoadUserNames_PRO reads: two zero bytes, 128 user records (slots
    ''' beyond the array become "User n"), then the system manager last. Names under 12 characters
    ''' are padded to 12; longer names keep their full length, since each record carries its own
    ''' length.
    ''' </summary>
    Private Sub SaveUserNames_PRO()
        Dim fs As FileStream = Nothing
        Dim FilenameVBeNa84 As String = Nothing
        Dim Buffer() As Byte = Nothing
        Dim Laenge As Int16
        Dim lst As String = Nothing
        Try
            If m_Benutzer Is Nothing = False AndAlso m_Benutzer.Length >= 2 Then
                FilenameVBeNa84 = System.IO.Path.Combine(Projekt.PasswortverwaltungOrdner, "VBeNa84.dat")
                fs = New FileStream(FilenameVBeNa84, FileMode.Create, FileAccess.Write)
                Buffer = New Byte() {0, 0}
                fs.Write(Buffer, 0, Buffer.Length)
                ' Always 128 records, so the file layout does not depend on how many slots exist.
                For i = 1 To 128
                    If m_Benutzer.Length > i Then
                        lst = m_Benutzer(i).Benutzername
                    Else
                        lst = "User " & i.ToString
                    End If
                    If lst Is Nothing = False Then
                        If lst.Length < 12 Then lst = lst.PadRight(12)
                    Else
                        lst = String.Empty.PadRight(12)
                    End If
                    Laenge = System.Convert.ToInt16(lst.Length)
                    Buffer = BitConverter.GetBytes(Laenge)
                    fs.Write(Buffer, 0, Buffer.Length)
                    Buffer = System.Text.Encoding.Default.GetBytes(lst)
                    fs.Write(Buffer, 0, Buffer.Length)
                Next
                ' write System Manager
                lst = m_Benutzer(0).Benutzername
                ' The system manager record comes last, matching the loader's lst(lst.Count - 1).
                If lst Is Nothing = False Then
                    If lst.Length < 12 Then lst = lst.PadRight(12)
                Else
                    lst = String.Empty.PadRight(12)
                End If
                Laenge = System.Convert.ToInt16(lst.Length)
                Buffer = BitConverter.GetBytes(Laenge)
                fs.Write(Buffer, 0, Buffer.Length)
                Buffer = System.Text.Encoding.Default.GetBytes(lst)
                fs.Write(Buffer, 0, Buffer.Length)
            End If
        Catch ex As Exception
            MsgBox("Error saving usernames:" & vbNewLine & ex.ToString)
        Finally
            FilenameVBeNa84 = Nothing
            lst = Nothing
            Buffer = Nothing
            If fs Is Nothing = False Then
                fs.Close()
                fs = Nothing
            End If
            ' Stamped in Finally, so even a failed write counts as seen by CheckforUpdate.
            VBeNa84_LAST = Now
        End Try
    End Sub

    ''' <summary>
    ''' Last load or save time of VSec84.dat.
    ''' </summary>
    Dim VSec84_LAST As Date
    ''' <summary>
    ''' Reads the fixed-layout password file of 13195 bytes: four Int16 settings at offsets 224,
    ''' 226, 228 and 230, then password blocks of 100 bytes. Block j keeps character i (1 to 12) as
    ''' an Int16 at 269 + 100j + 2i, holding the character code + 299 + j + i. Blocks 1 to 32 fill
    ''' slots 1 to 32, and block 129 fills slot 0.
    ''' </summary>
    Public Sub LoadUserPwd_PRO()
        Dim fs As FileStream = Nothing
        Dim lst As List(Of String) = Nothing
        Dim FilenameVsec84 As String = Nothing
        Dim Buffer() As Byte = Nothing
        Dim sValue As String = Nothing
        Try
            Dim index As Integer
            Dim wert16 As Int16
            Dim minutes, days, pwneu As Int16
            Dim wert32 As Integer, j As Integer, i As Integer
            FilenameVsec84 = System.IO.Path.Combine(Projekt.PasswortverwaltungOrdner, "VSec84.dat")
            If System.IO.File.Exists(FilenameVsec84) Then
                fs = New FileStream(FilenameVsec84, FileMode.Open, FileAccess.Read)
                If fs.Length > 0L Then
                    ReDim Buffer(0 To CInt(fs.Length - 1L))
                    fs.Read(Buffer, 0, Buffer.Length)
                    ' <index>: 224
                    wert16 = BitConverter.ToInt16(Buffer, 224)
                    ' Clamps the timeout to 0..9999; a stored 0 then disables remembering through
                    ' the UserLoginTime setter.
                    If wert16 < 0 Then
                        wert16 = 0
                    ElseIf wert16 > 9999 Then
                        wert16 = 9999
                    End If
                    UserLoginTime = wert16

                    ' <index>: 226
                    minutes = BitConverter.ToInt16(Buffer, 226)
                    ' The value at offset 226 is the minimum code length, clamped to 0..12.
                    If minutes < 0 Then
                        minutes = 0
                    ElseIf minutes > 12 Then
                        minutes = 12
                    End If
                    MinCodeLen = minutes
                    ' <index>: 228
                    days = BitConverter.ToInt16(Buffer, 228)
                    If days < 0 Then
                        days = 0
                    ElseIf days > 365 Then
                        days = 365
                    End If
                    CodeExpiration = days
                    ' <index>: 230
                    pwneu = BitConverter.ToInt16(Buffer, 230)
                    If pwneu < 0 Then
                        pwneu = 0
                    ElseIf pwneu > 4 Then
                        pwneu = 4
                    End If
                    CodeComplexity = pwneu

                    lst = New List(Of String)
                    ' Reads blocks 1 to 129; block 0 is written as spaces and never read.
                    For j = 1 To 129    ' + demon mgr.
                        sValue = String.Empty
                        For i = 1 To 12
                            ' Example: block 1, character 1 is at 269 + 100 + 2 = 371; the highest
                            ' read, block 129 character 12, is at 13193, the last Int16 in a
                            ' 13195-byte buffer.
                            index = 249 + i * 2 + j * 100 + 20
                            wert32 = BitConverter.ToInt16(Buffer, index)
                            ' Undoes the offset: a stored 398 at block 1, character 1 gives 398 -
                            ' 299 - 1 - 1 = 97, "a". Values outside 0..255 become spaces, and Trim
                            ' later strips the padding.
                            wert32 = wert32 - 299 - j - i
                            If wert32 >= 0 AndAlso wert32 <= 255 Then
                                sValue &= Chr(wert32)
                            Else
                                sValue &= " "
                            End If
                        Next
                        lst.Add(sValue.Trim)
                    Next
                    ' Block 129 holds the system manager, matching SaveUserPwd_PRO's lst(129).
                    m_Benutzer(0).Passwort = lst(lst.Count - 1)
                    For i = 1 To m_Benutzer.Length - 1
                        m_Benutzer(i).Passwort = lst(i - 1)
                    Next
                End If
            End If
        Catch ex As Exception
            MsgBox("Error loading user-passwords:" & vbNewLine & ex.ToString)
        Finally
            sValue = Nothing
            FilenameVsec84 = Nothing
            Buffer = Nothing
            If lst Is Nothing = False Then lst.Clear() : lst = Nothing
            If fs Is Nothing = False Then
                fs.Close()
                fs = Nothing
                VSec84_LAST = Now
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Writes the layout LoadUserPwd_PRO reads: a 250-byte text header, settings overwriting bytes
    ''' 224 to 231 inside it, then 130 blocks of 100 bytes starting at 269. Block 0 is blank, blocks
    ''' 1 to 128 hold slots 1 to 128 (blank beyond the array), block 129 holds slot 0. Only the
    ''' first 12 characters of each password are stored.
    ''' </summary>
    Public Sub SaveUserPwd_PRO()
        Dim fs As FileStream = Nothing
        Dim FilenameVsec84 As String = Nothing
        Dim Buffer() As Byte = Nothing
        Dim sValue As String = Nothing, sPart1 As String = Nothing
        Dim Bytes As Byte() = Nothing
        Dim lst() As String = Nothing
        Try
            Dim i As Integer, j As Integer, iValue As Integer, index As Integer
            FilenameVsec84 = System.IO.Path.Combine(Projekt.PasswortverwaltungOrdner, "VSec84.dat")
            fs = New FileStream(FilenameVsec84, FileMode.Create, FileAccess.Write)
            ' 13195 bytes: the highest Int16 goes to 269 + 129 × 100 + 24 = 13193, and it needs
            ' two bytes.
            ReDim Buffer(0 To 13194)
            sValue = ProductName & " Prozessvisualisierung (C)Copyright LANNETEC GmbH, www.lannetec.example, Germany"
            ' Padding ensures the header fills at least bytes 0 to 249, ahead of the settings
            ' overwrite.
            sValue = sValue.PadRight(250)
            Bytes = System.Text.Encoding.Default.GetBytes(sValue)
            Array.Copy(Bytes, Buffer, Bytes.Length)

            ' Warteabgleichszeit <256,224>: UserLoginTime
            Bytes = BitConverter.GetBytes(System.Convert.ToInt16(Me.m_iUserLoginTimeOut))
            ' Convert.ToInt16 throws for timeouts above 32767, which the Catch reports before
            ' anything is written.
            Array.Copy(Bytes, 0, Buffer, 224, 2)

            ' Einstellungen <256,226>: MinCodeLen
            Bytes = BitConverter.GetBytes(System.Convert.ToInt16(Me.m_MinCodeLen))
            Array.Copy(Bytes, 0, Buffer, 226, 2)
            ' Einstellungen <256,228>: codeVerfallsZeit-Tage
            Bytes = BitConverter.GetBytes(System.Convert.ToInt16(Me.m_CodeExpiration))
            Array.Copy(Bytes, 0, Buffer, 228, 2)

            ' Einstellungen <256,230>: Kompexität
            Bytes = BitConverter.GetBytes(System.Convert.ToInt16(Me.m_CodeComplexity))
            Array.Copy(Bytes, 0, Buffer, 230, 2)
            ' Hinweis-Nummer(index) <256, 249+Low(Index)*100+20>
            ReDim lst(0 To 129)
            ' Each block starts with 22 spaces; the character values written below overlap and
            ' replace most of them.
            sPart1 = String.Empty.PadRight(22)
            lst(0) = String.Empty.PadRight(12)
            If Me.m_Benutzer(0).Passwort Is Nothing = False Then
                If Me.m_Benutzer(0).Passwort.Length < 12 Then
                    lst(129) = Me.m_Benutzer(0).Passwort.PadRight(12)
                Else
                    lst(129) = Me.m_Benutzer(0).Passwort
                End If
            Else
                lst(129) = String.Empty.PadRight(12)
            End If
            For i = 1 To 128
                If Me.m_Benutzer.Length > i Then
                    If Me.m_Benutzer(i).Passwort Is Nothing = False Then
                        If Me.m_Benutzer(i).Passwort.Length < 12 Then
                            lst(i) = Me.m_Benutzer(i).Passwort.PadRight(12)
                        Else
                            lst(i) = Me.m_Benutzer(i).Passwort
                        End If
                    Else
                        lst(i) = String.Empty.PadRight(12)
                    End If
                Else
                    lst(i) = String.Empty.PadRight(12)
                End If
            Next
            ' Example: block 1, character "a" (97) at i = 1 stores 97 + 299 + 1 + 1 = 398 at
            ' offset 371.
            For j = 0 To 129
                index = 249 + j * 100 + 20
                Bytes = System.Text.Encoding.Default.GetBytes(sPart1)
                Array.Copy(Bytes, 0, Buffer, index, Bytes.Length)
                sValue = lst(j)
                For i = 1 To 12
                    iValue = Asc(sValue.Chars(i - 1)) + 299 + j + i
                    Bytes = BitConverter.GetBytes(System.Convert.ToInt16(iValue))
                    index = 249 + i * 2 + j * 100 + 20
                    Array.Copy(Bytes, 0, Buffer, index, Bytes.Length)
                Next
            Next

            ' The buffer is written in one call only after it is fully built, so an exception
            ' earlier leaves an empty file, since FileMode.Create already truncated it.
            fs.Write(Buffer, 0, Buffer.Length)
        Catch ex As Exception
            MsgBox("Error saving user-passwords:" & vbNewLine & ex.ToString)
        Finally
            FilenameVsec84 = Nothing
            sValue = Nothing
            sPart1 = Nothing
            Buffer = Nothing
            lst = Nothing
            Bytes = Nothing
            If fs Is Nothing = False Then
                fs.Close()
                fs = Nothing
                VSec84_LAST = Now
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Last load or save time of VRe84.dat.
    ''' </summary>
    Dim VRe84_LAST As Date
    ''' <summary>
    ''' Reads the rights file: right r (1 to 32) for user j is the byte at (r - 1) × 130 + j,
    ''' nonzero meaning granted; for example right 3 of user 2 is byte 262. A flags byte per user
    ''' follows at 4160 + user. Slot 0 is not read and keeps the rights from Initialisieren.
    ''' </summary>
    Private Sub LoadUserRights_PRO()
        Dim fs As FileStream = Nothing
        Dim Buffer() As Byte = Nothing
        Dim FilenameVRe84 As String = Nothing
        Try
            Dim iIndex As Integer, iUser As Integer, i, j, k As Integer
            FilenameVRe84 = System.IO.Path.Combine(Projekt.PasswortverwaltungOrdner, "VRe84.dat")
            If System.IO.File.Exists(FilenameVRe84) Then
                fs = New FileStream(FilenameVRe84, FileMode.Open, FileAccess.Read)
                If fs.Length > 0L Then
                    ReDim Buffer(0 To CInt(fs.Length - 1L))
                    fs.Read(Buffer, 0, Buffer.Length)
                    For i = 0 To 31 'Bitmap Rechte
                        For j = 1 To 32
                            ' Rows are 130 bytes wide although only columns 1 to 32 are read here.
                            k = i * 130 + j
                            m_Benutzer(j).Item(i + 1) = Buffer(k) <> 0
                        Next
                    Next
                    ' Bit 0 task manager, bit 1 taskbar, bit 2 start button, bit 3 desktop icons,
                    ' bit 4 may change code, bit 5 account active. Example: &H21 enables only the
                    ' task manager and the account.
                    iIndex = 4160 'Bitmap Oberfläche_rechts/Zusätze
                    For iUser = 1 To 32
                        j = Buffer(iIndex + iUser)
                        m_Benutzer(iUser).TaskManagerEnabled = (j And &H1) = &H1
                        m_Benutzer(iUser).TaskbarVisible = (j And &H2) = &H2
                        m_Benutzer(iUser).StartButtonVisible = (j And &H4) = &H4
                        m_Benutzer(iUser).DesktopIconsVisible = (j And &H8) = &H8
                        m_Benutzer(iUser).BenutzerDarfCodeÄndern = (j And &H10) = &H10
                        m_Benutzer(iUser).BenutzerAccountAktiv = (j And &H20) = &H20
                    Next
                End If
            End If
        Catch ex As Exception
            MsgBox("Error loading user-rights:" & vbNewLine & ex.ToString)
        Finally
            FilenameVRe84 = Nothing
            Buffer = Nothing
            If fs Is Nothing = False Then
                fs.Close()
                fs = Nothing
            End If
            VRe84_LAST = Now
        End Try
    End Sub

    ''' <summary>
    ''' Writes the 4420-byte layout LoadUserRights_PRO reads, with columns 1 to 128 per right row
    ''' and flags bytes 4161 to 4288. Slots beyond the array are written as zero, so they read back
    ''' as no rights and inactive.
    ''' </summary>
    Private Sub SaveUserRights_PRO()
        Dim fs As FileStream = Nothing
        Dim FilenameVRe84 As String = Nothing
        Dim Buffer() As Byte = Nothing
        Try
            Dim i, j, k, iIndex As Integer, iBuffer As System.Byte
            FilenameVRe84 = Path.Combine(Projekt.PasswortverwaltungOrdner, "VRe84.dat")
            fs = New FileStream(FilenameVRe84, FileMode.Create, FileAccess.Write)
            ReDim Buffer(0 To 4419)
            'Bitmap Rechte
            For i = 0 To 31
                For j = 1 To 128
                    k = i * 130 + j
                    ' The length check guards slots 33 to 128, which exist only in the file.
                    If m_Benutzer.Length > j AndAlso m_Benutzer(j).Item(i + 1) Then
                        Buffer(k) = 1
                    Else
                        Buffer(k) = 0
                    End If
                Next
            Next
            iIndex = 4160 'Bitmap Oberfläche_rechts/Zusätze
            For i = 1 To 128
                iBuffer = 0
                If m_Benutzer.Length > i Then
                    If m_Benutzer(i).TaskManagerEnabled Then iBuffer += 1
                    If m_Benutzer(i).TaskbarVisible Then iBuffer += 2
                    If m_Benutzer(i).StartButtonVisible Then iBuffer += 4
                    If m_Benutzer(i).DesktopIconsVisible Then iBuffer += 8
                    If m_Benutzer(i).BenutzerDarfCodeÄndern Then iBuffer += 16
                    If m_Benutzer(i).BenutzerAccountAktiv Then iBuffer += 32
                End If
                ' The bit values 1 to 32 match the masks the loader tests.
                Buffer(iIndex + i) = iBuffer
            Next
            fs.Write(Buffer, 0, Buffer.Length)
        Catch ex As Exception
            MsgBox("Error saving user-rights:" & vbNewLine & ex.ToString)
        Finally
            FilenameVRe84 = Nothing
            Buffer = Nothing
            If fs Is Nothing = False Then
                fs.Close()
                fs = Nothing
            End If
            VRe84_LAST = Now
        End Try
    End Sub
    ''' <summary>
    ''' Last load or save time of VREEXT84.dat.
    ''' </summary>
    Dim VREEXT84_last As Date
    ''' <summary>
    ''' Byte n (1 to 32) nonzero allows web remote login for slot n; byte 0 is ignored, and a
    ''' shorter file updates only as many users as it has bytes.
    ''' </summary>
    Private Sub LoadUserRightsExt_PRO()
        Dim fs As FileStream = Nothing
        Dim Buffer() As Byte = Nothing
        Dim FilenameVREEXT84 As String = Nothing
        Try
            Dim IDx As Integer
            FilenameVREEXT84 = System.IO.Path.Combine(Projekt.PasswortverwaltungOrdner, "VREEXT84.dat")
            If System.IO.File.Exists(FilenameVREEXT84) Then
                fs = New FileStream(FilenameVREEXT84, FileMode.Open, FileAccess.Read)
                If fs.Length > 0L Then
                    ReDim Buffer(0 To CInt(fs.Length - 1L))
                    fs.Read(Buffer, 0, Buffer.Length)
                    ' bitmask web-remote login allowed
                    For IDx = 1 To Math.Min(32, Buffer.Length - 1)
                        If Me.m_Benutzer(IDx) Is Nothing = False Then
                            Me.m_Benutzer(IDx).WebRemoteLoginAllowed = Buffer(IDx) > 0
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            MsgBox("Error loading extended user-rights:" & vbNewLine & ex.ToString)
        Finally
            FilenameVREEXT84 = Nothing
            Buffer = Nothing
            If fs Is Nothing = False Then
                fs.Close()
                fs = Nothing
            End If
            VREEXT84_last = Now
        End Try
    End Sub
    ''' <summary>
    ''' Writes 33 bytes: byte 0 stays 0, and byte n is 1 when slot n may log in remotely; the system
    ''' manager's permission is not stored.
    ''' </summary>
    Private Sub SaveUserRightsExt_PRO()
        Dim fs As FileStream = Nothing
        Dim FilenameVREEXT84 As String = Nothing
        Dim Buffer() As Byte = Nothing
        Try
            Dim IDx As Integer
            FilenameVREEXT84 = System.IO.Path.Combine(Projekt.PasswortverwaltungOrdner, "VREEXT84.dat")
            fs = New FileStream(FilenameVREEXT84, FileMode.Create, FileAccess.Write)
            ReDim Buffer(0 To 32)
            For IDx = 1 To 32
                If Me.m_Benutzer Is Nothing = False AndAlso Me.m_Benutzer.Length > IDx AndAlso Me.m_Benutzer(IDx) Is Nothing = False Then
                    If Me.m_Benutzer(IDx).WebRemoteLoginAllowed Then
                        Buffer(IDx) = 1
                    End If
                End If
            Next
            fs.Write(Buffer, 0, Buffer.Length)
        Catch ex As Exception
            MsgBox("Error saving extended user-rights:" & vbNewLine & ex.ToString)
        Finally
            FilenameVREEXT84 = Nothing
            Buffer = Nothing
            If fs Is Nothing = False Then
                fs.Close()
                fs = Nothing
            End If
            VREEXT84_last = Now
        End Try
    End Sub

End Class
