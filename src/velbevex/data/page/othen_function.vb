' Declares an empty public class named othen_function in velbevex.data.page.
Namespace velbevex.data.page
Public Class othen_function

End Class
End Namespace
