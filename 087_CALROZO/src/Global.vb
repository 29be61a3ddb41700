Imports System.IO
Imports System.Text

Public Module [Global]
    ''' <summary>
    ''' Selects the text encoding for ReadCSV and WriteCSV; Old makes ReadCSV choose between Unicode
    ''' and the default code page through IsUniCode, while WriteCSV writes Old as Unicode.
    ''' </summary>
    Public Enum TextEncoder As Integer
        Old = 0
        Standard = 1
        ASCII = 2
        Unicode = 3
        UTF8 = 4
        UTF7 = 5
        UTF32 = 6
        BigEndianUnicode = 7
    End Enum

    Public AbortFill As Boolean
    Public Ver As String
    ''' <summary>
    ''' File name of the INI file whose non-empty lines LeseINIWert currently holds in its static
    ''' cache; a call naming a different file re-reads from disk, while repeated calls with the same
    ''' name keep using the cached lines.
    ''' </summary>
    Public OldIniDatei As String
    Public FloodFill As Type
    Public OldBildInBild As Boolean

    Public gStrName As String = ""
    Public gStrAnschrift As String = ""
    Public gStrPLZ As String = ""
    Public gStrOrt As String = ""


    ''' <summary>
    ''' Message texts filled by LeseMeldetexte; keys are strings of the form "number:language" when
    ''' GlbMeldesystemHashmode is set, otherwise zero-based Integer line indexes.
    ''' </summary>
    Public htMT As New Hashtable
    ''' <summary>
    ''' Picture names filled by LeseBildnamen, keyed by the picture number as Integer.
    ''' </summary>
    Public htBN As New Hashtable
    Public MeldeSystem As New CMeldeSystem
    Public Rezeptur As New CRezeptur
    ''' <summary>
    ''' Created when the module loads, so LeseVisAMVOKIni_Global and LeseVisAMVOKIni_Projekt can set
    ''' its separator and buffer flags without a null check.
    ''' </summary>
    Public Protokollierung As New CProtokollierung()

    ''' <summary>
    ''' Sixteen palette entries looked up by QBColor for indexes 0 to 15.
    ''' </summary>
    Dim qbFarben() As Integer = {0, 8388608, 32768, 8421376, 128, 8388736, 32896, _
        12632256, 8421504, 16711680, 65280, 16776960, 255, 16711935, 65535, 16777215}

    Public BenutzerVerwaltung As New CBenutzerVerwaltung

    ''' <summary>
    ''' Set to True by LeseMeldetexte when the newer Meldetexte.TXT file is found; GetMeldetext uses
    ''' it to choose between string keys "number:language" and plain Integer keys in htMT.
    ''' </summary>
    Public GlbMeldesystemHashmode As Boolean

    'Symbolcache
    Public SymbolCACHETable As New Hashtable
    ''' <summary>
    ''' Running estimate of the cached image memory: each image added to SymbolCACHETable adds width
    ''' times height times 4 bytes, and ClearSymbolFromCache resets it to 0 together with the table.
    ''' </summary>
    Public SymbolCACHETablesize As Long = 0

    ''' <summary>
    ''' Empties the symbol cache and resets the size estimate; returns False only when an exception
    ''' is raised on the way, and True otherwise, including when the cache was already empty.
    ''' </summary>
    Public Function ClearSymbolFromCache() As Boolean
        Try
            If SymbolCACHETable.Count > 0 Then
                For T = 0 To SymbolCACHETable.Count - 1
                    SymbolCACHETable(T) = Nothing
                Next
                SymbolCACHETable.Clear()
                SymbolCACHETablesize = 0
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    Public Function GetSymbolFromCacheCount() As Integer
        Return SymbolCACHETable.Count
    End Function


    ''' <summary>
    ''' Builds the placeholder shown for a symbol that cannot be loaded: a white square with the
    ''' given name as text in the top left corner and red lines drawn over it.
    ''' </summary>
    Public Function GetLeereBitmap(name As String) As Bitmap
        Try
        Catch ex As Exception
        End Try
        Dim size As Integer = 64
        ' Wider desktops get the larger placeholder: 128 pixels when glb_DesktopW is above 320,
        ' otherwise 64.
        If glb_DesktopW > 320 Then size = 128
        Dim result As New Bitmap(size, size, Imaging.PixelFormat.Format32bppRgb)
        Dim G As Graphics = Graphics.FromImage(result)
        G.Clear(Color.White)
        G.DrawString(name, New Font("Tahoma", 8, FontStyle.Regular), New SolidBrush(Color.Black), 1, 1)
        ' The two diagonals form a red cross and the following four lines draw a red border just
        ' inside the square.
        G.DrawLine(New Pen(Color.Red), 1, 1, size, size)
        G.DrawLine(New Pen(Color.Red), size, 1, 1, size)
        G.DrawLine(New Pen(Color.Red), 1, 1, size - 1, 1)
        G.DrawLine(New Pen(Color.Red), size - 1, 1, size - 1, size - 1)
        G.DrawLine(New Pen(Color.Red), 1, 1, 1, size - 1)
        G.DrawLine(New Pen(Color.Red), 1, size - 1, size - 1, size - 1)
        Return result
    End Function

    Public Function GetSymbolCacheMemory() As Long

        Return SymbolCACHETablesize
    End Function
    ''' <summary>
    ''' Returns the image for a file name, loading it on first use and keeping it in
    ''' SymbolCACHETable so later calls with the same name get the same object. The result is either
    ''' a Bitmap or an AlphaImaging.IImage, so callers must handle both types. Missing or unreadable
    ''' files yield a placeholder from GetLeereBitmap that is not cached, so each later call tries
    ''' the file again.
    ''' </summary>
    Public Function GetSymbolFromCache(Filename As String) As Object
        ' Static so the platform check below runs only on the first load; once it has run, AP
        ' stays non-zero for the life of the process.
        Static AP As Integer
        Dim result As Object
        ' Cache hit: the key is the exact file name string, so two spellings of the same path are
        ' cached separately.
        If SymbolCACHETable.ContainsKey(Filename) Then
            result = SymbolCACHETable(Filename)
        Else
            If File.Exists(Filename) Then
                Try
                    ' On Windows CE the loader is chosen by AP, which is derived from the OS major
                    ' version; every other platform loads a plain Bitmap.
                    Select Case Environment.OSVersion.Platform
                        Case PlatformID.WinCE
                            If AP = 0 Then
                                Select Case Environment.OSVersion.Version.Major
                                    Case 5
                                        AP = 2
                                    Case 6
                                        AP = 1
                                    Case 7
                                        Try
                                            AP = 1
                                            Dim RegKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.CreateSubKey("Advantech\Versions\Operating System\Image")
                                            Dim Reply As String = RegKey.GetValue("Name").ToString()
                                            RegKey.Close()
                                            If Reply = "TPC-1251T/1551T-ExAE" Then AP = 2
                                        Catch ex As Exception
                                        End Try
                                        AP = 1
                                    Case Else
                                        AP = 2 : AP = 1
                                End Select
                            End If
                            ' AP 2 loads the file as a Bitmap, the same way as on other platforms.
                            If AP = 2 Then
                                Dim b As New Bitmap(Filename)
                                SymbolCACHETablesize += b.Width * b.Height * 4
                                SymbolCACHETable.Add(Filename, b)
                                result = b
                            End If
                            ' AP 1 loads through a COM object created from the class id below and
                            ' used as AlphaImaging.IImagingFactory; the decoded image is queried
                            ' for its size so the memory estimate uses the same width times height
                            ' times 4 rule as Bitmaps.
                            If AP = 1 Or AP = 0 Then
                                Dim myImage As AlphaImaging.IImage = Nothing
                                Dim classID As New Guid("327ABDA8-072B-11D3-9D7B-0000F81EF32E")
                                Dim imageFactory As AlphaImaging.IImagingFactory = DirectCast(Activator.CreateInstance(Type.GetTypeFromCLSID(classID)), AlphaImaging.IImagingFactory)
                                imageFactory.CreateImageFromFile(Filename, myImage)
                                Dim imgInfo As New AlphaImaging.ImageInfo()
                                myImage.GetImageInfo(imgInfo)
                                SymbolCACHETablesize += imgInfo.Width * imgInfo.Height * 4
                                imgInfo = Nothing
                                SymbolCACHETable.Add(Filename, myImage)
                                result = myImage
                            End If
                        ' Desktop platforms: Bitmap decoding, with the size estimate at four bytes
                        ' per pixel, so a 100 by 50 image adds 20000 bytes.
                        Case Else
                            Dim b As New Bitmap(Filename)
                            SymbolCACHETablesize += b.Width * b.Height * 4
                            SymbolCACHETable.Add(Filename, b)
                            result = b
                    End Select
                Catch ex As Exception
                    ' A decoding error is not rethrown; the caller gets the placeholder instead,
                    ' and the size estimate is not changed.
                    result = GetLeereBitmap(Filename)
                End Try
            Else
                result = GetLeereBitmap(Filename)
            End If
        End If
        Return result
    End Function


    Public Function BitmapHasAlpha(ByRef bmp As Bitmap) As Boolean
        Try
            If Not bmp Is Nothing Then

                Return False
            End If
        Catch ex As Exception
        End Try
        Return False
    End Function


    ''' <summary>
    ''' On Windows CE only, asks GetSystemMemoryDivision for the current total, used and free values
    ''' and passes SetSystemMemoryDivision the requested size in bytes divided by Free; nothing
    ''' happens when the first call returns False or on other platforms.
    ''' </summary>
    Public Sub AdjustStorageMemory(SizeInKb As Integer)
        Try
            If Environment.OSVersion.Platform = PlatformID.WinCE Then
                Dim Total As Integer
                Dim Used As Integer
                Dim Free As Integer
                If GetSystemMemoryDivision(Total, Used, Free) Then
                    SetSystemMemoryDivision(SizeInKb * 1024 / Free)
                End If
            End If
        Finally
        End Try
    End Sub


    ''' <summary>
    ''' Marks a Win32 system color index by setting bit 30, so index 5 becomes &amp;H40000005 while
    ''' the index stays in the low bits.
    ''' </summary>
    Public Function TranslateSysColorIndex(ByVal iWin32Index As Integer) As Integer
        ' Translate an index to a Win32 Color(GetSysColor function,
        ' system colors in ESP_00.PR0 file) to a system color index
        ' for use with QuickBasic SCREEN statement
        TranslateSysColorIndex = iWin32Index Or &H40000000
    End Function

    ''' <summary>
    ''' Looks the index up in qbFarben; any index outside 0 to 15 gives 0 instead of raising an
    ''' error.
    ''' </summary>
    Public Function QBColor(ByVal Index As Integer) As Integer
        ' Corresponds to GW-Basic DOS Color Palette for 16 colors
        ' 256 color CGA palette may be found in ESP_00 manual, chapter 4
        If (Index < 0 Or Index > 15) Then
            QBColor = 0
        Else
            QBColor = qbFarben(Index)
        End If
    End Function

    ''' <summary>
    ''' Scales each of R, G and B by Brightness percent and rounds with CInt; results are clamped to
    ''' 0..255 and the returned color is always opaque because the input alpha is not carried over.
    ''' </summary>
    Public Function BrightnessColor(ByVal Col As Color, ByVal Brightness As Integer) As Color
        ' Adjust the intensity of a color by percent
        Dim R, G, B As Integer
        Dim f As Single
        R = Col.R
        G = Col.G
        B = Col.B
        ' Example: Brightness 150 on (200, 100, 0) gives factor 1.5, so (300, 150, 0), and the
        ' clamp below makes it (255, 150, 0); a negative Brightness drives all three channels to
        ' 0.
        f = CSng(Brightness / 100.0#)
        R = CInt(R * f)
        G = CInt(G * f)
        B = CInt(B * f)
        ' clamp values into 0..255 range
        If (R > 255) Then R = 255
        If (G > 255) Then G = 255
        If (B > 255) Then B = 255
        If (R < 0) Then R = 0
        If (G < 0) Then G = 0
        If (B < 0) Then B = 0
        BrightnessColor = Color.FromArgb(R, G, B)
    End Function

    ''' <summary>
    ''' Treats the Integer as a Win32 color with red in the lowest byte, green in the next and blue
    ''' in the third, and returns an opaque Color; exceptions are passed to the caller.
    ''' </summary>
    Public Function GetColorFromInt(ByVal colorValue As Integer) As System.Drawing.Color
        Try
            Dim myVal() As Byte = BitConverter.GetBytes(colorValue)
            ' A top byte of 128 marks a system color: the lowest byte is then the index handed to
            ' GetSysColor, and the color it returns is unpacked with the same byte order, so
            ' &H80000005 becomes GetSysColor(5).
            If myVal(3) = 128 Then
                ' this is a system color!
                myVal = BitConverter.GetBytes(GetSysColor(myVal(0)))
                Return Color.FromArgb(myVal(0), myVal(1), myVal(2))
            Else
                Return Color.FromArgb(myVal(0), myVal(1), myVal(2))
            End If

        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Returns the trimmed value of key Schlüssel in section Sektion of file Datei, or an empty
    ''' string when the section or key is not found. Section and key are matched without regard to
    ''' case, and text after a "//" that is not at the start of a line is dropped before matching.
    ''' I/O errors and other exceptions are passed to the caller.
    ''' </summary>
    Public Function LeseINIWert(ByVal Datei As String, ByVal Sektion As String, ByVal Schlüssel As String) As String
        ' Static cache of the file's non-empty lines, shared by all calls and bound to the file
        ' named in OldIniDatei.
        Static INI() As String
        Dim instream As TextReader = Nothing
        Try
            Dim myLoop As Boolean = False
            Dim sectionloop As Boolean = False
            Dim myKey As Integer = 0

            ' Cache hit: same file name as last time, so the lines read earlier are reused and
            ' later edits to that file are not seen until another file has been read in between.
            If OldIniDatei = Datei Then
            Else
                Dim instreamtx As New StreamReader(Datei)
                Dim Zeile As String = ""
                ReDim INI(0)
                While Not instreamtx.EndOfStream
                    Zeile = instreamtx.ReadLine()
                    ' Only non-empty lines are stored; the array is always grown one slot ahead,
                    ' so after reading it ends with one unused slot.
                    If Zeile.Length > 0 Then
                        INI(INI.Length - 1) = Zeile
                        ReDim Preserve INI(INI.Length)
                    End If
                End While
                ' Freigeben, sonst bleibt die Datei für ihr Schreiben (SchreibeDBReportINI) gesperrt.
                instreamtx.Close()

                ' Removes that spare slot; a file with no non-empty lines ends up as an empty
                ' array, so both searches below find nothing and the function returns an empty
                ' string.
                ReDim Preserve INI(INI.Length - 2)

                OldIniDatei = Datei

            End If

            ' Wraps the section name in brackets so "Projekt" is searched for as "[Projekt]".
            Sektion = "[" + Sektion + "]"


            ' First pass: stops on the first line that contains the bracketed section name
            ' anywhere, after which myKey points at the line below that header.
            While (myKey < INI.Length) And (Not sectionloop)
                Dim strzeile As String
                strzeile = INI(myKey).Trim
                If strzeile.Trim.Length > 0 Then
                    ' A "//" at the very first position does not count, because InStr returns 1
                    ' there and the test requires a position above 1.
                    If InStr(1, strzeile, "//") > 1 Then
                        strzeile = Left(strzeile, InStr(1, strzeile, "//") - 1).Trim
                    End If
                    ' Containment, not equality: a line such as "[Projekt] // main" also opens the
                    ' section.
                    If InStr(1, strzeile.ToLower, Sektion.ToLower) > 0 Then sectionloop = True
                End If
                myKey += 1
            End While

            If sectionloop Then
                ' Second pass starts on the line after the section header and returns at the first
                ' line whose text before "=" equals the key.
                While (myKey < INI.Length) And (Not myLoop)
                    Dim INIKeyValue() As String
                    Dim strzeile As String
                    strzeile = INI(myKey).Trim

                    If strzeile.Trim.Length > 0 Then

                        If InStr(1, strzeile, "//") > 1 Then
                            strzeile = Left(strzeile, InStr(1, strzeile, "//") - 1).Trim
                        End If

                        ' Splitting on every "=" means only the text between the first and the
                        ' second "=" is returned as the value.
                        INIKeyValue = strzeile.Split("="c)

                        ' A matching key on a line without "=" has no second element, so the index
                        ' error is passed to the caller through the catch block.
                        If INIKeyValue(0).Trim.ToLower = Schlüssel.ToLower Then
                            LeseINIWert = INIKeyValue(1).Trim
                            Exit Function
                        End If

                    End If
                    myKey += 1
                End While
            Else
                Return String.Empty
            End If

        Catch ex As Exception
            Throw ex
        Finally
        End Try
        ' Reached when the section was found but no line in the rest of the file carried the key.
        Return String.Empty
    End Function

    ''' <summary>
    ''' Reads ServicePort from section Projekt of VisAMVOK.ini in mypath; returns the default port
    ''' when the file or value is missing.
    ''' </summary>
    Public Function LeseVisAMVOKIni_Serverport(mypath As String) As Integer
        Const DefaultPort As Integer = 29012
        Dim filename As String
        LeseVisAMVOKIni_Serverport = DefaultPort
        filename = IO.Path.Combine(mypath, "VisAMVOK.ini")
        If IO.File.Exists(filename) Then
            Dim temp As String
            temp = ""
            temp = LeseINIWert(filename, "Projekt", "ServicePort")
            ' A non-empty value is converted implicitly to Integer, so non-numeric text raises a
            ' conversion error to the caller.
            If temp IsNot Nothing AndAlso temp.Length > 0 Then
                LeseVisAMVOKIni_Serverport = temp
                ' Clamps the port to 1..65000, so 0 becomes 1 and 70000 becomes 65000.
                If LeseVisAMVOKIni_Serverport < 1 Then LeseVisAMVOKIni_Serverport = 1
                If LeseVisAMVOKIni_Serverport > 65000 Then LeseVisAMVOKIni_Serverport = 65000
            Else
                LeseVisAMVOKIni_Serverport = DefaultPort

            End If
        End If
    End Function

    ''' <summary>
    ''' Reads StartProjekt from VisAMVOK.ini in m_appPath into CommandLine, which ends up as an
    ''' empty string rather than Nothing, and then sets the logging separator to ";" whether or not
    ''' the file exists.
    ''' </summary>
    Public Sub LeseVisAMVOKIni_Global()
        Dim filename As String
        filename = IO.Path.Combine(m_appPath, "VisAMVOK.ini")
        If IO.File.Exists(filename) Then
            Dim temp As String
            temp = ""
            temp = LeseINIWert(filename, "Projekt", "StartProjekt")
            CommandLine = temp
            If CommandLine Is Nothing Then CommandLine = String.Empty
        End If

        Protokollierung.Trennzeichen = ";"
    End Sub

    ''' <summary>
    ''' Loads the project INI file into the many global settings, step by step in a fixed order.
    ''' When the file is missing a message box is shown and only the separator and the storage limit
    ''' are set. Any exception stops reading at that point, so later settings keep their previous
    ''' values; it is reported to CFehlerBehandlung and shown in a message box.
    ''' </summary>
    Public Sub LeseVisAMVOKIni_Projekt(strCALROZOIniPath As String)
        Try
            'Die Lannetec.ini wird eingelesen
            If Not File.Exists(strCALROZOIniPath) Then MsgBox(strCALROZOIniPath & " is missing !", MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "PROJECT INI FILE ")
            ' Conversion errors are not caught per key, except where a setting has its own Try
            ' block: a non-numeric value for one of the Convert.ToInt32 keys stops all the reading
            ' that follows.
            If File.Exists(strCALROZOIniPath) Then
                Dim temp As String
                temp = ""


                'Server Network Read Only configs
                temp = LeseINIWert(strCALROZOIniPath, "Server", "WEBREMOTE_READONLY")
                ' These server flags can only be switched on here: a value of 0 or an empty value
                ' leaves whatever the global already held.
                If temp.Length > 0 Then If Convert.ToInt32(temp) <> 0 Then WEBREMOTE_READONLY = True

                temp = LeseINIWert(strCALROZOIniPath, "Server", "MODBUS_READONLY")
                If temp.Length > 0 Then If Convert.ToInt32(temp) <> 0 Then MODBUS_READONLY = True

                temp = LeseINIWert(strCALROZOIniPath, "Server", "S7ISO_READONLY")
                If temp.Length > 0 Then If Convert.ToInt32(temp) <> 0 Then S7ISO_READONLY = True

                temp = LeseINIWert(strCALROZOIniPath, "Server", "CALLARO_TCP_READONLY")
                If temp.Length > 0 Then If Convert.ToInt32(temp) <> 0 Then CALLARO_TCP_READONLY = True

                'Die Protokollierung wird eingelesen  Datatrax, Rezeptur etc.
                temp = LeseINIWert(strCALROZOIniPath, "Protokollierung", "CSV_Trennzeichen")
                ' The separator is taken as read, including an empty string when the key is
                ' missing, replacing the ";" set by LeseVisAMVOKIni_Global.
                Protokollierung.Trennzeichen = temp

                temp = LeseINIWert(strCALROZOIniPath, "Protokollierung", "Port")
                ProtokollierungPort = temp
                If ProtokollierungPort Is Nothing Then ProtokollierungPort = String.Empty

                temp = LeseINIWert(strCALROZOIniPath, "Protokollierung", "MDB_LOG")
                If temp.Length > 0 Then If Convert.ToInt32(temp) <> 0 Then Protokollierung_MDB_LOG = True

                temp = LeseINIWert(strCALROZOIniPath, "Protokollierung", "Protokoll_Threaded")
                If temp.Length > 0 Then If Convert.ToInt32(temp) <> 0 Then Protokoll_Is_Threaded = True

                temp = LeseINIWert(strCALROZOIniPath, "Protokollierung", "Baudrate")
                If temp.Length > 0 Then ProtokollierungBaudrate = temp
                ' A missing or zero baud rate falls back to 9600.
                If ProtokollierungBaudrate = 0 Then ProtokollierungBaudrate = 9600

                temp = LeseINIWert(strCALROZOIniPath, "Protokollierung", "SQLNORESET")
                If temp.Length > 0 Then If Convert.ToInt32(temp) <> 0 Then SQLNORESET = True

                temp = LeseINIWert(strCALROZOIniPath, "Projekt", "StartVerzoegerung")
                If temp.Length > 0 Then StartVerzoegerung = Convert.ToInt32(temp)

                temp = LeseINIWert(strCALROZOIniPath, "Projekt", "NoCorners")
                If temp.Length > 0 Then glbNoCorners = Convert.ToInt32(temp)

                temp = LeseINIWert(strCALROZOIniPath, "Projekt", "No_windowstimer")
                ' "0" switches the timer flag off and any other non-empty text switches it on; an
                ' empty value leaves it unchanged, as for the other threaded flags below.
                If temp.Length > 0 Then If temp = "0" Then No_windowstimer = False Else No_windowstimer = True

                temp = LeseINIWert(strCALROZOIniPath, "Projekt", "nogestures")
                If temp.Length > 0 Then
                    ' Only the exact texts "1" and "0" change the gesture setting; "1" disables
                    ' multitouch controls and anything else leaves them as they were.
                    If temp = "1" Then EnableMultitouchControls = False
                    If temp = "0" Then EnableMultitouchControls = True
                End If

                temp = LeseINIWert(strCALROZOIniPath, "Projekt", "VB_Engine_Threaded")
                If temp.Length > 0 Then If temp = "0" Then ScriptEngine_Threaded = False Else ScriptEngine_Threaded = True

                temp = LeseINIWert(strCALROZOIniPath, "Projekt", "VB_Engine_Delay")
                If temp.Length > 0 Then ScriptEngine_Delay = Convert.ToInt32(temp)

                temp = LeseINIWert(strCALROZOIniPath, "Projekt", "FB_Threaded")
                If temp.Length > 0 Then If temp = "0" Then FB_Threaded = False Else FB_Threaded = True

                temp = LeseINIWert(strCALROZOIniPath, "Projekt", "button_debounce_time")
                If temp.Length > 0 Then glbTasterEntprellzeit_in_ms = temp

                temp = LeseINIWert(strCALROZOIniPath, "Projekt", "Lannetec_TCPIP_ServerPort")
                If temp.Length > 0 Then Lannetec_TCPIP_ServerPort = Convert.ToInt32(temp)

                temp = LeseINIWert(strCALROZOIniPath, "Speicher", "StorageMemory")
                If temp.Length > 0 Then MAX_STORAGE_MEMORY = Convert.ToInt32(temp)

                temp = LeseINIWert(strCALROZOIniPath, "Speicher", "MinFreeSpace")
                ' An empty MinFreeSpace resets the minimum free space to 1048576 bytes.
                If temp <> "" Then MinFreeSpace = Convert.ToInt64(temp) Else MinFreeSpace = 1024 * 1024

                temp = LeseINIWert(strCALROZOIniPath, "CALROZO_Fenster", "XOffset")
                If temp.Length > 0 Then INI_XOffset = Convert.ToInt32(temp)

                temp = LeseINIWert(strCALROZOIniPath, "CALROZO_Fenster", "YOffset")
                If temp.Length > 0 Then INI_YOffset = Convert.ToInt32(temp)


                ' The file dialog scale factor is reset to 1 before reading and then clamped to
                ' 1..20, so "25" becomes 20 and "0.5" becomes 1.
                glbDateiAuswahlFaktor = 1.0!
                temp = LeseINIWert(strCALROZOIniPath, "DateiAuswahl", "Groesse")
                ' Convert.ToSingle follows the current culture's decimal separator, unlike the
                ' Zeitlinie and NumerischeEingabe factors below, which go through
                ' ConvertString2Double and accept either "." or ",".
                If temp <> "" Then glbDateiAuswahlFaktor = Convert.ToSingle(temp)
                If glbDateiAuswahlFaktor < 1.0! Then glbDateiAuswahlFaktor = 1.0!
                If glbDateiAuswahlFaktor > 20.0! Then glbDateiAuswahlFaktor = 20.0!

                temp = LeseINIWert(strCALROZOIniPath, "MeldeFenster", "FontGroesse")
                If temp <> "" Then glbMeldeListeFontSize = Convert.ToSingle(temp)
                If glbMeldeListeFontSize < 8.0! Then glbMeldeListeFontSize = 8.0!
                If glbMeldeListeFontSize > 32.0! Then glbMeldeListeFontSize = 32.0!


                glbTimelineFaktor = 1.0!
                temp = LeseINIWert(strCALROZOIniPath, "Zeitlinie", "Groesse")
                ' Example: "2,5" is read as 2.5 whichever separator the system uses, and values
                ' outside 1..4 are clamped.
                If temp <> "" Then glbTimelineFaktor = Convert.ToSingle(ConvertString2Double(temp))
                If glbTimelineFaktor < 1.0! Then glbTimelineFaktor = 1.0!
                If glbTimelineFaktor > 4.0! Then glbTimelineFaktor = 4.0!

                glbNumerischFaktor = 1.0!
                temp = LeseINIWert(strCALROZOIniPath, "NumerischeEingabe", "Groesse")
                If temp <> "" Then glbNumerischFaktor = Convert.ToSingle(ConvertString2Double(temp))
                ' The numeric input dialog scale allows 0.5..4, so "0.25" becomes 0.5.
                If glbNumerischFaktor < 0.5 Then glbNumerischFaktor = 0.5!
                If glbNumerischFaktor > 4.0! Then glbNumerischFaktor = 4.0!
                temp = LeseINIWert(strCALROZOIniPath, "NumerischeEingabe", "Effekt")
                ' A non-numeric Effekt value is ignored here and Effekt_EingabeDialog keeps its
                ' previous value.
                Try
                    If temp <> "" Then Effekt_EingabeDialog = Convert.ToInt32(temp)
                Catch ex As Exception
                End Try

                Try
                    temp = LeseINIWert(strCALROZOIniPath, "NumerischeEingabe", "Farbe_Zahl")
                    ' Each color first gets its default and is then overridden by a hex value; a
                    ' bad value ends this block, so any color after it keeps the value it had
                    ' before this call.
                    Effekt_Farbe_Zahl = SystemColors.Control
                    If temp <> "" Then Effekt_Farbe_Zahl = GetColorFromHex(temp)

                    temp = LeseINIWert(strCALROZOIniPath, "NumerischeEingabe", "Farbe_OK")
                    Effekt_Farbe_OK = Color.Green
                    If temp <> "" Then Effekt_Farbe_OK = GetColorFromHex(temp)

                    temp = LeseINIWert(strCALROZOIniPath, "NumerischeEingabe", "Farbe_CLR")
                    Effekt_Farbe_CLR = Color.Orange
                    If temp <> "" Then Effekt_Farbe_CLR = GetColorFromHex(temp)
                Catch ex As Exception
                End Try

                temp = LeseINIWert(strCALROZOIniPath, "KleineStatusLeiste", "XPos")
                If temp <> "" Then KleineStatusLeiste_Xpos = Convert.ToInt32(temp)

                temp = LeseINIWert(strCALROZOIniPath, "KleineStatusLeiste", "YPos")
                If temp <> "" Then KleineStatusLeiste_Ypos = Convert.ToInt32(temp)

                temp = LeseINIWert(strCALROZOIniPath, "Meldeprotokoll", "DateTime")
                ' The date-time format is replaced only by a non-empty value, while the port is
                ' always replaced, by an empty string when missing.
                If temp IsNot Nothing AndAlso temp.Length > 0 Then MeldesystemDateTime = temp
                temp = LeseINIWert(strCALROZOIniPath, "Meldeprotokoll", "Port")
                MeldesystemPort = temp
                If MeldesystemPort Is Nothing Then MeldesystemPort = String.Empty
                temp = LeseINIWert(strCALROZOIniPath, "Meldeprotokoll", "Meldesystem_Threaded")
                If temp.Length > 0 Then If Convert.ToInt32(temp) <> 0 Then Meldesystem_Is_Threaded = True

                ' All 14 delay slots start at 1 so that channels with no key still get a delay.
                For T = 0 To 13
                    Vkk_DELAY(T) = 1 ' Default value for delay
                Next

                ' Channels 1 to 9 read keys VKK1 to VKK9 into index 0 to 8; only the text "1" sets
                ' the word swap flag, and a missing or non-numeric delay leaves 1.
                For T = 1 To 9
                    Try
                        temp = LeseINIWert(strCALROZOIniPath, "VKK32BitPV", "VKK" + T.ToString)
                        If temp = "1" Then
                            Vkk32B_HL(T - 1) = True
                        Else
                            Vkk32B_HL(T - 1) = False
                        End If
                    Catch ex As Exception
                    End Try

                    Try
                        temp = LeseINIWert(strCALROZOIniPath, "VKK_DELAY", "VKK" + T.ToString)
                        If temp = "" Then Vkk_DELAY(T - 1) = 1 Else Vkk_DELAY(T - 1) = CInt(temp)
                    Catch ex As Exception
                    End Try
                    Try
                        temp = LeseINIWert(strCALROZOIniPath, "VKK_STARTDELAY", "VKK" + T.ToString)
                        If temp = "" Then Vkk_STARTDELAY(T - 1) = 1 Else Vkk_STARTDELAY(T - 1) = CInt(temp)
                    Catch ex As Exception
                    Finally
                    End Try

                Next

                temp = LeseINIWert(strCALROZOIniPath, "VKK32BitPV", "VKK9")
                If temp = "1" Then Vkk32B_HL(8) = True Else Vkk32B_HL(8) = False

                ' Mehr als 18 Kanäle
                If MaxKanäle > 18 Then
                    ' More than 18 channels: keys VKK18 up to VKK<MaxKanäle> fill indexes 17 to
                    ' MaxKanäle minus 1 with the same rules.
                    For T = 18 To MaxKanäle
                        Try
                            temp = LeseINIWert(strCALROZOIniPath, "VKK32BitPV", "VKK" + T.ToString)
                            If temp.Length > 0 AndAlso temp = "1" Then
                                Vkk32B_HL(T - 1) = True
                            Else
                                Vkk32B_HL(T - 1) = False
                            End If
                        Catch ex As Exception
                        End Try


                        Try
                            temp = LeseINIWert(strCALROZOIniPath, "VKK_DELAY", "VKK" + T.ToString)
                            If temp = "" Then Vkk_DELAY(T - 1) = 1 Else Vkk_DELAY(T - 1) = CInt(temp)
                        Catch ex As Exception
                        End Try
                        Try
                            temp = LeseINIWert(strCALROZOIniPath, "VKK_STARTDELAY", "VKK" + T.ToString)
                            If temp = "" Then Vkk_STARTDELAY(T - 1) = 1 Else Vkk_STARTDELAY(T - 1) = CInt(temp)
                        Catch ex As Exception
                        Finally
                        End Try
                    Next T
                End If


                temp = LeseINIWert(strCALROZOIniPath, "Debug", "Reboot")
                ' The debug flags below start as False and change only for the exact texts "0" or
                ' "1"; any other text leaves the default.
                RebootMode = False
                If temp = "0" Then RebootMode = False
                If temp = "1" Then RebootMode = True

                'Scipt Log
                temp = LeseINIWert(strCALROZOIniPath, "Debug", "VB_DEBUG_LOG")
                SCRIPT_DEBUG_LOG = False
                If temp = "0" Then SCRIPT_DEBUG_LOG = False
                If temp = "1" Then SCRIPT_DEBUG_LOG = True

                'Datenbank Log
                temp = LeseINIWert(strCALROZOIniPath, "Debug", "DB_LOG")
                DB_LOG = False
                If temp = "0" Then DB_LOG = False
                If temp = "1" Then DB_LOG = True

                temp = LeseINIWert(strCALROZOIniPath, "Debug", "DB_LOG_Error")
                DB_LOG_Error = False
                If temp = "0" Then DB_LOG_Error = False
                If temp = "1" Then DB_LOG_Error = True

                ' Datenbankfehler in der DB-Fehlerliste (frmDBErrorList) zeigen
                temp = LeseINIWert(strCALROZOIniPath, "Debug", "DebugSQL")
                ' Any text other than "1", including a missing key, turns DebugSQL off.
                DebugSQL = (temp = "1")

                'DRANETRA Log
                temp = LeseINIWert(strCALROZOIniPath, "Debug", "DRANETRA_LOG")
                DRANETRA_LOG = False
                If temp = "0" Then DRANETRA_LOG = False
                If temp = "1" Then DRANETRA_LOG = True

                temp = LeseINIWert(strCALROZOIniPath, "Debug", "DRANETRA_LOG_JOB_GOOD")
                DRANETRA_LOG_JOB_GOOD = False
                If temp = "0" Then DRANETRA_LOG_JOB_GOOD = False
                If temp = "1" Then DRANETRA_LOG_JOB_GOOD = True

                temp = LeseINIWert(strCALROZOIniPath, "Debug", "DRANETRA_LOG_JOB_ERROR")
                ' Unlike most debug flags, the job error log defaults to on and only the text "0"
                ' switches it off.
                DRANETRA_LOG_JOB_ERROR = True
                If temp = "0" Then DRANETRA_LOG_JOB_ERROR = False
                If temp = "1" Then DRANETRA_LOG_JOB_ERROR = True

                temp = LeseINIWert(strCALROZOIniPath, "Debug", "DRANETRA_LOG_JOB_CREATE")
                ' Job creation logging has three levels, 0, 1 and 2; any other text gives 0.
                DRANETRA_LOG_JOB_CREATE = 0
                Select Case temp
                    Case "1"
                        DRANETRA_LOG_JOB_CREATE = 1
                    Case "2"
                        DRANETRA_LOG_JOB_CREATE = 2
                End Select
                temp = LeseINIWert(strCALROZOIniPath, "Debug", "DRANETRA_LOG_JOB_SEARCH")
                DRANETRA_LOG_JOB_SEARCH = False
                Select Case temp
                    Case "1"
                        DRANETRA_LOG_JOB_SEARCH = True
                End Select

                temp = LeseINIWert(strCALROZOIniPath, "Debug", "DRANETRA_LOG_DATA")
                DRANETRA_LOG_DATA = False
                If temp = "0" Then DRANETRA_LOG_DATA = False
                If temp = "1" Then DRANETRA_LOG_DATA = True

                temp = LeseINIWert(strCALROZOIniPath, "Debug", "DRANETRA_LOG_MODE")
                DRANETRA_LOG_MODE = 0
                ' A non-blank log mode goes through CInt, so non-numeric text ends the whole read
                ' through the outer catch.
                If temp.Trim <> "" Then DRANETRA_LOG_MODE = CInt(temp)

                temp = LeseINIWert(strCALROZOIniPath, "Debug", "DRANETRA_LOG_PATH")
                DRANETRA_LOG_PATH = m_appPath
                If temp.Trim <> "" Then DRANETRA_LOG_PATH = temp
                ' The log path defaults to m_appPath and always ends with a backslash, so file
                ' names can be appended directly.
                If DRANETRA_LOG_PATH.EndsWith("\") = False Then DRANETRA_LOG_PATH += "\"

                temp = LeseINIWert(strCALROZOIniPath, "Debug", "DRANETRA_Error")
                ' The DRANETRA error flag defaults to on, like the job error log above.
                DRANETRA_Error = True
                If temp = "0" Then DRANETRA_Error = False
                If temp = "1" Then DRANETRA_Error = True

                'VB Log
                temp = LeseINIWert(strCALROZOIniPath, "Debug", "SCRIPT_LOG")
                SCRIPT_LOG = False
                If temp = "0" Then SCRIPT_LOG = False
                If temp = "1" Then SCRIPT_LOG = True

                'Zeitmeßung
                temp = LeseINIWert(strCALROZOIniPath, "Debug", "TIME_PROTOCOLL")
                TIME_PROTOCOLL = False
                Select Case temp
                    Case "1"
                        TIME_PROTOCOLL = True

                End Select

                temp = LeseINIWert(strCALROZOIniPath, "Debug", "TIME_ALARMS")
                TIME_ALARMS = False
                Select Case temp
                    Case "1"
                        TIME_ALARMS = True

                End Select

                temp = LeseINIWert(strCALROZOIniPath, "Debug", "TIME_RECEPT")
                TIME_RECEPT = False
                Select Case temp
                    Case "1"
                        TIME_RECEPT = True

                End Select


                temp = LeseINIWert(strCALROZOIniPath, "Debug", "TIME_FIELDREFRESH")
                TIME_FIELDREFRESH = False
                Select Case temp
                    Case "1"
                        TIME_FIELDREFRESH = True

                End Select


                temp = LeseINIWert(strCALROZOIniPath, "Debug", "TIME_WEB")
                TIME_WEB = False
                Select Case temp
                    Case "1"
                        TIME_WEB = True

                End Select

                temp = LeseINIWert(strCALROZOIniPath, "Debug", "TIME_MAIN")
                TIME_MAIN = False
                Select Case temp
                    Case "1"
                        TIME_MAIN = True
                End Select

                ' 9.11.0 Änderungen - Skalierung des Linienschreibers:
                LinienschreiberMenuFactor = 1.0!
                ' The line recorder menu scale follows the same rules as the Zeitlinie factor:
                ' either decimal separator, clamped to 1..4.
                temp = LeseINIWert(strCALROZOIniPath, "Linienschreiber", "Menue_Groesse")
                If temp <> "" Then LinienschreiberMenuFactor = Convert.ToSingle(ConvertString2Double(temp))
                If LinienschreiberMenuFactor < 1.0! Then LinienschreiberMenuFactor = 1.0!
                If LinienschreiberMenuFactor > 4.0! Then LinienschreiberMenuFactor = 4.0!

                ' Protokollierungspuffer (Segmente)
                For T = 1 To 16
                    ' Keys Puffer_Seg_1 to Puffer_Seg_16 switch PufferAktiv entries 0 to 15;
                    ' missing keys leave the entry as it was.
                    temp = LeseINIWert(strCALROZOIniPath, "Protokollierung", "Puffer_Seg_" & T.ToString)
                    If temp IsNot Nothing AndAlso temp <> String.Empty Then
                        If Not Protokollierung Is Nothing Then
                            temp = temp.Trim
                            Select Case True
                                ' "0", "False" and "Off" in any letter case switch a buffer off;
                                ' any other non-empty text switches it on.
                                Case String.Compare(temp, "0", True) = 0, String.Compare(temp, "False", True) = 0, String.Compare(temp, "Off", True) = 0
                                    Protokollierung.PufferAktiv(T - 1) = False
                                Case Else
                                    Protokollierung.PufferAktiv(T - 1) = True
                            End Select
                        End If
                    End If
                Next

                ' Meldepuffer
                temp = LeseINIWert(strCALROZOIniPath, "Meldeprotokoll", "MeldePuffer")
                If temp IsNot Nothing AndAlso temp <> String.Empty Then
                    If MeldeSystem IsNot Nothing Then
                        temp = temp.Trim
                        Select Case True
                            ' The message buffer uses the same off words as the logging buffers,
                            ' and an empty value leaves it unchanged.
                            Case String.Compare(temp, "0", True) = 0, String.Compare(temp, "False", True) = 0, String.Compare(temp, "Off", True) = 0
                                MeldeSystem.MeldePufferAktiv = False
                            Case Else
                                MeldeSystem.MeldePufferAktiv = True
                        End Select
                    End If
                End If

                '13.11 LDAP
                temp = LeseINIWert(strCALROZOIniPath, "LDAP", "Domain")
                ' A non-blank Domain turns LDAP on; nothing in this method turns it back off.
                If temp IsNot Nothing AndAlso temp <> String.Empty Then
                    temp = temp.Trim
                    If temp <> String.Empty Then
                        LDAP = True
                        LDAP_Domain = temp
                    End If
                End If
                temp = LeseINIWert(strCALROZOIniPath, "LDAP", "HideAdmin")
                If temp IsNot Nothing AndAlso temp <> String.Empty Then
                    temp = temp.Trim
                    If temp <> String.Empty Then
                        If temp = "1" Then
                            LDAP_HideAdmin = True
                        End If
                    End If
                End If

                temp = LeseINIWert(strCALROZOIniPath, "BENUTZERVERWALTUNG", "HideAdmin")
                If temp IsNot Nothing AndAlso temp <> String.Empty Then
                    temp = temp.Trim
                    If temp <> String.Empty Then
                        If temp = "1" Then
                            USERMANAGEMENT_HideAdmin = True
                        End If
                    End If
                End If

            Else
                ' Without a project INI file the separator falls back to ";" and the storage limit
                ' to 8192.
                Protokollierung.Trennzeichen = ";"
                MAX_STORAGE_MEMORY = 8 * 1024
            End If
        Catch ex As Exception
            ' Records the project folder with the error so the handler can show which project
            ' failed to load.
            Dim f As CFehlerVariablen
            f = New CFehlerVariablen
            f.VariableHinzufügen("ModGlobal.m_ProjectFolder", m_ProjectFolder)
            CFehlerBehandlung.FehlerBehandeln(ex, "Global.LeseVisAMVOKIni", f, True, False)
            MsgBox("error reading visamvok.ini" + vbCrLf + ex.ToString)
        Finally
        End Try

    End Sub
    ''' <summary>
    ''' Turns a hex text of up to six digits into an opaque color; only the last six digits are used
    ''' and shorter texts are padded with leading zeros.
    ''' </summary>
    Private Function GetColorFromHex(instring As String) As Color
        ' Example: "1A2B3C" becomes "&HFF1A2B3C", which Val reads as hex, giving alpha FF, red 1A,
        ' green 2B and blue 3C; "F00" becomes "&HFF000F00".
        instring = "&HFF" + Right("000000" + instring, 6)
        Dim lngColor As Integer = Convert.ToInt32(Val(instring))
        Return System.Drawing.Color.FromArgb(lngColor)
    End Function

    ''' <summary>
    ''' Fills htBN with picture number to name pairs, preferring the text file PictureNames.TXT in
    ''' the project folder and otherwise the binary file Picname1. there. I/O and other exceptions
    ''' are swallowed, so a read error leaves htBN partly filled.
    ''' </summary>
    Public Sub LeseBildnamen()
        Dim Bilderdatei As String
        Dim binWert As Byte()
        Dim reader As FileStream = Nothing
        Dim shoWert As Short

        Dim binName As String = String.Empty

        Try
            'Die Bildernamendatei wird eingelesen
            Bilderdatei = m_ProjectFolder + "PictureNames.TXT"
            If File.Exists(Bilderdatei) Then
                Dim txtReader As StreamReader
                ' IsUniCode decides between Unicode and the system's default code page for the
                ' text file.
                If IsUniCode(Bilderdatei) Then
                    txtReader = New StreamReader(Bilderdatei, System.Text.Encoding.Unicode)
                Else
                    txtReader = New StreamReader(Bilderdatei, System.Text.Encoding.Default)
                End If
                ' The text file replaces the whole table, whereas the binary branch adds to
                ' whatever is already in it.
                If Not htBN Is Nothing Then htBN.Clear()

                Dim Zeile As String = " "
                ' Reading stops at the end of the file and also at the first completely empty
                ' line, so entries after a blank line are not loaded.
                While Zeile <> ""
                    Zeile = txtReader.ReadLine
                    If Trim(Zeile) <> "" Then
                        Dim myDP As Integer
                        myDP = InStr(Zeile, ":")
                        If myDP > 0 Then
                            binName = Right(Zeile, Len(Zeile) - myDP)
                            Dim BilderNummer As String = Left(Zeile, myDP - 1)
                            ' Lines look like "12:Overview"; a repeated number makes Add throw,
                            ' which the catch swallows, ending the load at that line.
                            htBN.Add(Convert.ToInt32(BilderNummer), binName)
                        End If
                    End If
                End While
            Else
                ' The binary file is read whole and cut into 32-byte records.
                Bilderdatei = IO.Path.Combine(m_ProjectFolder, "Picname1.")
                If Not File.Exists(Bilderdatei) Then Exit Sub
                reader = File.OpenRead(Bilderdatei)
                ReDim binWert(CInt(reader.Length - 1))
                reader.Read(binWert, 0, binWert.Length)
                ' Each record has a two-byte little-endian picture number followed by a 30-byte
                ' name in the default code page, trimmed of surrounding spaces.
                For T = 0 To CInt(binWert.Length / 32) - 1
                    shoWert = BitConverter.ToInt16(binWert, T * 32)
                    binName = System.Text.Encoding.Default.GetString(binWert, T * 32 + 2, 30)
                    binName = binName.Trim
                    htBN.Add(Convert.ToInt32(shoWert), binName)
                Next
                reader.Close()
            End If
        Catch ex As IOException
        Catch ex As Exception
        Finally
            If reader IsNot Nothing Then reader.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Parses "GR/PV/Offset/BitAnzahl", for example "3/10/0/16", into a PVADR. Fields whose
    ''' separator is missing stay 0, so "3/10" sets only GR. Text that cannot be converted ends in
    ''' the catch, and the function then returns a PVADR with every field 0.
    ''' </summary>
    Public Function GetPVFromString(ByVal Instring As String) As PVADR
        Try
            Dim myPV As PVADR
            Dim myint As Integer
            myint = InStr(1, Instring, "/")
            If myint > 0 Then
                myPV.GR = Left(Instring, myint - 1)
                Instring = Right(Instring, Len(Instring) - myint)
                myint = InStr(1, Instring, "/")
                If myint > 0 Then
                    myPV.PV = Left(Instring, myint - 1)
                    Instring = Right(Instring, Len(Instring) - myint)
                    myint = InStr(1, Instring, "/")
                    If myint > 0 Then
                        myPV.Offset = Left(Instring, myint - 1)
                        Instring = Right(Instring, Len(Instring) - myint)
                        myPV.BitAnzahl = Instring
                    End If
                End If
            End If
            Return myPV
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Returns message text NR for a language after removing any picture link, which is passed back
    ''' through sPicturelink, and optionally replacing "#%address;" with a numeric value and
    ''' "#$address;" with a string read from the VDF. Any exception gives an empty string.
    ''' </summary>
    Public Function GetMeldetext(ByVal NR As Integer, Optional Language As Integer = 0,
                                 Optional fillPlaceholders As Boolean = True,
                                 Optional ByRef sPicturelink As String = "") As String
        Try
            Dim mySp As Integer = 0
            ' Language 0 means the project's current language, shifted by one because the stored
            ' language numbers start at 1.
            If Language = 0 Then
                mySp = Projekt.AktuelleSprache + 1
            Else
                mySp = Language
            End If

            Dim ST As String = ""
            If GlbMeldesystemHashmode Then
                ' Hash mode keys are one-based: NR 11 in language 1 looks up "12:1", the key
                ' LeseMeldetexte builds from a file line starting "12:1:".
                Dim htkey As String = CStr(NR + 1) & ":" & CStr(mySp)
                If htMT.ContainsKey(htkey) Then ST = CStr(htMT(htkey))
            Else
                ' The older file format keys texts by their zero-based line index, so NR is used
                ' unchanged.
                If htMT.ContainsKey(NR) Then ST = CStr(htMT(NR))
            End If
            ' A missing text is shown as the one-based number followed by " ?", so NR 4 gives "5
            ' ?".
            If ST.Length < 1 Then ST = CStr(NR + 1) & " ?"
            Dim myPic, myPicEnd As Integer
            myPic = 0
            myPicEnd = 0

            ' Only the first "#P" marker is handled; its text from after "#P" up to the next ";"
            ' becomes the picture link, so "#PPicture3;" yields "Picture3".
            myPic = InStr(1, ST, "#PPicture")
            If myPic > 0 Then
                myPicEnd = InStr(myPic + 1, ST, ";")
                If myPicEnd > 0 Then
                    Dim picTYPE As String
                    picTYPE = ""
                    ' The marker including its ";" is then removed from the text; Replace removes
                    ' every identical occurrence.
                    picTYPE = Mid(ST, myPic + 2, myPicEnd - myPic - 2)
                    ST = ST.Replace(Mid(ST, myPic, myPicEnd - myPic + 1), "")
                    sPicturelink = picTYPE
                End If
            End If
            ' Each loop below replaces the first remaining marker and searches again, and stops
            ' when no marker is left or a marker has no closing ";".
            If fillPlaceholders Then
                Dim ret As Integer = 1
                Dim start As Integer = 0
                While ret > 0
                    ret = InStr(1, ST, "#%")
                    If ret > 0 Then
                        start = InStr(ret + 2, ST, ";")
                        If start > 0 Then
                            Dim s As String = Mid(ST, (ret + 2), start - ret - 2)
                            Dim myPV As PVADR = GetPVFromString(s)
                            Dim fillstr As String = LesePV(myPV).ToString
                            ' Example: "Temp #%1/5/0/16; C" with value 42 at group 1, register 5
                            ' becomes "Temp 42 C"; the text after the ";" is kept by taking the
                            ' rightmost Length minus its position characters.
                            ST = Left(ST, ret - 1) + fillstr + Right(ST, ST.Length - start)

                        Else
                            ret = 0
                        End If
                    End If
                End While
                ret = 1

                ' Same scan for string placeholders, with LeseASCII reading the characters at the
                ' address.
                While ret > 0
                    ret = InStr(1, ST, "#$")
                    If ret > 0 Then
                        start = InStr(ret + 2, ST, ";")
                        If start > 0 Then
                            Dim s As String = Mid(ST, (ret + 2), start - ret - 2)
                            Dim myPV As PVADR = GetPVFromString(s)
                            Dim fillstr As String = LeseASCII(myPV)
                            ST = Left(ST, ret - 1) + fillstr + Right(ST, ST.Length - start)

                        Else
                            ret = 0
                        End If
                    End If
                End While
            End If
            Return ST


        Catch ex As Exception
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Loads message texts into htMT from Meldetexte.TXT in the new "number:language:text" format
    ''' or, when that file is absent, from the older file Meldetexte with one text per line.
    ''' </summary>
    Public Sub LeseMeldetexte()
        Dim myNR As Integer = 0
        Dim Meldefile As String = m_ProjectFolder + "Meldetexte.TXT"
        Dim Meldefile_OLD As String = m_ProjectFolder + "Meldetexte"
        If System.IO.File.Exists(Meldefile) Then
            ' The new format switches GetMeldetext to string keys for the rest of the run.
            GlbMeldesystemHashmode = True

            Dim txtReader As StreamReader
            If IsUniCode(Meldefile) Then
                txtReader = New StreamReader(Meldefile, System.Text.Encoding.Unicode)
            Else
                txtReader = New StreamReader(Meldefile, System.Text.Encoding.Default)
            End If

            Dim Zeile As String = " "
            If Not htMT Is Nothing Then htMT.Clear()

            ' Reading stops at the end of the file and at the first empty line.
            Do While Zeile <> ""
                Zeile = txtReader.ReadLine
                If Trim(Zeile) <> "" Then
                    Dim myDP As Integer
                    myDP = InStr(Zeile, ":")
                    If myDP > 0 Then
                        Dim myKey As Integer = 0
                        Try
                            ' A non-numeric number part leaves myKey at 0, so such lines are still
                            ' stored under their text key.
                            myKey = Left(Zeile, myDP - 1)
                        Catch ex As Exception
                        End Try
                        ' The second colon ends the key: "12:1:Pump on" is stored as key "12:1"
                        ' with text "Pump on".
                        myDP = InStr(myDP + 1, Zeile, ":")
                        If myDP > 0 Then
                            Dim MT As String
                            MT = Right(Zeile, Len(Zeile) - myDP)
                            Dim mykeyStr As String
                            mykeyStr = Left(Zeile, myDP - 1)
                            ' Texts numbered 4096 or higher are skipped.
                            If myKey < 4096 Then
                                htMT.Add(mykeyStr, MT)
                            End If

                        End If
                    End If
                End If
            Loop
            txtReader.Close()
        Else
            ' Older format: each line's zero-based index is its key, empty lines are skipped but
            ' still count, and storing stops once the table holds 4096 entries.
            If System.IO.File.Exists(Meldefile_OLD) Then
                Dim tmpReader As TextReader = System.IO.File.OpenText(Meldefile_OLD)
                Dim ThisText As String = tmpReader.ReadLine
                Do While Not ThisText Is Nothing
                    If ThisText.Length <> 0 Then
                        If htMT.Count < 4096 Then
                            htMT.Add(myNR, ThisText)
                        End If
                    End If
                    myNR += 1
                    ThisText = tmpReader.ReadLine
                Loop
                tmpReader.Close()
            Else

            End If

        End If

    End Sub


    ''' <summary>
    ''' Reads the register's stored value and returns its low two bytes as an unsigned number, so a
    ''' stored -1 reads as 65535.
    ''' </summary>
    Public Function LesePVU16(ByVal PVAdresse As PVADR) As UShort
        Dim i16Wert As Byte() = BitConverter.GetBytes(VDF(PVAdresse.GR, PVAdresse.PV).Wert)
        Return BitConverter.ToUInt16(i16Wert, 0)
    End Function

    ''' <summary>
    ''' Reads a signed 16-bit value, or for BitAnzahl other than 16 a bit field from the register's
    ''' value through GetBits16; exceptions give 0.
    ''' </summary>
    Public Function LesePV16(ByVal PVAdresse As PVADR) As Short
        Try
            If PVAdresse.BitAnzahl = 16 Then

                Dim Insert As Boolean = False

                Select Case VDF(PVAdresse.GR, PVAdresse.PV).VariablenTyp
                    Case 8
                        Insert = True
                End Select

                'Prüfen ob in Array abgebildet => Array Readwert
                If Insert Then


                    Dim key As String
                    ' Array variables of type 8 return their first element from ht_ARRAY under a
                    ' key of group and register as three digits each, for example "003012" for
                    ' group 3, register 12, or 0 when the key is missing.
                    key = Format(PVAdresse.GR, "000") + Format(PVAdresse.PV, "000")
                    If ht_ARRAY.ContainsKey(key) Then
                        Dim myItem As ht_ARRAY_Content_Structure = Nothing
                        myItem = CType(ht_ARRAY.Item(key), ht_ARRAY_Content_Structure)
                        Return myItem.INT_ARRAY(0)
                    Else
                        Return 0
                    End If


                End If

                Return VDF(PVAdresse.GR, PVAdresse.PV).Wert
            End If

            ' Bit field read: Offset 4 and BitAnzahl 4 on a value of 240 returns 15.
            Dim myOffset As Byte = PVAdresse.Offset
            Dim myBitanzahl As Byte = PVAdresse.BitAnzahl
            LesePV16 = GetBits16(VDF(PVAdresse.GR, PVAdresse.PV).Wert, myOffset, myBitanzahl)

        Catch ex As Exception
            Return 0

        End Try

    End Function
    ''' <summary>
    ''' Writes a floating point value as two 16-bit registers. Depending on the channel it writes
    ''' the IEEE single in either word order, or for some channel types it converts the value to the
    ''' fixed point layout of S5_GleitpInFestp and writes it through SchreibePV32I. Addresses with
    ''' BitAnzahl below 1 are ignored.
    ''' </summary>
    Public Sub SchreibePVReal(ByVal wert As Double, ByVal PVAdresse As PVADR)

        If PVAdresse.BitAnzahl < 1 Then Exit Sub

        Dim wert1, wert2 As Short

        ' The single's low word goes to wert1 and its high word to wert2, so 1.0 gives wert1 0 and
        ' wert2 16256.
        SingleToInt16(wert, wert1, wert2)


        Dim myKoppl As Integer
        myKoppl = VDF(PVAdresse.GR, PVAdresse.PV).Kopplung
        If myKoppl > 0 Then
            ' Coupling 11 takes its channel indirectly, through the coupling of the register named
            ' by this variable's DatenBereich and Offset, and swaps the words when that channel
            ' has its Vkk32B_HL flag set.
            If myKoppl = 11 Then
                Dim myKanal As Integer
                myKanal = VDF(VDF(PVAdresse.GR, PVAdresse.PV).DatenBereich, VDF(PVAdresse.GR, PVAdresse.PV).Offset).Kopplung - 1
                If myKanal > -1 Then
                    If Kanal_Info(myKanal).Vkk32B_HL Then
                        Dim myInt As Short
                        myInt = wert2
                        wert2 = wert1
                        wert1 = myInt
                    End If
                End If
            End If
            Dim T As Short = 0
            ' Entry 0 of the channel's KanalBackup row is the channel type; types 5 and 25 use the
            ' fixed point float layout, and so does type 64 when entry 7 of the row is 0.
            If myKoppl > 0 Then T = Projekt.KanalBackup(myKoppl - 1, 0)

            ' S5 Gleitkommazahl als Festkommazahl auf 2 Werte verteilen.
            ' Siehe PKS Handbuch Seite 3/3
            If T = 5 OrElse T = 25 Then
                Dim x As Integer
                S5_GleitpInFestp(Convert.ToSingle(wert), x)
                SchreibePV32I(x, PVAdresse)
                Exit Sub
            End If

            If T = 64 Then
                If Projekt.KanalBackup(myKoppl - 1, 7) = 0 Then
                    Dim x As Integer
                    S5_GleitpInFestp(Convert.ToSingle(wert), x)
                    SchreibePV32I(x, PVAdresse)
                    Exit Sub
                End If
            End If

            ' Channels with Vkk32B_HL set receive the high word first.
            If Kanal_Info(myKoppl - 1).Vkk32B_HL Then
                Dim myInt As Short
                myInt = wert2
                wert2 = wert1
                wert1 = myInt
            End If
        End If

        Dim myWert16() As Short = New Short() {wert1, wert2}
        ' Uncoupled registers and all channel types not handled above end here as a plain
        ' two-register write.
        SchreibePV32(wert1, wert2, PVAdresse)

    End Sub

    ''' <summary>
    ''' Writes a number to a process variable: below 32 bits as a 16-bit or bit field write,
    ''' otherwise as two registers holding either an IEEE single for REAL variables or a 32-bit
    ''' integer. Before each write CheckForSpecialBlock may take the job over.
    ''' </summary>
    Public Sub SchreibePV(ByVal wert As Double, ByVal PVAdresse As PVADR)
        If PVAdresse.BitAnzahl < 1 Then Exit Sub
        ' The value is converted with CShort, so numbers outside -32768..32767 raise an overflow
        ' error to the caller.
        If PVAdresse.BitAnzahl < 32 Then
            Dim s(0) As Short
            s(0) = CShort(wert)
            ' When a block channel handles the write, SchreibePV16 is skipped.
            If CheckForSpecialBlock(PVAdresse, s) Then Exit Sub
            SchreibePV16(Convert.ToInt16(wert), PVAdresse)
            Exit Sub
        Else

            Dim wert1, wert2 As Short
            If VDF(PVAdresse.GR, PVAdresse.PV).VariablenTyp = VDF_VarTypen.VDF_REAL Then
                SingleToInt16(wert, wert1, wert2)
            Else
                Dim myInt32 As Integer = CInt(wert)
                ' Splits the integer through an eight-digit hex string: 70000 is "00011170", so
                ' wert2 gets 1 and wert1 gets 4464.
                Dim sBinVal As String = Right("00000000" & Hex(myInt32), 8)
                wert2 = Val("&H" & Left(sBinVal, 4))
                wert1 = Val("&H" & Right(sBinVal, 4))
            End If

            Dim myKoppl As Integer
            myKoppl = VDF(PVAdresse.GR, PVAdresse.PV).Kopplung
            If myKoppl > 0 Then
                ' Swaps the words for channels with the high-word-first flag, the same rule
                ' LesePV32 applies when reading.
                If Kanal_Info(myKoppl - 1).Vkk32B_HL Then
                    Dim myInt As Short
                    myInt = wert2
                    wert2 = wert1
                    wert1 = myInt
                End If
            End If

            Dim myWert16() As Short = New Short() {wert1, wert2}
            ' Gives block channels the whole two-word value before falling back to SchreibePV32.
            If CheckForSpecialBlock(PVAdresse, myWert16) Then Exit Sub
            SchreibePV32(wert1, wert2, PVAdresse)

        End If

    End Sub

    ''' <summary>
    ''' Reads the value at an address given as text "GR/PV/Offset/BitAnzahl" and returns it as a
    ''' string; text with fewer than four parts, or empty text, is returned unchanged, and parts
    ''' that are not numbers become 0.
    ''' </summary>
    Public Function GetValueStringFromPVAdress(Instring As String) As String
        If Instring.Length > 0 Then
            Dim Adress() As String = Split(Instring, "/")
            If Adress.Length >= 4 Then
                Dim oldS7Value As String = ""
                Dim myadr As New PVADR
                Try
                    myadr.GR = CInt(Adress(0))
                Catch ex As Exception
                End Try
                Try
                    myadr.PV = CInt(Adress(1))
                Catch ex As Exception
                End Try

                Try
                    myadr.Offset = CInt(Adress(2))
                Catch ex As Exception
                End Try
                Try
                    myadr.BitAnzahl = CInt(Adress(3))
                Catch ex As Exception
                End Try

                Return LesePV_as_String(myadr)
            Else
                Return Instring
            End If
        Else
            Return Instring
        End If
    End Function
    ''' <summary>
    ''' Formats a variable by its VariablenTyp: types 1 and 2 as bit fields, 0 and 3 as signed
    ''' 16-bit, 7 as unsigned 16-bit, 5 as single, 4 as 32-bit integer and 16 as trimmed text; any
    ''' other type gives an empty string.
    ''' </summary>
    Public Function LesePV_as_String(ByVal PVAdresse As PVADR) As String
        Select Case VDF(PVAdresse.GR, PVAdresse.PV).VariablenTyp
            Case 1
                Return GetBits16(VDF(PVAdresse.GR, PVAdresse.PV).Wert, PVAdresse.Offset, PVAdresse.BitAnzahl).ToString
            Case 2
                Return GetBits16(VDF(PVAdresse.GR, PVAdresse.PV).Wert, PVAdresse.Offset, PVAdresse.BitAnzahl).ToString
            Case 0, 3 'INT
                Return LesePV16(PVAdresse).ToString
            Case 7 'UINT
                Return LesePVU16(PVAdresse).ToString
            Case 5
                Return LesePV32Real(PVAdresse).ToString
            Case 4
                Return LesePV32(PVAdresse).ToString
            Case 16
                Return LeseASCII(PVAdresse).Trim()
            Case Else
                Return ""

        End Select

    End Function

    ''' <summary>
    ''' Reads a value as Double, selecting the interpretation through Datentyp 0 to 4. Array
    ''' variables of type 8 read from ht_ARRAY at PVAdresse.ArrayIndex, and other variables read
    ''' from the VDF registers. When nothing matches, for example an unknown Datentyp or a missing
    ''' array key, the function returns 0.
    ''' </summary>
    Public Function LesePVA(ByVal PVAdresse As PVADR, ByVal Datentyp As Integer) As Double
        If PVAdresse.BitAnzahl <= 0 Then Return 0

        Select Case VDF(PVAdresse.GR, PVAdresse.PV).VariablenTyp
            'Array
            Case 8
                Dim key As String
                ' The same six-digit key used throughout: group and register as three digits each.
                key = Format(PVAdresse.GR, "000") + Format(PVAdresse.PV, "000")
                If ht_ARRAY.ContainsKey(key) Then
                    Dim myItem As ht_ARRAY_Content_Structure = Nothing
                    myItem = CType(ht_ARRAY.Item(key), ht_ARRAY_Content_Structure)
                    'Daten lesen
                    If PVAdresse.BitAnzahl < 32 Then
                        ' Bit fields inside an array element; an index outside the array gives 0.
                        If PVAdresse.ArrayIndex >= 0 And PVAdresse.ArrayIndex < myItem.INT_ARRAY.Length Then
                            Dim buf As Short = myItem.INT_ARRAY(PVAdresse.ArrayIndex)
                            Dim ret As Short = GetBits16(buf, CType(PVAdresse.Offset, Byte), CType(PVAdresse.BitAnzahl, Byte))
                            myItem.INT_ARRAY(PVAdresse.ArrayIndex) = buf
                            Return ret
                        Else
                            Return 0
                        End If
                    Else
                        'daten sind in int[] oder intD[] oder int64[]
                        'Es wird geprüft ob die länge des arrays reicht
                        Select Case Datentyp
                            ' Datentyp 0 returns the single element at ArrayIndex.
                            Case 0 'int
                                If PVAdresse.ArrayIndex >= 0 And PVAdresse.ArrayIndex < myItem.INT_ARRAY.Length Then
                                    Return myItem.INT_ARRAY(PVAdresse.ArrayIndex)
                                Else
                                End If

                            ' Datentyp 1 combines the element at ArrayIndex as low word with the
                            ' next one as high word into a 32-bit integer; elements past the end
                            ' count as 0.
                            Case 1 'intD
                                Dim i3, i4 As Short
                                Dim ret As Integer
                                If PVAdresse.ArrayIndex >= 0 And PVAdresse.ArrayIndex < myItem.INT_ARRAY.Length Then
                                    i3 = myItem.INT_ARRAY(PVAdresse.ArrayIndex)
                                End If
                                If (PVAdresse.ArrayIndex + 1) >= 0 And (PVAdresse.ArrayIndex + 1) < myItem.INT_ARRAY.Length Then
                                    i4 = myItem.INT_ARRAY(PVAdresse.ArrayIndex + 1)
                                End If
                                Int16ToInt32(ret, i3, i4)
                                Return ret
                            ' Datentyp 2 reads the same two elements as an IEEE single, low word
                            ' first.
                            Case 2 'real
                                Dim i3, i4 As Short
                                Dim ret As Single
                                If PVAdresse.ArrayIndex >= 0 And PVAdresse.ArrayIndex < myItem.INT_ARRAY.Length Then
                                    i3 = myItem.INT_ARRAY(PVAdresse.ArrayIndex)
                                End If
                                If (PVAdresse.ArrayIndex + 1) >= 0 And (PVAdresse.ArrayIndex + 1) < myItem.INT_ARRAY.Length Then
                                    i4 = myItem.INT_ARRAY(PVAdresse.ArrayIndex + 1)
                                End If
                                ret = Int16ToSingle(i3, i4)
                                Return ret
                            ' Datentyp 3 joins four elements, lowest first, and reads the eight
                            ' bytes as a Double.
                            Case 3 'int64
                                Dim i3, i4, i5, i6 As Short
                                Dim ret As Double
                                If PVAdresse.ArrayIndex >= 0 And PVAdresse.ArrayIndex < myItem.INT_ARRAY.Length Then
                                    i3 = myItem.INT_ARRAY(PVAdresse.ArrayIndex)
                                End If
                                If (PVAdresse.ArrayIndex + 1) >= 0 And (PVAdresse.ArrayIndex + 1) < myItem.INT_ARRAY.Length Then
                                    i4 = myItem.INT_ARRAY(PVAdresse.ArrayIndex + 1)
                                End If
                                If (PVAdresse.ArrayIndex + 2) >= 0 And (PVAdresse.ArrayIndex + 2) < myItem.INT_ARRAY.Length Then
                                    i5 = myItem.INT_ARRAY(PVAdresse.ArrayIndex + 2)
                                End If
                                If (PVAdresse.ArrayIndex + 3) >= 0 And (PVAdresse.ArrayIndex + 3) < myItem.INT_ARRAY.Length Then
                                    i6 = myItem.INT_ARRAY(PVAdresse.ArrayIndex + 3)
                                End If
                                ret = Int16_4ToDouble(i3, i4, i5, i6)
                                Return ret
                            ' Datentyp 4 joins four elements, lowest first, into a 64-bit integer.
                            Case 4 'quad
                                Dim i3, i4, i5, i6 As Short
                                Dim ret As Long
                                If PVAdresse.ArrayIndex >= 0 And PVAdresse.ArrayIndex < myItem.INT_ARRAY.Length Then
                                    i3 = myItem.INT_ARRAY(PVAdresse.ArrayIndex)
                                End If
                                If (PVAdresse.ArrayIndex + 1) >= 0 And (PVAdresse.ArrayIndex + 1) < myItem.INT_ARRAY.Length Then
                                    i4 = myItem.INT_ARRAY(PVAdresse.ArrayIndex + 1)
                                End If
                                If (PVAdresse.ArrayIndex + 2) >= 0 And (PVAdresse.ArrayIndex + 2) < myItem.INT_ARRAY.Length Then
                                    i5 = myItem.INT_ARRAY(PVAdresse.ArrayIndex + 2)
                                End If
                                If (PVAdresse.ArrayIndex + 3) >= 0 And (PVAdresse.ArrayIndex + 3) < myItem.INT_ARRAY.Length Then
                                    i6 = myItem.INT_ARRAY(PVAdresse.ArrayIndex + 3)
                                End If
                                ret = Int16_4ToQuad(i3, i4, i5, i6)
                                Return ret
                        End Select
                    End If
                End If


            Case Else
                ' Registers narrower than 32 bits are read as a bit field whatever Datentyp says.
                If PVAdresse.BitAnzahl < 32 Then
                    Return GetBits16(VDF(PVAdresse.GR, PVAdresse.PV).Wert, PVAdresse.Offset, PVAdresse.BitAnzahl)
                Else

                    ' Wider values go to the dedicated readers, which handle word swapping and
                    ' channel formats themselves.
                    Select Case Datentyp
                        Case 0
                            'Int
                            Return LesePV16(PVAdresse)
                        Case 1
                            'intD
                            Return LesePV32(PVAdresse)

                        Case 2
                            'real
                            Return LesePV32Real(PVAdresse)

                        Case 3
                            'int64
                            Return LesePV64(PVAdresse)
                        Case 4
                            'quad
                            Return LesePV64Double(PVAdresse)
                    End Select
                End If


        End Select

    End Function

    ''' <summary>
    ''' Reads up to four 16-bit words, from an ht_ARRAY element or from consecutive registers, and
    ''' joins them by BitAnzahl: below 16 a bit field, 16 the first word, 32 two words and 64 four
    ''' words. Any other width, such as 24, falls through and returns 0.
    ''' </summary>
    Public Function LesePVA(ByVal PVAdresse As PVADR) As Int64
        If PVAdresse.BitAnzahl <= 0 Then Return 0

        Dim i1, i2, i3, i4 As Short

        Select Case VDF(PVAdresse.GR, PVAdresse.PV).VariablenTyp
            'Array
            Case 8
                Dim key As String
                key = Format(PVAdresse.GR, "000") + Format(PVAdresse.PV, "000")
                If ht_ARRAY.ContainsKey(key) Then
                    Dim myItem As ht_ARRAY_Content_Structure
                    myItem = CType(ht_ARRAY.Item(key), ht_ARRAY_Content_Structure)

                    ' Words past the end of the array are left at 0 instead of raising an error.
                    If PVAdresse.ArrayIndex >= 0 And PVAdresse.ArrayIndex < myItem.INT_ARRAY.Length Then
                        i1 = myItem.INT_ARRAY(PVAdresse.ArrayIndex)
                    End If

                    If PVAdresse.BitAnzahl > 16 Then
                        If (PVAdresse.ArrayIndex + 1) >= 0 And (PVAdresse.ArrayIndex + 1) < myItem.INT_ARRAY.Length Then
                            i2 = myItem.INT_ARRAY(PVAdresse.ArrayIndex + 1)
                        End If
                    End If

                    If PVAdresse.BitAnzahl > 32 Then
                        If (PVAdresse.ArrayIndex + 2) >= 0 And (PVAdresse.ArrayIndex + 2) < myItem.INT_ARRAY.Length Then
                            i3 = myItem.INT_ARRAY(PVAdresse.ArrayIndex + 2)
                        End If
                        If (PVAdresse.ArrayIndex + 3) >= 0 And (PVAdresse.ArrayIndex + 3) < myItem.INT_ARRAY.Length Then
                            i4 = myItem.INT_ARRAY(PVAdresse.ArrayIndex + 3)
                        End If

                    End If

                End If

            Case Else
                ' Register variables take the following words from the next registers in the same
                ' group.
                i1 = VDF(PVAdresse.GR, PVAdresse.PV).Wert

                If PVAdresse.BitAnzahl > 16 Then
                    i2 = VDF(PVAdresse.GR, PVAdresse.PV + 1).Wert
                End If

                If PVAdresse.BitAnzahl > 32 Then
                    If PVAdresse.BitAnzahl <= 64 Then
                        i3 = VDF(PVAdresse.GR, PVAdresse.PV + 2).Wert
                        i4 = VDF(PVAdresse.GR, PVAdresse.PV + 3).Wert
                    End If
                End If

        End Select

        'Switch
        If PVAdresse.BitAnzahl < 16 Then

            ' Bit field from the first word: offset 2 and 4 bits on a word of 60 returns 15.
            Dim myByte As Byte = PVAdresse.Offset
            Dim myBitanzahl As Byte = PVAdresse.BitAnzahl
            Return GetBits16(i1, myByte, myBitanzahl)

        End If

        If PVAdresse.BitAnzahl = 16 Then
            Return i1
        End If

        ' Example: words 1 and 2 give bytes 01 00 02 00 and so 131073; for channels with the swap
        ' flag the words are exchanged first, giving 65538.
        If PVAdresse.BitAnzahl = 32 Then
            'kopplung
            Dim myKoppl As Integer
            myKoppl = VDF(PVAdresse.GR, PVAdresse.PV).Kopplung
            If myKoppl > 0 Then
                If Kanal_Info(myKoppl - 1).Vkk32B_HL Then
                    Dim myInt As Short
                    myInt = i2
                    i2 = i1
                    i1 = myInt
                End If
            End If

            ' Bytes are copied in little-endian order, so the first word is the low half.
            Dim myBinInt() As Byte = BitConverter.GetBytes(i1)
            Dim myBinInt2() As Byte = BitConverter.GetBytes(i2)


            Dim ByteArr(3) As Byte
            myBinInt.CopyTo(ByteArr, 0)
            myBinInt2.CopyTo(ByteArr, 2)

            Dim myInt32 As Integer
            myInt32 = BitConverter.ToInt32(ByteArr, 0)
            Return myInt32
        End If


        ' No word swap is applied to 64-bit values; the first word is always the lowest.
        If PVAdresse.BitAnzahl = 64 Then
            Dim myBinInt() As Byte = BitConverter.GetBytes(i1)
            Dim myBinInt2() As Byte = BitConverter.GetBytes(i2)
            Dim myBinInt3() As Byte = BitConverter.GetBytes(i3)
            Dim myBinInt4() As Byte = BitConverter.GetBytes(i4)

            Dim ret As Long
            Dim ByteArr(7) As Byte
            myBinInt.CopyTo(ByteArr, 0)
            myBinInt2.CopyTo(ByteArr, 2)
            myBinInt3.CopyTo(ByteArr, 4)
            myBinInt4.CopyTo(ByteArr, 6)

            ret = BitConverter.ToInt64(ByteArr, 0)
            Return ret
        End If


    End Function

    ''' <summary>
    ''' Writes an integer by width: up to 16 bits clamped to -32768..32767, 32 bits clamped to the
    ''' Integer range, and 64 bits only for non-array variables. Array variables of type 8 write
    ''' through ArrayIndex into cScriptVdf.
    ''' </summary>
    Public Sub SchreibePVA(ByVal PVAdresse As PVADR, ByVal wert As Int64)

        If PVAdresse.BitAnzahl <= 0 Then Exit Sub

        Dim ArrayIndex As Integer = -1

        Select Case VDF(PVAdresse.GR, PVAdresse.PV).VariablenTyp
            'Tritt nur bei byniders auf....
            Case 8
                ' Only array variables use the address's ArrayIndex; for all others it stays -1,
                ' which makes the writers below use the registers.
                ArrayIndex = PVAdresse.ArrayIndex
            Case Else

        End Select

        'Switch

        If PVAdresse.BitAnzahl <= 16 Then
            ' Clamping happens before the conversion, so 40000 is written as 32767 instead of
            ' raising an overflow error.
            If wert > 32767 Then wert = 32767
            If wert < -32768 Then wert = -32768
            SchreibePV16(Convert.ToInt16(wert), PVAdresse, ArrayIndex)
            Exit Sub
        End If

        If PVAdresse.BitAnzahl = 32 Then

            ' The clamp keeps the value inside 32 bits, so only the lower two words of the eight
            ' bytes carry data.
            If wert > 2147483647 Then wert = 2147483647
            If wert < -2147483648 Then wert = -2147483648

            Dim myBinIntErg(7) As Byte
            ' Example: 131073 gives ia 1 and ib 2, the low word and the high word.
            myBinIntErg = BitConverter.GetBytes(wert)

            Dim ia As Short = BitConverter.ToInt16(myBinIntErg, 0)
            Dim ib As Short = BitConverter.ToInt16(myBinIntErg, 2)
            Dim ic As Short = BitConverter.ToInt16(myBinIntErg, 4)
            Dim id As Short = BitConverter.ToInt16(myBinIntErg, 6)

            Dim myKoppl As Integer
            myKoppl = VDF(PVAdresse.GR, PVAdresse.PV).Kopplung
            If myKoppl > 0 Then
                ' Swapped channels put the high word first; ic only serves as a temporary and is
                ' cleared afterwards along with id.
                If Kanal_Info(myKoppl - 1).Vkk32B_HL Then
                    ic = ia
                    ia = ib
                    ib = ic
                    ic = 0
                    id = 0
                End If
            End If

            If ArrayIndex = -1 Then
                SchreibePV32(ia, ib, PVAdresse)
            Else
                ' Array elements get the whole 32-bit value in one call and do not use the split
                ' words.
                cScriptVdf.WriteArrayItemDint(PVAdresse.GR, PVAdresse.PV, PVAdresse.ArrayIndex, Convert.ToInt32(wert))
            End If
            Exit Sub
        End If

        If PVAdresse.BitAnzahl = 64 Then
            ' 64-bit writes to array elements do nothing.
            If ArrayIndex = -1 Then
                SchreibePV64(wert, PVAdresse)
            Else
            End If
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Chooses a reader by width: below 32 bits the signed 16-bit or bit field reader, otherwise a
    ''' single for VariablenTyp 5 and a 32-bit integer for every other type.
    ''' </summary>
    Public Function LesePV(ByVal PVAdresse As PVADR) As Double

        If PVAdresse.BitAnzahl < 32 Then
            Return LesePV16(PVAdresse)
        Else
            Select Case VDF(PVAdresse.GR, PVAdresse.PV).VariablenTyp
                Case 5
                    Return LesePV32Real(PVAdresse)
                Case Else
                    Return LesePV32(PVAdresse)
            End Select
        End If

    End Function

    ''' <summary>
    ''' Joins four consecutive registers into a 64-bit integer, the first register as the lowest
    ''' word, with no word swap.
    ''' </summary>
    Public Function LesePV64(ByVal PVAdresse As PVADR) As Int64
        Dim myBinInt(7), myBinInt1(), myBinInt2(), myBinInt3(), myBinInt4() As Byte

        myBinInt1 = BitConverter.GetBytes(VDF(PVAdresse.GR, PVAdresse.PV).Wert)
        myBinInt2 = BitConverter.GetBytes(VDF(PVAdresse.GR, PVAdresse.PV + 1).Wert)
        myBinInt3 = BitConverter.GetBytes(VDF(PVAdresse.GR, PVAdresse.PV + 2).Wert)
        myBinInt4 = BitConverter.GetBytes(VDF(PVAdresse.GR, PVAdresse.PV + 3).Wert)

        myBinInt1.CopyTo(myBinInt, 0)
        myBinInt2.CopyTo(myBinInt, 2)
        myBinInt3.CopyTo(myBinInt, 4)
        myBinInt4.CopyTo(myBinInt, 6)

        Dim ret As Int64
        ret = BitConverter.ToInt64(myBinInt, 0)
        Return ret

    End Function

    ''' <summary>
    ''' Reads four words, from an array element or consecutive registers, and reinterprets their
    ''' eight bytes as a Double with the first word lowest.
    ''' </summary>
    Public Function LesePV64Double(ByVal PVAdresse As PVADR) As Double
        Dim myBinInt(7), myBinInt1(), myBinInt2(), myBinInt3(), myBinInt4() As Byte
        Dim ret As Double

        Dim i1, i2, i3, i4 As Short

        Select Case VDF(PVAdresse.GR, PVAdresse.PV).VariablenTyp
            'Tritt nur bei byniders auf....
            Case 8
                Dim key As String
                key = Format(PVAdresse.GR, "000") + Format(PVAdresse.PV, "000")
                If ht_ARRAY.ContainsKey(key) Then
                    Dim myItem As ht_ARRAY_Content_Structure
                    myItem = CType(ht_ARRAY.Item(key), ht_ARRAY_Content_Structure)

                    If PVAdresse.ArrayIndex >= 0 And PVAdresse.ArrayIndex < myItem.INT_ARRAY.Length Then
                        i1 = myItem.INT_ARRAY(PVAdresse.ArrayIndex)
                    End If

                    If PVAdresse.BitAnzahl > 16 Then
                        If (PVAdresse.ArrayIndex + 1) >= 0 And (PVAdresse.ArrayIndex + 1) < myItem.INT_ARRAY.Length Then
                            i2 = myItem.INT_ARRAY(PVAdresse.ArrayIndex + 1)
                        End If
                    End If

                    If PVAdresse.BitAnzahl > 32 Then
                        If (PVAdresse.ArrayIndex + 2) >= 0 And (PVAdresse.ArrayIndex + 2) < myItem.INT_ARRAY.Length Then
                            i3 = myItem.INT_ARRAY(PVAdresse.ArrayIndex + 2)
                        End If
                        If (PVAdresse.ArrayIndex + 3) >= 0 And (PVAdresse.ArrayIndex + 3) < myItem.INT_ARRAY.Length Then
                            i4 = myItem.INT_ARRAY(PVAdresse.ArrayIndex + 3)
                        End If

                    End If
                End If

            Case Else
                i1 = VDF(PVAdresse.GR, PVAdresse.PV).Wert

                ' A register number past 255 is not read and its word stays 0, so a value starting
                ' at register 254 gets its last two words as 0.
                If PVAdresse.PV + 1 < 256 Then
                    i2 = VDF(PVAdresse.GR, PVAdresse.PV + 1).Wert
                End If

                If PVAdresse.PV + 2 < 256 Then
                    i3 = VDF(PVAdresse.GR, PVAdresse.PV + 2).Wert
                End If

                If PVAdresse.PV + 3 < 256 Then
                    i4 = VDF(PVAdresse.GR, PVAdresse.PV + 3).Wert

                End If

        End Select


        myBinInt1 = BitConverter.GetBytes(i1)
        myBinInt2 = BitConverter.GetBytes(i2)
        myBinInt3 = BitConverter.GetBytes(i3)
        myBinInt4 = BitConverter.GetBytes(i4)

        myBinInt1.CopyTo(myBinInt, 0)
        myBinInt2.CopyTo(myBinInt, 2)
        myBinInt3.CopyTo(myBinInt, 4)
        myBinInt4.CopyTo(myBinInt, 6)

        ret = 0
        ' The bytes are reinterpreted, not converted: words 0, 0, 0 and 16368 give 1.0.
        ret = BitConverter.ToDouble(myBinInt, 0)
        Return ret

    End Function


    ''' <summary>
    ''' Reads a 32-bit integer from a register and the next one, the first as low word unless the
    ''' channel's swap flag is set; any exception gives 0.
    ''' </summary>
    Public Function LesePV32(ByVal PVAdresse As PVADR) As Integer
        Dim myInt1, myInt2 As Short
        Dim ret32 As Integer

        Try
            myInt1 = VDF(PVAdresse.GR, PVAdresse.PV).Wert
            myInt2 = VDF(PVAdresse.GR, PVAdresse.PV + 1).Wert

            'kopplung
            Dim myKoppl As Integer
            myKoppl = VDF(PVAdresse.GR, PVAdresse.PV).Kopplung
            If myKoppl > 0 Then
                ' Swapped channels keep the high word in the first register, so the two registers
                ' are read the other way round.
                If Kanal_Info(myKoppl - 1).Vkk32B_HL Then
                    myInt2 = VDF(PVAdresse.GR, PVAdresse.PV).Wert
                    myInt1 = VDF(PVAdresse.GR, PVAdresse.PV + 1).Wert
                End If
            End If


            ' Example: 4464 in the first register and 1 in the second give 70000, the reverse of
            ' SchreibePV32I.
            Int16ToInt32(ret32, myInt1, myInt2)
            Return ret32

        Catch ex As Exception
            Return 0
        End Try

    End Function

    ''' <summary>
    ''' Reads a single from two words. Depending on the channel it decodes them as an IEEE single
    ''' or, for channel types 5 and 25 and for type 64 when KanalBackup entry 7 is 0, in the fixed
    ''' point layout of S5_FestpInGleitp. BitAnzahl 0 and any exception give 0.
    ''' </summary>
    Public Function LesePV32Real(ByVal PVAdresse As PVADR) As Single

        Try

            If PVAdresse.BitAnzahl = 0 Then Return 0

            Dim myInt1, myInt2 As Short
            Dim ret1 As Single

            Select Case VDF(PVAdresse.GR, PVAdresse.PV).VariablenTyp
                'Tritt nur bei byniders auf....
                Case 8
                    Dim key As String
                    key = Format(PVAdresse.GR, "000") + Format(PVAdresse.PV, "000")
                    If ht_ARRAY.ContainsKey(key) Then
                        Dim myItem As ht_ARRAY_Content_Structure
                        myItem = CType(ht_ARRAY.Item(key), ht_ARRAY_Content_Structure)

                        If PVAdresse.ArrayIndex >= 0 And PVAdresse.ArrayIndex < myItem.INT_ARRAY.Length Then
                            myInt1 = myItem.INT_ARRAY(PVAdresse.ArrayIndex)
                        End If

                        If PVAdresse.BitAnzahl > 16 Then
                            If (PVAdresse.ArrayIndex + 1) >= 0 And (PVAdresse.ArrayIndex + 1) < myItem.INT_ARRAY.Length Then
                                myInt2 = myItem.INT_ARRAY(PVAdresse.ArrayIndex + 1)
                            End If
                        End If
                    End If
                Case Else
                    myInt1 = VDF(PVAdresse.GR, PVAdresse.PV).Wert
                    myInt2 = VDF(PVAdresse.GR, PVAdresse.PV + 1).Wert
            End Select

            ' Two zero words give 0 straight away, skipping the channel checks.
            If myInt1 = 0 And myInt2 = 0 Then Return 0

            If VDF(PVAdresse.GR, PVAdresse.PV).Kopplung <> 0 Then
                Dim myKoppl As Integer = VDF(PVAdresse.GR, PVAdresse.PV).Kopplung - 1
                ' Coupling 11, which is 10 after the minus one, finds its channel through the
                ' register named by DatenBereich and Offset, and swaps the words if that channel
                ' has the swap flag.
                If myKoppl = 10 Then 'UINT
                    Dim myGR As Integer = VDF(VDF(PVAdresse.GR, PVAdresse.PV).DatenBereich, VDF(PVAdresse.GR, PVAdresse.PV).Offset).Kopplung
                    If myGR = 0 Then
                    Else
                        myGR -= 1
                        If Kanal_Info(myGR).Vkk32B_HL Then
                            Dim myInt As Short
                            myInt = myInt2
                            myInt2 = myInt1
                            myInt1 = myInt
                        End If
                    End If
                End If
                If Kanal_Info(myKoppl).Vkk32B_HL Then
                    Dim myInt As Short
                    myInt = myInt2
                    myInt2 = myInt1
                    myInt1 = myInt
                End If
                If myKoppl > -1 Then

                    Dim T As Integer = 0

                    ' Entry 0 of the channel's KanalBackup row is the channel type that selects
                    ' the float layout.
                    T = Projekt.KanalBackup(myKoppl, 0)

                    ' S5 Gleitkommazahl als Festkommazahl auf 2 Werte verteilen.
                    ' Siehe PKS Handbuch Seite 3/3
                    If T = 5 OrElse T = 25 Then
                        Dim sGleitp As Single
                        ' The two words are joined as hex text, high word first, into one 32-bit
                        ' value for the converter.
                        S5_FestpInGleitp(CInt(Val("&H" & Right("0000" & Hex(myInt2), 4) + Right("0000" & Hex(myInt1), 4))), sGleitp)
                        Return sGleitp
                    End If

                    If T = 64 Then
                        If Projekt.KanalBackup(myKoppl, 7) = 0 Then
                            Dim sGleitp As Single
                            S5_FestpInGleitp(CInt(Val("&H" & Right("0000" & Hex(myInt2), 4) + Right("0000" & Hex(myInt1), 4))), sGleitp)
                            Return sGleitp
                        End If
                    End If

                End If
            End If

            ' IEEE case: high word 16256 (hex 3F80) and low word 0 give hex 3F800000, which
            ' IEEE_FestpInGleitp turns into 1.0.
            IEEE_FestpInGleitp(Val("&H" & Right("0000" & Hex(myInt2), 4) + Right("0000" & Hex(myInt1), 4)), ret1)
            Return ret1

        Catch ex As Exception
            Return 0
        End Try

    End Function

    ''' <summary>
    ''' Reads text stored as two characters per 16-bit word, either from consecutive registers or,
    ''' when Arrayoffset is not -1, from array elements starting at that index. WithoutNull turns
    ''' zero bytes into spaces. Any exception gives an empty string.
    ''' </summary>
    Public Function LeseASCII(ByVal PVAdresse As PVADR, Optional Arrayoffset As Integer = -1, Optional WithoutNull As Boolean = False) As String
        Try
            Dim ret As String = ""
            Dim myByte() As Byte
            ReDim myByte(2)

            If VDF(PVAdresse.GR, PVAdresse.PV).VariablenTyp = VDF_VarTypen.VDF_ARRAY_OF_INTEGER Then
                ' Array-of-integer variables without a width use their whole length: Anzahl 4
                ' means 5 words, 80 bits and 10 characters.
                If PVAdresse.BitAnzahl = 0 Then PVAdresse.BitAnzahl = 16 * (VDF(PVAdresse.GR, PVAdresse.PV).Anzahl + 1)
            End If

            Dim i As Integer = Arrayoffset


            ' Register text: the word count is BitAnzahl divided by 16 and rounded by CInt, so 40
            ' bits gives 2.5, rounded to 2 words.
            If i = -1 Then
                '////////// KEIN ARRAY //////////
                Dim myAnz As Integer = CInt(PVAdresse.BitAnzahl / 16)
                Dim t As Integer
                Dim c1, c2 As Char
                Dim myKoppl As Integer
                Dim myKoppl16 As Short
                Dim cdummy As Char

                For t = 1 To myAnz
                    myByte = BitConverter.GetBytes(VDF(PVAdresse.GR, PVAdresse.PV + t - 1).Wert)
                    ' Each character is built from one byte of the register's value with Chr.
                    c1 = Chr(myByte(0))
                    If WithoutNull Then
                        If myByte(0) = 0 Then c1 = " "
                    End If

                    c2 = Chr(myByte(1))
                    If WithoutNull Then
                        If myByte(1) = 0 Then c2 = " "
                    End If
                    myKoppl = VDF(PVAdresse.GR, PVAdresse.PV).Kopplung
                    If myKoppl > 0 Then
                        ' Channel types 57 and 78 store their characters the other way round, so
                        ' the pair is swapped back.
                        myKoppl16 = Projekt.KanalBackup(myKoppl - 1, 0)
                        Select Case myKoppl16
                            Case 57, 78
                                cdummy = c1
                                c1 = c2
                                c2 = cdummy
                        End Select
                    End If

                    ' The high byte comes first: a word of hex 4142 gives "AB", and "BA" for
                    ' channel types 57 and 78.
                    ret += c2 + c1
                Next

            Else
                'Array der länge PVADRESSE.BITANZAHL/16 wird gefüllt mit array op i. ab offset der adresse.
                Dim myAnz As Integer = PVAdresse.BitAnzahl \ 16 - 1
                Dim t As Integer
                Dim c1, c2 As Char
                Dim myKoppl As Integer
                Dim myKoppl16 As Short
                Dim cdummy As Char
                ' Array text: BitAnzahl integer-divided by 16 elements from Arrayoffset onward;
                ' elements past the end read as 0, which becomes a NUL character unless
                ' WithoutNull is set.
                For t = 0 To myAnz
                    i = Arrayoffset + t

                    Dim myValue As Integer = 0
                    myValue = ReadArrayItem(PVAdresse.GR, PVAdresse.PV, i)
                    myByte = BitConverter.GetBytes(myValue)
                    c1 = Chr(myByte(0))
                    If WithoutNull Then
                        If myByte(0) = 0 Then c1 = " "
                    End If

                    c2 = Chr(myByte(1))
                    If WithoutNull Then
                        If myByte(1) = 0 Then c2 = " "
                    End If
                    myKoppl = VDF(PVAdresse.GR, PVAdresse.PV).Kopplung
                    If myKoppl > 0 Then
                        myKoppl16 = Projekt.KanalBackup(myKoppl - 1, 0)
                        Select Case myKoppl16
                            Case 57, 78
                                cdummy = c1
                                c1 = c2
                                c2 = cdummy
                        End Select
                    End If

                    ret += c2 + c1
                Next
            End If

            Return ret

        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Writes a string as two characters per word, to consecutive registers or, when arrayitem is
    ''' given, into array elements from that index. Channel types decide whether the bytes are
    ''' swapped, whether the value is sent as a block job, and whether it goes through
    ''' CheckForSpecialBlock or schreibepvxx. Exceptions are swallowed.
    ''' </summary>
    Public Sub SchreibeASCII(ByVal Zeichenkette As String, ByVal PVAdresse As PVADR, Optional ByVal arrayitem As Integer = -1)

        Try
            Dim anz As Integer
            Dim myanz As Integer = 0
            Dim myValue As Integer
            Dim tmp As Integer
            Dim myScope As String
            Dim klep As Short

            'Anzahl der 16 Bit Register errechnen
            anz = CInt(PVAdresse.BitAnzahl / 16)

            If Zeichenkette = Nothing Then Zeichenkette = String.Empty
            'Allokiere neue Arrays. Bei byname wird eins mehr addiert um ggf. 0 übertragen zu können.
            Dim myB(Zeichenkette.Length) As Char
            ' One slot more than the string length is reserved, as the existing note says, for a
            ' trailing zero on byname channels.
            Dim myByte(Zeichenkette.Length) As Byte

            'CALROZO 13.12.0 Feature VKK anschluss für Datatrax....//////////////
            If VDF(PVAdresse.GR, PVAdresse.PV).VariablenTyp = VDF_VarTypen.VDF_ARRAY_OF_INTEGER Then
                ' Array-of-integer variables are always written as arrays, starting at element 0
                ' when no element is given.
                If arrayitem = -1 Then
                    arrayitem = 0
                End If
            End If

            ' VKK Anschluss per Arrayname(Zeichenkette).
            ' MUSS erst aufbereitet werden (Byte vertauschung) bevor nach einer Reihenfolge gesucht wird.
            Dim myKoppl As Integer
            myKoppl = VDF(PVAdresse.GR, PVAdresse.PV).Kopplung
            If myKoppl = 0 Then
            Else
                Dim myKoppl16 As Integer
                myKoppl16 = Projekt.Kanal(myKoppl - 1, 0)
                Select Case myKoppl16
                    Case 78 ' byname
                        ' Byname channels get the string padded with NUL characters to BitAnzahl /
                        ' 8 characters, for example 8 characters for 64 bits.
                        Zeichenkette = Zeichenkette.PadRight(CInt(PVAdresse.BitAnzahl / 8), ControlChars.NullChar)
                    Case Else

                End Select
            End If
            ''********* ACHTUNG *************
            'Rezepturbaustein schreibt auf ARRAY der Rezept aufbauend durch 16 Dividiert wurde.
            ' Divisionsrest geht verloren ?
            If VDF(PVAdresse.GR, PVAdresse.PV).VariablenTyp = VDF_VarTypen.VDF_STRING Then
                ' String variables keep at most (Anzahl + 1) * 2 characters, two per register.
                Dim myMaxSize As Integer = (VDF(PVAdresse.GR, PVAdresse.PV).Anzahl + 1) * 2
                If Zeichenkette.Length > myMaxSize Then
                    Zeichenkette = Left(Zeichenkette, myMaxSize)
                End If
            End If

            ' Wenn Zeichen nicht durch 2 teilbar, Zeichen hinzufügen:
            If Zeichenkette.Length Mod 2 > 0 Then Zeichenkette += " "
            ' VKK Kopplung 32 Bit oder 16 Bit klären
            If VDF(PVAdresse.GR, PVAdresse.PV).Kopplung > 0 Then
                ' klep holds the channel type, entry 0 of the channel's KanalBackup row, and
                ' selects byte swapping and block handling below.
                klep = Projekt.KanalBackup(VDF(PVAdresse.GR, PVAdresse.PV).Kopplung - 1, 0)
            End If


            Dim tmpval(anz) As Integer
            Dim int16Arr(anz) As Short
            myScope = ""

            'Byte 1*Byte 2 aus dem String wählen
            For tmp = 1 To Zeichenkette.Length Step 2
                Dim myby1, mybuf As Byte
                ' Asc gives the default code page value of each character, so each character fills
                ' one byte.
                myby1 = Asc(Mid(Zeichenkette, tmp, 1))
                mybuf = Asc(Mid(Zeichenkette, tmp + 1, 1))
                ' VKK Kopplung Bytes vertauschen
                Select Case klep
                    ' Channel types 78 and 57 keep the second character in the high byte.
                    Case 78, 57
                        Dim a As Byte = myby1
                        myby1 = mybuf
                        mybuf = a
                End Select
                myScope = myScope & Chr(myby1) & Chr(mybuf)
                ' The high byte comes first: "AB" gives hex 4142, that is 16706, and hex 4241 for
                ' types 78 and 57.
                myValue = Val("&H" & Right("00" & Hex(myby1), 2) + Right("00" & Hex(mybuf), 2))

                ' Registers are written directly under the VDF lock; change flags and transfer
                ' come afterwards through CheckForSpecialBlock or schreibepvxx.
                If arrayitem = -1 Then
                    'PV schreiben;
                    SyncLock VDF
                        VDF(PVAdresse.GR, (PVAdresse.PV + myanz)).Wert = myValue
                    End SyncLock
                Else

                    ' Channel types 102 and 89 are not written element by element; the complete
                    ' array is sent as one job after the loop.
                    If klep > 0 Then
                        Select Case klep
                            Case 102, 89
                                'fill after loop
                            Case Else
                                'schreibt direkt in den VDF array
                                cScriptVdf.WriteArrayItem(PVAdresse.GR, PVAdresse.PV, arrayitem + myanz, myValue)
                        End Select
                    Else

                        ' Keine VKK Kopplung 
                        'Schreibt direkt in den VDF array
                        If myKoppl = 14 Then
                        Else
                            cScriptVdf.WriteArrayItem(PVAdresse.GR, PVAdresse.PV, arrayitem + myanz, myValue)
                        End If
                    End If

                End If

                'Werte für VKK sichern
                tmpval(myanz) = myValue
                ' Every word is kept so the array and channel writes after the loop can send the
                ' whole string at once.
                int16Arr(myanz) = CType(myValue, Short)
                myanz += 1
            Next

            ' Bereich in DRANETRA eintrag sichern
            If arrayitem > -1 Then
                'angelegt von Rezeptsynchronisation
                ' Kopplung zu DRANETRA für Rezepturaktivierung
                Select Case klep
                    ' Types 102 and 89: marks the register as changed with a write timestamp from
                    ' GetNextSeconds(2), copies all anz words into the ht_ARRAY entry starting at
                    ' element 0, and enqueues one job with those words.
                    Case 102, 89
                        Dim mySchreibauftrag As New Schreibauftrag_Type
                        mySchreibauftrag.VDF.GR = PVAdresse.GR
                        mySchreibauftrag.VDF.PV = PVAdresse.PV
                        SyncLock VDF
                            VDF(PVAdresse.GR, PVAdresse.PV).GeändertFlag = True
                            VDF(PVAdresse.GR, PVAdresse.PV).SchreibenFlag = True
                            VDF(PVAdresse.GR, PVAdresse.PV).SchreibenZeitstempel = GetNextSeconds(2)
                        End SyncLock
                        mySchreibauftrag.VDF.BitAnzahl = PVAdresse.BitAnzahl
                        Dim mykey As String = Format(PVAdresse.GR, "000") & Format(PVAdresse.PV, "000")
                        If ht_ARRAY.ContainsKey(mykey) Then
                            Dim myItem As ht_ARRAY_Content_Structure
                            myItem = CType(ht_ARRAY.Item(mykey), ht_ARRAY_Content_Structure)
                            ' The job holds exactly anz words, BitAnzahl / 16 rounded by CInt.
                            ReDim mySchreibauftrag.Werte(anz - 1)
                            For euu = 0 To anz - 1
                                mySchreibauftrag.Werte(euu) = CType(tmpval(euu), Short)
                                myItem.INT_ARRAY(euu) = CType(tmpval(euu), Short)
                            Next
                            myItem.Timestamp = Now
                            ht_ARRAY(mykey) = myItem

                            If PVAdresse.GR < 256 Then
                                ' Jobs are only queued for groups below 256 and while the channel
                                ' queue holds fewer than 8192 jobs; otherwise the job is dropped
                                ' without notice.
                                If Schreibauftrag(VDF(PVAdresse.GR, PVAdresse.PV).Kopplung - 1).Count < 8192 Then
                                    SyncLock Schreibauftrag(VDF(PVAdresse.GR, PVAdresse.PV).Kopplung - 1)
                                        Schreibauftrag(VDF(PVAdresse.GR, PVAdresse.PV).Kopplung - 1).Enqueue(mySchreibauftrag)
                                    End SyncLock
                                End If
                            End If


                        End If
                    Case Else

                End Select

                ' Coupling 14 updates the ht_ARRAY copy under its own lock and then passes the
                ' words on through schreibepvxx.
                If myKoppl = 14 Then
                    Dim mykey As String = Format(PVAdresse.GR, "000") & Format(PVAdresse.PV, "000")
                    If ht_ARRAY.ContainsKey(mykey) Then
                        Dim myItem As ht_ARRAY_Content_Structure
                        myItem = CType(ht_ARRAY.Item(mykey), ht_ARRAY_Content_Structure)
                        For euu = 0 To anz - 1
                            myItem.INT_ARRAY(euu) = CType(tmpval(euu), Short)
                        Next
                        myItem.Timestamp = Now
                        SyncLock ht_ARRAY
                            ht_ARRAY(mykey) = myItem
                        End SyncLock
                    End If
                    ' Writemode 1 makes schreibepvxx send the words even if the registers already
                    ' held them.
                    schreibepvxx(PVAdresse.GR, PVAdresse.PV, Zeichenkette.Length / 2, tmpval, 1)
                End If

                ' Array writes end here and do not reach the register path below.
                Exit Sub
            End If
            'arrayitem=-1
            'kein Array.
            If CheckForSpecialBlock(PVAdresse, int16Arr) Then Exit Sub
            '//////// NICHT VDF SCRIPTING /////
            If VDF(PVAdresse.GR, PVAdresse.PV).Kopplung <> 0 Then
                ' Coupled registers of groups below 256 are sent through schreibepvxx with forced
                ' transfer, one word per two characters.
                If PVAdresse.GR < 256 Then
                    schreibepvxx(PVAdresse.GR, PVAdresse.PV, Zeichenkette.Length / 2, tmpval, 1)
                End If

            End If

        Catch ex As Exception
            Dim err As String
            err = ex.ToString
            err = err

        End Try
    End Sub

    ''' <summary>
    ''' Handles writes to channels that must receive a whole block instead of single registers:
    ''' byname (78), 102 and 94 in the channel table's entry 0. Returns True when it has written the
    ''' values into the VDF and sent the complete block, and False when the caller should write in
    ''' the usual way.
    ''' </summary>
    Public Function CheckForSpecialBlock(PVAdresse As PVADR, werte As Short()) As Boolean
        Dim myKoppl As Integer

        ' Zusammenführen in Datentypen
        myKoppl = VDF(PVAdresse.GR, PVAdresse.PV).Kopplung
        If myKoppl > 0 Then
            ' Any other channel type, including 0 and uncoupled registers, leaves the write to the
            ' caller.
            Select Case Projekt.Kanal(myKoppl - 1, 0)
                Case 0
                    ' Nicht behandeln
                    Return False
                Case 78   ' byname
                ' Aufbereitung verläuft vor Aufruf dieser routine.

                Case 102 ' PS7 rezeptsynchronisation
                Case 94 'Siemens Data Access
                Case Else
                    'Koppl. nicht behandeln
                    Return False
            End Select
            '///////////////////           GLOBAL                 ////////////////////
            'Auftrag in richtige Reihenfolge bringen, bitte!!!!

            ' Bereich in DRANETRA eintrag sichern
            ' Prüfen ob die Adresse durch einen Schreibauftrag im "kAuftraege()" abgedeckt wird.
            '//////////// SUCHEN NACH EINTRAG IN KAUFTRÄÄGEN: ///////////
            Dim Art As Integer = -1
            ' Searches the channel's list of jobs in kAuftraegeAll for the first job in the same
            ' group whose register range contains this address.
            For euu As Integer = 0 To kAuftraegeAll(myKoppl - 1).Count - 1
                'zu prüfende Variable: "kam":"kap" bis "kam":"kap +BS_Anz - 1"
                Dim mykam As kAuftraege_Struct = CType(kAuftraegeAll(myKoppl - 1).Item(euu), kAuftraege_Struct)
                If mykam.GR = PVAdresse.GR Then

                    Dim kaanz As Integer = 0
                    ' Ordinary jobs cover their start register plus Anzahl more; array-of-integer
                    ' jobs only match their own start register.
                    If VDF(mykam.GR, mykam.PV).VariablenTyp <> VDF_VarTypen.VDF_ARRAY_OF_INTEGER Then
                        kaanz = VDF(mykam.GR, mykam.PV).Anzahl
                    Else
                        kaanz = 0
                    End If

                    ' Example: a job at register 10 with Anzahl 4 covers registers 10 to 14, so a
                    ' write to register 12 sets Art to 10.
                    If (PVAdresse.PV >= mykam.PV) And (PVAdresse.PV <= (mykam.PV + kaanz)) Then
                        Art = mykam.PV
                        Exit For
                    End If
                End If
            Next

            If Art > -1 Then

                ' A block with Anzahl below 1, a single register, is left to the caller.
                If VDF(PVAdresse.GR, Art).Anzahl < 1 Then Return False

                Dim Anz As Integer = 0
                Anz = VDF(PVAdresse.GR, Art).Anzahl

                'Form Auftrag
                Dim schreibInt() As Integer
                Dim i As Integer

                ' Values narrower than 16 bits are merged into the existing register as a bit
                ' field; wider ones overwrite one register per word from the target address.
                If PVAdresse.BitAnzahl < 16 Then
                    VDF(PVAdresse.GR, PVAdresse.PV).Wert = SetBits16(VDF(PVAdresse.GR, PVAdresse.PV).Wert, werte(0), PVAdresse.Offset, PVAdresse.BitAnzahl)
                Else
                    'Daten in Datenarray kopieren
                    For i = 0 To werte.Length - 1
                        VDF(PVAdresse.GR, PVAdresse.PV + i).Wert = werte(i)
                    Next
                End If

                ' Wenn Durchmesser ungerade, wird ein Wert ZUVIEL rüberkopiert....
                ReDim schreibInt(Anz)


                ' Gesamten Bereich aus dem PV auslesen und als Auftrag übergeben.
                For i = 0 To Anz
                    ' The whole block from Art is then re-read, Anz + 1 registers, so the transfer
                    ' also carries the neighbouring registers' current values.
                    schreibInt(i) = VDF(PVAdresse.GR, Art + i).Wert
                Next

                ' Forced transfer of the block: in the example above, five registers starting at
                ' register 10.
                schreibepvxx(PVAdresse.GR, Art, Anz + 1, schreibInt, 1)

                'Zusammenhängende Datentypen:
                Return True

            Else
                ' Vkk Kanal ohne Array erkannt -> String bleibt
                Return False
            End If

        Else
            ' Keine Vkk Kopplung erkannt
            Return False
        End If

    End Function

    ''' <summary>
    ''' Writes a 16-bit value or bit field. With arrayitem set it only writes elements of type 8
    ''' arrays. Otherwise it updates the register and its flags, then passes coupling 14 to the
    ''' database connection or queues a job for the channel. Addresses with BitAnzahl below 1 are
    ''' ignored and exceptions are swallowed.
    ''' </summary>
    Public Sub SchreibePV16(ByVal NeuerWert As Short, ByVal PVAdresse As PVADR, Optional ByVal arrayitem As Integer = -1)

        If PVAdresse.BitAnzahl < 1 Then Exit Sub

        If arrayitem = -1 Then
        Else
            Dim is8 As Boolean = False

            Select Case VDF(PVAdresse.GR, PVAdresse.PV).VariablenTyp
                Case 8
                    is8 = True
            End Select
            'Insert Array Implementation if attribute arrayindex is set.

            If is8 Then
                ' Array bit fields are merged into the current element value before the element is
                ' written back.
                If PVAdresse.BitAnzahl < 16 Then
                    Dim bufSh As Short = ReadArrayItem(PVAdresse.GR, PVAdresse.PV, arrayitem)
                    NeuerWert = SetBits16(bufSh, NeuerWert, PVAdresse.Offset, PVAdresse.BitAnzahl)
                Else
                End If
                cScriptVdf.WriteArrayItem(PVAdresse.GR, PVAdresse.PV, arrayitem, NeuerWert)
            End If
            Exit Sub
        End If

        Try

            Dim w(0) As Short
            w(0) = NeuerWert
            ' Block channels get the value first and, if they took it, the register is not touched
            ' here.
            If CheckForSpecialBlock(PVAdresse, w) Then Return

            Dim myInt As Integer
            myInt = BitConverter.ToInt16(BitConverter.GetBytes(NeuerWert), 0)

            Dim OldWert As Short = VDF(PVAdresse.GR, PVAdresse.PV).Wert
            SyncLock VDF
                VDF(PVAdresse.GR, PVAdresse.PV).GeändertFlag = True
                VDF(PVAdresse.GR, PVAdresse.PV).SchreibenFlag = True
                ' The write timestamp is set four units ahead of GetSeconds().
                VDF(PVAdresse.GR, PVAdresse.PV).SchreibenZeitstempel = GetSeconds() + 4
                If PVAdresse.BitAnzahl < 16 Then
                    VDF(PVAdresse.GR, PVAdresse.PV).Wert = SetBits16(OldWert, myInt, PVAdresse.Offset, PVAdresse.BitAnzahl)
                Else
                    VDF(PVAdresse.GR, PVAdresse.PV).Wert = myInt
                End If
            End SyncLock

            ' Coupling 14 only tells the database connection to read the register again; no job is
            ' queued.
            If VDF(PVAdresse.GR, PVAdresse.PV).Kopplung = 14 Then
                DBConnection.ReadValueFromVDF(PVAdresse.GR, PVAdresse.PV)

            Else
                If VDF(PVAdresse.GR, PVAdresse.PV).Kopplung <> 0 Then
                    If PVAdresse.GR > 255 Then Exit Sub
                    ' Unless MN2 is set, only couplings 13 and 11 get a job; for other couplings
                    ' the register is updated but not sent.
                    If Not MN2 Then
                        If VDF(PVAdresse.GR, PVAdresse.PV).Kopplung <> 13 AndAlso VDF(PVAdresse.GR, PVAdresse.PV).Kopplung <> 11 Then Exit Sub
                    End If
                    Dim myAuftrag As New Schreibauftrag_Type
                    ReDim myAuftrag.Werte(0)
                    myAuftrag.VDF = PVAdresse
                    If PVAdresse.BitAnzahl < 16 Then
                        myAuftrag.Werte(0) = SetBits16(OldWert, myInt, PVAdresse.Offset, PVAdresse.BitAnzahl)
                    Else
                        myAuftrag.Werte(0) = myInt
                    End If

                    Dim myKanal As Integer = 0
                    myKanal = VDF(PVAdresse.GR, PVAdresse.PV).Kopplung - 1

                    ' Each channel queue takes at most 8192 jobs; further writes update the
                    ' register but their jobs are dropped.
                    If Schreibauftrag(myKanal).Count < 8192 Then
                        SyncLock Schreibauftrag(myKanal)
                            Schreibauftrag(myKanal).Enqueue(myAuftrag)
                        End SyncLock
                    End If

                End If
            End If

            Dim i = 0

        Catch ex As Exception
            Dim myErr As String = ""
            myErr = ex.ToString + " "

        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Splits a 32-bit integer into its high word myInt1 and low word myInt2 and hands them to
    ''' SchreibePV32 in the channel's word order.
    ''' </summary>
    Public Sub SchreibePV32I(ByVal wert As Integer, ByVal PVAdresse As PVADR)
        If PVAdresse.BitAnzahl < 1 Then Exit Sub

        ' Example: 70000 is hex 00011170, so myInt1 is 1 and myInt2 is 4464.
        Dim myBinInt32 As String = Right("00000000" + Hex(wert), 8)
        Dim myInt1 As Short = Val("&H" & Left(myBinInt32, 4))
        Dim myInt2 As Short = Val("&H" & Right(myBinInt32, 4))
        Dim myKoppl As Integer = VDF(PVAdresse.GR, PVAdresse.PV).Kopplung
        Dim myKoppl16 As Short
        If myKoppl > 0 Then
            myKoppl16 = Projekt.Kanal(myKoppl - 1, 0)
        End If

        ' Normal channels get the low word in the first register, which LesePV32 reads back as
        ' 70000; swapped channels get the high word first.
        If myKoppl > 0 AndAlso Kanal_Info(myKoppl - 1).Vkk32B_HL Then
            SchreibePV32(myInt1, myInt2, PVAdresse)
        Else
            SchreibePV32(myInt2, myInt1, PVAdresse)
        End If
    End Sub

    ''' <summary>
    ''' Splits the Double's eight bytes into four words, lowest first, so 1.0 gives 0, 0, 0 and
    ''' 16368.
    ''' </summary>
    Public Sub SchreibePV64Double(ByVal wert As Double, ByVal PVAdresse As PVADR)
        Dim myBinInt(7) As Byte
        Dim myBinInt1, myBinInt2, myBinInt3, myBinInt4 As Short

        myBinInt = BitConverter.GetBytes(wert)
        myBinInt1 = BitConverter.ToInt16(myBinInt, 0)
        myBinInt2 = BitConverter.ToInt16(myBinInt, 2)
        myBinInt3 = BitConverter.ToInt16(myBinInt, 4)
        myBinInt4 = BitConverter.ToInt16(myBinInt, 6)
        SchreibePV64(myBinInt1, myBinInt2, myBinInt3, myBinInt4, PVAdresse)
    End Sub

    ''' <summary>
    ''' Splits a 64-bit integer into four words, lowest first, so 65537 gives 1, 1, 0 and 0.
    ''' </summary>
    Public Sub SchreibePV64(ByVal wert As Int64, ByVal PVAdresse As PVADR)
        Dim myBinInt(7) As Byte
        Dim myBinInt1, myBinInt2, myBinInt3, myBinInt4 As Short
        myBinInt = BitConverter.GetBytes(wert)

        myBinInt1 = BitConverter.ToInt16(myBinInt, 0)
        myBinInt2 = BitConverter.ToInt16(myBinInt, 2)
        myBinInt3 = BitConverter.ToInt16(myBinInt, 4)
        myBinInt4 = BitConverter.ToInt16(myBinInt, 6)
        SchreibePV64(myBinInt1, myBinInt2, myBinInt3, myBinInt4, PVAdresse)
    End Sub

    ''' <summary>
    ''' Writes four consecutive registers in the order given, with no word swap and no
    ''' CheckForSpecialBlock, then queues a 64-bit job for coupled registers. Exceptions are
    ''' swallowed.
    ''' </summary>
    Public Sub SchreibePV64(ByVal w1 As Short, ByVal w2 As Short, ByVal w3 As Short, ByVal w4 As Short, ByVal PVAdresse As PVADR)
        Try
            Dim myalterwert As Short
            SyncLock VDF
                myalterwert = VDF(PVAdresse.GR, PVAdresse.PV).Wert
                VDF(PVAdresse.GR, PVAdresse.PV).Wert = w1
                VDF(PVAdresse.GR, PVAdresse.PV + 1).Wert = w2
                VDF(PVAdresse.GR, PVAdresse.PV).GeändertFlag = True
                VDF(PVAdresse.GR, PVAdresse.PV + 1).GeändertFlag = True
                VDF(PVAdresse.GR, PVAdresse.PV + 2).Wert = w3
                VDF(PVAdresse.GR, PVAdresse.PV + 3).Wert = w4
                VDF(PVAdresse.GR, PVAdresse.PV + 2).GeändertFlag = True
                VDF(PVAdresse.GR, PVAdresse.PV + 3).GeändertFlag = True
                ' 13.11.0 Bugfix Schreibzugriff
                For t = 0 To 3
                    ' All four registers get the write flag and a timestamp four units ahead of
                    ' GetSeconds().
                    VDF(PVAdresse.GR, PVAdresse.PV + t).SchreibenFlag = True
                    VDF(PVAdresse.GR, PVAdresse.PV + t).SchreibenZeitstempel = GetSeconds() + 4
                Next

            End SyncLock

            If VDF(PVAdresse.GR, PVAdresse.PV).Kopplung = 14 Then

            Else
                If VDF(PVAdresse.GR, PVAdresse.PV).Kopplung <> 0 Then
                    If PVAdresse.GR > 255 Then Exit Sub
                    ' Unless MN2 is set, only coupling 13 sends the value; coupling 14 does
                    ' nothing after the register update.
                    If Not MN2 And (VDF(PVAdresse.GR, PVAdresse.PV).Kopplung <> 13) Then Exit Sub
                    Dim myAuftrag As New Schreibauftrag_Type
                    ' PVAdresse is a copy, so setting BitAnzahl to 64 only affects the queued job.
                    PVAdresse.BitAnzahl = 64
                    myAuftrag.VDF = PVAdresse
                    ReDim myAuftrag.Werte(3)
                    myAuftrag.Werte(0) = w1
                    myAuftrag.Werte(1) = w2
                    myAuftrag.Werte(2) = w3
                    myAuftrag.Werte(3) = w4

                    If Schreibauftrag(VDF(PVAdresse.GR, PVAdresse.PV).Kopplung - 1).Count < 8192 Then
                        SyncLock Schreibauftrag(VDF(PVAdresse.GR, PVAdresse.PV).Kopplung - 1)
                            Schreibauftrag(VDF(PVAdresse.GR, PVAdresse.PV).Kopplung - 1).Enqueue(myAuftrag)
                        End SyncLock
                    End If

                End If
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Writes two words to a register and the next one, in the order given, after
    ''' CheckForSpecialBlock has had the chance to take the write. Then it refreshes coupling 14
    ''' through the database connection or queues a 32-bit job. Exceptions are swallowed.
    ''' </summary>
    Public Sub SchreibePV32(ByVal w1 As Short, ByVal w2 As Short, ByVal PVAdresse As PVADR)
        Try
            If PVAdresse.BitAnzahl < 1 Then Exit Sub

            Dim mywert(1) As Short
            mywert(0) = w1
            mywert(1) = w2
            ' Block channels receive both words and the registers are not written a second time
            ' here.
            If CheckForSpecialBlock(PVAdresse, mywert) Then Exit Sub

            Dim myalterw As Short
            SyncLock VDF
                myalterw = VDF(PVAdresse.GR, PVAdresse.PV).Wert
                VDF(PVAdresse.GR, PVAdresse.PV).Wert = w1
                VDF(PVAdresse.GR, PVAdresse.PV + 1).Wert = w2
                VDF(PVAdresse.GR, PVAdresse.PV).GeändertFlag = True
                VDF(PVAdresse.GR, PVAdresse.PV + 1).GeändertFlag = True
                VDF(PVAdresse.GR, PVAdresse.PV).SchreibenFlag = True
                VDF(PVAdresse.GR, PVAdresse.PV + 1).SchreibenFlag = True
                VDF(PVAdresse.GR, PVAdresse.PV).SchreibenZeitstempel = GetSeconds() + 4
                VDF(PVAdresse.GR, PVAdresse.PV + 1).SchreibenZeitstempel = GetSeconds() + 4

            End SyncLock

            If VDF(PVAdresse.GR, PVAdresse.PV).Kopplung = 14 Then
                DBConnection.ReadValueFromVDF(PVAdresse.GR, PVAdresse.PV)
            Else
                If VDF(PVAdresse.GR, PVAdresse.PV).Kopplung <> 0 Then
                    If PVAdresse.GR > 255 Then Exit Sub
                    ' Without MN2 only couplings 13 and 11 are sent, as in SchreibePV16.
                    If Not MN2 AndAlso VDF(PVAdresse.GR, PVAdresse.PV).Kopplung <> 13 AndAlso VDF(PVAdresse.GR, PVAdresse.PV).Kopplung <> 11 Then Exit Sub

                    Dim myAuftrag As New Schreibauftrag_Type
                    PVAdresse.BitAnzahl = 32
                    myAuftrag.VDF = PVAdresse
                    ReDim myAuftrag.Werte(1)
                    myAuftrag.Werte(0) = w1
                    myAuftrag.Werte(1) = w2

                    If Schreibauftrag(VDF(PVAdresse.GR, PVAdresse.PV).Kopplung - 1).Count < 8192 Then
                        SyncLock Schreibauftrag(VDF(PVAdresse.GR, PVAdresse.PV).Kopplung - 1)
                            Schreibauftrag(VDF(PVAdresse.GR, PVAdresse.PV).Kopplung - 1).Enqueue(myAuftrag)
                        End SyncLock
                    End If

                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Writes Anzahl values into consecutive registers from Gruppe and Offset, moving to register 0
    ''' of the next group after register 255. Then it splits the range into one job per coupled
    ''' variable and queues them. Writemode 0 sends only when a value changed, 1 always sends, and 2
    ''' also skips everything while the channel still has queued jobs.
    ''' </summary>
    Public Sub schreibepvxx(ByVal Gruppe As Integer, ByVal Offset As Integer, ByVal Anzahl As Integer, ByVal MyArray() As Integer, Optional ByVal Writemode As Integer = 0)
        Try
            If Gruppe < 0 Then Exit Sub
            Dim Gruppenuebertrag As Integer
            '///////////
            Gruppenuebertrag = Gruppe
            Dim UAdresse As Integer = Offset
            ' Writemode 2 gives way to jobs that are still pending, so repeated writes do not pile
            ' up in the queue.
            If Writemode = 2 Then
                Dim myKopplung As Integer = VDF(Gruppe, Offset).Kopplung - 1
                If myKopplung > -1 Then
                    If Schreibauftrag(myKopplung).Count > 0 Then
                        Exit Sub
                    End If
                End If
            End If

            ' True if values are changed
            Dim bChanged As Boolean = False
            ' Forced transfer counts as changed from the start, so unchanged values are still
            ' sent.
            If Writemode = 1 Then bChanged = True

            Dim yuy As Integer

            ' When the start register is an array-of-integer variable, no register is updated and
            ' the jobs below are built whatever the change state.
            If VDF(Gruppe, Offset).VariablenTyp = VDF_VarTypen.VDF_ARRAY_OF_INTEGER Then
            Else
                Dim uu As Integer
                SyncLock VDF
                    For yuy = 0 To Anzahl - 1
                        uu = MyArray(yuy)

                        ' Any value that differs from the current register content marks the write
                        ' as a change.
                        If uu <> VDF(Gruppenuebertrag, UAdresse).Wert Then
                            bChanged = True
                        End If

                        '////////////////////////////////////////
                        ' ERGEBNIS IN F000 schreiben
                        VDF(Gruppenuebertrag, UAdresse).GeändertFlag = True
                        VDF(Gruppenuebertrag, UAdresse).Wert = uu
                        VDF(Gruppenuebertrag, UAdresse).SchreibenFlag = True
                        VDF(Gruppenuebertrag, UAdresse).SchreibenZeitstempel = GetNextSeconds(2)
                        UAdresse += 1
                        ' Example: eight values from register 250 of group 2 fill registers 250 to
                        ' 255 there and registers 0 and 1 of group 3.
                        If UAdresse > 255 Then
                            UAdresse = 0
                            Gruppenuebertrag = Gruppenuebertrag + 1
                        End If
                    Next
                End SyncLock

                If bChanged = False Then
                    Exit Sub
                End If
            End If

            ' Coupling 14 of the start register only triggers a database refresh, and no jobs are
            ' queued.
            If VDF(Gruppe, Offset).Kopplung = 14 Then
                DBConnection.ReadValueFromVDF(Gruppe, Offset)
                Exit Sub
            End If
            Dim uAuftrag As Schreibauftrag_Type
            Dim my As Integer

            Gruppenuebertrag = Gruppe
            UAdresse = Offset
            my = 0
            For yuy = 0 To Anzahl - 1
                ' A job starts only at a coupled register that no earlier job of this call covers;
                ' my counts the registers still covered by the current job.
                If my <= 0 Then
                    If VDF(Gruppenuebertrag, UAdresse).Kopplung <> 0 Then
                        ' Example: a variable at register 10 with Anzahl 1 and a call for 4 values
                        ' from register 10 gives a 32-bit job for registers 10 and 11, skips
                        ' register 11, and starts again at register 12.
                        my = VDF(Gruppenuebertrag, UAdresse).Anzahl + 1
                        uAuftrag = New Schreibauftrag_Type
                        uAuftrag.VDF.GR = CType(Gruppenuebertrag, Short)
                        uAuftrag.VDF.PV = CType(UAdresse, Short)
                        ' The job width is the variable's size, but never more than the total
                        ' count of this call.
                        If my <= Anzahl Then
                            uAuftrag.VDF.BitAnzahl = CType(my * 16, Short)
                        Else
                            uAuftrag.VDF.BitAnzahl = CType(Anzahl * 16, Short)
                        End If
                        Dim myX As Integer
                        myX = my
                        If myX > Anzahl Then myX = Anzahl
                        ReDim uAuftrag.Werte(myX)

                        Dim zähler As Integer

                        For zähler = 0 To myX - 1
                            uAuftrag.Werte(zähler) = MyArray(yuy + zähler)
                        Next

                        If Gruppenuebertrag < 256 Then

                            Dim myLimit As Integer = 8192
                            ' Channels with coupling 13 allow ten times as many queued jobs, 81920
                            ' instead of 8192.
                            If VDF(Gruppenuebertrag, UAdresse).Kopplung = 13 Then myLimit = myLimit * 10

                            If Schreibauftrag(VDF(Gruppenuebertrag, UAdresse).Kopplung - 1).Count < myLimit Then
                                SyncLock Schreibauftrag(VDF(Gruppenuebertrag, UAdresse).Kopplung - 1)
                                    Schreibauftrag(VDF(Gruppenuebertrag, UAdresse).Kopplung - 1).Enqueue(uAuftrag)
                                End SyncLock
                            End If
                        End If
                        ' The register that started the job counts as covered as well.
                        my = my - 1
                    End If
                Else
                    my = my - 1
                End If

                UAdresse = UAdresse + 1
                If UAdresse > 255 Then
                    UAdresse = 0
                    Gruppenuebertrag = Gruppenuebertrag + 1
                End If

            Next


        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Converts each character with Asc into one byte; an empty string gives an empty array.
    ''' </summary>
    Public Function String2Array(ByVal Instring As String) As Byte()
        Dim myResult(Instring.Length - 1) As Byte
        For t = 1 To Instring.Length
            myResult(t - 1) = Asc(Mid(Instring, t, 1))
        Next
        Return myResult
    End Function

    ''' <summary>
    ''' Returns the lowest 16 bits as "0" and "1" characters, highest bit first, so 5 gives
    ''' "0000000000000101"; higher bits are ignored.
    ''' </summary>
    Public Function SR_IntToBin(ByVal iZahl As Integer) As String
        Dim i As Integer
        Dim s As String = ""
        For i = 15 To 0 Step -1
            If CInt(iZahl And 2 ^ i) > 0 Then
                s &= "1"
            Else
                s &= "0"
            End If
        Next i
        SR_IntToBin = s
    End Function
    ''' <summary>
    ''' Tests one bit by masking: the nonzero result becomes True, so value 6 with offset 1 is True.
    ''' Offsets above 15 give False.
    ''' </summary>
    Public Function IsBit16(ByRef iValue As Short,
        ByRef BitOffset As Byte) As Boolean
        'Test, ob Bit 0 - 15 gesetzt  (Bits werden von 0 ab gezählt)
        Try
            If BitOffset > 15 Then Return False
            ' Bit 15 works on negative values too: -32768 is widened to an Integer and ANDed with
            ' 32768, giving True.
            Return (iValue And CInt(2 ^ BitOffset))
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns the value with one bit set; offsets above 15 give 0 instead of the input.
    ''' </summary>
    Public Function SetBit16(ByRef iValue As Short,
        ByRef BitOffset As Byte) As Short
        'Bit 0 - 15 auf 1 setzen  (Bits werden von 0 ab gezählt)
        'Return-Wert auf Überlauf prüfen!
        Try
            If BitOffset > 15 Then Return 0
            ' The OR result is an Integer, and only its low two bytes are kept: 0 with bit 15
            ' gives 32768, which becomes -32768.
            Dim myValue As Byte() = BitConverter.GetBytes(iValue Or CInt(2 ^ BitOffset))
            Return BitConverter.ToInt16(myValue, 0)
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Sets the bit in iValue itself; callers read the changed iValue, because the function result
    ''' is not assigned.
    ''' </summary>
    Public Function SR_SetBit16(ByRef iValue As Short,
        ByRef BitOffset As Byte) As Short
        'Bit 0 - 15 auf 1 setzen (Bits werden von 0 ab gezählt)
        'Return-Wert auf Überlauf prüfen!
        Try
            ' Bugfix codierung für Masken - Überlauf vermeiden CALROZO_10-00
            Dim Wert As Short = CShort(2 ^ CInt(BitOffset))
            iValue = iValue Or Wert
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Inverts the bit in iValue itself; as with SR_SetBit16, callers read iValue and not the
    ''' function result.
    ''' </summary>
    Public Function ToggleBit16(ByRef iValue As Short,
        ByRef BitOffset As Byte) As Short
        'Bit 0 - 15 invertieren (Bits werden von 0 ab gezählt)
        'Return-Wert auf Überlauf prüfen!
        Try
            ' Bugfix codierung für Masken - Überlauf vermeiden CALROZO_10-00
            Dim Wert As Short = CShort(2 ^ CInt(BitOffset))
            iValue = iValue Xor Wert
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Clears one bit and returns the new value; the input is returned unchanged when the bit is
    ''' already clear, and any exception gives 0.
    ''' </summary>
    Public Function ClearBit16(ByRef iValue As Short,
        ByRef BitOffset As Byte) As Short
        'Bit 0 - 15 auf 0 setzen  (Bits werden von 0 ab gezählt)
        'Return-Wert auf Überlauf prüfen!
        Try
            If IsBit16(iValue, BitOffset) Then
                Dim myInt32 As Integer
                ' The mask has every bit set except the target: for bit 15, -32768 ANDed with the
                ' mask leaves hex FFFF0000, whose low two bytes give 0.
                myInt32 = Not (CInt(2 ^ BitOffset))
                Dim myInt16 As Integer = iValue And myInt32
                Return BitConverter.ToInt16(BitConverter.GetBytes(myInt16), 0)
            Else
                Return iValue
            End If
        Catch ex As Exception
            Return 0

        End Try
    End Function

    ''' <summary>
    ''' Clears the bit both in iValue and in the returned value; exceptions give 0 and leave iValue
    ''' unchanged.
    ''' </summary>
    Public Function SR_ClearBit16(ByRef iValue As Short,
        ByRef BitOffset As Byte) As Short
        'Bit auf 0 setzen  (Bits werden von 0  ab gezählt)
        'Return-Wert auf Überlauf prüfen!
        Try
            Dim Wert As Short = CShort(2 ^ CInt(BitOffset))
            iValue = iValue And Not Wert
            Return iValue
        Catch ex As Exception
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Returns the element count of an array variable from its ht_ARRAY entry: the Short array for
    ''' types 8, 9, 12, 13 and 14, the Double array for 15 and 18, and the Int64 array for 17. Type
    ''' 16, other types and missing keys give 0.
    ''' </summary>
    Public Function getArraylength(GR As Integer, PV As Integer) As Integer
        Select Case VDF(GR, PV).VariablenTyp
            Case 8, 9, 12, 13, 14, 15, 16, 17, 18
                Dim mykey As String = Format(GR, "000") & Format(PV, "000")
                If ht_ARRAY.ContainsKey(mykey) Then
                    Dim myItem As ht_ARRAY_Content_Structure
                    myItem = CType(ht_ARRAY.Item(mykey), ht_ARRAY_Content_Structure)
                    Select Case VDF(GR, PV).VariablenTyp
                        Case 8, 9, 12, 13, 14
                            Return myItem.INT_ARRAY.Length
                        Case 15, 18
                            Return myItem.DOUBLE_ARRAY.Length
                        Case 17
                            Return myItem.INT64_ARRAY.Length
                    End Select
                End If
        End Select

        Return 0
    End Function
    ''' <summary>
    ''' Returns BitCount bits starting at BitOffset, moved down to bit 0; a BitCount below 1 gives
    ''' 0. Bits past 15 read as 0 because IsBit16 rejects their offsets.
    ''' </summary>
    Public Function GetBits16(ByRef iValue As Short,
    ByRef BitOffset As Byte, ByRef BitCount As Byte) As Short
        'Bits zählen (Bits werden von 0 ab gezählt)
        'bei Return-Wert Überlauf prüfen!
        Try
            If BitCount < 1 Then Return 0

            Dim i As Byte
            Dim ergint As Integer

            ' Example: value 240, offset 4 and count 4 test bits 4 to 7 and add 1, 2, 4 and 8,
            ' giving 15.
            For i = 1 To BitCount
                If IsBit16(iValue, i + BitOffset - 1) Then
                    ergint = ergint + CInt(2 ^ (i - 1))
                End If
            Next i

            Try
                ' Only the low two bytes of the sum are kept, so all 16 bits of -1 give 65535 and
                ' then -1 again.
                Dim myInt16() As Byte = BitConverter.GetBytes(ergint)
                Return BitConverter.ToInt16(myInt16, 0)
            Catch ex As Exception
            End Try
        Catch ex As Exception
            Return 0
        End Try

    End Function

    ''' <summary>
    ''' Copies the lowest BitCount bits of iValue2 into iValue from BitOffset upward and returns the
    ''' result without changing iValue. Example: 0 with iValue2 5, offset 4 and count 3 sets bits 4
    ''' and 6, giving 80.
    ''' </summary>
    Public Function SetBits16(ByRef iValue As Short,
    ByRef iValue2 As Short, ByRef BitOffset As Byte, ByRef BitCount As Byte) As Integer
        'Bits zählen (Bits werden von 0 ab gezählt)
        'bei Return-Wert Überlauf prüfen!
        Try
            Dim i As Byte
            Dim myInt As Short

            myInt = iValue

            ' Each target bit is set or cleared on its own, so bits outside the field keep their
            ' value.
            For i = 1 To BitCount
                If IsBit16(iValue2, i - 1) Then
                    myInt = SetBit16(myInt, CType(i + BitOffset - 1, Byte))
                Else
                    myInt = ClearBit16(myInt, CType(i + BitOffset - 1, Byte))
                End If
            Next i

            Try
                Return myInt
            Catch ex As Exception
            End Try


        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Splits a 32-bit integer into its low word w1 and high word w2 in memory byte order; 131073
    ''' gives 1 and 2.
    ''' </summary>
    Public Sub Int32ToInt16(ByVal s As Integer, ByRef w1 As Short, ByRef w2 As Short)
        Try
            Dim myBinInt(3) As Byte
            myBinInt = BitConverter.GetBytes(s)
            w1 = BitConverter.ToInt16(myBinInt, 0)
            w2 = BitConverter.ToInt16(myBinInt, 2)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Joins low word w1 and high word w2 into s and also returns it: 1 and 2 give 131073, -1 and
    ''' -1 give -1.
    ''' </summary>
    Public Function Int16ToInt32(ByRef s As Integer, ByVal w1 As Short, ByVal w2 As Short) As Integer

        Dim myBinInt(), myBinInt2() As Byte
        myBinInt = BitConverter.GetBytes(w1)
        myBinInt2 = BitConverter.GetBytes(w2)

        Dim ByteArr(3) As Byte

        myBinInt.CopyTo(ByteArr, 0)
        myBinInt2.CopyTo(ByteArr, 2)

        s = BitConverter.ToInt32(ByteArr, 0)
        Return s

    End Function

    ''' <summary>
    ''' Reinterprets the bits, so 65535 becomes -1.
    ''' </summary>
    Public Function UInt16ToInt16(ByVal unsignedValue As UInt16) As Short
        Dim myBinInt() As Byte
        myBinInt = BitConverter.GetBytes(unsignedValue)
        Return BitConverter.ToInt16(myBinInt, 0)
    End Function
    ''' <summary>
    ''' Reinterprets the bits, so 4294967295 becomes -1.
    ''' </summary>
    Public Function UInt32ToInt32(ByVal unsignedValue As UInt32) As Integer
        Dim myBinInt() As Byte
        myBinInt = BitConverter.GetBytes(unsignedValue)
        Return BitConverter.ToInt32(myBinInt, 0)
    End Function

    ''' <summary>
    ''' Splits a 64-bit integer into four words, w1 lowest.
    ''' </summary>
    Public Sub QuadToInt16(ByVal s As Long, ByRef w1 As Short, ByRef w2 As Short, ByRef w3 As Short, ByRef w4 As Short)
        Dim myBinInt(7) As Byte
        myBinInt = BitConverter.GetBytes(s)
        w1 = BitConverter.ToInt16(myBinInt, 0)
        w2 = BitConverter.ToInt16(myBinInt, 2)
        w3 = BitConverter.ToInt16(myBinInt, 4)
        w4 = BitConverter.ToInt16(myBinInt, 6)
    End Sub

    ''' <summary>
    ''' Splits the Double's eight bytes into four words, w1 lowest; 1.0 gives 0, 0, 0 and 16368.
    ''' </summary>
    Public Sub DoubleToInt16(ByVal s As Double, ByRef w1 As Short, ByRef w2 As Short, ByRef w3 As Short, ByRef w4 As Short)
        Dim myBinInt(7) As Byte
        myBinInt = BitConverter.GetBytes(s)
        w1 = BitConverter.ToInt16(myBinInt, 0)
        w2 = BitConverter.ToInt16(myBinInt, 2)
        w3 = BitConverter.ToInt16(myBinInt, 4)
        w4 = BitConverter.ToInt16(myBinInt, 6)
    End Sub

    ''' <summary>
    ''' Splits the Single's four bytes into w1, the low word, and w2; 1.0 gives 0 and 16256.
    ''' </summary>
    Public Sub SingleToInt16(ByVal s As Single, ByRef w1 As Short, ByRef w2 As Short)
        Dim myBinInt(3) As Byte
        myBinInt = BitConverter.GetBytes(s)
        w1 = BitConverter.ToInt16(myBinInt, 0)
        w2 = BitConverter.ToInt16(myBinInt, 2)
    End Sub

    ''' <summary>
    ''' Parses text with ConvertString2Double, which accepts either decimal separator, and splits
    ''' the result as a Single, so precision beyond Single is lost.
    ''' </summary>
    Public Sub StringToInt16(ByVal s As String, ByRef w1 As Short, ByRef w2 As Short)
        Dim mySing As Single
        Dim myString As String = s
        mySing = ConvertString2Double(myString)
        SingleToInt16(mySing, w1, w2)
    End Sub

    ''' <summary>
    ''' Converts each character with Asc into one byte; any exception makes the function end without
    ''' a value.
    ''' </summary>
    Public Function String2Bytes(ByVal Instring As String) As Byte()
        Try
            Dim anz As Integer
            anz = Instring.Length
            Dim mywort(anz - 1) As Byte
            Dim tmp As Integer
            For tmp = 1 To anz
                Dim myint16 As Integer
                myint16 = Asc(Mid(Instring, tmp, 1))
                mywort(tmp - 1) = myint16
            Next
            Return mywort
        Catch ex As Exception
        End Try

    End Function

    ''' <summary>
    ''' Reads the two words as an IEEE Single, i1 low, and widens it, so the result has Single
    ''' precision; 0 and 16256 give 1.0.
    ''' </summary>
    Public Function Int16ToDouble(ByVal i1 As Short, ByVal i2 As Short) As Double
        Dim myBinInt(), myBinInt2(), ByteArr(3) As Byte

        myBinInt = BitConverter.GetBytes(i1)
        myBinInt2 = BitConverter.GetBytes(i2)

        myBinInt.CopyTo(ByteArr, 0)
        myBinInt2.CopyTo(ByteArr, 2)

        Dim ret As Double
        Dim r As Single
        r = BitConverter.ToSingle(ByteArr, 0)
        ret = r
        Return ret

    End Function

    ''' <summary>
    ''' Reads a register and the next one as an unsigned 32-bit value, first register as low word
    ''' unless the channel's swap flag is set; -1 in both registers gives 4294967295.
    ''' </summary>
    Public Function DintToUINT32(PVADResse As PVADR) As UInt32

        Dim myKoppl As Integer = VDF(PVADResse.GR, PVADResse.PV).Kopplung
        Dim i1 As Short = VDF(PVADResse.GR, PVADResse.PV).Wert
        Dim i2 As Short = VDF(PVADResse.GR, PVADResse.PV + 1).Wert
        If myKoppl > 0 Then
            If Kanal_Info(myKoppl - 1).Vkk32B_HL Then
                i1 = VDF(PVADResse.GR, PVADResse.PV + 1).Wert
                i2 = VDF(PVADResse.GR, PVADResse.PV).Wert
            End If
        End If

        Dim buf() As Byte
        Dim val1() As Byte
        ReDim buf(3)
        val1 = BitConverter.GetBytes(i1)
        val1.CopyTo(buf, 0)
        val1 = BitConverter.GetBytes(i2)
        val1.CopyTo(buf, 2)
        Return BitConverter.ToUInt32(buf, 0)

    End Function
    ''' <summary>
    ''' Reinterprets the 64 bits as a Double instead of converting the number.
    ''' </summary>
    Public Function Int64ToDouble(ByVal i1 As Int64) As Double
        Dim myBinInt() As Byte
        Dim ret As Double = 0
        myBinInt = BitConverter.GetBytes(i1)
        ret = BitConverter.ToDouble(myBinInt, 0)
        Return ret
    End Function

    ''' <summary>
    ''' Reads the lowest four bytes as an IEEE Single; the upper half is ignored.
    ''' </summary>
    Public Function Int64ToSingle(ByVal i1 As Int64) As Single
        Dim ret As Single = 0
        Try
            Dim myBinInt() As Byte
            myBinInt = BitConverter.GetBytes(i1)
            ret = BitConverter.ToSingle(myBinInt, 0)

        Catch ex As Exception
        End Try

        Return ret
    End Function


    ''' <summary>
    ''' Keeps only the lowest two bytes, so 65537 becomes 1.
    ''' </summary>
    Public Function Int64ToInt16(ByVal i1 As Int64) As Short
        Dim ret As Short = 0

        Try
            Dim myBinInt() As Byte
            myBinInt = BitConverter.GetBytes(i1)
            ret = BitConverter.ToInt16(myBinInt, 0)

        Catch ex As Exception
        End Try

        Return ret
    End Function

    ''' <summary>
    ''' Keeps only the lowest four bytes, so 4294967297 becomes 1.
    ''' </summary>
    Public Function Int64ToInt32(ByVal i1 As Int64) As Integer
        Dim ret As Integer = 0

        Try
            Dim myBinInt() As Byte
            myBinInt = BitConverter.GetBytes(i1)
            ret = BitConverter.ToInt32(myBinInt, 0)

        Catch ex As Exception
        End Try

        Return ret
    End Function

    ''' <summary>
    ''' Joins four words, i1 lowest, and reads them as a Double; 0, 0, 0 and 16368 give 1.0.
    ''' </summary>
    Public Function Int16_4ToDouble(ByVal i1 As Short, ByVal i2 As Short, ByVal i3 As Short, ByVal i4 As Short) As Double
        Dim myBinInt() As Byte = BitConverter.GetBytes(i1)
        Dim myBinInt2() As Byte = BitConverter.GetBytes(i2)
        Dim myBinInt3() As Byte = BitConverter.GetBytes(i3)
        Dim myBinInt4() As Byte = BitConverter.GetBytes(i4)

        Dim ret As Double = 0
        Dim ByteArr(7) As Byte

        myBinInt.CopyTo(ByteArr, 0)
        myBinInt2.CopyTo(ByteArr, 2)
        myBinInt3.CopyTo(ByteArr, 4)
        myBinInt4.CopyTo(ByteArr, 6)

        ret = BitConverter.ToDouble(ByteArr, 0)
        Return ret
    End Function

    ''' <summary>
    ''' Joins four words, i1 lowest, into a 64-bit integer; 1, 1, 0 and 0 give 65537.
    ''' </summary>
    Public Function Int16_4ToQuad(ByVal i1 As Short, ByVal i2 As Short, ByVal i3 As Short, ByVal i4 As Short) As Long
        Dim myBinInt() As Byte = BitConverter.GetBytes(i1)
        Dim myBinInt2() As Byte = BitConverter.GetBytes(i2)
        Dim myBinInt3() As Byte = BitConverter.GetBytes(i3)
        Dim myBinInt4() As Byte = BitConverter.GetBytes(i4)

        Dim ret As Long = 0
        Dim ByteArr(7) As Byte

        myBinInt.CopyTo(ByteArr, 0)
        myBinInt2.CopyTo(ByteArr, 2)
        myBinInt3.CopyTo(ByteArr, 4)
        myBinInt4.CopyTo(ByteArr, 6)

        ret = BitConverter.ToInt64(ByteArr, 0)
        Return ret
    End Function

    ''' <summary>
    ''' Reads the two words as an IEEE Single, i1 low; the fallback after an exception returns 0.
    ''' </summary>
    Public Function Int16ToSingle(ByVal i1 As Short, ByVal i2 As Short) As Single

        Dim d As Double
        Try
            Dim myBinInt() As Byte
            Dim myBinInt2() As Byte
            Dim ByteArr(3) As Byte
            Dim r As Single

            myBinInt = BitConverter.GetBytes(i1)
            myBinInt2 = BitConverter.GetBytes(i2)
            myBinInt.CopyTo(ByteArr, 0)
            myBinInt2.CopyTo(ByteArr, 2)

            r = BitConverter.ToSingle(ByteArr, 0)
            Dim i3 As Integer
            i3 = i1
            i3 = i2

            Return r

        Catch ex As Exception
        End Try

        Return Convert.ToSingle(d)
    End Function

    ''' <summary>
    ''' Parses a number to Decimal and accepts either "." or "," as decimal separator by changing
    ''' the first one found into the system's separator. Texts containing ":", "/" or "\" give 0.
    ''' When parsing fails it tries CDec on the original text and then returns 0.
    ''' </summary>
    Public Function ConvertString2Decimal(ByVal Instring As String) As Decimal
        Dim myByTyp As Integer = 1
        If Instring.Length = 0 Then
            Return 0
        End If
        If Instring = "0" Then
            Return 0
        End If

        If Instring = "1" Then
            Return 1
        End If

        myByTyp = 2
        ' A single character other than "0" and "1" goes straight to CDbl, so a non-digit raises
        ' an error to the caller.
        If (Instring.Length = 1) Then               ' Ziffer
            Return CDbl(Instring)
        End If

        Dim xstr As String = Instring
        Try
            myByTyp = 5
            ' Only the first separator that differs from strNumberSep is changed; a separator that
            ' already matches is left alone and the scan goes on.
            For T = 1 To Instring.Length
                Select Case Mid(Instring, T, 1)
                    Case ":", "/", "\"
                        Return 0
                    Case "."
                        If strNumberSep = "," Then
                            ' "." austauschen durch Systemseparator wenn nötig
                            Mid(Instring, T, 1) = ","
                            Exit For
                        End If
                    Case ","
                        If strNumberSep = "." Then
                            ' "," austauschen durch Systemseparator wenn nötig
                            Mid(Instring, T, 1) = "."
                            Exit For
                        End If
                End Select
            Next


            Dim D1 As Decimal
            ' Example: with strNumberSep "," the text "12.5" becomes "12,5" before parsing.
            D1 = Convert.ToDecimal(Decimal.Parse(Instring))
            Return D1
        Catch ex As Exception
            ' The fallback uses the original text, before any separator was changed.
            Try
                Return CDec(xstr)
            Catch ex2 As Exception
                Return Decimal.Zero
            End Try
        End Try
    End Function
    ''' <summary>
    ''' Parses a number to Double by the same rules as ConvertString2Decimal, including 0 for texts
    ''' with ":", "/" or "\" and a CDbl fallback on the original text that returns 0 when it fails
    ''' too.
    ''' </summary>
    Public Function ConvertString2Double(ByVal Instring As String) As Double

        Dim myByTyp As Integer = 1
        If Instring.Length = 0 Then
            Return 0
        End If
        If Instring = "0" Then
            Return 0
        End If

        If Instring = "1" Then
            Return 1
        End If

        myByTyp = 2
        If (Instring.Length = 1) Then               ' Ziffer
            Return Instring
        End If

        Dim xstr As String = Instring
        Try
            myByTyp = 5
            For T = 1 To Instring.Length
                Select Case Mid(Instring, T, 1)
                    Case ":", "/", "\"
                        Return 0
                    Case "."
                        If strNumberSep = "," Then
                            ' "." austauschen durch Systemseparator wenn nötig
                            Mid(Instring, T, 1) = ","
                            Exit For
                        End If
                    Case ","
                        If strNumberSep = "." Then
                            ' "," austauschen durch Systemseparator wenn nötig
                            Mid(Instring, T, 1) = "."
                            Exit For
                        End If
                End Select
            Next


            Dim D1 As Decimal
            ' The value passes through Decimal, so results beyond Decimal's range of about 7.9E28
            ' raise an error and go to the CDbl fallback.
            D1 = Convert.ToDecimal(Double.Parse(Instring))
            Return Decimal.ToDouble(D1)
        Catch ex As Exception
            Try
                Return CDbl(xstr)
            Catch ex2 As Exception
                Return 0
            End Try
        End Try
    End Function

    ''' <summary>
    ''' Decodes a 32-bit fixed point float: the top byte is a signed exponent and the lower 24 bits
    ''' are a signed two's complement mantissa, and the value is mantissa times 2 to the power of
    ''' exponent minus 23.
    ''' </summary>
    Public Sub S5_FestpInGleitp(ByVal loFestpDW As Long, ByRef siGleitp As Single)
        Try
            Dim myTermp32 As String
            myTermp32 = Right("00000000" + Hex(loFestpDW), 8)

            ' Both parts come from the eight-digit hex text of the input; a set top bit marks a
            ' negative part, which is turned into its negative value.
            Dim myTemp8 As Integer = CInt("&H" + Left(myTermp32, 2))
            Dim myTemp24 As Integer = CInt("&H" + Right(myTermp32, 6))
            If (myTemp8 And &H80) <> 0 Then
                myTemp8 = -1 - (myTemp8 Xor &HFF)
            End If
            If (myTemp24 And &H800000) <> 0 Then
                myTemp24 = -1 - (myTemp24 Xor &HFFFFFF)
            End If
            ' Example: hex 01400000 has exponent 1 and mantissa 4194304, so 4194304 times 2 to the
            ' power -22 gives 1.0.
            siGleitp = myTemp24 * (2 ^ (myTemp8 - 23))
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Encodes a single into the fixed point layout that S5_FestpInGleitp decodes; here myMantisse
    ''' holds the exponent byte and myExponent the 24-bit mantissa. Zero gives 0.
    ''' </summary>
    Public Sub S5_GleitpInFestp(ByVal siGleitp As Single, ByRef loFestpDW As Integer)
        Try
            Dim myMantisse As Integer
            Dim myExponent As Double
            If siGleitp = 0 Then
                myMantisse = 0
                myExponent = 0
            Else
                Dim myVar As Double
                myVar = Math.Log(Math.Abs(siGleitp)) / Math.Log(2)
                ' The exponent is the binary logarithm moved toward zero plus one, so 1.0 gives 1
                ' and 0.5 gives 0.
                myMantisse = 1 + Fix(Math.Sign(myVar) * (Math.Abs(myVar) + 0.00000001))
                myExponent = Int(0.5 + siGleitp * 2 ^ (23 - myMantisse))
                If (myExponent < 0) Then
                    myExponent = ((-myExponent) - 1) Xor &HFFFFFF
                End If
                If (myMantisse < 0) Then
                    myMantisse = ((-myMantisse) - 1) Xor &HFF
                End If
            End If
            ' Example: 1.0 gives exponent 1 and mantissa 4194304 (hex 400000), which join to hex
            ' 1400000, the value decoded above as 1.0.
            loFestpDW = Val("&H" + Hex(myMantisse) + Right("000000" + Hex(myExponent), 6))
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Decodes IEEE single bits held in an Integer into a Single; 0 gives 0 and results are capped
    ''' at FltMax. The ByRef input loses its sign bit while decoding.
    ''' </summary>
    Public Sub IEEE_FestpInGleitp(ByRef loFestpDW As Integer, ByRef siGleitp As Single)
        Const FltMax = 3.402823E+38
        Dim dExp As Double, iSign As Short, iExp As Short, lMant As Integer

        On Error Resume Next

        If loFestpDW = 0 Then
            siGleitp = 0
        Else
            iSign = Math.Sign(loFestpDW)
            ' The sign is taken from the Integer's sign first, and the sign bit is then masked
            ' away.
            loFestpDW = loFestpDW And &H7FFFFFFF
            iExp = (loFestpDW \ &H800000 And &HFF) - &H7F - 23
            lMant = ((loFestpDW Or &H800000) And &HFFFFFF)
            ' Example: hex 3F800000 has exponent field 127, so iExp is -23, and mantissa hex
            ' 800000 times 2 to the power -23 gives 1.0.
            dExp = lMant * (2 ^ iExp)
            If dExp > FltMax Then dExp = FltMax
            siGleitp = iSign * dExp
        End If
    End Sub
    ''' <summary>
    ''' Encodes a Single into IEEE single bits held in an Integer; the ByRef input becomes its
    ''' absolute value on the way.
    ''' </summary>
    Public Sub IEEE_GleitpInFestp(ByRef siGleitp As Single, ByRef loFestpDW As Integer)
        Dim iSign As Short, lMant As Integer, iExp As Short, dMant As Double

        On Error Resume Next

        If siGleitp = 0 Then
            loFestpDW = 0
        Else

            iSign = IIf(siGleitp < 0, 1, 0)
            siGleitp = Math.Abs(siGleitp)
            dMant = siGleitp
            iExp = 0
            ' Normalises by halving or doubling until the mantissa lies in 1..2, counting the
            ' steps in iExp.
            If siGleitp < 1 Then
                Do
                    iExp = iExp - 1
                    dMant = dMant * 2
                Loop Until dMant >= 1
            ElseIf siGleitp >= 2 Then
                Do
                    iExp = iExp + 1
                    dMant = dMant / 2
                Loop Until dMant < 2
            End If
            ' Keeps the 23 fraction bits; the leading 1 is implicit and dropped.
            lMant = Int(siGleitp * 2 ^ (23 - iExp)) And &H7FFFFF
            ' Example: 1.0 gives exponent 0, fraction 0 and so 127 times hex 800000, which is hex
            ' 3F800000.
            loFestpDW = "&H" & Hex((&H80000000 * iSign) + (&H800000 * (iExp + 127)) + lMant)
        End If
    End Sub

    ''' <summary>
    ''' Parses with the invariant culture, so only "." is a decimal separator; failure sets sng to
    ''' -1 and returns False.
    ''' </summary>
    Public Function SingleTryParse(ByVal strVal As String, ByRef sng As Single) As Boolean
        ' Special TryParse which makes trouble when a colon (m:ss) exists in the string. Then
        ' the m:ss string will be interpreted as a date! (m:ss -> 01.01.1901 00:00:0m.ss)
        ' That causes errors when the single value is passed to a formula.

        Try

            If InStr(1, strVal, ":") > 0 Then
                sng = -1.0!
                Return False
            Else
                sng = Single.Parse(strVal, System.Globalization.CultureInfo.InvariantCulture.NumberFormat)
            End If
            Return True

        Catch ex As Exception
            sng = -1.0!
            Return False

        End Try

    End Function

    ''' <summary>
    ''' Parses a Double whether the text uses "." or "," as decimal separator, by probing the
    ''' current culture with CDbl; failure sets dbl to -1 and returns False, and an empty text
    ''' returns False without changing dbl.
    ''' </summary>
    Public Function DoubleTryParse(ByVal strVal As String, ByRef dbl As Double) As Boolean

        Try

            If strVal.Length < 1 Then Return False

            ' Example: where CDbl("3,14") gives 3.14, "1.5" is rewritten to "1,5" before
            ' conversion; texts without separators are parsed with the invariant culture.
            If InStr(1, strVal, ".") > 0 OrElse InStr(1, strVal, ",") > 0 Then
                Dim x As Double = 3.14
                If CDbl("3.14") = x Then
                    strVal = strVal.Replace(",", ".")
                ElseIf CDbl("3,14") = x Then
                    strVal = strVal.Replace(".", ",")
                End If
                dbl = CDbl(strVal)
            Else
                dbl = Double.Parse(strVal, System.Globalization.CultureInfo.InvariantCulture.NumberFormat)
            End If
            Return True

        Catch ex As Exception
            dbl = -1.0!
            Return False

        End Try

    End Function


    ''' <summary>
    ''' Parses with the current culture; failure sets int to -1 and returns False.
    ''' </summary>
    Public Function IntegerTryParse(ByVal strVal As String, ByRef int As Integer) As Boolean

        Try

            int = Integer.Parse(strVal)
            Return True

        Catch ex As Exception
            int = -1
            Return False

        End Try

    End Function

    ''' <summary>
    ''' Formats a number as day and month with a dot after the first two digits: 312 becomes
    ''' "03.12"; negative values give "--.--", and numbers with five or more digits keep all of
    ''' them, so 12345 gives "12.345".
    ''' </summary>
    Public Function FormatiereDatumWert(ByVal PVWert As Integer) As String
        Try
            If PVWert < 0 Then Return "--.--"
            Dim tmpStr As String = PVWert.ToString("D4")
            tmpStr = tmpStr.Insert(2, ".")
            Return tmpStr

        Catch ex As Exception
            Return "--.--"
        End Try
    End Function

    ''' <summary>
    ''' Splits the value by Teilung into two-digit hours and minutes: 1230 with Teilung 100 gives
    ''' "12:30" and 90 with Teilung 60 gives "01:30". Negative values give "--:--" only for Teilung
    ''' 100, and Teilung 0 gives "--:--" through the catch.
    ''' </summary>
    Public Function FormatiereZeitWert(ByVal PVWert As Integer, ByVal Teilung As Integer) As String
        Try
            If (Teilung = 100 AndAlso PVWert < 0) Then Return "--:--"
            ' Integer division and Mod both keep the sign, so -90 with Teilung 60 gives hours -1
            ' and minutes -30, shown as "-01:30" once the minutes are made positive.
            Dim h As Short = PVWert \ Teilung
            Dim min As Short = PVWert Mod Teilung
            Dim tmpStr As String = h.ToString("D2")
            tmpStr += ":"
            If min < 0 Then min = CShort(min * -1)
            tmpStr += min.ToString("D2")
            Return tmpStr
        Catch ex As Exception
            Return "--:--"
        End Try

    End Function

    ''' <summary>
    ''' Counts the characters after the first "." or "," in the value's default string form, so
    ''' 3.125 gives 3 and whole numbers give 0.
    ''' </summary>
    Public Function GetNachkommastellen(ByVal V As Double) As Integer
        Dim tmpStr As String = V.ToString
        If InStr(1, tmpStr, ".") > 0 Then
            tmpStr = Right(tmpStr, tmpStr.Length - InStr(1, tmpStr, "."))
            Return tmpStr.Length
        ElseIf InStr(1, tmpStr, ",") > 0 Then
            tmpStr = Right(tmpStr, tmpStr.Length - InStr(1, tmpStr, ","))
            Return tmpStr.Length
        Else
            Return 0
        End If
    End Function


    ''' <summary>
    ''' Breaks text into rows of at most lRowWidth characters by inserting the trimmed sSplitChar,
    ''' breaking at spaces or after ".", "?", "!", "," and, when bMinChar is set, "-". When a row
    ''' contains none of these characters, wrapping stops and the rest is appended unbroken.
    ''' </summary>
    Public Function WordWrapped_String(ByVal sText As String, ByVal lRowWidth As Integer, ByVal sSplitChar As String, ByVal bMinChar As Boolean) As String
        Dim sFinText As String = ""
        Try
            Dim lCntr As Integer
            Dim sChar As String
            Dim sTmpText As String
            Dim bContinue As Boolean
            sText = Trim(sText)
            If lRowWidth < 0 Then Return sText
            If Len(sText) < 1 Then Return sText
            If Len(sText) > lRowWidth Then
                sTmpText = sText
                lCntr = lRowWidth
                ' Example: "hello world foo" with width 8 and "|" breaks at the spaces and gives
                ' "hello|world|foo".
                While Len(sTmpText) > lRowWidth And Not bContinue
                    If lCntr > 0 Then
                        sChar = Trim(Mid(sTmpText, lCntr, 1))
                        ' The character at the break position stays at the end of the row, so a
                        ' "," is kept before the split character.
                        If sChar = "" Or sChar = "." Or sChar = "?" Or sChar = "!" Or sChar = "," Or (bMinChar And sChar = "-") Then
                            sFinText = sFinText & Trim(Left(sTmpText, lCntr)) & Trim(sSplitChar)
                            sTmpText = Trim(Right(sTmpText, Len(sTmpText) - lCntr))
                            lCntr = lRowWidth
                        Else
                            lCntr = lCntr - 1
                        End If
                    Else
                        ' No break character within the row: bContinue ends the loop and the
                        ' remaining text is appended as one piece.
                        If Len(sTmpText) > 0 Then
                            bContinue = True
                        End If
                    End If
                End While
                sFinText = sFinText & Trim(sTmpText)
            Else
                sFinText = sText
            End If
        Catch ex As Exception
        End Try
        ' A split character left at the very end is removed.
        If Right(sFinText, 1) = sSplitChar Then sFinText = Left(sFinText, sFinText.Length - 1)
        Return sFinText
    End Function

    ''' <summary>
    ''' The icon resource is "CALROZO.CALLARO.ico", the default namespace plus the file name. If it is
    ''' missing, the form keeps its icon.
    ''' </summary>
    Public Sub SetIcon(frm As Form)
        Dim iconStream As Stream = Nothing
        Try
            Dim assemblyName = "CALROZO."
            iconStream = System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream(assemblyName & "CALLARO.ico")
            If Not iconStream Is Nothing Then frm.Icon = New Icon(iconStream)

        Catch ex As Exception
            Dim errText As String = ex.ToString()
        Finally
            ' The stream is closed in every case once the icon has been built from it.
            If Not iconStream Is Nothing Then
                iconStream.Close()
                iconStream = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Reads a delimited text file into a two-dimensional string array of rows by columns. The
    ''' column count comes from the first row, so extra fields in later rows are dropped and missing
    ''' ones stay Nothing. Quotes are not interpreted, so a quoted separator still splits a field. A
    ''' missing file or any error returns Nothing.
    ''' </summary>
    Public Function ReadCSV(ByVal Filename As String, Optional ByVal sTrenner As String = ";", Optional encoder As Integer = TextEncoder.Old) As String(,)
        Try
            If Not IO.File.Exists(Filename) Then Return Nothing
            Dim CSVReader As System.IO.StreamReader


            ' Old chooses between Unicode and the default code page with IsUniCode; the other
            ' values select a fixed encoding.
            Select Case encoder
                Case TextEncoder.Old
                    If IsUniCode(Filename) Then
                        CSVReader = New StreamReader(Filename, Encoding.Unicode)
                    Else
                        CSVReader = New StreamReader(Filename, Encoding.Default)
                    End If

                Case TextEncoder.Standard
                    CSVReader = New StreamReader(Filename, Encoding.Default)

                Case TextEncoder.ASCII
                    CSVReader = New StreamReader(Filename, Encoding.ASCII)

                Case TextEncoder.Unicode
                    CSVReader = New StreamReader(Filename, Encoding.Unicode)

                Case TextEncoder.UTF8
                    CSVReader = New StreamReader(Filename, Encoding.UTF8)

                Case TextEncoder.UTF7
                    CSVReader = New StreamReader(Filename, Encoding.UTF7)

                Case TextEncoder.UTF32
                    CSVReader = New StreamReader(Filename, Encoding.Unicode)

                Case TextEncoder.BigEndianUnicode
                    CSVReader = New StreamReader(Filename, Encoding.BigEndianUnicode)

                Case Else
                    CSVReader = New StreamReader(Filename, Encoding.Unicode)
            End Select

            Dim Zeile As String = " "
            Dim sb As New StringBuilder
            While Not CSVReader.EndOfStream
                Zeile = CSVReader.ReadLine
                sb.Append(Zeile)
                If Not CSVReader.EndOfStream Then sb.Append(vbCrLf)
            End While
            CSVReader.Close()

            Dim csvAll As String
            csvAll = sb.ToString

            ' ReadLine removed every kind of line ending and the lines were joined again with
            ' CRLF, so files with LF-only line ends split into rows correctly too.
            Dim csvRows() As String = Split(csvAll, vbCrLf)
            Dim csvCols() As String = Split(csvRows(0), sTrenner)

            ' An empty file still gives a one-by-one array holding an empty string.
            Dim F(csvRows.Length - 1, csvCols.Length - 1) As String
            'CSVRows und Columns bestimmen

            For i As Integer = 0 To csvRows.Length - 1
                Try
                    Dim thisline() As String = Split(csvRows(i), sTrenner)

                    ' A failing row is skipped and the rows after it are still read.
                    For T = 0 To thisline.Length - 1
                        If T < csvCols.Length Then
                            F(i, T) = thisline(T)
                        End If
                    Next
                Catch ex As Exception
                    Dim str As String
                    str = i.ToString + ex.ToString
                    str = str
                End Try

            Next

            Return F

        Catch ex As Exception
            Return Nothing

        End Try

    End Function

    ''' <summary>
    ''' Writes a two-dimensional string array as delimited text in the chosen encoding and returns
    ''' the number of bytes written, or 0 on any error. Append mode adds the bytes to the end of an
    ''' existing file without inserting a line break first.
    ''' </summary>
    Public Function WriteCSV(Filename As String, F(,) As String, Optional ByVal sTrenner As String = ";", Optional ByVal Encoder As Integer = TextEncoder.Old, Optional append As Integer = 0) As Integer
        Try
            Dim CSVStream As FileStream
            Dim csvAll As String = ""
            Dim sb As New StringBuilder
            Dim bytes As Integer
            Dim x As Integer = F.GetUpperBound(0)
            Dim Y As Integer = F.GetUpperBound(1)

            For Zeile = 0 To x
                For col As Integer = 0 To Y

                    ' Separators inside a cell are replaced by a space, so "a;b" is written as "a
                    ' b"; Nothing and empty cells leave an empty field.
                    If (Not F(Zeile, col) Is Nothing) AndAlso F(Zeile, col).Length > 0 Then
                        sb.Append(F(Zeile, col).Replace(sTrenner, " "))
                    Else

                    End If
                    If col < Y Then
                        sb.Append(sTrenner)
                    End If
                Next
                If Zeile < x Then
                    sb.Append(vbCrLf)
                End If
            Next

            csvAll = sb.ToString

            Dim myBuf() As Byte
            ' GetBytes writes no byte order mark for any encoding, and Old writes Unicode.
            Select Case Encoder
                Case TextEncoder.Old
                    myBuf = System.Text.Encoding.Unicode.GetBytes(csvAll)

                Case TextEncoder.Standard
                    myBuf = System.Text.Encoding.Default.GetBytes(csvAll)

                Case TextEncoder.ASCII
                    myBuf = System.Text.Encoding.ASCII.GetBytes(csvAll)

                Case TextEncoder.Unicode
                    myBuf = System.Text.Encoding.Unicode.GetBytes(csvAll)

                Case TextEncoder.UTF8
                    myBuf = System.Text.Encoding.UTF8.GetBytes(csvAll)

                Case TextEncoder.UTF7
                    myBuf = System.Text.Encoding.UTF7.GetBytes(csvAll)

                Case TextEncoder.UTF32
                    myBuf = System.Text.Encoding.Unicode.GetBytes(csvAll)

                Case TextEncoder.BigEndianUnicode
                    myBuf = System.Text.Encoding.BigEndianUnicode.GetBytes(csvAll)

                Case Else
                    myBuf = System.Text.Encoding.Unicode.GetBytes(csvAll)
            End Select
            ' append 0 replaces the file; any other value appends.
            If append = 0 Then
                CSVStream = New FileStream(Filename, FileMode.Create, FileAccess.Write)
            Else
                CSVStream = New FileStream(Filename, FileMode.Append, FileAccess.Write)
            End If

            CSVStream.Write(myBuf, 0, myBuf.Length)
            bytes = myBuf.Length
            CSVStream.Flush()
            CSVStream.Close()
            myBuf = Nothing
            sb = Nothing
            Return bytes
        Catch ex As Exception
            Return 0
        End Try

    End Function

    'Array Saver
    Public Sub WriteArrayRemanentComplete(Gr As Integer, PV As Integer)

        ' Only projects with remanent storage keep array copies on disk.
        If Projekt.Remanent = False Then Exit Sub

        Dim remanentFile As String
        ' One file per array in the project folder, named after group and register, for example
        ' Vdf_Sav_003012.BIN.
        remanentFile = m_ProjectFolder + "Vdf_Sav_" + Format(Gr, "000") + Format(PV, "000") + ".BIN"

        If IO.File.Exists(remanentFile) Then
            IO.File.Delete(remanentFile)
        End If
        Dim remStream As FileStream = Nothing
        Try
            remStream = New FileStream(remanentFile, FileMode.Create, FileAccess.Write)

            Dim key As String = Format(Gr, "000") + Format(PV, "000")
            Dim myItem As ht_ARRAY_Content_Structure
            ' Writes the whole Short array from ht_ARRAY, two little-endian bytes per element; any
            ' error is swallowed and may leave an empty or partial file.
            myItem = CType(ht_ARRAY.Item(key), ht_ARRAY_Content_Structure)
            Dim bytes() As Byte
            ReDim bytes(myItem.INT_ARRAY.Length * 2 - 1)
            Dim z As Integer = 0
            For T = 0 To myItem.INT_ARRAY.Length - 1
                Dim B(1) As Byte
                B = BitConverter.GetBytes(myItem.INT_ARRAY(T))
                bytes(z) = B(0)
                z += 1
                bytes(z) = B(1)
                z += 1
            Next

            remStream.Write(bytes, 0, bytes.Length)

        Catch ex As Exception
        Finally
            If remStream IsNot Nothing Then remStream.Close()
            remStream = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Updates one array element in the remanent file; when the file does not exist yet it is first
    ''' written in full by WriteArrayRemanentComplete. Errors are swallowed.
    ''' </summary>
    Public Sub WriteArrayRemanent(Gr As Integer, PV As Integer, Offset As Integer, Value As Integer)
        Try
            If Projekt.Remanent = False Then Exit Sub

            Dim remanentFile As String
            remanentFile = m_ProjectFolder + "Vdf_Sav_" + Format(Gr, "000") + Format(PV, "000") + ".BIN"

            If Not IO.File.Exists(remanentFile) Then
                WriteArrayRemanentComplete(Gr, PV)
            End If
            If IO.File.Exists(remanentFile) Then
                Dim remStream As FileStream = Nothing
                Try
                    remStream = New FileStream(remanentFile, FileMode.Open, FileAccess.ReadWrite, FileShare.ReadWrite)
                    ' Element n lives at byte 2 * n, so element 5 is written to bytes 10 and 11.
                    Dim fileOffset As Integer = Offset * 2
                    Dim bytes() As Byte
                    ReDim bytes(1)
                    Dim tmp As Short = Value
                    bytes = BitConverter.GetBytes(tmp)
                    remStream.Seek(fileOffset, SeekOrigin.Begin)
                    remStream.Write(bytes, 0, 2)

                Catch ex As Exception
                Finally
                    If remStream IsNot Nothing Then remStream.Close()
                    remStream = Nothing
                End Try
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Returns the Short array element at Offset from ht_ARRAY, or 0 when the key is missing or
    ''' Offset is out of range.
    ''' </summary>
    Public Function ReadArrayItem(Gr As Integer, PV As Integer, Offset As Integer) As Integer
        Dim key As String = Format(Gr, "000") + Format(PV, "000")
        If ht_ARRAY.ContainsKey(key) Then
            Dim myItem As ht_ARRAY_Content_Structure = Nothing
            myItem = CType(ht_ARRAY.Item(key), ht_ARRAY_Content_Structure)
            If Offset >= 0 And Offset < myItem.INT_ARRAY.Length Then
                Return myItem.INT_ARRAY(Offset)
            Else
                Return 0
            End If
        Else
            Return 0
        End If
    End Function

    'Webconnections
    ' 9.0.5
    ' m; x; y; bit
    Public Function GetPV_Address(sPV As String) As PVADR

        ' Needs at least three parts: "3/12/0" sets group, register and offset, and a fourth part
        ' sets BitAnzahl; fewer parts return a zeroed address, and non-numeric parts raise a
        ' conversion error to the caller.
        Dim parameter() As String = Split(sPV, "/")
        GetPV_Address = Nothing
        If Not parameter Is Nothing AndAlso parameter.Length > 2 Then
            GetPV_Address.GR = CInt(parameter(0))
            GetPV_Address.PV = CInt(parameter(1))
            GetPV_Address.Offset = CInt(parameter(2))
            If parameter.Length > 3 Then GetPV_Address.BitAnzahl = CInt(parameter(3))
        End If

    End Function

    ''' <summary>
    ''' Encodes with the system default code page, so FromBase64 must be used on the same code page
    ''' to get the text back.
    ''' </summary>
    Public Function ToBase64(sText As String) As String
        Dim myText() As Byte = System.Text.Encoding.Default.GetBytes(sText)
        Return Convert.ToBase64String(myText)
    End Function

    ''' <summary>
    ''' Decodes with the system default code page, the reverse of ToBase64.
    ''' </summary>
    Public Function FromBase64(sText As String) As String
        Dim myText() As Byte = Convert.FromBase64String(sText)
        Return System.Text.Encoding.Default.GetString(myText, 0, myText.Length)
    End Function

    ''' <summary>
    ''' Splits a window message parameter into two signed 16-bit coordinates: the low word is x and
    ''' the next word is y, so hex 00140010 gives (16, 20) and negative coordinates keep their sign.
    ''' </summary>
    Public Function LParamToPoint(ByVal lParam As System.IntPtr) As Point
        Dim myLong As Long
        Dim myByte() As Byte
        Dim myInt16 As Integer
        Dim myInt162 As Integer

        myLong = lParam.ToInt64
        ReDim myByte(7)
        myByte = BitConverter.GetBytes(myLong)

        myInt16 = BitConverter.ToInt16(myByte, 0)
        myInt162 = BitConverter.ToInt16(myByte, 2)

        Dim myPS As New System.Drawing.Point(myInt16, myInt162)

        Return myPS

    End Function

    ''' <summary>
    ''' Arithmetic shift keeps the sign, so hex FFFF0000 gives -1.
    ''' </summary>
    Public Function HIWORD(value As Integer) As Short
        Dim I As Integer = value >> 16
        If I > Short.MaxValue Then I = Short.MaxValue
        If I < Short.MinValue Then I = Short.MinValue
        Return I
    End Function

    ''' <summary>
    ''' Keeps the low two bytes as a signed value, so 65535 gives -1.
    ''' </summary>
    Public Function LOWORD(value As Int64) As Short
        Dim myByte(7) As Byte
        myByte = BitConverter.GetBytes(value)
        Dim myInt16 As Integer = BitConverter.ToInt16(myByte, 0)
        Return myInt16
    End Function

    ' 13.20.0 RLE Complilation for bytes
    Public Function RLEEncode(ByRef Bytes() As Byte) As Byte()
        'Erstes Byte
        Dim vorher As Byte = Bytes(0)
        ' Encodes runs as pairs of extra count and value: a count of n means n + 1 equal bytes, so
        ' {7, 7, 7, 9} becomes {2, 7, 0, 9}. The input must hold at least one byte, because the
        ' first element is read before the loop.
        Dim counter As Byte = 0
        Dim encoded As New Queue(Of Byte)

        'Alle Folgenden
        For i = 1 To Bytes.Length - 1
            ' A count stops at 255, so longer runs are split: 300 sevens become {255, 7, 43, 7}.
            If Bytes(i) = vorher And counter < 255 Then
                counter += CByte(1)
            Else
                encoded.Enqueue(counter)
                encoded.Enqueue(vorher)
                vorher = Bytes(i)
                counter = 0
            End If
        Next
        'Letzter Eintrag
        encoded.Enqueue(counter)
        ' The run still open at the end of the loop is written here.
        encoded.Enqueue(vorher)

        Return encoded.ToArray
    End Function

    ''' <summary>
    ''' Expands each pair of count and value into count + 1 copies of the value; the input must have
    ''' an even length.
    ''' </summary>
    Public Function RLEDecode(ByRef Bytes() As Byte) As Byte()
        Dim decoded As New Queue(Of Byte)
        For i = 0 To Bytes.Length - 1 Step 2
            ' Example: {2, 7, 0, 9} gives {7, 7, 7, 9}.
            For y = 0 To Bytes(i)
                decoded.Enqueue(Bytes(i + 1))
            Next
        Next
        Return decoded.ToArray

    End Function

    ''' <summary>
    ''' Same pair encoding as RLEEncode for Short arrays, with runs of up to 32768 equal values; any
    ''' exception, such as an empty input, makes it return Nothing.
    ''' </summary>
    Public Function RLEEncode_INT16(ByRef Bytes() As Short) As Short()
        Dim encoded As New Queue(Of Short)
        Try
            'Erstes Element
            Dim vorher As Short = Bytes(0)
            Dim counter As Short = 0
            Dim maxVal As Integer = Short.MaxValue
            'Alle Folgenden
            For i = 1 To Bytes.Length - 1
                ' The count limit is Short.MaxValue, so the count itself never overflows.
                If Bytes(i) = vorher And counter < maxVal Then
                    counter += CShort(1)
                Else
                    encoded.Enqueue(counter)
                    encoded.Enqueue(vorher)
                    vorher = Bytes(i)
                    counter = 0
                End If
            Next
            'Letzter Eintrag
            encoded.Enqueue(counter)
            encoded.Enqueue(vorher)
            Return encoded.ToArray
        Catch ex As Exception

        Finally
            encoded = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Expands pairs of count and value into count + 1 copies each; any exception, such as an odd
    ''' length, makes it return Nothing.
    ''' </summary>
    Public Function RLEDecode_INT16(ByRef Bytes() As Short) As Short()
        Dim decoded As New Queue(Of Short)
        Try
            For i = 0 To Bytes.Length - 1 Step 2
                For y = 0 To Bytes(i)
                    decoded.Enqueue(Bytes(i + 1))
                Next
            Next
            Return decoded.ToArray
        Catch ex As Exception

        Finally
            decoded = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Plain data holder for one screen field's properties; it has no behaviour. The array sizes in
    ''' the declarations are upper bounds, so Farbwahl holds 17 entries, Schrift and TextHöhe 4,
    ''' TextPara 7 and TextVote 9.
    ''' </summary>
    Public Class CControl
        Public FeldNum As Short
        Public LayerNR As Byte
        Public Effect As Byte
        Public Rounded As Byte
        Public FeldNam As String
        Public Feldtyp As Short
        Public Position1 As Short
        Public Position2 As Short
        Public Position3 As Short
        Public Position4 As Short
        Public PVADResse As PVADR
        Public Adresse1 As Byte
        Public Adresse2 As Byte
        Public Adresse3 As Byte
        Public Adresse4 As Short
        Public Formel As String
        Public Nachkomma As Byte
        Public MinAdr1 As Byte
        Public MinAdr2 As Byte
        Public MinAdr3 As Byte
        Public MinAdr4 As Short
        Public MaxAdr1 As Byte
        Public MaxAdr2 As Byte
        Public MaxAdr3 As Byte
        Public MaxAdr4 As Short
        Public EinFeld As Byte
        Public Passwort As Byte
        Public Winkel As Byte
        Public D3Darst As Byte
        Public MinGrenz1 As Byte
        Public MinGrenz2 As Byte
        Public MinGrenz3 As Byte
        Public MinGrenz4 As Short
        Public MaxGrenz1 As Byte
        Public MaxGrenz2 As Byte
        Public MaxGrenz3 As Byte
        Public MaxGrenz4 As Short
        Public Status1 As Byte
        Public Status2 As Byte
        Public Status3 As Byte
        Public Status4 As Short
        Public FüNull As Byte
        Public Offset As Integer
        Public Aufruf As String
        Public Hotkey As String
        Public Farbwahl(16) As Integer
        Public Schrift(3) As String
        Public TextHöhe(3) As Byte
        Public TextPara(6) As Byte
        Public TextVote(8) As Short
        Public FieldFontEx() As StructFieldFontEx
        Public Visible As Boolean
        Public BildOffset_GR As Integer
        Public BildOffset_PV As Integer
        Public BildOffset_Array As Integer
        Public ContainerNR As Integer
        Public HauptArrayIndex As Integer
        Public StatusArrayIndex As Integer
        Public MinArrayIndex As Integer
        Public MaxArrayIndex As Integer
        Public MinGWArrayIndex As Integer
        Public MaxGWArrayIndex As Integer
        Public FieldGroupableBlocked As Byte
    End Class

End Module
