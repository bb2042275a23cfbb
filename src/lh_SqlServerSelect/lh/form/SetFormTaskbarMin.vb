Namespace lh_SqlServerSelect.lh.form
Public Class SetFormTaskbarMin
    ''' <summary>
    ''' The body is empty, so calling this leaves the form unchanged.
    ''' </summary>
    Public Shared Sub SetForm(ls_form As System.Windows.Forms.Form)

    End Sub
End Class
End Namespace
