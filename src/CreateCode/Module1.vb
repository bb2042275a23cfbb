' Creates one shared velbevex.data.sql helper and one shared Xml_Config settings store for the
' whole program.
Imports System.Data.SqlClient
Namespace CreateCode
Module Module1

    Public SqlServerHelp As New velbevex.data.sql
    Public config As New velbevex.config.Xml_Config("")

End Module
End Namespace
