Imports System.Threading
Imports lh_SqlServerSelect

Public Class StartTests
    <Fact>
    Public Sub TheProgramStartsWithTheSqlServerDialogAndItsResources()
        ' Windows Forms needs a single-threaded apartment, so the application runs on its own STA
        ' thread.
        Dim runner As New Thread(Sub() Call New My.MyApplication().Run(New String() {}))
        runner.SetApartmentState(ApartmentState.STA)
        runner.Start()
        Dim dialog As SelectSqlserverDialog = Nothing
        Assert.True(SpinWait.SpinUntil(Function()
                                           ' The open forms are polled for up to 30 seconds until
                                           ' the dialog appears among them.
                                           dialog = OpenForms().OfType(Of SelectSqlserverDialog)().FirstOrDefault()
                                           Return dialog IsNot Nothing
                                       End Function, 30000))
        ' Closing it before its first panel has slid in would leave Mono's message loop running.
        Assert.True(SpinWait.SpinUntil(Function() CBool(dialog.Invoke(New Func(Of Boolean)(Function() dialog.Panel_main.Controls.Cast(Of Control).Any(Function(c) c.Left = 0)))), 30000))
        Assert.NotNull(dialog.BackgroundImage)
        Assert.NotNull(dialog.PictureBox1.Image)
        ' Clicking the close label must end the message loop, which the thread's Join within 30
        ' seconds confirms.
        dialog.Invoke(New MethodInvoker(Sub() Raise(dialog.Label_close, "OnClick", EventArgs.Empty)))
        Assert.True(runner.Join(30000))
    End Sub
End Class
