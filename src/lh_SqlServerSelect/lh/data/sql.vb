Imports System.Data.SqlClient

Namespace lh_SqlServerSelect.lh.data
Class sql
    ''' <summary>
    ''' All methods except sqlcmd and the database-existence checks connect with this string
    ''' unchanged.
    ''' </summary>
    Public default_connectionstring As String = String.Empty
    ''' <summary>
    ''' Used as the search text when another database is swapped into the connection string, so it
    ''' must appear in default_connectionstring exactly as written.
    ''' </summary>
    Public default_databasename As String = "master"
    Public Sub New()

    End Sub
    Public Sub New(ByVal connectionstring As String, Optional ByVal default_databasename As String = "")
        default_connectionstring = connectionstring
        If Not String.IsNullOrEmpty(default_databasename) Then Me.default_databasename = default_databasename
    End Sub
    ''' <summary>
    ''' Runs a non-query command, optionally against another database, by replacing every occurrence
    ''' of default_databasename in the connection string. Example: "Server=.;Database=master" with
    ''' databasename "shop" becomes "Server=.;Database=shop". Returns True only when the reported
    ''' affected-row count is above zero. After an exception the message is shown and the function
    ''' ends without a Return, so it gives False.
    ''' </summary>
    Public Function sqlcmd(ByVal sqlcmda As String, Optional ByVal databasename As String = "") As Boolean
        Dim _base_connectionstring As String = default_connectionstring
        If String.IsNullOrEmpty(databasename) = False Then
            _base_connectionstring = _base_connectionstring.Replace(default_databasename, databasename)
        End If
        Using cn As New SqlConnection(_base_connectionstring)

            Dim command As New SqlCommand(sqlcmda, cn)
            Try
                cn.Open()
                Dim i = command.ExecuteNonQuery()
                If i > 0 Then
                    Return True
                Else
                    Return False
                End If
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try


        End Using
    End Function

    Public Function insert(ByVal tablename As String, ByVal DataColumns() As String, ByVal DataValues() As String) As Boolean

        Using cnn As New SqlConnection(default_connectionstring)
            Try
                cnn.Open()
                Dim ins_sql As String = String.Empty
                Dim collist As String = String.Empty
                For Each li In DataColumns
                    collist += li + ","
                Next
                ' Removes the trailing comma. An empty column or value array makes the length -1,
                ' which throws and ends in the Catch, so the function returns False.
                collist = collist.Substring(0, collist.Length - 1)
                Dim valuelist As String = String.Empty
                Dim parms As New List(Of SqlParameter)
                For Each li In DataValues
                    ' The name is built from parms.Count before the parameter is added, so the
                    ' placeholder in the text and the parameter name always carry the same index.
                    valuelist += "@p" & parms.Count & ","
                    parms.Add(New SqlParameter("@p" & parms.Count, If(li, String.Empty)))
                Next
                valuelist = valuelist.Substring(0, valuelist.Length - 1)

                ins_sql = "insert into [" + tablename + "] (" + collist + ") values(" + valuelist + ")"

                Dim command As New SqlCommand(ins_sql, cnn)
                command.Parameters.AddRange(parms.ToArray())
                Dim i = command.ExecuteNonQuery()

                If i > 0 Then
                    Return True
                Else
                    Return False
                End If
            Catch ex As Exception
                If cnn.State = ConnectionState.Open Then
                    cnn.Close()
                End If
                MsgBox(ex.Message)
            End Try


        End Using
    End Function

    Public Function update(ByVal tablename As String, ByVal namevalues As Dictionary(Of String, String), Optional ByVal ifwhere As String = "") As Boolean

        Using cnn As New SqlConnection(default_connectionstring)
            Try
                cnn.Open()
                Dim ins_sql As String = String.Empty
                Dim namevalue As String = String.Empty
                Dim parms As New List(Of SqlParameter)
                For Each li In namevalues
                    namevalue += li.Key + " = @p" & parms.Count & ","
                    parms.Add(New SqlParameter("@p" & parms.Count, If(li.Value, String.Empty)))
                Next
                namevalue = namevalue.Substring(0, namevalue.Length - 1)
                ins_sql = "update " + tablename + " set " + namevalue + If(String.IsNullOrEmpty(ifwhere), "", " where " + ifwhere)

                Dim command As New SqlCommand(ins_sql, cnn)
                command.Parameters.AddRange(parms.ToArray())
                Dim i = command.ExecuteNonQuery()

                If i > 0 Then
                    Return True
                Else
                    Return False
                End If


            Catch ex As Exception
                If cnn.State = ConnectionState.Open Then
                    cnn.Close()
                End If
                MsgBox(ex.Message)
            End Try
        End Using

    End Function

    ''' <summary>
    ''' Returns the first column of the first row as a string, or devale when that value is DBNull.
    ''' After an error a message is shown and the result is Nothing.
    ''' </summary>
    Public Function sqlcmd_Scalar(ByVal sqlcomd As String, Optional ByVal devale As String = "") As String

        Using cn As New SqlConnection(default_connectionstring)
            Dim _command As New SqlCommand(sqlcomd, cn)
            Try
                cn.Open()

                Dim _o = _command.ExecuteScalar()
                If IsDBNull(_o) Then
                    Return devale
                Else
                    Return CStr(_o)
                End If
            Catch ex As Exception
                If cn.State = ConnectionState.Open Then
                    cn.Close()
                End If
                MsgBox(ex.Message)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' The connection is not in a Using block because the returned reader needs it open.
    ''' CommandBehavior.CloseConnection closes it when the caller closes the reader, so callers must
    ''' close or dispose the reader. On failure the result is Nothing.
    ''' </summary>
    Public Function getred(ByVal sqlcomd As String) As SqlDataReader

        Dim cn As New SqlConnection(default_connectionstring)
        Using _command As New SqlCommand(sqlcomd, cn)
            Try
                cn.Open()

                getred = _command.ExecuteReader(CommandBehavior.CloseConnection)

            Catch ex As Exception
                If cn.State = ConnectionState.Open Then
                    cn.Close()
                End If
                MsgBox("执行时出错，原因：" + ex.Message)
            End Try
        End Using

    End Function


    ''' <summary>
    ''' SqlDataAdapter opens and closes its own connection during Fill. On error a message is shown
    ''' and Nothing is returned.
    ''' </summary>
    Public Function Get_Table_Apd(ByVal sqlcomd As String) As DataTable

        Dim cmd As New SqlDataAdapter(sqlcomd, default_connectionstring)
        Dim _dta As New DataTable
        Try
            cmd.Fill(_dta)
            Return _dta
        Catch ex As Exception
            MsgBox("获取表时出错，原因：" + ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' SqlCommandBuilder derives INSERT, UPDATE and DELETE commands from the select text, which
    ''' therefore has to return a primary-key or unique column of a single table. The result is the
    ''' number of rows the adapter saved from the table's pending changes.
    ''' </summary>
    Public Function update_table_apd(ByVal sqlcmd As String, ByVal nowdatatable As DataTable) As Integer

        Using cn As New SqlConnection(default_connectionstring)
            Dim _apd As New SqlDataAdapter
            _apd.SelectCommand = New SqlCommand(sqlcmd, cn)
            Dim _b As New SqlCommandBuilder(_apd)
            Return _apd.Update(nowdatatable)
        End Using

    End Function

    ''' <summary>
    ''' Tests whether a connection opens, targeting databasename when one is given and "master"
    ''' otherwise, using the same string-replace substitution as sqlcmd. Any exception returns
    ''' False.
    ''' </summary>
    Public Function isDatabaseConnection(Optional ByVal databasename As String = "") As Boolean
        Dim _base_connectionstring As String = default_connectionstring
        If String.IsNullOrEmpty(databasename) = False Then
            _base_connectionstring = _base_connectionstring.Replace(default_databasename, databasename)
        Else
            _base_connectionstring = _base_connectionstring.Replace(default_databasename, "master")
        End If

        If String.IsNullOrEmpty(default_connectionstring) = True Then
            Return False
        End If
        Using cn As New SqlConnection(_base_connectionstring)

            Try
                cn.Open()
                If cn.State = ConnectionState.Open Then
                    Return True
                Else
                    cn.Close()
                End If
            Catch ex As Exception
                If cn.State = ConnectionState.Open Then
                    cn.Close()
                End If
                Return False
            End Try
            Return False
        End Using
    End Function

    ''' <summary>
    ''' Always queries master's sysdatabases with a parameterised name, so the answer does not
    ''' depend on the database the connection string names. Any error, such as a failed login,
    ''' returns False.
    ''' </summary>
    Public Function isDatabaseExists(ByVal databasename As String) As Boolean
        Dim _base_connectionstring As String = default_connectionstring
        _base_connectionstring = _base_connectionstring.Replace(default_databasename, "master")

        Using cn As New SqlConnection(_base_connectionstring)

            Try
                cn.Open()
                Dim sqlsta As String = "select count(1) from sysdatabases where name=@name"
                Dim comm As New SqlCommand(sqlsta, cn)
                comm.Parameters.AddWithValue("@name", databasename)
                If CInt(comm.ExecuteScalar()) > 0 Then
                    Return True
                Else
                    Return False
                End If

            Catch ex As Exception
                If cn.State = ConnectionState.Open Then
                    cn.Close()
                End If
                Return False
            End Try

        End Using
    End Function

#Region "获取服务器列表。"
    ''' <summary>
    ''' 获取服务器列表。
    ''' </summary>
    Public Function GetServerInfo() As DataTable
        ' SqlDataSourceEnumerator browses the local network for SQL Server instances, and the
        ' table has ServerName, InstanceName, IsClustered and Version columns. Instances that do
        ' not answer in time are missing from the result.
        Dim oSQLServer As System.Data.Sql.SqlDataSourceEnumerator
        Dim oDataTable As DataTable
        oSQLServer = System.Data.Sql.SqlDataSourceEnumerator.Instance
        oDataTable = oSQLServer.GetDataSources()

        Return oDataTable
    End Function
#End Region

#Region "分离数据库。"
    ''' <summary>
    ''' 分离数据库。
    ''' </summary>
    Public Function Database_分离(databasename As String) As Boolean
        ' A database that is already absent counts as detached. Single quotes are doubled because
        ' the name is placed inside a SQL string literal.
        If (Not Me.isDatabaseExists(databasename)) Then Return True
        Dim sqllanguage As String = "exec sp_dboption '" + Replace(databasename, "'", "''") + "','single user',true"
        sqllanguage += vbCrLf + "exec sp_detach_db '" + Replace(databasename, "'", "''") + "',true"
        ' The script runs against master because a database cannot be detached while connected to
        ' it. Success is judged by the second existence check, not by sqlcmd's return value.
        Me.sqlcmd(sqllanguage, "master")
        If (Not Me.isDatabaseExists(databasename)) Then Return True
        Return False
    End Function
#End Region

#Region "附加数据库。"
    ''' <summary>
    ''' Attaches using only the primary data file, with quotes doubled for the string literals. The
    ''' SQL is echoed to the console, and success is judged only by whether the database exists
    ''' afterwards.
    ''' </summary>
    Public Function Database_附加(databasename As String, MDF_fielname As String) As Boolean

        Dim sqllang As String = String.Empty
        sqllang += "exec sp_attach_db @dbname = N'" + Replace(databasename, "'", "''") + "'," + vbCrLf + _
            "@filename1 = N'" + Replace(MDF_fielname, "'", "''") + "'"

        Me.sqlcmd(sqllang, "master")
        Console.WriteLine(sqllang)
        If Me.isDatabaseExists(databasename) Then
            Return True
        Else
            Return False
        End If
    End Function
#End Region

#Region "备份数据库。"
    ''' <summary>
    ''' 备份数据库。
    ''' </summary>
    Public Function Database_备份(databasename As String, filename As String) As Boolean
        ' The name is bracket-quoted with "]" doubled, and the path is a quoted literal. BACKUP
        ' writes to the path on the server, but the result is File.Exists on this machine, so True
        ' needs both to see the same file.
        Dim sqllang As String = "BACKUP database [" + Replace(databasename, "]", "]]") + "] to disk='" + Replace(filename, "'", "''") + "'"
        Me.sqlcmd(sqllang)
        If IO.File.Exists(filename) Then
            Return True
        Else
            Return False
        End If
    End Function
#End Region

#Region "还原数据库。"
    ''' <summary>
    ''' Without savedir the files are restored to their original locations. With savedir, the files
    ''' are moved to savedir + name + ".mdf" and "_log.ldf". Example: savedir "D:\data\" and "shop"
    ''' give D:\data\shop.mdf and D:\data\shop_log.ldf. savedir must therefore end with a path
    ''' separator. The MOVE clauses require the backup's logical file names to equal databasename
    ''' and databasename_log.
    ''' </summary>
    Public Function Database_还原(bak_filename As String, databasename As String, Optional savedir As String = "") As Boolean

        Dim sqllang As String = String.Empty
        If String.IsNullOrEmpty(savedir) Then
            sqllang += "RESTORE database [" + Replace(databasename, "]", "]]") + "] from disk ='" + Replace(bak_filename, "'", "''") + "'"
        Else
            Dim mdf As String = savedir + databasename + ".mdf"
            Dim ldf As String = savedir + databasename + "_log.ldf"
            sqllang += "RESTORE database [" + Replace(databasename, "]", "]]") + "] from disk ='" + Replace(bak_filename, "'", "''") + "'" + _
                " WITH MOVE '" + Replace(databasename, "'", "''") + "' to '" + Replace(mdf, "'", "''") + "', MOVE '" + Replace(databasename, "'", "''") + "_log' to'" + Replace(ldf, "'", "''") + "'"
            Console.WriteLine(sqllang)
        End If

        ' The command runs against master so that the target database is not in use by this
        ' connection. Success is judged by whether the database exists afterwards.
        Me.sqlcmd(sqllang, "master")
        If Me.isDatabaseExists(databasename) Then
            Return True
        Else
            Return False
        End If
    End Function
#End Region

End Class
End Namespace
