Imports System.IO.BACnet

''' <summary>
''' One object of a device in BACnetDeviceContainer.ObjectDict: its id, its name and the values of
''' the properties read in the scan, as text.
''' </summary>
Public Class BACObject
    Public ObjectID As BacnetObjectId
    Public Name As String
    Public Werte As New Dictionary(Of BacnetPropertyIds, String)
End Class
