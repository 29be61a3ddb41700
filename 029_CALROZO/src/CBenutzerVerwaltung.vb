' Provides the program's user administration: password-policy and login-timeout settings, the
' current user, login and rights checks, loading and saving of user data, and locking or unlocking
' the operating system desktop. In the code shown, each property getter returns a fixed value,
' each setter discards its value, and each Sub body is empty, so members share no state and need
' no particular call order. Every check and login function returns True for any input, while the
' properties typed CBenutzer return Nothing. The System.Threading import supplies the
' TimerCallback and Timer types of the login-timeout fields.
Imports System.Threading

Public Class CBenutzerVerwaltung
    '--- Subklassen ---
    Private m_Benutzer() As CBenutzer
    Private m_AktuellerUser As CBenutzer
    Private m_User_Off As CBenutzer


    '--- Öffentliche Variablen ---
    Public RechteBezeichnungen() As String

    '--- Private Variablen ---
    Private m_ldapUserDisplayName As String 'Name des LDAP Users 
    Private m_AktBenutzer As String 'Name des aktuellen Benutzers
    Private m_delUserLoginTimeout As TimerCallback    'Handle des Delegates für das User Login Timeout
    Private m_UserLoginTimer As Threading.Timer 'Timer für UserLogin
    Private m_UserLoginTimerDate As Date 'Datum der letzten Userinteraktion - Userzeitüberwachung
    Private m_bSaveUserLogin As Boolean = False    'Flag ob der Benutzer wieder automatisch eingeloggt werden soll
    Private m_strSavedPassword As String  'PasswordFür AutoLogin
    Private m_iUserLoginTimeOut As Integer    'Timeout Zeit (Sekunden)
    Private m_bAktUserAdr As Boolean
    Private m_pvAktUser As PVADR
    Private m_iBenutzerNr As Integer
    Private m_MinCodeLen As Integer
    Private m_CodeExpiration As Integer
    Private m_CodeComplexity As Integer
    Private VBeNa84_LAST As Date
    Private VSec84_LAST As Date
    Private VRe84_LAST As Date
    Private VREEXT84_last As Date

    ''' <summary>
    ''' The getter returns 0 whatever was assigned, because the setter discards its value; setting 8
    ''' and reading it back gives 0.
    ''' </summary>
    Public Property MinCodeLen As Integer
        Get
            Return 0
        End Get
        Set(ByVal value As Integer)
        End Set
    End Property

    ''' <summary>
    ''' Reads 0 after any assignment, the same as MinCodeLen.
    ''' </summary>
    Public Property CodeComplexity As Integer
        Get
            Return 0
        End Get
        Set(ByVal value As Integer)
        End Set
    End Property

    Public Property CodeExpiration As Integer
        Get
            Return 0
        End Get
        Set(ByVal value As Integer)
        End Set
    End Property

    ''' <summary>
    ''' Reads 0 after any assignment, so a caller cannot use this to read back a timeout it has set.
    ''' </summary>
    Public Property UserLoginTime As Integer
        Get
            Return 0
        End Get
        Set(ByVal value As Integer)
        End Set
    End Property


    ''' <summary>
    ''' This is the class's default indexed property, so instance(3) reads it. The getter returns
    ''' Nothing for any index, including a negative or out-of-range one, so callers must handle
    ''' Nothing rather than an exception.
    ''' </summary>
    Default Public Property Benutzer(ByVal index As Integer) As CBenutzer
        Get
            Return Nothing
        End Get
        Set(ByVal value As CBenutzer)
        End Set
    End Property

    ''' <summary>
    ''' Reads Nothing even after a user has been assigned, so callers that dereference the result
    ''' need a Nothing check.
    ''' </summary>
    Public Property Akt_Benutzer() As CBenutzer
        Get
            Return Nothing
        End Get
        Set(ByVal value As CBenutzer)
        End Set
    End Property
#Region "Timer"

    Public ReadOnly Property LDAPUserDisplayName As String
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Always True, so callers always treat a password as required.
    ''' </summary>
    Public ReadOnly Property PasswortNotwendig As Boolean
        Get
            Return True

        End Get
    End Property

    ''' <summary>
    ''' Declared without an As clause, so its type is Object. It yields Nothing rather than a number
    ''' or date.
    ''' </summary>
    Public ReadOnly Property UserLoginTimerValue
        Get
            Return Nothing
        End Get

    End Property


    Public Sub TimerZurücksetzen()
    End Sub


    ''' <summary>
    ''' Username defaults to an empty string, so a call with no argument is valid. The body does
    ''' nothing with the value.
    ''' </summary>
    Public Sub LogOff(Optional ByVal Username As String = "")

    End Sub

    'Lässt man sich Angeloggt lassen -> AutoLogin
    Public Sub SaveUserLogin(ByVal Status As Integer, Timeout As Integer)
    End Sub

    'Setzt die aktuelle PV Adresse
    Public Sub AktUserAdr(ByVal Gruppe As Integer, ByVal PV As Integer)

    End Sub


    '--- Wartezeit abgelaufen ---
    Private Sub UserLoginTimeout(ByVal state As Object)

    End Sub

#End Region


#Region "UserFunktionen"

    'Gibt wieder ob der Zugriff per WEB-Login (mit username/password) erlaubt ist.
    Public Function isWebRemoteLoginAllowed(ByVal username As String, password As String, ByVal sIP As String) As Boolean
        ' Returns True for any username, password and IP address, including empty strings or
        ' Nothing.
        Return True

    End Function

    ''' <summary>
    ''' Returns True for any rights value, whether negative, zero or unknown.
    ''' </summary>
    Public Function BerechtigungVorhanden(ByVal Passwortberechtigung As Integer) As Boolean
        Return True
    End Function

    '--- Überprüfung ob Benutzer neue Berechtigungen hat ---
    Public Function BenutzerHatBerechtigung(ByVal user As String, ByVal berechtigung As Integer) As Boolean
        Return True
    End Function

    '--- Prüfung ob Benutzer aktiv ist ---
    Public Function BenutzerAktiv(ByVal Username As String) As Boolean
        Return True

    End Function

    '--- Anmeldung anhand des Usernamens, bei dem kein Passwort benötigt wird ---
    Public Function AnmeldenOhnePW(ByVal Username As String) As Boolean
        ' Reports success for any name, including one with no matching user.
        Return True

    End Function

    '--- Anmeldung ---
    Public Function Anmelden(ByVal Username As String, ByVal Passwort As String) As Boolean
        ' Reports success for any username and password pair, including an empty pair.
        Return True

    End Function

    '--- Überprüfung der Passwortkomplexität ---
    Private Function CheckPWComplexity(ByVal pw As String) As Integer

        ' Returns 0 for any password, including Nothing, whatever its length or character mix.
        Return 0
    End Function

    '--- Setzt ein neues Passwort ---
    Public Sub SetNewUserPasswort(ByVal User As String, ByVal pw As String)


    End Sub

    '--- Setzt den aktuellen Benutzer anhand des Usernamens ---
    Public Sub SetAktUser(ByVal User As String)

    End Sub

    ''' <summary>
    ''' Accepts any system password, including an empty one.
    ''' </summary>
    Public Function SystemPasswortPrüfen(ByVal Systempasswort As String) As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Returns True for any credentials, like Anmelden.
    ''' </summary>
    Public Function Login(ByVal User As String, ByVal pw As String) As Boolean
        Return True
    End Function

    Public Sub Initialisieren()
    End Sub

    Public Sub CheckforUpdate(Optional ByVal Force As Boolean = False)
    End Sub

#End Region


#Region "Datenhaltung"

    Private Sub BenutzerrechteBezeichnungen_Laden()

    End Sub

    Private Sub BenutzerrechteBezeichnungen_Speichern()

    End Sub


    Public Sub BenutzerRechte_Laden()


    End Sub

    Public Sub BenutzerRechte_Speichern()

    End Sub

    Public Sub BenutzerPasswoerter_Laden()


    End Sub

    Public Sub BenutzerPasswoerter_Speichern()


    End Sub

    Public Sub BenutzerDarfCodeÄndern_AccountAktiv_Speichern()


    End Sub

    Public Sub BenutzerDarfCodeÄndern_AccountAktiv_Laden()


    End Sub

    ''' <summary>
    ''' Returns Nothing for any input, so DeHex(EnHex(s)) yields Nothing rather than s.
    ''' </summary>
    Public Function EnHex(ByVal InString As String) As String
        Return Nothing
    End Function


    Public Function DeHex(ByVal InString As String) As String
        Return Nothing
    End Function

    Public Sub BenutzerNamen_Laden()


    End Sub

    Public Sub BenutzerNamen_Speichern()

    End Sub

    Public Sub Diverses_speichern()


    End Sub
    Public Sub Diverses_Laden()
    End Sub

    Public Sub LongInTime_Laden_OLD()


    End Sub


    ''' <summary>
    ''' Reports success even though none of the _Speichern routines write anything.
    ''' </summary>
    Public Function Speichern() As Boolean

        Return True
    End Function


#Region "Benutzerverwaltung"

    Public Sub LoadUserNames_PRO()


    End Sub


    Private Sub SaveUserNames_PRO()


    End Sub

    '--- Passwörter laden in Formularen ---
    Public Sub LoadUserPwd_PRO()

    End Sub

    '--- Passwörter speichern aus Formularen ---
    Public Sub SaveUserPwd_PRO()


    End Sub
#End Region


    Private Sub LoadUserRights_PRO()

    End Sub

    Private Sub SaveUserRights_PRO()

    End Sub

    Private Sub LoadUserRightsExt_PRO()
    End Sub
    Private Sub SaveUserRightsExt_PRO()
    End Sub

#End Region

#Region "WindowsAllgemein"

#Region "SystemFezzels"
    Public Sub SetOSRights()

    End Sub

    ''' <summary>
    ''' Beenden is optional and defaults to False, so UnlockSystem() is the same as
    ''' UnlockSystem(False).
    ''' </summary>
    Public Sub UnlockSystem(Optional ByVal Beenden As Boolean = False)

    End Sub

    Public Sub LockSystem()

    End Sub


    Private Sub SetDesktopIconsVisible(visible As Boolean)

    End Sub

    Private Sub SetTaskbarVisible(visible As Boolean)
    End Sub

    Private Sub SetStartButtonVisible(visible As Boolean)


    End Sub

    Private Sub SetTaskmanagerEnabled(enabled As Boolean)


    End Sub
#End Region

#End Region

End Class
