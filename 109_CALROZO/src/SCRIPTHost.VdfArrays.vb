Imports System.Runtime.InteropServices

Partial Public Class SCRIPTHost

#Region "VDF new"

    ''' <summary>
    ''' Provides access via VDF to the vokprod plc variables
    ''' </summary>
    '''
    Partial Public Class VdfAccessor
        Implements ScriptingInterfaces.Lannetec.IVDF, FB_Interfaces.Lannetec.IVDF

#Region "Array functions"

        ''' <summary>
        ''' Write 1 Item of an Array with a Name in VDF
        ''' </summary>
        ''' <param name="Arrayname"></param>
        ''' <param name="Offset"></param>
        ''' <param name="Value"></param>
        ''' <param name="Writemode"></param>
        ''' <remarks></remarks>
        <System.Security.Permissions.SecurityPermissionAttribute( _
                                                      System.Security.Permissions.SecurityAction.Demand, _
                                                       ControlEvidence:=True)> _
        Public Sub WriteRealArrayItem(ByVal Arrayname As String, ByVal Offset As Integer, ByVal Value As Single, Optional ByVal Writemode As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVDF.WriteRealArrayItem, FB_Interfaces.Lannetec.IVDF.WriteRealArrayItem

        End Sub

        ''' <summary>
        ''' Add a Real Value to 2 Variables (counter: max. 100 Values, on same Pv, datatype in PV is Single or Real or Int32 or DINT)
        ''' </summary>
        ''' <param name="Gr"></param>
        ''' <param name="Pv"></param>
        ''' <param name="Value"></param>
        ''' <param name="Direction"></param>
        ''' <remarks>Value is stored on position 0..n of the Counter, the Length of the accu is Value of PV Position 0..n</remarks>
        <System.Security.Permissions.SecurityPermissionAttribute( _
                                                     System.Security.Permissions.SecurityAction.Demand, _
                                                      ControlEvidence:=True)> _
                Public Sub FifoRealArray(ByVal Gr As Integer, ByVal Pv As Integer, ByVal Value As Single, Optional ByVal Direction As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVDF.FifoRealArray, FB_Interfaces.Lannetec.IVDF.FifoRealArray

        End Sub

        ''' <summary>
        ''' Add a Real Value to 2 Variables (counter: max. 100 Values, on same Pv, datatype in PV is Single or Real or Int32 or DINT)
        ''' </summary>
        ''' <param name="Arrayname"></param>
        ''' <param name="Value"></param>
        ''' <param name="Direction"></param>
        ''' <remarks>Value is stored on position 0..n of the Counter, the Length of the accu is Value of PV Position 0..n</remarks>
        <System.Security.Permissions.SecurityPermissionAttribute( _
                                              System.Security.Permissions.SecurityAction.Demand, _
                                               ControlEvidence:=True)> _
                Public Sub FifoRealArray(ByVal Arrayname As String, ByVal Value As Single, Optional ByVal Direction As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVDF.FifoRealArray, FB_Interfaces.Lannetec.IVDF.FifoRealArray

        End Sub

        ''' <summary>
        ''' Get/ Calculate Average of Real Values from ACC-PV Areas
        ''' </summary>
        ''' <param name="Gr"></param>
        ''' <param name="Pv"></param>
        ''' <returns></returns>
        ''' <remarks>PV1 and PV2 are used to Read the Average of Values</remarks>
        <System.Security.Permissions.SecurityPermissionAttribute( _
                                          System.Security.Permissions.SecurityAction.Demand, _
                                           ControlEvidence:=True)> _
        Public Function AverageRealArray(ByVal Gr As Integer, ByVal Pv As Integer) As Single Implements ScriptingInterfaces.Lannetec.IVDF.AverageRealArray, FB_Interfaces.Lannetec.IVDF.AverageRealArray

        End Function

        ''' <summary>
        ''' Get/ Calculate Average of Real Values from ACC-Variables, needs 2 Variables, eg: J_K01_NAME_V and J_K01_NAME_Wert (range 1..100)
        ''' </summary>
        ''' <param name="Arrayname"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <System.Security.Permissions.SecurityPermissionAttribute( _
                                System.Security.Permissions.SecurityAction.Demand, _
                                 ControlEvidence:=True)> _
        Public Function AverageRealArray(ByVal Arrayname As String) As Single Implements ScriptingInterfaces.Lannetec.IVDF.AverageRealArray, FB_Interfaces.Lannetec.IVDF.AverageRealArray

        End Function

        ''' <summary>
        ''' Read a Quad-Array from a ACC-PV in Internal Buffer
        ''' </summary>
        ''' <param name="Gr"></param>
        ''' <param name="PV"></param>
        ''' <param name="Offset"></param>
        ''' <param name="Anzahl"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <System.Security.Permissions.SecurityPermissionAttribute( _
                               System.Security.Permissions.SecurityAction.Demand, _
                                ControlEvidence:=True)> _
        Public Function ReadQUADArray(ByVal Gr As Integer, ByVal PV As Integer, Optional ByVal Offset As Integer = 0, Optional ByVal Anzahl As Integer = -1) As Long() Implements ScriptingInterfaces.Lannetec.IVDF.ReadQuadArray, FB_Interfaces.Lannetec.IVDF.ReadQuadArray

        End Function

        ''' <summary>
        ''' Read a Quad-Array with a Name from a ACC-PV in Internal Buffer
        ''' </summary>
        ''' <param name="Arrayname"></param>
        ''' <param name="Offset"></param>
        ''' <param name="Anzahl"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <System.Security.Permissions.SecurityPermissionAttribute( _
                           System.Security.Permissions.SecurityAction.Demand, _
                            ControlEvidence:=True)> _
        Public Function ReadQUADArray(ByVal Arrayname As String, Optional ByVal Offset As Integer = 0, Optional ByVal Anzahl As Integer = -1) As Long() Implements ScriptingInterfaces.Lannetec.IVDF.ReadQuadArray, FB_Interfaces.Lannetec.IVDF.ReadQuadArray

        End Function

        ''' <summary>
        ''' Read a Quad-Item from a ACC-PV in Internal Buffer
        ''' </summary>
        ''' <param name="Gr"></param>
        ''' <param name="PV"></param>
        ''' <param name="Offset"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <System.Security.Permissions.SecurityPermissionAttribute( _
                          System.Security.Permissions.SecurityAction.Demand, _
                           ControlEvidence:=True)> _
        Public Function ReadQUADArrayItem(ByVal Gr As Integer, ByVal PV As Integer, ByVal Offset As Integer) As Long Implements ScriptingInterfaces.Lannetec.IVDF.ReadQuadArrayItem, FB_Interfaces.Lannetec.IVDF.ReadQuadArrayItem

        End Function

        ''' <summary>
        ''' Read a Quad-Item with a Name from a ACC-PV in Internal Buffer
        ''' </summary>
        ''' <param name="Arrayname"></param>
        ''' <param name="Offset"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <System.Security.Permissions.SecurityPermissionAttribute( _
                          System.Security.Permissions.SecurityAction.Demand, _
                           ControlEvidence:=True)> _
        Public Function ReadQUADArrayItem(ByVal Arrayname As String, ByVal Offset As Integer) As Long Implements ScriptingInterfaces.Lannetec.IVDF.ReadQuadArrayItem, FB_Interfaces.Lannetec.IVDF.ReadQuadArrayItem

        End Function

        ''' <summary>
        ''' Write an Quad-Array to a ACC-PV in the Internal Buffer
        ''' </summary>
        ''' <param name="Gr"></param>
        ''' <param name="PV"></param>
        ''' <param name="Values"></param>
        ''' <param name="Offset"></param>
        ''' <param name="Writemode"></param>
        ''' <remarks></remarks>
        <System.Security.Permissions.SecurityPermissionAttribute( _
                          System.Security.Permissions.SecurityAction.Demand, _
                           ControlEvidence:=True)> _
        Public Sub WriteQUADArray(ByVal Gr As Integer, ByVal PV As Integer, ByVal Values As Long(), Optional ByVal Offset As Integer = 0, Optional ByVal Writemode As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVDF.WriteQuadArray, FB_Interfaces.Lannetec.IVDF.WriteQuadArray

        End Sub

        ''' <summary>
        ''' Write an Quad-Array with a Name to a ACC-PV in the Internal Buffer
        ''' </summary>
        ''' <param name="Arrayname"></param>
        ''' <param name="Values"></param>
        ''' <param name="Offset"></param>
        ''' <param name="Writemode"></param>
        ''' <remarks></remarks>
        <System.Security.Permissions.SecurityPermissionAttribute( _
                          System.Security.Permissions.SecurityAction.Demand, _
                           ControlEvidence:=True)> _
        Public Sub WriteQUADArray(ByVal Arrayname As String, ByVal Values As Long(), Optional ByVal Offset As Integer = 0, Optional ByVal Writemode As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVDF.WriteQuadArray, FB_Interfaces.Lannetec.IVDF.WriteQuadArray

        End Sub

        ''' <summary>
        ''' Write an Quad-Item to a ACC-PV in the Internal Buffer
        ''' </summary>
        ''' <param name="Gr"></param>
        ''' <param name="PV"></param>
        ''' <param name="Offset"></param>
        ''' <param name="Value"></param>
        ''' <param name="Writemode"></param>
        ''' <remarks></remarks>
        <System.Security.Permissions.SecurityPermissionAttribute( _
                          System.Security.Permissions.SecurityAction.Demand, _
                           ControlEvidence:=True)> _
        Public Sub WriteQUADArrayItem(ByVal Gr As Integer, ByVal PV As Integer, ByVal Offset As Integer, ByVal Value As Long, Optional ByVal Writemode As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVDF.WriteQuadArrayItem, FB_Interfaces.Lannetec.IVDF.WriteQuadArrayItem

        End Sub

        ''' <summary>
        ''' Write an Quad-Item with a Name to a ACC-PV in the Internal Buffer
        ''' </summary>
        ''' <param name="Arrayname"></param>
        ''' <param name="Offset"></param>
        ''' <param name="Value"></param>
        ''' <param name="Writemode"></param>
        ''' <remarks></remarks>
        <System.Security.Permissions.SecurityPermissionAttribute( _
                          System.Security.Permissions.SecurityAction.Demand, _
                           ControlEvidence:=True)> _
        Public Sub WriteQUADArrayItem(ByVal Arrayname As String, ByVal Offset As Integer, ByVal Value As Long, Optional ByVal Writemode As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVDF.WriteQuadArrayItem, FB_Interfaces.Lannetec.IVDF.WriteQuadArrayItem

        End Sub

        ''' <summary>
        ''' Add a Quad Value to 2 Variables (counter: max. 100 Values, on same Pv, datatype in PV is Quad or Int64)
        ''' </summary>
        ''' <param name="Gr"></param>
        ''' <param name="Pv"></param>
        ''' <param name="Value"></param>
        ''' <param name="Direction"></param>
        ''' <remarks>Value is stored on position 0..n of the Counter, the Length of the accu is Value of PV Position 0..n</remarks>
        <System.Security.Permissions.SecurityPermissionAttribute( _
                             System.Security.Permissions.SecurityAction.Demand, _
                              ControlEvidence:=True)> _
        Public Sub FifoQUADArray(ByVal Gr As Integer, ByVal Pv As Integer, ByVal Value As Long, Optional ByVal Direction As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVDF.FifoQuadArray, FB_Interfaces.Lannetec.IVDF.FifoQuadArray

        End Sub

        ''' <summary>
        ''' Add a Quad Value to 2 Variables (counter: max. 100 Values, on same Pv, datatype in PV is Quad or Int64)
        ''' </summary>
        ''' <param name="Arrayname"></param>
        ''' <param name="Value"></param>
        ''' <param name="Direction"></param>
        ''' <remarks>Value is stored on position 0..n of the Counter, the Length of the accu is Value of PV Position 0..n</remarks>
        <System.Security.Permissions.SecurityPermissionAttribute( _
                     System.Security.Permissions.SecurityAction.Demand, _
                      ControlEvidence:=True)> _
        Public Sub FifoQUADArray(ByVal Arrayname As String, ByVal Value As Long, Optional ByVal Direction As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVDF.FifoQuadArray, FB_Interfaces.Lannetec.IVDF.FifoQuadArray

        End Sub

        ''' <summary>
        ''' Read a String-Array from a PV in Internal Buffer
        ''' </summary>
        ''' <param name="Gr"></param>
        ''' <param name="PV"></param>
        ''' <param name="Offset"></param>
        ''' <param name="Anzahl"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <System.Security.Permissions.SecurityPermissionAttribute( _
                      System.Security.Permissions.SecurityAction.Demand, _
                       ControlEvidence:=True)> _
        Public Function ReadStringArray(ByVal Gr As Integer, ByVal PV As Integer, Optional ByVal Offset As Integer = 0, Optional ByVal Anzahl As Integer = -1) As String() Implements ScriptingInterfaces.Lannetec.IVDF.ReadStringArray, FB_Interfaces.Lannetec.IVDF.ReadStringArray

        End Function

        ''' <summary>
        ''' Read a String-Array with a Name from a PV in Internal Buffer
        ''' </summary>
        ''' <param name="Arrayname"></param>
        ''' <param name="Offset"></param>
        ''' <param name="Anzahl"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <System.Security.Permissions.SecurityPermissionAttribute( _
                           System.Security.Permissions.SecurityAction.Demand, _
                            ControlEvidence:=True)> _
        Public Function ReadStringArray(ByVal Arrayname As String, Optional ByVal Offset As Integer = 0, Optional ByVal Anzahl As Integer = -1) As String() Implements ScriptingInterfaces.Lannetec.IVDF.ReadStringArray, FB_Interfaces.Lannetec.IVDF.ReadStringArray

        End Function

        ''' <summary>
        ''' Read a String-Item from a PV in Internal Buffer
        ''' </summary>
        ''' <param name="Gr"></param>
        ''' <param name="PV"></param>
        ''' <param name="Offset"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <System.Security.Permissions.SecurityPermissionAttribute( _
                         System.Security.Permissions.SecurityAction.Demand, _
                          ControlEvidence:=True)> _
        Public Function ReadStringArrayItem(ByVal Gr As Integer, ByVal PV As Integer, ByVal Offset As Integer) As String Implements ScriptingInterfaces.Lannetec.IVDF.ReadStringArrayItem, FB_Interfaces.Lannetec.IVDF.ReadStringArrayItem

        End Function

        ''' <summary>
        ''' Read a String-Item with a Name from a PV in Internal Buffer
        ''' </summary>
        ''' <param name="Arrayname"></param>
        ''' <param name="Offset"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <System.Security.Permissions.SecurityPermissionAttribute( _
                         System.Security.Permissions.SecurityAction.Demand, _
                          ControlEvidence:=True)> _
        Public Function ReadStringArrayItem(ByVal Arrayname As String, ByVal Offset As Integer) As String Implements ScriptingInterfaces.Lannetec.IVDF.ReadStringArrayItem, FB_Interfaces.Lannetec.IVDF.ReadStringArrayItem

        End Function

        ''' <summary>
        ''' Write an String-Array to a PV in the Internal Buffer
        ''' </summary>
        ''' <param name="Gr"></param>
        ''' <param name="PV"></param>
        ''' <param name="Values"></param>
        ''' <param name="Offset"></param>
        ''' <param name="Writemode"></param>
        ''' <remarks></remarks>
        <System.Security.Permissions.SecurityPermissionAttribute( _
                         System.Security.Permissions.SecurityAction.Demand, _
                          ControlEvidence:=True)> _
        Public Sub WriteStringArray(ByVal Gr As Integer, ByVal PV As Integer, ByVal Values As String(), Optional ByVal Offset As Integer = 0, Optional ByVal Writemode As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVDF.WriteStringArray, FB_Interfaces.Lannetec.IVDF.WriteStringArray

        End Sub

        ''' <summary>
        ''' Write an String-Array with a Name to a PV in the Internal Buffer
        ''' </summary>
        ''' <param name="Arrayname"></param>
        ''' <param name="Values"></param>
        ''' <param name="Offset"></param>
        ''' <param name="Writemode"></param>
        ''' <remarks></remarks>
        <System.Security.Permissions.SecurityPermissionAttribute( _
                         System.Security.Permissions.SecurityAction.Demand, _
                          ControlEvidence:=True)> _
        Public Sub WriteStringArray(ByVal Arrayname As String, ByVal Values As String(), Optional ByVal Offset As Integer = 0, Optional ByVal Writemode As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVDF.WriteStringArray, FB_Interfaces.Lannetec.IVDF.WriteStringArray

        End Sub

        ''' <summary>
        ''' Write an String-Item to a ACC-PV in the Internal Buffer
        ''' </summary>
        ''' <param name="Gr"></param>
        ''' <param name="PV"></param>
        ''' <param name="Offset"></param>
        ''' <param name="Value"></param>
        ''' <param name="Writemode"></param>
        ''' <remarks></remarks>
        <System.Security.Permissions.SecurityPermissionAttribute( _
                         System.Security.Permissions.SecurityAction.Demand, _
                          ControlEvidence:=True)> _
        Public Sub WriteStringArrayItem(ByVal Gr As Integer, ByVal PV As Integer, ByVal Offset As Integer, ByVal Value As String, Optional ByVal Writemode As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVDF.WriteStringArrayItem, FB_Interfaces.Lannetec.IVDF.WriteStringArrayItem

        End Sub

        ''' <summary>
        ''' Write an String-Item with a Name to a ACC-PV in the Internal Buffer
        ''' </summary>
        ''' <param name="Arrayname"></param>
        ''' <param name="Offset"></param>
        ''' <param name="Value"></param>
        ''' <param name="Writemode"></param>
        ''' <remarks></remarks>
        <System.Security.Permissions.SecurityPermissionAttribute( _
                         System.Security.Permissions.SecurityAction.Demand, _
                          ControlEvidence:=True)> _
        Public Sub WriteStringArrayItem(ByVal Arrayname As String, ByVal Offset As Integer, ByVal Value As String, Optional ByVal Writemode As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVDF.WriteStringArrayItem, FB_Interfaces.Lannetec.IVDF.WriteStringArrayItem

        End Sub

        ''' <summary>
        ''' Add a String to 2 Variables (counter: max. 100 Values, on same Pv, datatype in PV is String)
        ''' </summary>
        ''' <param name="Gr"></param>
        ''' <param name="Pv"></param>
        ''' <param name="Value"></param>
        ''' <param name="Direction"></param>
        ''' <remarks>Value is stored on position 0..n of the Counter, the Length of the accu is Value of PV Position 0..n</remarks>
        <System.Security.Permissions.SecurityPermissionAttribute( _
                System.Security.Permissions.SecurityAction.Demand, _
                 ControlEvidence:=True)> _
        Public Sub FifoStringArray(ByVal Gr As Integer, ByVal Pv As Integer, ByVal Value As String, Optional ByVal Direction As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVDF.FifoStringArray, FB_Interfaces.Lannetec.IVDF.FifoStringArray

        End Sub

        ''' <summary>
        ''' Add a String to 2 Variables with Names (counter: max. 100 Values, on same Pv, datatype in PV is String)
        ''' </summary>
        ''' <param name="Arrayname"></param>
        ''' <param name="Value"></param>
        ''' <param name="Direction"></param>
        ''' <remarks>Value is stored on position 0..n of the Counter, the Length of the accu is Value of PV Position 0..n</remarks>
        <System.Security.Permissions.SecurityPermissionAttribute( _
               System.Security.Permissions.SecurityAction.Demand, _
                ControlEvidence:=True)> _
        Public Sub FifoStringArray(ByVal Arrayname As String, ByVal Value As String, Optional ByVal Direction As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVDF.FifoStringArray, FB_Interfaces.Lannetec.IVDF.FifoStringArray

        End Sub

        ' Filing

        ''' <summary>
        ''' Save internal actual Buffer to harddisk (as CSV File)
        ''' </summary>
        ''' <param name="GR"></param>
        ''' <param name="PV"></param>
        ''' <param name="Filename"></param>
        ''' <param name="Overwrite"></param>
        ''' <returns>0=success, -1 an error occured</returns>
        ''' <remarks></remarks>
        <System.Security.Permissions.SecurityPermissionAttribute( _
                     System.Security.Permissions.SecurityAction.Demand, _
                      ControlEvidence:=True)> _
        Public Function Array_Save(ByVal GR As Integer, ByVal PV As Integer, ByVal Filename As String, Optional ByVal Overwrite As Integer = 0) As Integer Implements ScriptingInterfaces.Lannetec.IVDF.Array_Save, FB_Interfaces.Lannetec.IVDF.Array_Save

        End Function

        ''' <summary>
        ''' Load actual Buffer from harddisk (as CSV File)
        ''' </summary>
        ''' <param name="GR"></param>
        ''' <param name="PV"></param>
        ''' <param name="Filename"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <System.Security.Permissions.SecurityPermissionAttribute( _
            System.Security.Permissions.SecurityAction.Demand, _
             ControlEvidence:=True)> _
        Public Function Array_Load(ByVal GR As Integer, ByVal PV As Integer, ByVal Filename As String) As Integer Implements ScriptingInterfaces.Lannetec.IVDF.Array_Load, FB_Interfaces.Lannetec.IVDF.Array_Load

        End Function

        ' Other

        ''' <summary>
        ''' Get Length (number of items) of the actual Array in Buffer
        ''' </summary>
        ''' <param name="GR"></param>
        ''' <param name="PV"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <System.Security.Permissions.SecurityPermissionAttribute( _
                  System.Security.Permissions.SecurityAction.Demand, _
                   ControlEvidence:=True)> _
        Public Function Array_Length(ByVal GR As Integer, ByVal PV As Integer) As Integer Implements ScriptingInterfaces.Lannetec.IVDF.Array_Length, FB_Interfaces.Lannetec.IVDF.Array_Length

        End Function

        ''' <summary>
        ''' Copy Array Values to a other Array Values, same Datatypes
        ''' </summary>
        ''' <param name="GR_Source"></param>
        ''' <param name="PV_Source"></param>
        ''' <param name="GR_Destination"></param>
        ''' <param name="PV_Destination"></param>
        ''' <param name="Offset_Source"></param>
        ''' <param name="Offset_Destination"></param>
        ''' <param name="Anzahl"></param>
        ''' <remarks></remarks>
        <System.Security.Permissions.SecurityPermissionAttribute( _
              System.Security.Permissions.SecurityAction.Demand, _
               ControlEvidence:=True)> _
        Public Sub Array_Copy(ByVal GR_Source As Integer, ByVal PV_Source As Integer, ByVal GR_Destination As Integer, ByVal PV_Destination As Integer, Optional ByVal Offset_Source As Integer = 0, Optional ByVal Offset_Destination As Integer = 0, Optional ByVal Anzahl As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVDF.Array_Copy, FB_Interfaces.Lannetec.IVDF.Array_Copy

        End Sub

        ''' <summary>
        ''' Clear the Array Values in the Internal Buffer, Datatype can be Int32, Single, Int64, or String, Dimension of a Counter in The Buffer
        ''' </summary>
        ''' <param name="Gr"></param>
        ''' <param name="Pv"></param>
        ''' <param name="Count"></param>
        ''' <remarks></remarks>
        <System.Security.Permissions.SecurityPermissionAttribute( _
                  System.Security.Permissions.SecurityAction.Demand, _
                   ControlEvidence:=True)> _
                Public Sub NewArray(ByVal Gr As Integer, ByVal Pv As Integer, ByVal Count As Integer) Implements ScriptingInterfaces.Lannetec.IVDF.NewArray, FB_Interfaces.Lannetec.IVDF.NewArray

        End Sub

        ''' <summary>
        ''' Clear the Array Values in the Internal Buffer, Datatype can be Int32, Single, Int64, or String, Dimension of a Counter in The Buffer
        ''' </summary>
        ''' <param name="Arrayname"></param>
        ''' <param name="Count"></param>
        ''' <remarks></remarks>
        <System.Security.Permissions.SecurityPermissionAttribute( _
                       System.Security.Permissions.SecurityAction.Demand, _
                        ControlEvidence:=True)> _
        Public Sub NewArray(ByVal Arrayname As String, ByVal Count As Integer) Implements ScriptingInterfaces.Lannetec.IVDF.NewArray, FB_Interfaces.Lannetec.IVDF.NewArray

        End Sub

        ''' <summary>
        ''' Clear the Array Values in the Internal Buffer, Datatype can be Int32, Single, Int64, or String, Dimension of a Counter in The Buffer
        ''' </summary>
        ''' <param name="Gr"></param>
        ''' <param name="Pv"></param>
        ''' <param name="Count"></param>
        ''' <remarks></remarks>
        <System.Security.Permissions.SecurityPermissionAttribute( _
                 System.Security.Permissions.SecurityAction.Demand, _
                  ControlEvidence:=True)> _
        Public Sub NewArrayDint(ByVal Gr As Integer, ByVal Pv As Integer, ByVal Count As Integer) Implements ScriptingInterfaces.Lannetec.IVDF.NewArrayDint, FB_Interfaces.Lannetec.IVDF.NewArrayDint

        End Sub

        ''' <summary>
        ''' Clear the Array Values in the Internal Buffer, Datatype can be Int32, Single, Int64, or String, Dimension of a Counter in The Buffer
        ''' </summary>
        ''' <param name="Arrayname"></param>
        ''' <param name="Count"></param>
        ''' <remarks></remarks>
        <System.Security.Permissions.SecurityPermissionAttribute( _
                System.Security.Permissions.SecurityAction.Demand, _
                 ControlEvidence:=True)> _
        Public Sub NewArrayDint(ByVal Arrayname As String, ByVal Count As Integer) Implements ScriptingInterfaces.Lannetec.IVDF.NewArrayDint, FB_Interfaces.Lannetec.IVDF.NewArrayDint

        End Sub

        ''' <summary>
        ''' Clear the Array Values in the Internal Buffer, Datatype can be Int32, Single, Int64, or String, Dimension of a Counter in The Buffer
        ''' </summary>
        ''' <param name="Gr"></param>
        ''' <param name="Pv"></param>
        ''' <param name="Count"></param>
        ''' <remarks></remarks>
        <System.Security.Permissions.SecurityPermissionAttribute( _
               System.Security.Permissions.SecurityAction.Demand, _
                ControlEvidence:=True)> _
        Public Sub NewArrayReal(ByVal Gr As Integer, ByVal Pv As Integer, ByVal Count As Integer) Implements ScriptingInterfaces.Lannetec.IVDF.NewArrayReal, FB_Interfaces.Lannetec.IVDF.NewArrayReal

        End Sub

        ''' <summary>
        ''' Clear the Array Values in the Internal Buffer, Datatype can be Int32, Single, Int64, or String, Dimension of a Counter in The Buffer
        ''' </summary>
        ''' <param name="Arrayname"></param>
        ''' <param name="Count"></param>
        ''' <remarks></remarks>
        <System.Security.Permissions.SecurityPermissionAttribute( _
           System.Security.Permissions.SecurityAction.Demand, _
            ControlEvidence:=True)> _
        Public Sub NewArrayReal(ByVal Arrayname As String, ByVal Count As Integer) Implements ScriptingInterfaces.Lannetec.IVDF.NewArrayReal, FB_Interfaces.Lannetec.IVDF.NewArrayReal

        End Sub

        ''' <summary>
        ''' Clear the Array Values in the Internal Buffer, Datatype can be Int32, Single, Int64, or String, Dimension of a Counter in The Buffer
        ''' </summary>
        ''' <param name="Gr"></param>
        ''' <param name="Pv"></param>
        ''' <param name="Count"></param>
        ''' <remarks></remarks>
        <System.Security.Permissions.SecurityPermissionAttribute( _
               System.Security.Permissions.SecurityAction.Demand, _
                ControlEvidence:=True)> _
        Public Sub NewArrayquad(ByVal Gr As Integer, ByVal Pv As Integer, ByVal Count As Integer) Implements ScriptingInterfaces.Lannetec.IVDF.NewArrayQuad, FB_Interfaces.Lannetec.IVDF.NewArrayQuad

        End Sub

        ''' <summary>
        ''' Clear the Array Values in the Internal Buffer, Datatype can be Int32, Single, Int64, or String, Dimension of a Counter in The Buffer
        ''' </summary>
        ''' <param name="Arrayname"></param>
        ''' <param name="Count"></param>
        ''' <remarks></remarks>
        <System.Security.Permissions.SecurityPermissionAttribute( _
           System.Security.Permissions.SecurityAction.Demand, _
            ControlEvidence:=True)> _
        Public Sub NewArrayquad(ByVal Arrayname As String, ByVal Count As Integer) Implements ScriptingInterfaces.Lannetec.IVDF.NewArrayQuad, FB_Interfaces.Lannetec.IVDF.NewArrayQuad

        End Sub

        ''' <summary>
        ''' Clear the Array Values in the Internal Buffer, Datatype can be Int32, Single, Int64, or String, Dimension of a Counter in The Buffer
        ''' </summary>
        ''' <param name="Gr"></param>
        ''' <param name="Pv"></param>
        ''' <param name="Count"></param>
        ''' <remarks></remarks>
        <System.Security.Permissions.SecurityPermissionAttribute( _
           System.Security.Permissions.SecurityAction.Demand, _
            ControlEvidence:=True)> _
        Public Sub NewArrayDouble(ByVal Gr As Integer, ByVal Pv As Integer, ByVal Count As Integer) Implements ScriptingInterfaces.Lannetec.IVDF.NewArrayDouble, FB_Interfaces.Lannetec.IVDF.NewArrayDouble

        End Sub

        ''' <summary>
        ''' Clear the Array Values in the Internal Buffer, Datatype can be Int32, Single, Int64, or String, Dimension of a Counter in The Buffer
        ''' </summary>
        ''' <param name="Arrayname"></param>
        ''' <param name="Count"></param>
        ''' <remarks></remarks>
        <System.Security.Permissions.SecurityPermissionAttribute( _
          System.Security.Permissions.SecurityAction.Demand, _
           ControlEvidence:=True)> _
        Public Sub NewArrayDouble(ByVal Arrayname As String, ByVal Count As Integer) Implements ScriptingInterfaces.Lannetec.IVDF.NewArrayDouble, FB_Interfaces.Lannetec.IVDF.NewArrayDouble

        End Sub

#End Region

        ''' <summary>
        ''' Unlike the array and buffer members, Swap32 carries no SecurityPermission demand, so no
        ''' ControlEvidence stack walk runs before it. It binds to Swap32 on both IVDF interfaces,
        ''' so any change to its name or signature has to be made in both interfaces too.
        ''' </summary>
        Public Function Swap32(ByVal Value As Integer) As Integer Implements ScriptingInterfaces.Lannetec.IVDF.Swap32, FB_Interfaces.Lannetec.IVDF.Swap32

        End Function

        ''' <summary>
        ''' Swap16 takes an Integer but returns a Short, so the result holds only 16 bits (range
        ''' -32768..32767). A caller that widens the result back to Integer gets sign extension: a
        ''' Short of &amp;H8000 becomes -32768, not 32768. Like Swap32, it has no SecurityPermission
        ''' demand.
        ''' </summary>
        Public Function Swap16(ByVal Value As Integer) As Short Implements ScriptingInterfaces.Lannetec.IVDF.Swap16, FB_Interfaces.Lannetec.IVDF.Swap16

        End Function

        ''' <summary>
        ''' The declarative Demand makes every caller on the stack hold SecurityPermission with
        ''' ControlEvidence. Otherwise a SecurityException is thrown before the body runs. This
        ''' overload addresses the variable by its global name. Writemode is optional and defaults
        ''' to 0, the same default the other writers here use.
        ''' </summary>
        <System.Security.Permissions.SecurityPermissionAttribute( _
                                 System.Security.Permissions.SecurityAction.Demand, _
                                  ControlEvidence:=True)> _
        Public Sub WriteBin(ByVal GlobalName As String, ByVal Wert As String, Optional ByVal Writemode As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVDF.WriteBin, FB_Interfaces.Lannetec.IVDF.WriteBin

        End Sub

        ''' <summary>
        ''' This overload addresses the variable by group number and PV number. Both WriteBin
        ''' overloads implement the same interface member name, and VB matches each one to the
        ''' interface overload with the identical parameter list. Both IVDF interfaces must
        ''' therefore declare both signatures. A script call is routed by the type of its first
        ''' argument: String goes to the name overload, Integer to this one.
        ''' </summary>
        <System.Security.Permissions.SecurityPermissionAttribute( _
                         System.Security.Permissions.SecurityAction.Demand, _
                          ControlEvidence:=True)> _
        Public Sub WriteBin(ByVal Gruppe As Integer, ByVal PVNR As Integer, ByVal Wert As String, Optional ByVal Writemode As Integer = 0) Implements ScriptingInterfaces.Lannetec.IVDF.WriteBin, FB_Interfaces.Lannetec.IVDF.WriteBin

        End Sub

        ''' <summary>
        ''' Read Bin Zeichen aus einer Ganzen Gruppe, alle Bin Zeichen mit einem Prefix (Nur als letztes Zeichen erlaubt) werden eingelesen
        ''' </summary>
        ''' <param name="GlobalName"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <System.Security.Permissions.SecurityPermissionAttribute( _
                          System.Security.Permissions.SecurityAction.Demand, _
                           ControlEvidence:=True)> _
        Public Function ReadBin(ByVal GlobalName As String) As String Implements ScriptingInterfaces.Lannetec.IVDF.ReadBin, FB_Interfaces.Lannetec.IVDF.ReadBin

        End Function

        ''' <summary>
        ''' Read Bin Zeichen aus einer Pv, ggf Text in Zweier Blöcken mit Unicode Code-Zeichen
        ''' </summary>
        ''' <param name="Gruppe"></param>
        ''' <param name="PVNR"></param>
        ''' <returns>String, ggf Unicode zeichen</returns>
        ''' <remarks></remarks>
        <System.Security.Permissions.SecurityPermissionAttribute( _
                         System.Security.Permissions.SecurityAction.Demand, _
                          ControlEvidence:=True)> _
        Public Function ReadBin(ByVal Gruppe As Integer, ByVal PVNR As Integer) As String Implements ScriptingInterfaces.Lannetec.IVDF.ReadBin, FB_Interfaces.Lannetec.IVDF.ReadBin

        End Function

        ''' <summary>
        ''' This Function loads a old vokpro32 Rezeptfile to the buffer -> important for the plctypeload function in vokpro32!!!
        ''' </summary>
        ''' <param name="DosRezPfad">Example: "C:/VOKPRO/USERDATA/DOS_VK/KALIBRIERUNG/"</param>
        ''' <param name="DosRezName">the Name of the Variable in the DosRezFile Example: "VE0_KALIBRIERMODUS"</param>
        ''' <param name="ZielVdfGruppe">Groupnumber which should be updated in vokpro32 Example: "54"</param>
        ''' <param name="RStatus">0=Status OK, 1=File exists, but Variable has not been found</param>
        ''' <remarks></remarks>
        <System.Security.Permissions.SecurityPermissionAttribute( _
                 System.Security.Permissions.SecurityAction.Demand, _
                  ControlEvidence:=True)> _
        Public Sub LoadDosRez(ByVal DosRezPfad As String, ByVal DosRezName As String, ByVal ZielVdfGruppe As Integer, ByRef RStatus As Integer)

        End Sub

        ''' <summary>
        ''' SaveBuf has no Implements clause, so it cannot be reached through
        ''' ScriptingInterfaces.Visam.IVDF or FB_Interfaces.Visam.IVDF. Only code holding a
        ''' VdfAccessor reference can call it. Because it is a Sub, the outcome comes back only
        ''' through the ByRef status, so the caller must read status after the call.
        ''' </summary>
        <System.Security.Permissions.SecurityPermissionAttribute( _
        System.Security.Permissions.SecurityAction.Demand, _
         ControlEvidence:=True)> _
        Public Sub SaveBuf(ByVal Pfad As String, ByRef status As Integer)

        End Sub

        ''' <summary>
        ''' LoadBuf is the load counterpart of SaveBuf. It also has no Implements clause and reports
        ''' its outcome only through the ByRef status. Keep the Pfad and status parameter order
        ''' matched with SaveBuf so callers can use the pair the same way.
        ''' </summary>
        <System.Security.Permissions.SecurityPermissionAttribute( _
        System.Security.Permissions.SecurityAction.Demand, _
         ControlEvidence:=True)> _
        Public Sub LoadBuf(ByVal Pfad As String, ByRef status As Integer)

        End Sub

        ''' <summary>
        ''' SaveExBuf selects the buffer by Bufnr, while SaveBuf takes only a path. It is not part
        ''' of either IVDF interface, and its result comes back through the ByRef status.
        ''' </summary>
        <System.Security.Permissions.SecurityPermissionAttribute( _
             System.Security.Permissions.SecurityAction.Demand, _
              ControlEvidence:=True)> _
        Public Sub SaveExBuf(ByVal Bufnr As Integer, ByVal Filename As String, ByRef status As Integer)

        End Sub

        ''' <summary>
        ''' LoadExBuf is the load counterpart of SaveExBuf, with the same Bufnr, Filename, status
        ''' order. It is not part of either IVDF interface, and its outcome comes back only through
        ''' the ByRef status.
        ''' </summary>
        <System.Security.Permissions.SecurityPermissionAttribute( _
             System.Security.Permissions.SecurityAction.Demand, _
              ControlEvidence:=True)> _
        Public Sub LoadExBuf(ByVal Bufnr As Integer, ByVal Filename As String, ByRef status As Integer)

        End Sub

        ''' <summary>
        ''' This is the first of the metadata setters, which take group, PV number and one Integer
        ''' value. Unlike the value writers above, these setters have no Writemode parameter. They
        ''' bind to both IVDF interfaces, so any change to a signature must be made in both.
        ''' </summary>
        <System.Security.Permissions.SecurityPermissionAttribute( _
                 System.Security.Permissions.SecurityAction.Demand, _
                  ControlEvidence:=True)> _
         Public Sub WriteStatNr(ByVal vaGruppe As Integer, ByVal vaPVNR As Integer, ByVal vaStatNr As Integer) Implements ScriptingInterfaces.Lannetec.IVDF.WriteStatNr, FB_Interfaces.Lannetec.IVDF.WriteStatNr

        End Sub

        ''' <summary>
        ''' WriteDatBer follows the same group, PV number, Integer value pattern as WriteStatNr. It
        ''' has no Writemode, and its bindings are on both IVDF interfaces.
        ''' </summary>
        <System.Security.Permissions.SecurityPermissionAttribute( _
        System.Security.Permissions.SecurityAction.Demand, _
         ControlEvidence:=True)> _
        Public Sub WriteDatBer(ByVal vaGruppe As Integer, ByVal vaPVNR As Integer, ByVal vaDatBer As Integer) Implements ScriptingInterfaces.Lannetec.IVDF.WriteDatBer, FB_Interfaces.Lannetec.IVDF.WriteDatBer

        End Sub

        ''' <summary>
        ''' WriteWoOffs follows the same group, PV number, Integer value pattern. It has no
        ''' Writemode and is bound on both IVDF interfaces.
        ''' </summary>
        <System.Security.Permissions.SecurityPermissionAttribute( _
                  System.Security.Permissions.SecurityAction.Demand, _
                   ControlEvidence:=True)> _
       Public Sub WriteWoOffs(ByVal vaGruppe As Integer, ByVal vaPVNR As Integer, ByVal vaWoOffs As Integer) Implements ScriptingInterfaces.Lannetec.IVDF.WriteWoOffs, FB_Interfaces.Lannetec.IVDF.WriteWoOffs

        End Sub

        ''' <summary>
        ''' WriteWoAnz follows the same group, PV number, Integer value pattern. It has no Writemode
        ''' and is bound on both IVDF interfaces.
        ''' </summary>
        <System.Security.Permissions.SecurityPermissionAttribute( _
        System.Security.Permissions.SecurityAction.Demand, _
         ControlEvidence:=True)> _
Public Sub WriteWoAnz(ByVal vaGruppe As Integer, ByVal vaPVNR As Integer, ByVal vaWoAnz As Integer) Implements ScriptingInterfaces.Lannetec.IVDF.WriteWoAnz, FB_Interfaces.Lannetec.IVDF.WriteWoAnz

        End Sub

        ''' <summary>
        ''' WriteVarTyp binds to IVDF.WriteVartyp even though the letter case differs, because VB
        ''' identifiers are case-insensitive. A rename that changes only case therefore keeps the
        ''' binding, while any other spelling change breaks both Implements clauses. Its counterpart
        ''' is ReadVartyp below.
        ''' </summary>
        <System.Security.Permissions.SecurityPermissionAttribute( _
        System.Security.Permissions.SecurityAction.Demand, _
         ControlEvidence:=True)> _
        Public Sub WriteVarTyp(ByVal vaGruppe As Integer, ByVal vaPVNR As Integer, ByVal vaVariablenTyp As Integer) Implements ScriptingInterfaces.Lannetec.IVDF.WriteVartyp, FB_Interfaces.Lannetec.IVDF.WriteVartyp

        End Sub

        ''' <summary>
        ''' ReadVartyp is the read side of WriteVarTyp, with the same group and PV number addressing
        ''' and an Integer result. It carries the same ControlEvidence demand as the setter, so a
        ''' caller allowed to write the type also passes the check here.
        ''' </summary>
        <System.Security.Permissions.SecurityPermissionAttribute( _
        System.Security.Permissions.SecurityAction.Demand, _
         ControlEvidence:=True)> _
        Public Function ReadVartyp(ByVal vaGruppe As Integer, ByVal vaPVNR As Integer) As Integer Implements ScriptingInterfaces.Lannetec.IVDF.ReadVartyp, FB_Interfaces.Lannetec.IVDF.ReadVartyp

        End Function

    End Class

#End Region

End Class
