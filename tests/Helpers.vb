Imports System.Threading

''' <summary>
''' What the tests share: the stand-in's address and login, a wait that pumps the test thread's messages,
''' and a watcher that closes the message boxes the code shows.
''' </summary>
Module Helpers
    Public ReadOnly Server As String = If(Environment.GetEnvironmentVariable("STANDIN_SERVER"), "127.0.0.1,1433")
    Public ReadOnly User As String = If(Environment.GetEnvironmentVariable("STANDIN_USER"), "sa")
    Public ReadOnly Password As String = If(Environment.GetEnvironmentVariable("STANDIN_PASSWORD"), "Stand-in1")

    Public Function ConnectionString(Optional database As String = "master") As String
        Return "Data Source=" & Server & ";Initial Catalog=" & database & ";User ID=" & User & ";Password=" & Password & ";Pooling=true;"
    End Function

    ''' <summary>Pumps messages until the condition holds; False after the timeout.</summary>
    Public Function WaitFor(condition As Func(Of Boolean), Optional seconds As Integer = 30) As Boolean
        Dim deadline = DateTime.Now.AddSeconds(seconds)
        Do Until condition()
            If DateTime.Now > deadline Then Return False
            Application.DoEvents()
            Thread.Sleep(10)
        Loop
        Return True
    End Function

    ''' <summary>Runs the action while another thread closes each message box shown; returns how many.</summary>
    Public Function MessageBoxesDuring(action As Action) As Integer
        Dim closed = 0, running = True
        Dim watcher As New Thread(Sub()
                                      While running
                                          For Each box In OpenForms().Where(Function(f) f.GetType().Name = "MessageBoxForm" AndAlso f.Visible AndAlso f.IsHandleCreated)
                                              Try
                                                  box.Invoke(New MethodInvoker(AddressOf box.Close))
                                                  closed += 1
                                              Catch ex As Exception
                                              End Try
                                          Next
                                          Thread.Sleep(50)
                                      End While
                                  End Sub)
        watcher.IsBackground = True
        watcher.Start()
        Try
            action()
        Finally
            running = False
            watcher.Join()
        End Try
        Return closed
    End Function

    Public Function OpenForms() As List(Of Form)
        Try
            Return Application.OpenForms.Cast(Of Form)().ToList()
        Catch ex As InvalidOperationException
            Return New List(Of Form)
        End Try
    End Function

    ''' <summary>Raises a control's own event through its protected On method, as a user's input would.</summary>
    Public Sub Raise(target As Object, method As String, e As EventArgs)
        target.GetType().GetMethod(method, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance, Nothing, New Type() {e.GetType()}, Nothing).Invoke(target, New Object() {e})
    End Sub
End Module
