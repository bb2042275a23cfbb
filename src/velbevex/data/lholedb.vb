Imports System.Data.OleDb

Namespace velbevex.data
''' <summary>
''' Class with no members in the velbevex.data namespace.
''' </summary>
Public Class lholedb

End Class
End Namespace
