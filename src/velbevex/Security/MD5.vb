Imports System.Security.Cryptography
Namespace velbevex.Security
''' <summary>
''' The class is empty, with no members and no hashing logic.
''' </summary>
Public Class MD5

End Class
End Namespace
