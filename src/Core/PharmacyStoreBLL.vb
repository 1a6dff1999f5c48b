Imports System.Configuration
Imports Cylaza.Mediware.CAS.Domain
Imports Npgsql

Namespace Cylaza.Mediware.CAS.Core
    Public Class PharmacyStoreBLL
        ''' <summary>
        ''' This order sets the column order in both the SELECT and the upsert. Each entry must
        ''' match a DTO property OLN_&lt;MONTH&gt; and a column oln_&lt;month&gt;, because both are
        ''' reached by name at run time.
        ''' </summary>
        Private Shared ReadOnly Months As String() = {"JAN", "FEB", "MAR", "APR", "MAY", "JUN", "JUL", "AUG", "SEP", "OCT", "NOV", "DEC"}
        ''' <summary>
        ''' Yields "oln_jan, oln_feb, ..., oln_dec". It is used as is for the insert column list,
        ''' and with the prefix replaced as the aliased select list or the parameter list.
        ''' </summary>
        Private Shared ReadOnly MonthColumns As String = String.Join(", ", Array.ConvertAll(Months, Function(m) "oln_" & m.ToLower()))

        ''' <summary>
        ''' Each caller gets its own open connection and disposes it through Using; the connection
        ''' string comes from the PharmacyStore configuration entry.
        ''' </summary>
        Private Function OpenConnection() As NpgsqlConnection
            Dim _conn As New NpgsqlConnection(ConfigurationManager.ConnectionStrings("PharmacyStore").ConnectionString)
            _conn.Open()
            Return _conn
        End Function

        ''' <summary>
        ''' Returns one DTO per outlet that has a limit row for this head office and item, in outlet
        ''' code order; no matching rows gives an empty list.
        ''' </summary>
        Public Function LoadMonthlyIssueLimitDDL(ByVal hoCode As String, ByVal itemCode As String) As List(Of StoreIssueLimitDto)
            Dim _list As New List(Of StoreIssueLimitDto)
            ' Replacing "oln_" with "l.oln_" qualifies every month column with the limits table
            ' alias.
            Using _conn = OpenConnection(), _cmd As New NpgsqlCommand("SELECT l.ou_code, o.ou_desc, l.it_code, l.mh_code, l.oln_year, " & MonthColumns.Replace("oln_", "l.oln_") &
                    " FROM outlet_issue_limits l JOIN outlets o ON o.ou_code = l.ou_code WHERE l.mh_code = @mh_code AND l.it_code = @it_code ORDER BY l.ou_code", _conn)
                _cmd.Parameters.AddWithValue("mh_code", hoCode)
                _cmd.Parameters.AddWithValue("it_code", itemCode)
                Using _reader = _cmd.ExecuteReader()
                    While _reader.Read()
                        Dim _storeIssue As New StoreIssueLimitDto
                        ' Count is read before Add, so the third row read gets SLNO 3.
                        _storeIssue.SLNO = _list.Count + 1
                        _storeIssue.OU_CODE = _reader("ou_code")
                        _storeIssue.OU_DESC = _reader("ou_desc")
                        _storeIssue.IT_CODE = _reader("it_code")
                        _storeIssue.MH_CODE = _reader("mh_code")
                        _storeIssue.OLN_YEAR = _reader("oln_year")
                        For Each _month In Months
                            ' Sets OLN_JAN through OLN_DEC by late binding, converting each month
                            ' column to text to match the string properties.
                            CallByName(_storeIssue, "OLN_" & _month, CallType.Let, CStr(_reader("oln_" & _month.ToLower())))
                        Next
                        _list.Add(_storeIssue)
                    End While
                End Using
            End Using
            Return _list
        End Function

        Public Function LoadItemLookup(ByVal text As String) As Dictionary(Of String, String)
            ' Matches descriptions containing the text anywhere, ignoring case; strpos takes the
            ' text literally, so % and _ are not wildcards.
            Return LoadLookup("SELECT it_code, it_desc FROM items WHERE strpos(lower(it_desc), lower(@text)) > 0 ORDER BY it_desc", text, Nothing)
        End Function

        Public Function LoadOutletLookup(ByVal hoCode As String, ByVal text As String) As Dictionary(Of String, String)
            ' Same matching as the item lookup, restricted to outlets of the given head office.
            Return LoadLookup("SELECT ou_code, ou_desc FROM outlets WHERE mh_code = @mh_code AND strpos(lower(ou_desc), lower(@text)) > 0 ORDER BY ou_desc", text, hoCode)
        End Function

        Private Function LoadLookup(ByVal sql As String, ByVal text As String, ByVal hoCode As String) As Dictionary(Of String, String)
            Dim _lookup As New Dictionary(Of String, String)
            Using _conn = OpenConnection(), _cmd As New NpgsqlCommand(sql, _conn)
                _cmd.Parameters.AddWithValue("text", text)
                ' Both parameters are always bound; the item query does not use mh_code, and a
                ' Nothing head office is sent as empty text.
                _cmd.Parameters.AddWithValue("mh_code", If(hoCode, ""))
                Using _reader = _cmd.ExecuteReader()
                    While _reader.Read()
                        ' Codes are the keys, so a repeated code would keep the text of its last
                        ' row.
                        _lookup(_reader.GetString(0)) = _reader.GetString(1)
                    End While
                End Using
            End Using
            Return _lookup
        End Function

        ''' <summary>
        ''' Rows flagged Delete are deleted and rows flagged SaveNew or Update are upserted on
        ''' (mh_code, it_code, ou_code). Rows with no flag are skipped. All statements share one
        ''' transaction that commits only after every row has run, so an exception leaves the
        ''' transaction uncommitted when it is disposed.
        ''' </summary>
        Public Function SaveMonthlyIssueLimit(ByVal storeIssueList As List(Of StoreIssueLimitDto), ByVal hoCode As String) As List(Of StoreIssueLimitDto)
            Dim _insert As String = "INSERT INTO outlet_issue_limits (mh_code, it_code, ou_code, oln_year, " & MonthColumns & ") VALUES (@mh_code, @it_code, @ou_code, @oln_year, " & MonthColumns.Replace("oln_", "@oln_") &
                ") ON CONFLICT (mh_code, it_code, ou_code) DO UPDATE SET oln_year = EXCLUDED.oln_year"
            For Each _month In Months
                ' Appends ", oln_jan = EXCLUDED.oln_jan" and so on, so an existing row takes all
                ' twelve months as well as the year.
                _insert &= ", oln_" & _month.ToLower() & " = EXCLUDED.oln_" & _month.ToLower()
            Next
            Using _conn = OpenConnection(), _tran = _conn.BeginTransaction()
                For Each _storeIssue In storeIssueList
                    If Not (_storeIssue.Delete OrElse _storeIssue.SaveNew OrElse _storeIssue.Update) Then Continue For
                    ' Delete wins when several flags are set on one row.
                    Using _cmd As New NpgsqlCommand(If(_storeIssue.Delete, "DELETE FROM outlet_issue_limits WHERE mh_code = @mh_code AND it_code = @it_code AND ou_code = @ou_code", _insert), _conn, _tran)
                        ' The head office comes from the argument, not from each DTO's MH_CODE.
                        _cmd.Parameters.AddWithValue("mh_code", hoCode)
                        _cmd.Parameters.AddWithValue("it_code", _storeIssue.IT_CODE)
                        _cmd.Parameters.AddWithValue("ou_code", _storeIssue.OU_CODE)
                        If Not _storeIssue.Delete Then
                            ' Only the date part of OLN_YEAR is sent, typed as a PostgreSQL date.
                            _cmd.Parameters.AddWithValue("oln_year", NpgsqlTypes.NpgsqlDbType.Date, _storeIssue.OLN_YEAR.Date)
                            For Each _month In Months
                                ' Val reads the leading number of the text, so "12abc" gives 12
                                ' and empty text gives 0. CInt then rounds half to even, so "7.5"
                                ' becomes 8 and "6.5" becomes 6.
                                _cmd.Parameters.AddWithValue("oln_" & _month.ToLower(), CInt(Val(CallByName(_storeIssue, "OLN_" & _month, CallType.Get))))
                            Next
                        End If
                        _cmd.ExecuteNonQuery()
                    End Using
                Next
                _tran.Commit()
            End Using
            ' Returns the same list instance; its flags are not cleared.
            Return storeIssueList
        End Function
    End Class
End Namespace
