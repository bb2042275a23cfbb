Namespace velbevex.Security
''' <summary>
''' The class is empty, with no members and no encryption logic.
''' </summary>
Public Class RSA
End Class
End Namespace
