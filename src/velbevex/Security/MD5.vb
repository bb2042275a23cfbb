Imports System.Security.Cryptography
Namespace velbevex.security
Public Class MD5

End Class
End Namespace
