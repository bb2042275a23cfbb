Imports velbevex.data

Public Class SqlTests
    <Fact>
    Public Sub TheSqlHelperRunsStatementsAndReadsTheirResults()
        Dim sql As New sql(ConnectionString())
        sql.sqlcmd("drop table if exists fruit")
        ' sqlcmd's Boolean is False for the create statement and True for an insert that adds two
        ' rows.
        Assert.False(sql.sqlcmd("create table fruit(id int, name nvarchar(20), price float)"))
        Assert.True(sql.sqlcmd("insert into fruit values (1, 'apple', 1.5), (2, 'pear', 2.25)"))
        ' Scalar results come back as strings.
        Assert.Equal("2", sql.sqlcmd_Scalar("select count(*) from fruit"))
        ' max over no rows gives NULL, so the supplied default "none" is returned.
        Assert.Equal("none", sql.sqlcmd_Scalar("select max(name) from fruit where id > 5", "none"))
        ' getred hands back an open reader, and the Using block closes it.
        Using reader = sql.getred("select name from fruit order by id")
            Assert.True(reader.Read())
            Assert.Equal("apple", reader.GetString(0))
        End Using
        Dim table = sql.Get_Table_Apd("select * from fruit order by id")
        Assert.Equal(2, table.Rows.Count)
        ' The float column reads back as the Double 2.25.
        Assert.Equal(2.25, table.Rows(1)("price"))
        ' master exists on every SQL Server instance, so it serves as a name known to be present.
        Assert.True(sql.isDatabaseExists("master"))
        Assert.False(sql.isDatabaseExists("no_such_database"))
    End Sub

    <Fact>
    Public Sub ADatabaseNameSwitchesTheConnectionStringsDatabase()
        Dim sql As New sql(ConnectionString())
        ' The extra argument names the database the statement runs in, in place of the one in the
        ' connection string.
        sql.sqlcmd("drop table if exists shelf", "shop")
        sql.sqlcmd("create table shelf(item nvarchar(20))", "shop")
        Assert.True(sql.sqlcmd("insert into shelf values ('lamp')", "shop"))
        Assert.Equal("lamp", sql.Get_Table_Apd("select item from shelf", "shop").Rows(0)(0))
        Assert.True(sql.isDatabaseExists("shop"))
    End Sub

    <Theory, InlineData(False), InlineData(True)>
    Public Sub TheDatabaseGivenToTheConstructorIsTheOneADatabaseNameReplaces(copyInDialogs As Boolean)
        Dim depot As New sql(ConnectionString("depot"))
        depot.sqlcmd("drop table if exists crate")
        ' shop is set both in the connection string and as the constructor's database name. Each
        ' Theory case uses one of the two sql classes.
        Dim shop = If(copyInDialogs, CObj(New lh_SqlServerSelect.lh.data.sql(ConnectionString("shop"), "shop")), New sql(ConnectionString("shop"), "shop"))
        ' No message box appears, so none of the statements failed.
        Assert.Equal(0, MessageBoxesDuring(Sub()
                                               ' Naming depot here must send the statement there
                                               ' rather than to shop, which the depot-bound helper
                                               ' then confirms.
                                               shop.sqlcmd("create table crate(n int)", "depot")
                                               Assert.True(shop.sqlcmd("insert into crate values (7)", "depot"))
                                               Assert.Equal("7", depot.sqlcmd_Scalar("select max(n) from crate"))
                                           End Sub))
    End Sub

    <Fact>
    Public Sub TheHelpersGiveTheirConnectionsBack()
        ' One connection in the pool: a call that keeps its connection makes the next one time out.
        Dim onePool = ConnectionString() & "Max Pool Size=1;Connect Timeout=3;"
        ' The distinct Application Name values give each helper its own connection string, and so
        ' its own pool of one.
        Dim dialogs As New lh_SqlServerSelect.lh.data.sql(onePool & "Application Name=dialogs;")
        Dim library As New sql(onePool & "Application Name=library;")
        library.sqlcmd("drop table if exists tally")
        library.sqlcmd("create table tally(n int)")
        library.sqlcmd("insert into tally values (1)")
        Assert.Equal(0, MessageBoxesDuring(Sub()
                                               ' update takes column-to-value pairs and a where
                                               ' clause. Here n changes from 1 to 2.
                                               Assert.True(dialogs.update("tally", New Dictionary(Of String, String) From {{"n", "2"}}, "n = 1"))
                                               Assert.Equal("2", dialogs.sqlcmd_Scalar("select max(n) from tally"))
                                               ' Closing the reader must release its connection, or
                                               ' the next scalar call waits out the three-second
                                               ' timeout.
                                               dialogs.getred("select n from tally").Close()
                                               Assert.Equal("1", dialogs.sqlcmd_Scalar("select count(*) from tally"))
                                               Assert.Equal("2", library.sqlcmd_Scalar("select max(n) from tally"))
                                               library.getred("select n from tally").Close()
                                               Assert.Equal("1", library.sqlcmd_Scalar("select count(*) from tally"))
                                           End Sub))
    End Sub

    <Fact>
    Public Sub FailuresShowAMessageAndGiveNothing()
        Dim sql As New sql(ConnectionString())
        ' reader starts as "unset" and table as an empty table, so the Null checks prove that each
        ' call returned Nothing.
        Dim changed = True, table As New DataTable, reader As Object = "unset"
        ' Each of the three failing calls shows one message box.
        Assert.Equal(3, MessageBoxesDuring(Sub()
                                               changed = sql.sqlcmd("delete from no_such_table")
                                               table = sql.Get_Table_Apd("select * from no_such_table")
                                               reader = sql.getred("select * from no_such_table")
                                           End Sub))
        Assert.False(changed)
        Assert.Null(table)
        Assert.Null(reader)
        ' Replacing the password makes the login fail.
        Dim refused As New sql(ConnectionString().Replace(Password, "wrong"))
        ' A refused login answers False and shows no message box.
        Assert.Equal(0, MessageBoxesDuring(Sub() changed = refused.isDatabaseExists("master")))
        Assert.False(changed)
    End Sub

    <Fact>
    Public Sub ExecuteSqlFileConnectsWithTheDatabaseInConfigXml()
        ' config.xml is written beside the executable with the server, user, password and the
        ' database shop.
        IO.File.WriteAllText(IO.Path.Combine(Application.StartupPath, "config.xml"),
            "<config><data_base><data_base_ip>" & Server & "</data_base_ip><data_base_user>" & User &
            "</data_base_user><data_base_pwd>" & Password & "</data_base_pwd><data_base_instances>shop</data_base_instances></data_base></config>")
        ' Started from another folder, the program still reads the config.xml beside it.
        Dim folder = Environment.CurrentDirectory
        Environment.CurrentDirectory = IO.Path.GetTempPath()
        Try
            ' The expected string keeps the exact spacing that ConString builds.
            Assert.Equal("Data Source=" & Server & ";Initial Catalog=shop; User id=" & User & "; Password=" & Password, ExecuteSqlFile.ConString)
        Finally
            ' The folder is restored in Finally so that a failed assertion does not leave later
            ' tests running in the temp folder.
            Environment.CurrentDirectory = folder
        End Try
        ' Opening the connection confirms the string is usable and that it selects shop.
        ExecuteSqlFile.MyConnection.Open()
        Assert.Equal("shop", ExecuteSqlFile.MyConnection.Database)
        ExecuteSqlFile.MyConnection.Close()
    End Sub
End Class
