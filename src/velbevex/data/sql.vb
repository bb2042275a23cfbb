' Wraps ADO.NET calls to SQL Server around an instance connection string: non-query execution,
' scalar reads, data readers, DataTable fills and a database existence check. Every method except
' getred holds its connection open only for the duration of the call. Switching databases works by
' text replacement inside the connection string, so default_databasename, or the literal "master",
' must appear there. Most errors are shown in a message box rather than thrown, and the function
' then returns its type's default, False or Nothing.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Windows.Forms


Namespace velbevex.data
Public Class sql
    Public default_connectionstring As String = String.Empty
    Public default_databasename As String = "master"

    Public Sub New()
    End Sub

    ''' <summary>
    ''' A nonempty default_databasename names the database in connectionstring; otherwise the field
    ''' stays "master".
    ''' </summary>
    Public Sub New(connectionstring As String, Optional default_databasename As String = "")
        default_connectionstring = connectionstring
        If Not String.IsNullOrEmpty(default_databasename) Then Me.default_databasename = default_databasename
    End Sub

    ''' <summary>
    ''' Returns True only when the statement reports more than zero affected rows. Statements that
    ''' affect no rows give False, as does DDL, which reports -1. Any exception also gives False
    ''' after its message is shown.
    ''' </summary>
    Public Function sqlcmd(sqlcmda As String, Optional databasename As String = "") As Boolean
        Dim str As String = default_connectionstring
        If Not String.IsNullOrEmpty(databasename) Then
            ' Switches database by text replacement: every default_databasename in the string
            ' becomes databasename.
            str = str.Replace(default_databasename, databasename)
        End If

        ' Using closes the connection on every exit path, including the Return inside Try.
        Using SqlCon As New SqlConnection(str)

            Dim cmd As New SqlCommand(sqlcmda, SqlCon)

            Try
                SqlCon.Open()

                Dim num As Integer = cmd.ExecuteNonQuery()

                If num > 0 Then
                    Return True
                Else
                    Return False
                End If
            Catch ex As Exception
                MsgBox(ex.Message)

            End Try
        End Using
    End Function


    Public Function sqlcmd_Scalar(sqlcomd As String, Optional devale As String = "") As String
        Using SqlCon As New SqlConnection(default_connectionstring)
            Dim cmd As New SqlCommand(sqlcomd, SqlCon)

            Try
                SqlCon.Open()
                Dim var As Object = cmd.ExecuteScalar()

                ' A DBNull result yields devale. ExecuteScalar returns Nothing when there is no
                ' row, which is not DBNull, so that case returns Nothing rather than devale. Other
                ' values are converted to String on return.
                If IsDBNull(var) Then
                    Return devale
                Else
                    Return var
                End If


            Catch ex As Exception

                If SqlCon.State = ConnectionState.Open Then
                    SqlCon.Close()
                End If

                MsgBox(ex.Message)

            End Try
        End Using
    End Function


    ''' <summary>
    ''' The connection is left open for the returned reader to use; closing the reader closes it.
    ''' Returns Nothing on failure.
    ''' </summary>
    Public Function getred(sqlcomd As String) As SqlDataReader

        Dim SqlCon As New SqlConnection(default_connectionstring)
        Using cmd As New SqlCommand(sqlcomd, SqlCon)

            Try
                SqlCon.Open()
                getred = cmd.ExecuteReader(CommandBehavior.CloseConnection)
            Catch ex As Exception

                If SqlCon.State = ConnectionState.Open Then
                    SqlCon.Close()
                End If


                MsgBox("Sql错误!" + ex.Message)

            End Try
        End Using

    End Function

    Public Function Get_Table_Apd(sqlcomd As String, StrName As String) As DataTable
        ' This overload assumes the connection string names master. It replaces every occurrence
        ' of that text with StrName, independent of default_databasename.
        Dim sqlapd As New SqlDataAdapter(sqlcomd, default_connectionstring.Replace("master", StrName))
        Dim dt As New DataTable
        Try
            sqlapd.Fill(dt)
            Get_Table_Apd = dt
        Catch ex As Exception
            MsgBox("加载数据出错：" + ex.Message)

        End Try
    End Function

    Public Function Get_Table_Apd(sqlcomd As String) As DataTable
        Dim sqlapd As New SqlDataAdapter(sqlcomd, default_connectionstring)
        Dim dt As New DataTable
        Try
            sqlapd.Fill(dt)
            Get_Table_Apd = dt
        Catch ex As Exception
            MsgBox("加载数据出错：" + ex.Message)

        End Try
    End Function

    Public Function isDatabaseExists(databasename As String) As Boolean

        Dim str As String = default_connectionstring
        ' Points the connection at master, where sysdatabases lists every database. A row with a
        ' matching name means the database exists, and any failure returns False without a
        ' message.
        str = str.Replace(default_databasename, "master")


        Using SqlCon As New SqlConnection(str)
            Try
                SqlCon.Open()
                Dim sqlstr As String = "SELECT * FROM sysdatabases WHERE name=@name"
                Dim cmd As New SqlCommand(sqlstr, SqlCon)
                cmd.Parameters.AddWithValue("@name", If(databasename, String.Empty))

                Dim rd As SqlDataReader = cmd.ExecuteReader()
                If rd.HasRows Then
                    Return True
                Else
                    Return False
                End If

            Catch ex As Exception
                If SqlCon.State = ConnectionState.Open Then
                    SqlCon.Close()
                End If
                Return False
            End Try

        End Using
    End Function

End Class
End Namespace
