' Pages through the rows of any SELECT statement on SQL Server. The constructor runs a count(*)
' query over the statement once to fix the page count, and starts at page 1, or at page 0 when
' there are no rows. Each navigation function moves the shared page index within 1 to page_count
' and then fetches through Data. Data numbers the rows with row_number() and keeps only the slice
' for the current page.
Imports System
Imports System.Collections.Generic
Imports System.Data
Imports System.Data.SqlClient
Namespace velbevex.data.page
Public Class data_page_source

    Private _page_count As Integer = 0
    Private _page_index As Integer = 1
    Private _sqlcmd As velbevex.data.sql
    Private _default_connectionstring As String
    Private _page_size As Integer

    Public Sub New(connectionstring As String, sqlselectstring As String, page_size As Integer)

        _default_connectionstring = connectionstring
        _SqlSelectString = sqlselectstring
        _page_size = page_size
        _sqlcmd = New velbevex.data.sql(connectionstring, "")
        ' SQL Server requires an alias on a derived table, which is why the wrapped query is
        ' aliased as c.
        Dim rescount As Long = _sqlcmd.sqlcmd_Scalar("select count(*) from (" & sqlselectstring & ")as c", "1")
        If rescount = 0 Then
            _page_count = 0
            _page_index = 0
        Else
            ' Assigning the Double quotient to a Long rounds to the nearest value, with halves
            ' going to even. For 25 rows and a page size of 10, 2.5 becomes 2, so the check below
            ' raises it to 3. A page size of 0 gives Infinity, which overflows the conversion.
            Dim result As Long = rescount / page_size
            If result * page_size < rescount Then
                result = result + 1
            End If
            _page_count = result
            _page_index = 1
        End If
     
    End Sub

    Public ReadOnly Property page_count As Long
        Get
            Return _page_count
        End Get
    End Property


    Public ReadOnly Property page_index As String
        Get
            Return _page_index
        End Get

    End Property


    Public ReadOnly Property SqlSelectString As String

    ''' <summary>
    ''' A new size affects only later fetches; page_count keeps the value computed in the
    ''' constructor.
    ''' </summary>
    Public Property page_size As String
        Get
            Return _page_size
        End Get
        Set(value As String)
            _page_size = value
        End Set
    End Property

    Public Function GetData() As DataTable

        Return Data()

    End Function


    Public Function GetNextData() As DataTable
        ' An index of 0 marks an empty result, so no query is run.
        If _page_index = 0 Then
            Return Nothing
        End If
        ' On the last page the index stays the same, and that page is fetched again.
        If _page_index < _page_count Then
            _page_index += 1
        End If

        Return Data()
    End Function


    Public Function GetPreData() As DataTable
        If _page_index = 0 Then
            Return Nothing
        End If
        If _page_index <> 1 Then
            _page_index -= 1
        End If

        Return Data()
    End Function

    Public Function GetCoustData(page_index As Integer) As DataTable
        If _page_index = 0 Then
            Return Nothing
        End If
        ' A number outside 1 to page_count leaves the current page unchanged and re-fetches it.
        If page_index > 0 And page_index <= page_count Then
            _page_index = page_index
        End If

        Return Data()
    End Function

    Private Function Data() As DataTable
        Dim sqlstr As String = String.Empty
        ' This is the last row number on the current page; for page 3 with size 10 it is 30.
        Dim coust As Integer = _page_index * _page_size

        sqlstr = "select top " & page_size & " * from (select top " & page_size & " * from (select top " & coust.ToString & " * from (" & SqlSelectString & " )as a ) as b ) as c"

        ' top coust numbers only the rows up to the end of this page, and the filter keeps those
        ' after the previous page, so page 3 with size 10 keeps temprowid 21 to 30.
        sqlstr = "select top " & page_size & " * from (select top " & coust.ToString & " row_number() over(order by(select 0)) as temprowid,* from (" & SqlSelectString & " )as a ) as b where temprowid>" & (coust - _page_size).ToString

        Dim res As DataTable = _sqlcmd.Get_Table_Apd(sqlstr)
        ' Removes the helper numbering column so callers see only the statement's own columns.
        If res IsNot Nothing AndAlso res.Columns.Count > 0 Then
            res.Columns.Remove("temprowid")
        End If

        Return res
    End Function

End Class
End Namespace
