' Holds process-wide values read by FrmMain: the data-set name and date, plus the database type,
' location and login settings that choose its connection string.
Option Explicit On

Module GlobalVars

    Public myIni As New IniClass

    Public TSE_DSName As String = ""
    Public TSE_DSDate As String = ""

    'ConnectionString
    Public TSE_Type As String = ""
    Public TSE_FileName As String = ""
    Public TSE_Server As String = ""
    Public TSE_DBName As String = ""
    Public TSE_User As String = ""
    Public TSE_PWD As String = ""
    Public TSE_Auth As String = ""

End Module
