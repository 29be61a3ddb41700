' Makes DBReportTable a Windows Forms ListView, inheriting all its list display behavior.
Imports CALROZO.Tables
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Strings
Imports System.String
Imports System.Windows.Forms

Public Class DBReportTable
    Inherits ListView

End Class
