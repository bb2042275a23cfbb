Imports System.Net
Imports System.Threading
Imports lh_SqlServerSelect

''' <summary>
''' The tests drive SelectServer and SelectSqlserverDialog in process: they show a form, fill its
''' text boxes, click its buttons, and then check its labels, its grid, its public properties and
''' the settings it saved. Connection checks run in the background, so the tests wait with WaitFor,
''' which pumps messages until a condition holds. MessageBoxesDuring counts and closes any message
''' boxes, which tells whether a path reported an error. The connection tests need the server, user
''' and password that Helpers reads from the environment. The list tests call the dialogs' result
''' handlers directly with ServerList, so they need no network search.
''' </summary>
Public Class DialogTests
    ''' <summary>
    ''' The first row has an instance name, which the dialog joins as localhost\SQLEXPRESS. SRV2 has
    ''' a null instance and a name that resolves to no address, which exercises the empty branches.
    ''' </summary>
    Private Shared Function ServerList() As DataTable
        ' The shape of SqlDataSourceEnumerator.GetDataSources.
        Dim table As New DataTable()
        For Each column In {"ServerName", "InstanceName", "IsClustered", "Version"}
            table.Columns.Add(column)
        Next
        table.Rows.Add("localhost", "SQLEXPRESS", "No", "11.0")
        table.Rows.Add("SRV2", DBNull.Value, "No", "11.0")
        Return table
    End Function

    <Fact>
    Public Sub CheckingTheConnectionSucceedsWithTheServersLogin()
        Using dialog As New SelectSqlserverDialog(False)
            dialog.Show()
            dialog.TextBox_服务器地址.Text = Server
            dialog.TextBox_服务器账号.Text = User
            dialog.TextBox_服务器密码.Text = Password
            dialog.Button4.PerformClick()
            ' The button is enabled again only once the background check has finished. Both
            ' conditions are awaited so that a label still showing its earlier text does not pass.
            ' Assert.Matches then pins the label to 成功 followed by a timestamp.
            Assert.True(WaitFor(Function() dialog.Button4.Enabled AndAlso dialog.Label_server_info.Text.StartsWith("成功")))
            Assert.Matches("^成功 \d{4}-\d\d-\d\d \d\d:\d\d:\d\d$", dialog.Label_server_info.Text)
        End Using
    End Sub

    <Fact>
    Public Sub CheckingTheConnectionFailsWithAWrongPasswordAndNeedsAnAddress()
        Using dialog As New SelectSqlserverDialog(False)
            dialog.Show()
            dialog.TextBox_服务器地址.Text = Server
            dialog.TextBox_服务器账号.Text = User
            dialog.TextBox_服务器密码.Text = "wrong"
            dialog.Button4.PerformClick()
            Assert.True(WaitFor(Function() dialog.Button4.Enabled AndAlso dialog.Label_server_info.Text.StartsWith("失败 ")))
            ' With a blank address the click must start no check at all, so the label keeps the
            ' text that was set just before.
            dialog.TextBox_服务器地址.Text = " "
            dialog.Label_server_info.Text = "检查信息"
            dialog.Button4.PerformClick()
            Assert.Equal("检查信息", dialog.Label_server_info.Text)
        End Using
    End Sub

    <Fact>
    Public Sub SelectServerSavesTheNameEncryptedAndShowsItAgain()
        ' The shared settings are emptied so that the first form starts with no saved name.
        Xml_config.XmlDocument.DocumentElement.RemoveAll()
        Using first As New SelectServer(False)
            first.Show()
            Assert.Equal("", first.TextBox_ServerNanme.Text)
            first.TextBox_ServerNanme.Text = "db-host"
            ' No message box appears: saving a name closes the form and disposes it.
            Assert.Equal(0, MessageBoxesDuring(Sub() first.Button1.PerformClick()))
            Assert.Equal("db-host", first.GetServerNanme)
            Assert.True(first.IsDisposed)
        End Using
        ' A new Xml_Config instance is read so that the check does not go through the shared
        ' instance the forms use. The stored value must differ from the plain name and must decode
        ' back to it.
        Dim stored = New lh.config.Xml_Config().Read("GetServerNanme")
        Assert.NotEqual("db-host", stored)
        Assert.Equal("db-host", lh.security.DES.Decode(stored, "lh_security_des_encode_and_decode"))
        Using again As New SelectServer(False)
            again.Show()
            Assert.Equal("db-host", again.TextBox_ServerNanme.Text)
            Raise(again.Label_close, "OnClick", EventArgs.Empty)
            Assert.True(again.IsDisposed)
        End Using
    End Sub

    <Fact>
    Public Sub SelectServerSearchesAndTakesAServerFromTheList()
        Using form As New SelectServer(False)
            form.Show()
            form.Button2.PerformClick()
            ' Each button slides its panel into view, which is seen as the panel's Left becoming
            ' 0.
            Assert.Equal(0, form.Panel_查看服务器.Left)
            form.Button4.PerformClick()
            Assert.Equal(0, form.Panel_服务器设置.Left)
            ' Mono has no GetDataSources: the search's failure branch shows the error and gives the buttons back.
            Assert.Equal(1, MessageBoxesDuring(Sub()
                                                   form.Button5.PerformClick()
                                                   Assert.False(form.Button5.Enabled)
                                                   Assert.True(WaitFor(Function() form.Button5.Enabled AndAlso form.Button3.Enabled))
                                               End Sub))
            Assert.Equal(2, form.DataGridView1.ColumnCount)
            ' These calls feed the handler the way the background search would: first type 1, then
            ' type 2 with the table. The grid is filled without any real search.
            form.handes_type_2(New SelectServer.teminfo With {.type = 1})
            ' SRV2 resolves to no address: it keeps its row, with an empty address.
            form.handes_type_2(New SelectServer.teminfo With {.type = 2, .table = ServerList()})
            Dim address = Dns.GetHostAddresses("localhost").First().ToString()
            Assert.Equal(address, form.DataGridView1.Rows(0).Cells(1).Value)
            Assert.Null(form.DataGridView1.Rows(1).Cells(1).Value)
            form.DataGridView1.Rows(0).Selected = True
            form.Button3.PerformClick()
            Assert.Equal("localhost", form.GetServerNanme)
            Assert.Equal(address, form.GetServerAdress)
            ' The name is cleared so that only the double-click can set it again.
            form.GetServerNanme = ""
            Raise(form.DataGridView1, "OnCellContentDoubleClick", New DataGridViewCellEventArgs(0, 0))
            Assert.Equal("localhost", form.GetServerNanme)
            form.DataGridView1.ClearSelection()
            form.DataGridView1.Rows(1).Selected = True
            ' Choosing SRV2, which has no address, only copies its name into the text box; the
            ' name already taken stays localhost.
            form.Button3.PerformClick()
            Assert.Equal("SRV2", form.TextBox_ServerNanme.Text)
            Assert.Equal("localhost", form.GetServerNanme)
        End Using
    End Sub

    <Fact>
    Public Sub SelectSqlserverDialogSavesItsFieldsEncryptedAndRestoresThem()
        Using first As New SelectSqlserverDialog(False)
            first.Show()
            first.TextBox_服务器地址.Text = "db-host,1433"
            first.TextBox_服务器账号.Text = "reader"
            first.TextBox_服务器密码.Text = "p@ss"
            Assert.Equal(0, MessageBoxesDuring(Sub() first.Button5.PerformClick()))
            ' The connection string is built from the three fields, with master as the catalog and
            ' pooling on, and the password is stored encrypted, not as typed.
            Assert.Equal("Data Source=db-host,1433;Initial Catalog=master;User ID=reader;Password=p@ss;Pooling=true;", first.GetSelectedSqlconnectionstring)
            Assert.True(first.IsDisposed)
        End Using
        Dim stored = New lh.config.Xml_Config().Read("GetSelectedUserPasswrod")
        Assert.NotEqual("p@ss", stored)
        Assert.Equal("p@ss", lh.security.DES.Decode(stored, "6t5f%3"))
        Using again As New SelectSqlserverDialog(False)
            again.Show()
            Assert.Equal("db-host,1433", again.TextBox_服务器地址.Text)
            Assert.Equal("reader", again.TextBox_服务器账号.Text)
            Assert.Equal("p@ss", again.TextBox_服务器密码.Text)
        End Using
    End Sub

    <Fact>
    Public Sub SelectSqlserverDialogShowsEachPanelAndTakesAServerFromTheList()
        Using dialog As New SelectSqlserverDialog(False)
            dialog.Show()
            dialog.RadioButton2.Checked = True
            Assert.Equal(0, dialog.Panel_服务器设置.Left)
            dialog.RadioButton1.Checked = True
            Assert.Equal(0, dialog.Panel_查看服务器.Left)
            dialog.handes_type_(New SelectSqlserverDialog.teminfo With {.type = 1})
            dialog.handes_type_(New SelectSqlserverDialog.teminfo With {.type = 2, .table = ServerList()})
            ' The headers are mapped by the table column each grid column is bound to, so the
            ' check holds whatever order the columns have.
            Dim headers = dialog.DataGridView1.Columns.Cast(Of DataGridViewColumn)().ToDictionary(Function(c) c.DataPropertyName, Function(c) c.HeaderText.Trim())
            Assert.Equal("Sql名称", headers("ServerName"))
            Assert.Equal("实例名称", headers("InstanceName"))
            Assert.Equal("是否群集", headers("IsClustered"))
            Assert.Equal("版本", headers("Version"))
            dialog.DataGridView1.Rows(0).Selected = True
            dialog.Button3.PerformClick()
            Assert.Equal("localhost\SQLEXPRESS", dialog.TextBox_服务器地址.Text)
            dialog.DataGridView1.Rows(1).Selected = True
            ' The double-click is raised through the grid's protected method with a left button
            ' and two clicks, as a user's input would raise it.
            Raise(dialog.DataGridView1, "OnCellMouseDoubleClick", New DataGridViewCellMouseEventArgs(0, 1, 0, 0, New MouseEventArgs(MouseButtons.Left, 2, 0, 0, 0)))
            Assert.Equal("SRV2", dialog.TextBox_服务器地址.Text)
        End Using
    End Sub

    <Fact>
    Public Sub ClosingTheDialogWhileTheConnectionIsCheckedEndsTheCheckQuietly()
        Dim failure As Exception = Nothing
        Using dialog As New SelectSqlserverDialog(False)
            dialog.Show()
            dialog.TextBox_服务器地址.Text = Server
            dialog.TextBox_服务器账号.Text = User
            dialog.TextBox_服务器密码.Text = "wrong"
            ' The user closes the dialog as soon as the check has started.
            AddHandler dialog.Button4.EnabledChanged, Sub() If Not dialog.Button4.Enabled Then dialog.Close()
            ' chulishi is run on its own thread, as the button would run it. Any exception that
            ' escapes is kept in failure and must be Nothing at the end.
            Dim check As New Thread(Sub()
                                        Try
                                            dialog.chulishi()
                                        Catch ex As Exception
                                            failure = ex
                                        End Try
                                    End Sub)
            check.Start()
            Assert.True(WaitFor(Function() Not check.IsAlive))
            Assert.True(dialog.IsDisposed)
        End Using
        Assert.Null(failure)
    End Sub

    <Theory, InlineData(0), InlineData(1), InlineData(2), InlineData(3)>
    Public Sub BothDialogsTakeEachBackground(choice As Integer)
        ' Each of the four choices must give both dialogs a background image.
        Using server As New SelectServer(False, choice), dialog As New SelectSqlserverDialog(False, choice)
            Assert.NotNull(server.BackgroundImage)
            Assert.NotNull(dialog.BackgroundImage)
        End Using
    End Sub
End Class
