' Builds a SQL Server connection string from the data_base settings in config.xml, which sits
' beside the executable, and shares it through static members. ConString reads the file once and
' caches the result in default_connectionstring. MyConnection creates a single SqlConnection from
' ConString on first use and keeps it in Con for every caller.
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports System.Xml
Imports System.IO


Namespace velbevex.data
Public Class ExecuteSqlFile

    Public Shared default_connectionstring As String = String.Empty

    Public Shared ReadOnly Property ConString() As String
        Get

            ' A nonempty cached string skips the file read, so assigning default_connectionstring
            ' beforehand takes precedence over config.xml.
            If Not default_connectionstring = String.Empty Then

            Else
                Try
                    ' Without config.xml the current value, which is still empty here, is returned
                    ' and nothing is cached.
                    If Not IO.File.Exists(Application.StartupPath + "\config.xml") Then
                        Return default_connectionstring
                    End If
                    '读取数据库连接
                    Dim _xml As XmlDocument = New XmlDocument
                    _xml.Load(Application.StartupPath + "\config.xml")

                    Dim _node_data_base_ip As String = _xml.SelectSingleNode("/config/data_base/data_base_ip").InnerText
                    Dim _node_data_base_user As String = _xml.SelectSingleNode("/config/data_base/data_base_user").InnerText
                    Dim _node_data_base_pwd As String = _xml.SelectSingleNode("/config/data_base/data_base_pwd").InnerText
                    Dim _node_data_base_instances As String = _xml.SelectSingleNode("/config/data_base/data_base_instances").InnerText

                    default_connectionstring = "Data Source=" + _node_data_base_ip + ";Initial Catalog=" + _node_data_base_instances + "; User id=" + _node_data_base_user + "; Password=" + _node_data_base_pwd
                Catch ex As Exception
                    Throw ex
                End Try

            End If
            Return default_connectionstring
        End Get
    End Property

    Public Shared ReadOnly Property MyConnection() As SqlConnection
        Get
            ' The connection is created only on first access. Once Con is set, later changes to
            ' ConString do not reach it.
            If (Con Is Nothing) Then
                Con = New SqlConnection(ConString)
            End If
            Return Con
        End Get
    End Property
    Public Shared Con As SqlConnection

End Class
End Namespace
