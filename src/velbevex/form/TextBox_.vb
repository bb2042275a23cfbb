' Empty class whose only member is a parameterless constructor.
Imports System.Windows.Forms

Namespace velbevex.form
Public Class TextBox_

    Public Sub New()

    End Sub

End Class
End Namespace
