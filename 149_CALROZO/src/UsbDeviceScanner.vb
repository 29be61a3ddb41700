Imports System.Text
Imports System.IO
Imports System.Runtime.InteropServices


''' <summary>
''' This class finds the disk behind a drive letter through SetupAPI and reads its instance ID. It
''' also holds helpers that query USB hubs by port.
''' </summary>
Public Class UsbDeviceScanner

    ''' <summary>
    ''' GetDevicePathForDrive : gibt die eindeutige Seriennummer des USB Sticks zurück.
    ''' </summary>
    ''' <param name="DriveLetter">Laufwerksbuchstabe des auszuwertendendan USB Sticks</param>
    ''' <returns>Seriennummer des USB Sticks</returns>
    Public Function GetDevicePathForDrive(ByVal DriveLetter As String) As String
        Dim HubDevicePath As String = ""
        Dim InstanceID As String = ""
        ' get the hub's device path and instance id
        FindDiskDevice(DriveLetter, HubDevicePath, InstanceID)
        ' InstanceID stays empty when no disk matched, because FindDiskDevice only assigns it on a
        ' match.
        If InstanceID.Length > 0 Then
            ' This InstanceID contains the serial number, but with some extra info tacked onto it.
            ' We just want the serial number part, which is between the second and third ampersands.
            Dim AmpCount As Integer
            Dim NewStartPos As Integer
            Dim Results As String
            ' NewStartPos starts at 0, so the first search begins at character 1 and the second
            ' begins just after the first ampersand.
            For AmpCount = 1 To 2
                NewStartPos = InStr(NewStartPos + 1, InstanceID, "&")
            Next AmpCount
            ' For example, with "X&Y&SER&0" the ampersands sit at 2 and 4, Mid from 5 gives
            ' "SER&0", the next ampersand is at 4, and Left keeps 3 characters, giving "SER".
            Results = Mid(InstanceID, NewStartPos + 1)
            NewStartPos = InStr(Results, "&")
            Return Left(Results, NewStartPos - 1)
        Else
            ' Failure is signalled by this fixed text, not by an empty string, so callers must
            ' compare against it.
            Return "No Disk Found"
        End If
    End Function

    ' Get the drive number attached to the specified device path
    Private Function GetDeviceNumber(ByVal DevicePath As String) As Integer
        Dim Buffer As STORAGE_DEVICE_NUMBER
        Dim hFile As IntPtr
        Dim NewLength As Integer
        Dim RetVal As Boolean
        Dim ReturnedLength As Integer

        ' Open the device to read its properties
        hFile = CreateFile(DevicePath, 0&, FILE_SHARE_READ Or FILE_SHARE_WRITE, IntPtr.Zero, OPEN_EXISTING, 0&, IntPtr.Zero)
        ' A result of -1 means the device could not be opened, and callers treat any negative
        ' value as no match.
        If hFile = INVALID_HANDLE_VALUE Then Return (-1)

        ' Get the drive number for the opened device
        NewLength = Marshal.SizeOf(GetType(STORAGE_DEVICE_NUMBER))
        Dim buf As IntPtr = Marshal.AllocHGlobal(NewLength)
        ' No input is needed here. With an input length of 0, the input pointer is not read.
        RetVal = DeviceIoControl(hFile, IOCTL_STORAGE_GET_DEVICE_NUMBER, _
                            (-1), 0&, buf, NewLength, _
                            ReturnedLength, 0&)
        Buffer = Marshal.PtrToStructure(buf, Buffer.GetType)
        Marshal.FreeHGlobal(buf)
        ' Close the handle to the device
        CloseHandle(hFile)

        ' A failed IOCTL also gives -1, after the handle and buffer have already been released.
        If Not RetVal Then Return (-1) ' indicates Error
        Return Buffer.DeviceNumber
    End Function

    ' ========================================================================================
    ' Retrieve the hub's device path and instance id that contains the disk with the given
    ' drive letter (e.g. "E").
    ' Returns True if successful, False if not.
    ' ========================================================================================
    Private Function FindDiskDevice(ByVal DriveLetter As String, _
                            ByRef HubDevicePath As String, _
                            ByRef InstanceID As String) As Boolean
        Dim DeviceInfoSet As IntPtr
        Dim DevIfaceDetailData As SP_DEVICE_INTERFACE_DETAIL_DATA
        Dim DevIfaceData As SP_DEVICE_INTERFACE_DATA
        Dim InterfaceClassGuid As Guid
        Dim DevInfoData As SP_DEVINFO_DATA
        Dim Found As Boolean
        Dim MemberIndex As Long
        Dim CbSize As Integer
        Dim DriveNum As Integer
        Dim StringBuilder2 As StringBuilder

        DevIfaceDetailData = New SP_DEVICE_INTERFACE_DETAIL_DATA

        InterfaceClassGuid = GUID_DEVINTERFACE_DISK

        ' Get the drive number associated with the specified drive letter
        DriveNum = GetDeviceNumber("\\.\" & DriveLetter & ":")
        ' A negative number means the volume could not be opened or did not answer the IOCTL.
        ' Nothing is enumerated in that case.
        If DriveNum < 0 Then ' Must be a network drive
            Return False
        End If

        ' Get a handle to the set of devices we want.
        DeviceInfoSet = SetupDiGetClassDevs(InterfaceClassGuid, _
                    Nothing, IntPtr.Zero, DIGCF_PRESENT Or DIGCF_DEVICEINTERFACE)

        Found = False
        MemberIndex = 0
        ' The detail header size must be the native one, not the marshalled structure size: 8 on
        ' 64-bit for alignment, and 4 plus one character on 32-bit, so 6 with Unicode. SetupAPI
        ' rejects any other value.
        If IntPtr.Size = 8 Then cbSize = 8 Else cbSize = 4 + Marshal.SystemDefaultCharSize
        DevIfaceDetailData.cbSize = cbSize
        ' cbSize must be set before the first enumeration call, and SetupAPI checks it on every
        ' call.
        DevIfaceData.cbSize = Marshal.SizeOf(GetType(SP_DEVICE_INTERFACE_DATA))

        ' Retrieve and check each device's properties until we find 
        ' the device we are looking for.
        Do While (SetupDiEnumDeviceInterfaces(DeviceInfoSet, _
         IntPtr.Zero, InterfaceClassGuid, MemberIndex, DevIfaceData))

            ' A fresh structure with cbSize set is needed on each pass, because the detail call
            ' fills it for the current interface only.
            DevInfoData = New SP_DEVINFO_DATA
            DevInfoData.cbSize = Marshal.SizeOf(GetType(SP_DEVINFO_DATA))

            ' Get the device's path
            SetupDiGetDeviceInterfaceDetail(DeviceInfoSet, DevIfaceData, _
                    DevIfaceDetailData, 1024, 0, DevInfoData)

            ' Get the disk device's drive number
            If (GetDeviceNumber(DevIfaceDetailData.DevicePath) = DriveNum) Then
                ' This is the one we're looking for, so 
                ' retrieve the instance ID for this device.
                StringBuilder2 = New StringBuilder(1024)
                ' DevInfoData was filled by the detail call for this same interface, so the
                ' instance ID belongs to the matching disk.
                SetupDiGetDeviceInstanceId(DeviceInfoSet, DevInfoData, StringBuilder2, _
                        1024, 0)
                InstanceID = StringBuilder2.ToString
                Found = True
                ' The first disk with a matching number wins, and the rest are not checked.
                Exit Do
            End If
            MemberIndex = MemberIndex + 1
        Loop

        ' now find the hub for this disk device
        If Found Then
            SetupDiEnumDeviceInfo(DeviceInfoSet, 0, DevInfoData)
            ' We'll have to use a different technique to find the hub's device path now.
            ' First when the GUID_DEVINTERFACE_DISK interface's device path is known
            ' retrieve the number of the drive on a USB Mass Storage Device that 
            ' is filed in the registry.
            ' Next reverse search the registry in CurrentControlSet\Control\DeviceClasses\
            ' {36fc9e60-c465-11cf-ae8c-00aa004b6ce1}\ for this drive number. This will 
            ' return the index of the subsequent registry key.
            ' Finally, forward search the registry in CurrentControlSet\Control\DeviceClasses\
            ' {A5DCBF10-6530-11D2-901F-00C04FB951ED}\ for this index number. Save this
            ' index number. The resulting registry key, when the number signs are replaced
            ' by back slashes, will correspond to the Hub's device path for this volume.

            ' To get the hub's device path find the index number of our mass storage interface
            ' this corresponds to the registry key in CurrentControlSet\Control\DeviceClasses\
            ' {36fc9e60-c465-11cf-ae8c-00aa004b6ce1}\ whose SymbolicLink parameter 
            ' corresponds to the mass storage interface we're looking for.

            Dim IndexFound As Boolean = False
            Dim Score As Integer = 0
            Dim TestRegistrySub As Microsoft.Win32.RegistryKey
            Dim Index As String
            Dim IndexNum As Integer
            Dim SortingList As New SortedList
            Dim ScoredIndexFound As Boolean = False
            Dim ScoredIndex As String = ""
            Dim ScoredIndexNum As Integer

            ' find the registry index for the device
            While IndexFound = False
                Score = DoesRegSubExist(FindUSBDevicePath, Score, TestRegistrySub)
                If Score = MaxMatchScore Then
                    IndexFound = True
                    SortingList.Add(DevIfaceDetailData.DevicePath, TestRegistrySub)
                Else
                    If Score >= 35 Then SortingList.Add(DevIfaceDetailData.DevicePath, TestRegistrySub)
                End If
                ' A score of -1 ends the search without an exact match, leaving only the
                ' candidates kept above.
                If Score = -1 Then Exit While
            End While

            ' If no index found search again
            If IndexFound = False Then
                For Each Str As String In SortingList.Keys
                    ' A candidate is accepted only if its DeviceInstance value equals the instance
                    ' ID found above. A missing value reads as an empty string.
                    If CType(SortingList(Str), Microsoft.Win32.RegistryKey).GetValue("DeviceInstance", "").ToString = InstanceID Then
                        TestRegistrySub = SortingList(Str)
                        If ScoredIndexFound = False Then ScoredIndex = Str.Substring(Str.IndexOf("\##", Str.IndexOf("SWD"))).Replace("#", "\") Else ScoredIndex = ""
                        Exit For
                    End If
                Next Str
            End If

            ' When neither an exact match nor a scored index exists, the hub search ends here with
            ' False.
            If IndexFound = False And ScoredIndexFound = False And ScoredIndex.Length = 0 Then Return False
            Dim RegistryString As String
            ' Each pass moves one subkey deeper. The walk ends when OpenSubKey finds no such key
            ' and returns Nothing.
            Do Until TestRegistrySub Is Nothing
                RegistryString = TestRegistrySub.GetValue("SymbolicLink", "").ToString

                If RegistryString.Length > 0 Then

                    ' The SymbolicLink value must be at least 25 characters long or Substring
                    ' throws. For a 30-character link the tail starts at index 5, and the 14
                    ' compared characters are tail positions 6 to 19, which are indexes 11 to 24
                    ' of the full link.
                    Dim WorkingString As String = RegistryString.Substring(RegistryString.Length - 25)
                    WorkingString = WorkingString.Substring(6, 14)
                    If InstanceID.IndexOf(WorkingString) >= 0 Then

                        Dim WorkingIndexStart As Integer = RegistryString.Substring(RegistryString.Length - 25).IndexOf("SWDVOLSNAP")
                        Index = RegistryString.Substring(WorkingIndexStart + 10, 4)
                        ' The four characters are read as hexadecimal, so "001A" becomes 26. That
                        ' number is then used as a position among the subkey names.
                        IndexNum = Integer.Parse(Index, System.Globalization.NumberStyles.AllowHexSpecifier)

                        If Index = ScoredIndex Then
                            ScoredIndexFound = True
                            ScoredIndexNum = IndexNum
                        End If
                        ' now convert the string to integer for comparison with the symbolic link registry value
                        ' the comparison is done one digit at a time
                        Try
                            ' An index past the last subkey throws. The Catch turns that into
                            ' Nothing, which this Boolean function returns as False.
                            TestRegistrySub = TestRegistrySub.OpenSubKey(TestRegistrySub.GetSubKeyNames(IndexNum))
                        Catch
                            Return Nothing
                        End Try

                    Else
                        Return False
                    End If
                Else
                    Return False
                End If
            Loop

            If IndexFound = False Then
                Index = ScoredIndex.ToString
                IndexNum = ScoredIndexNum
            End If
            ' With the number of the mass storage index determine the index of the hub
            ' this is the registry key in the CurrentControlSet\Control\DeviceClasses\
            ' {A5DCBF10-6530-11D2-901F-00C04FB951ED}\ whose SymbolicLink string ends 
            ' in a number sign followed by the captured index string.
            ' This will find the device path for the hub.
            ' Next, dissasemble the captured string. Substitue back slashes for the 
            ' number signs to get the device path of the hub.
            ' Finally, retrieve the Hub's device path by substituting back slashes for the
            ' number signs
            HubDevicePath = FindHubDevicePath(Index.ToString)

        End If
        ' The device list is released on every path that reaches this point, whether a disk was
        ' found or not.
        SetupDiDestroyDeviceInfoList(DeviceInfoSet)
        Return Found
    End Function


    ' ========================================================================================
    ' Retrieve the Driver Key Name of the specified hub's port
    ' ========================================================================================
    Private Function GetDriverKeyName(ByVal HubPath As String, _
                               ByVal PortNumber As Integer) As String
        Dim hHubDevice As IntPtr
        Dim lNewLen As Integer
        Dim BoolResult As Boolean
        Dim lRetBytes As Integer
        Dim DriverKeyNameStruct As USB_NODE_CONNECTION_DRIVERKEY_NAME
        ' Any runtime error inside this function yields an empty key name.
        On Error GoTo ErrHandler
        ' Open access to the hub device of the device
        ' with which we want to get the device parameters.
        hHubDevice = CreateFile(HubPath, GENERIC_WRITE, FILE_SHARE_WRITE, _
                                                    IntPtr.Zero, OPEN_EXISTING, 0&, IntPtr.Zero)
        If hHubDevice <> INVALID_HANDLE_VALUE Then
            ' Get the Driver Key Name for the connection at this port
            lNewLen = Marshal.SizeOf(GetType(USB_NODE_CONNECTION_DRIVERKEY_NAME))
            ' ConnectionIndex is the only input field. The hub fills ActualLength and
            ' DriverKeyName in the same buffer.
            DriverKeyNameStruct.ConnectionIndex = PortNumber
            Dim buf As IntPtr = Marshal.AllocHGlobal(lNewLen)
            Marshal.StructureToPtr(DriverKeyNameStruct, buf, True)
            ' The same buffer serves as input and output, so the port number written above is sent
            ' with the request.
            BoolResult = DeviceIoControl(hHubDevice, _
                            IOCTL_USB_GET_NODE_CONNECTION_DRIVERKEY_NAME, _
                            buf, lNewLen, buf, lNewLen, _
                            lRetBytes, IntPtr.Zero)
            ' The reply is copied out before the unmanaged buffer is freed.
            DriverKeyNameStruct = Marshal.PtrToStructure(buf, DriverKeyNameStruct.GetType)
            Marshal.FreeHGlobal(buf)
            If BoolResult = True Then
                GetDriverKeyName = DriverKeyNameStruct.DriverKeyName
            Else
                GetDriverKeyName = ""
            End If
        Else
            GetDriverKeyName = ""
        End If
        ' Close the hub
        CloseHandle(hHubDevice)
        Exit Function
ErrHandler:
        GetDriverKeyName = ""
    End Function


    ' Get the number of ports for the specified hub
    Private Function GetPortCount(ByVal HubDevicePath As String) As Integer
        Dim hHubDevice As Integer
        Dim lNewLen As Integer
        Dim lRetBytes As Integer
        Dim UsbInformation As USB_HUB_INFORMATION
        Dim OutVal As Integer
        Dim IntPtr As IntPtr
        ' Get a handle to the hub device
        hHubDevice = CreateFile(HubDevicePath, GENERIC_WRITE, FILE_SHARE_WRITE, _
                        System.IntPtr.Zero, OPEN_EXISTING, 0&, System.IntPtr.Zero)

        ' Return Error
        If hHubDevice = INVALID_HANDLE_VALUE Then Return -1

        ' Get the USB Hub Information
        lNewLen = Marshal.SizeOf(GetType(USB_HUB_INFORMATION))
        IntPtr = Marshal.AllocHGlobal(lNewLen)
        Dim BoolResult As Boolean
        BoolResult = DeviceIoControl(hHubDevice, _
                            IOCTL_USB_GET_HUB_INFO, _
                            IntPtr, _
                            lNewLen, _
                            IntPtr, _
                            lNewLen, _
                            lRetBytes, System.IntPtr.Zero)
        UsbInformation = Marshal.PtrToStructure(IntPtr, UsbInformation.GetType)
        ' Return the number of ports
        OutVal = UsbInformation.HubDescriptor.bNumberOfPorts
        'close the handle
        CloseHandle(hHubDevice)
        Marshal.FreeHGlobal(IntPtr)
        Return OutVal

    End Function

    ' Given a registry key name retreived from the hub's port attributes
    ' Get the corresponding DeviceInstance information from 
    ' HKLM\SYSTEM\CurrentControlSet\Enum
    Private Function FindInstanceIDByKeyName(ByVal DriverKeyName As String) As String
        ' In this function we will search the registry CurrentControlSet\Enum
        ' key for the same Driver Registry key as passed as an argument. 
        ' If the correct key is found return the corresponding Device
        ' Instance associated with that keyname.

        Dim i As Integer
        Dim j As Integer
        Dim RegSubKey As Microsoft.Win32.RegistryKey
        Dim RegKey As Microsoft.Win32.RegistryKey
        RegKey = Microsoft.Win32.Registry.LocalMachine
        RegSubKey = RegKey.OpenSubKey("SYSTEM\CurrentControlSet\Enum\USB")
        For i = 0 To RegSubKey.SubKeyCount - 1
            Dim RegSubSubKey As Microsoft.Win32.RegistryKey
            Dim RegSubSubSubKey As Microsoft.Win32.RegistryKey
            RegSubSubKey = RegSubKey.OpenSubKey(RegSubKey.GetSubKeyNames(i))
            ' For each Subkey in the USB enum,
            ' Open each subkey, get a string array of their subkeys,
            ' and search each for a match.
            ' If a match is found, return the corresponding device instance
            For j = 0 To RegSubSubKey.SubKeyCount - 1
                RegSubSubSubKey = RegSubSubKey.OpenSubKey(RegSubSubKey.GetSubKeyNames(j))
                ' Only the "Driver" value is compared; a key without it reads as an empty string
                ' and never matches a non-empty name.
                If DriverKeyName = CType(RegSubSubSubKey.GetValue("Driver", ""), String) Then
                    ' This returns the name of the first-level key under Enum\USB, not the name of
                    ' the instance subkey that matched.
                    FindInstanceIDByKeyName = RegSubKey.GetSubKeyNames(i)
                    Exit Function
                End If
            Next
        Next
        FindInstanceIDByKeyName = ""
        Exit Function
    End Function

    ' Get the Device Descriptor for this device
    Private Function GetDeviceDescriptor(ByVal HubPath As String, _
                                    ByVal PortNumber As Integer) As USB_DEVICE_DESCRIPTOR
        Dim hHubDevice As Integer
        Dim lNewLen As Integer
        Dim BoolResult As Boolean
        Dim lRetBytes As Integer
        Dim DevInfo As USB_NODE_CONNECTION_INFORMATION_EX
        Dim IoctlBuffer As IntPtr
        Dim DevInfoBuffer As IntPtr
        On Error GoTo ErrHandler

        ' Open access to the hub device of the device
        ' with which we want to get the device parameters.
        hHubDevice = CreateFile(HubPath, GENERIC_WRITE, FILE_SHARE_WRITE, _
                                IntPtr.Zero, OPEN_EXISTING, 0&, IntPtr.Zero)

        ' Set up Ioctl and DevInfo Buffers and call DeviceIoControl
        lNewLen = Marshal.SizeOf(GetType(USB_NODE_CONNECTION_INFORMATION_EX))
        ' Separate input and output buffers are used, both as large as the full connection
        ' structure.
        IoctlBuffer = Marshal.AllocHGlobal(lNewLen)
        DevInfoBuffer = Marshal.AllocHGlobal(lNewLen)

        ' Setup and request the Device Descriptor Information
        DevInfo.ConnectionIndex = PortNumber
        Marshal.StructureToPtr(DevInfo, IoctlBuffer, True)
        Marshal.StructureToPtr(DevInfo, DevInfoBuffer, True)

        BoolResult = DeviceIoControl(hHubDevice, _
            IOCTL_USB_GET_NODE_CONNECTION_INFORMATION_EX, _
                        IoctlBuffer, lNewLen, DevInfoBuffer, lNewLen, _
                        lRetBytes, IntPtr.Zero)

        ' Retrieve DeviceDescriptor
        DevInfo = Marshal.PtrToStructure(DevInfoBuffer, DevInfo.GetType)

        ' Return Standard Device Information
        If BoolResult = True Then
            ' On failure the function keeps its default value, an all-zero descriptor.
            GetDeviceDescriptor = DevInfo.DeviceDescriptor
        End If

        CloseHandle(hHubDevice)
        Marshal.FreeHGlobal(IoctlBuffer)
        Marshal.FreeHGlobal(DevInfoBuffer)
        Exit Function

ErrHandler:
        ' An uninitialised structure is all zero, so errors return the same empty descriptor as a
        ' failed IOCTL.
        Dim ErrDevDesc As USB_DEVICE_DESCRIPTOR
        GetDeviceDescriptor = ErrDevDesc
    End Function

    ' ========================================================================================
    ' Get the String descriptor for the given index
    ' ========================================================================================
    Private Function GetStringDescriptor(ByVal HubPath As String, _
                            ByVal PortNumber As Integer, ByVal Index As Integer) As String
        Dim hHubDevice As Integer
        Dim BoolResult As Boolean
        Dim lRetBytes As Integer
        ' Any runtime error yields an empty string.
        On Error GoTo ErrHandler

        ' Open access to the hub device of the device
        ' with which we want to get the device parameters.
        hHubDevice = CreateFile(HubPath, GENERIC_WRITE, _
                FILE_SHARE_WRITE, IntPtr.Zero, OPEN_EXISTING, 0&, IntPtr.Zero)

        ' Setup and request the String Descriptor
        Dim StringDescReq As USB_DESCRIPTOR_REQUEST
        Dim StringDesc As USB_STRING_DESCRIPTOR

        Dim StringDescReqLen As Integer = Marshal.SizeOf(GetType(USB_DESCRIPTOR_REQUEST))
        ' Setup Buffer
        Dim SDReqWithoutSDLen As Integer = StringDescReqLen - Marshal.SystemDefaultCharSize * MAXIMUM_USB_STRING_LENGTH
        Dim SDReqWithoutSDBuffer As IntPtr = Marshal.AllocHGlobal(SDReqWithoutSDLen)
        Dim SDReqBuffer As IntPtr = Marshal.AllocHGlobal(StringDescReqLen)

        ' Request Language of first supported language
        StringDescReq.SetupPacket.wValue = IIf(((USB_STRING_DESCRIPTOR_TYPE << 8) _
                                            + INDEX_STRING_LANGID) > 32768, _
            (USB_STRING_DESCRIPTOR_TYPE << 8) + INDEX_STRING_LANGID - (2 ^ 16), _
                      (USB_STRING_DESCRIPTOR_TYPE << 8) + INDEX_STRING_LANGID)

        Marshal.StructureToPtr(StringDescReq, SDReqWithoutSDBuffer, True)
        Marshal.StructureToPtr(StringDescReq, SDReqBuffer, True)

        ' Get Language ID
        BoolResult = DeviceIoControl(hHubDevice, _
        IOCTL_USB_GET_DESCRIPTOR_FROM_NODE_CONNECTION, _
            SDReqWithoutSDBuffer, SDReqWithoutSDLen, SDReqWithoutSDBuffer, SDReqWithoutSDLen, _
             lRetBytes, IntPtr.Zero)

        ' For Each supported language, fetch the string descriptor corresponding to iIndex
        StringDesc = Marshal.PtrToStructure(SDReqWithoutSDBuffer, StringDesc.GetType)
        Dim SDBuffer As IntPtr = Marshal.AllocHGlobal(StringDescReqLen)
        ' Request String
        StringDescReq.SetupPacket.wIndex = StringDesc.bString
        StringDescReq.SetupPacket.wValue = IIf(((USB_STRING_DESCRIPTOR_TYPE << 8) _
            + Index) > 32000, (USB_STRING_DESCRIPTOR_TYPE << 8) + Index - (2 ^ 16), _
                        (USB_STRING_DESCRIPTOR_TYPE << 8) + Index)
        ' Setup Buffer
        Marshal.StructureToPtr(StringDescReq, SDBuffer, True)
        ' Get String
        BoolResult = DeviceIoControl(hHubDevice, _
        IOCTL_USB_GET_DESCRIPTOR_FROM_NODE_CONNECTION, _
        SDBuffer, StringDescReqLen, SDBuffer, StringDescReqLen, _
         lRetBytes, IntPtr.Zero)

        ' Get StringDescReq
        StringDescReq = Marshal.PtrToStructure(SDBuffer, StringDescReq.GetType)
        StringDesc = Marshal.PtrToStructure(SDBuffer, StringDesc.GetType)
        GetStringDescriptor = StringDesc.bString
        CloseHandle(hHubDevice)

        ' Free allocated memory
        Marshal.FreeHGlobal(SDBuffer)
        Marshal.FreeHGlobal(SDReqWithoutSDBuffer)
        Marshal.FreeHGlobal(SDReqBuffer)
        Exit Function
ErrHandler:
        GetStringDescriptor = ""
    End Function

#Region "Setupapi declarations"

    Private Structure SP_DEVICE_INTERFACE_DATA
        Dim cbSize As Integer
        Dim InterfaceClassGuid As System.Guid
        Dim Flags As Integer
        Dim Reserved As IntPtr
    End Structure

    ''' <summary>
    ''' DevicePath is a fixed inline buffer of 2048 characters right after cbSize, which matches the
    ''' native variable-length layout as long as paths fit.
    ''' </summary>
    <StructLayoutAttribute(LayoutKind.Sequential, CharSet:=CharSet.Auto)> Private Structure SP_DEVICE_INTERFACE_DETAIL_DATA
        Dim cbSize As Integer
        <MarshalAs(UnmanagedType.ByValTStr, sizeconst:=2048)> Dim DevicePath As String
    End Structure

    Private Structure SP_DEVINFO_DATA
        Dim cbSize As Integer
        Dim ClassGuid As System.Guid
        Dim DevInst As IntPtr
        Dim Reserved As Integer
    End Structure

    Private Declare Auto Function CM_Get_Parent Lib "setupapi.dll" (ByRef pdnDevInst As IntPtr, ByVal dnDevInst As IntPtr, ByVal ulFlags As Integer) As Integer

    ' CM_Get_Device_ID is used to retrieve the device ID name string. As it is null terminated,
    ' having the buffer size passed as an integer is not a problem.
    Private Declare Auto Function CM_Get_Device_ID Lib "setupapi.dll" (ByVal pdnDevInst As IntPtr, ByVal Buffer As IntPtr, ByVal BufferLen As Integer, ByVal ulFlags As Integer) As Integer

    Private Declare Auto Function CreateFile Lib "kernel32" Alias "CreateFile" (ByVal lpFileName As String, ByVal dwDesiredAccess As Integer, ByVal dwShareMode As Integer, ByVal lpSecurityAttributes As IntPtr, ByVal dwCreationDisposition As Integer, ByVal dwFlagsAndAttributes As Integer, ByVal hTemplateFile As IntPtr) As IntPtr
    Private Declare Function CloseHandle Lib "kernel32" (ByVal hObject As IntPtr) As Boolean
    Private Declare Unicode Function DeviceIoControl Lib "kernel32" (ByVal hDevice As IntPtr, ByVal dwIoControlCode As Integer, ByVal lpInBuffer As IntPtr, ByVal nInBufferSize As Integer, ByVal lpOutBuffer As IntPtr, ByVal nOutBufferSize As Integer, ByRef lpBytesReturned As Integer, ByVal lpOverlapped As IntPtr) As Boolean

    ''' <summary>
    ''' This overload passes the enumerator as an Integer, so Nothing becomes a null pointer and
    ''' disks from every enumerator are listed.
    ''' </summary>
    Private Declare Auto Function SetupDiGetClassDevs Lib "setupapi.dll" Alias "SetupDiGetClassDevs" (ByRef ClassGuid As System.Guid, ByVal Enumerator As Integer, ByVal hwndParent As IntPtr, ByVal Flags As Integer) As IntPtr
    Private Declare Auto Function SetupDiGetClassDevs Lib "setupapi.dll" Alias "SetupDiGetClassDevs" (ByRef ClassGuid As Integer, ByVal Enumerator As String, ByVal hwndParent As IntPtr, ByVal Flags As Integer) As IntPtr

    Private Declare Auto Function SetupDiEnumDeviceInterfaces Lib "setupapi.dll" (ByVal DeviceInfoSet As IntPtr, ByVal DeviceInfoData As IntPtr, ByRef InterfaceClassGuid As System.Guid, ByVal MemberIndex As Integer, ByRef DeviceInterfaceData As SP_DEVICE_INTERFACE_DATA) As Boolean
    Private Declare Auto Function SetupDiGetDeviceInterfaceDetail Lib "setupapi.dll" (ByVal DeviceInfoSet As IntPtr, ByRef DeviceInterfaceData As SP_DEVICE_INTERFACE_DATA, ByRef DeviceInterfaceDetailData As SP_DEVICE_INTERFACE_DETAIL_DATA, ByVal DeviceInterfaceDetailDataSize As Integer, ByRef RequiredSize As Integer, _
                                                             ByRef DeviceInfoData As SP_DEVINFO_DATA) As Boolean
    Private Declare Auto Function SetupDiGetDeviceInstanceId Lib "setupapi.dll" (ByVal DeviceInfoSet As IntPtr, ByRef DeviceInfoData As SP_DEVINFO_DATA, ByVal DeviceInstanceId As Text.StringBuilder, ByVal DeviceInstanceIdSize As Integer, ByRef RequiredSize As Integer) As Boolean


    Private Declare Auto Function SetupDiEnumDeviceInfo Lib "setupapi.dll" (ByVal DeviceInfoSet As IntPtr, ByVal MemberIndex As Integer, ByRef DeviceInfoData As SP_DEVINFO_DATA) As Boolean
    Private Declare Auto Function SetupDiGetDeviceRegistryProperty Lib "setupapi.dll" (ByVal DeviceInfoSet As IntPtr, ByRef DeviceInfoData As SP_DEVINFO_DATA, ByVal iProperty As Integer, ByRef PropertyRegDataType As Integer, ByVal PropertyBuffer As IntPtr, ByVal PropertyBufferSize As Integer, ByRef RequiredSize As Integer) As Boolean

    ' Now the one without any string buffers.
    Private Declare Function SetupDiDestroyDeviceInfoList Lib "setupapi.dll" (ByVal DeviceInfoSet As IntPtr) As Boolean

#End Region

    ' ========================================================================================
    ' Usb Information Code 
    ' ========================================================================================

    Private Enum USB_CONNECTION_STATUS
        ''' <summary>
        ''' The members take values 0 to 8 in this order, so reordering them changes what each
        ''' status number means.
        ''' </summary>
        NoDeviceConnected
        DeviceConnected
        DeviceFailedEnumeration
        DeviceGeneralFailure
        DeviceCausedOvercurrent
        DeviceNotEnoughPower
        DeviceNotEnoughBandwidth
        DeviceHubNestedTooDeeply
        DeviceInLegacyHub
    End Enum

    ''' <summary>
    ''' UsbHub is 0 and UsbMIParent is 1, in this order.
    ''' </summary>
    Private Enum USB_HUB_NODE
        UsbHub
        UsbMIParent
    End Enum

    ''' <summary>
    ''' The three fields must stay in this order, because the IOCTL writes three consecutive 32-bit
    ''' values.
    ''' </summary>
    Private Structure STORAGE_DEVICE_NUMBER
        Dim DeviceType As Integer ' FILE_DEVICE_DISK from FILE_DEVICE_XXX
        Dim DeviceNumber As Integer ' filled in by IOCTL
        Dim PartitionNumber As Integer ' filled in by IOCTL
    End Structure

    Private Structure USB_NODE_INFORMATION
        Dim NodeType As Integer 'USB_HUB_NODE from USB200.H
        Dim HubInformation As USB_HUB_INFORMATION ' Hub Information
    End Structure
    ' Structures for 'Normal Ioctl' 
    ' =========================================
    Private Structure USB_HUB_INFORMATION
        ' USB_HUB_DESCRIPTOR - A variable length descriptor
        ' defined in the USB 1.1 Specification - Chapter 11.14.2.1
        Dim HubDescriptor As USB_HUB_DESCRIPTOR
        Dim HubIsBusPowered As Byte

    End Structure
    ''' <summary>
    ''' Pack 1 keeps the byte layout of the hub descriptor with no padding after bNumberOfPorts.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, pack:=1)> Private Structure USB_HUB_DESCRIPTOR
        Dim bDescriptorLength As Byte
        Dim bDescriptorType As Byte
        'Key Value: Number of downstream ports of a hub.
        Dim bNumberOfPorts As Byte
        Dim wHubCharacteristics As Short
        Dim bPowerOnToPowerGood As Byte
        Dim bHubControlCurrent As Byte

        ''' <summary>
        ''' The mask is marshalled as exactly 64 bytes, so the array must hold 64 entries before
        ''' StructureToPtr.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=64)> Public bRemoveAndPowerMask() As Byte
    End Structure

    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Auto)> Private Structure USB_NODE_CONNECTION_DRIVERKEY_NAME
        ' IN parameter
        Dim ConnectionIndex As Integer
        ' OUT parameters
        Dim ActualLength As Integer
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=2048)> Dim DriverKeyName As String
    End Structure

    ''' <summary>
    ''' Pack 1 gives the 18-byte layout of a USB device descriptor: 1+1+2+1+1+1+1+2+2+2+1+1+1+1.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, pack:=1)> Private Structure USB_DEVICE_DESCRIPTOR
        Dim bLength As Byte
        Dim bDescriptorType As Byte
        Dim bcdUSB As Short
        Dim bDeviceClass As Byte
        Dim bDeviceSubClass As Byte
        Dim bDeviceProtocol As Byte
        Dim bMaxPacketSize0 As Byte
        Dim idVendor As Short
        Dim idProduct As Short
        Dim bcdDevice As Short
        Dim iManufacturer As Byte
        Dim iProduct As Byte
        Dim iSerialNumber As Byte
        Dim bNumConfigurations As Byte
    End Structure
    ''' <summary>
    ''' With pack 1 the structure is 35 bytes: 4 for the index, 18 for the descriptor, 3 single
    ''' bytes, 2 for the address and 4 each for the pipe count and status.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, pack:=1)> Private Structure USB_NODE_CONNECTION_INFORMATION_EX
        Dim ConnectionIndex As Integer
        Dim DeviceDescriptor As USB_DEVICE_DESCRIPTOR
        Dim CurrentConfigurationValue As Byte
        Dim Speed As Byte 'USB_DEVICE_SPEED from Usb100.h
        Dim DeviceIsHub As Byte
        Dim DeviceAddress As Short
        ' not byte-sized
        Dim NumberOfOpenPipes As Integer
        Dim ConnectionStatus As Integer ' USB_CONNECTION_STATUS from USB200.H
    End Structure

    ''' <summary>
    ''' bString is marshalled as 255 characters inline after the two header bytes.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Auto)> Private Structure USB_STRING_DESCRIPTOR
        Dim bLength As Byte
        Dim bDescriptorType As Byte
        <MarshalAs(UnmanagedType.ByValTStr, sizeconst:=255)> Dim bString As String
    End Structure

    ' Requests
    <StructLayout(LayoutKind.Sequential)> Private Structure USB_DESCRIPTOR_REQUEST
        Dim ConnectionIndex As Integer
        Dim SetupPacket As USB_SETUP_PACKET
        ' To retrieve a descriptor into an independent buffer, simply allocate
        ' a block of memory for a USB descriptor request packet immediately 
        ' following a USB_DESCRIPTOR_REQUEST structure:
    End Structure

    ''' <summary>
    ''' The setup packet is 8 bytes: two single bytes followed by three 16-bit words.
    ''' </summary>
    Private Structure USB_SETUP_PACKET
        Dim bmRequest As Byte
        Dim bRequest As Byte
        Dim wValue As Short
        Dim wIndex As Short
        Dim wLength As Short
    End Structure

End Class
