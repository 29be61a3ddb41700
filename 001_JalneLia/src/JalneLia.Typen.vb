Imports System.Runtime.InteropServices
Imports DocumentFormat.OpenXml
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Spreadsheet

Partial Public Class JalneLia

#Region " Excel Read Write Handling "

    ''' <summary>Used for Column Addressing when writing formulas in a "Editor Excel List". ParseColEnum [ColumnsEnum.A = 1]</summary>
    Public Enum ColumnsEnum As Integer
        ''' <summary>
        ''' Numbering starts at 1 like spreadsheet columns, so B = 2 and J = 10.
        ''' </summary>
        A = 1
        B
        C
        D
        E
        F
        G
        H
        I
        J
    End Enum

    ''' <summary>ParseVarTyp [VarTypen._VDF_Absolut = 0]</summary>
    Public Enum VarTypen As Integer
        ''' <summary>
        ''' Values follow declaration order from 0, e.g. _STRING = 6, so inserting or reordering
        ''' members shifts every later value.
        ''' </summary>
        _VDF_Absolut
        _Boolean
        _Byte
        _Integer
        _DINT
        _REAL
        _STRING
        _WORD
        _ARRAY_OF_INTEGER
        _ARRAY_OF_WORD
        _QUAD
        _DOUBLE
        _ARRAY_OF_BIT
        _ARRAY_OF_BYTE
        _ARRAY_OF_DINT
        _ARRAY_OF_REAL
        _ARRAY_OF_STRING
        _ARRAY_OF_QUAD
        _ARRAY_OF_DOUBLE
    End Enum

#End Region 'Types

#Region "Lang"
    Public Enum Lang As Integer
        Deutsch
        Englisch
        Polnisch
        Französisch
        Griechisch
    End Enum

#End Region 'Lang

End Class

''' <summary>
''' This is a separate type from the nested JalneLia.Lang, and the two share integer values only
''' while their member order matches.
''' </summary>
Public Enum Lang As Integer
    Deutsch
    Englisch
    Polnisch
    Französisch
    Griechisch
End Enum
