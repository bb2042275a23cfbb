Imports System.Windows.Forms
Namespace velbevex.data
''' <summary>
''' Class with no members in the velbevex.data namespace.
''' </summary>
Public Class ToExcel

End Class
End Namespace
