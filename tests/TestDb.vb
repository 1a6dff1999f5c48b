Imports System.Configuration
Imports Npgsql

' Test data: each test works on an item of its own, in the database the hosted page uses.
Public Module TestDb
    Private Function Open() As NpgsqlConnection
        Dim _conn As New NpgsqlConnection(ConfigurationManager.ConnectionStrings("PharmacyStore").ConnectionString)
        _conn.Open()
        Return _conn
    End Function

    ' Makes the item exist with no limits, then gives each outlet a limit of (its position + 1) * 10 in every month.
    Public Sub Seed(ByVal itemCode As String, ByVal ParamArray outletCodes As String())
        Using _conn = Open()
            Using _cmd As New NpgsqlCommand("INSERT INTO items (it_code, it_desc) VALUES (@it, 'Test item ' || @it) ON CONFLICT DO NOTHING; DELETE FROM outlet_issue_limits WHERE it_code = @it", _conn)
                _cmd.Parameters.AddWithValue("it", itemCode)
                _cmd.ExecuteNonQuery()
            End Using
            For _index = 0 To outletCodes.Length - 1
                Using _cmd As New NpgsqlCommand("INSERT INTO outlet_issue_limits VALUES ('HO1', @it, @ou, DATE '2026-01-01', @q, @q, @q, @q, @q, @q, @q, @q, @q, @q, @q, @q)", _conn)
                    _cmd.Parameters.AddWithValue("it", itemCode)
                    _cmd.Parameters.AddWithValue("ou", outletCodes(_index))
                    _cmd.Parameters.AddWithValue("q", (_index + 1) * 10)
                    _cmd.ExecuteNonQuery()
                End Using
            Next
        End Using
    End Sub

    ' The item's stored limits of head office HO1, as "outlet:jan,feb,...,dec" in outlet order.
    Public Function Stored(ByVal itemCode As String) As List(Of String)
        Dim _rows As New List(Of String)
        Using _conn = Open(), _cmd As New NpgsqlCommand("SELECT ou_code || ':' || concat_ws(',', oln_jan, oln_feb, oln_mar, oln_apr, oln_may, oln_jun, oln_jul, oln_aug, oln_sep, oln_oct, oln_nov, oln_dec) FROM outlet_issue_limits WHERE mh_code = 'HO1' AND it_code = @it ORDER BY ou_code", _conn)
            _cmd.Parameters.AddWithValue("it", itemCode)
            Using _reader = _cmd.ExecuteReader()
                While _reader.Read()
                    _rows.Add(_reader.GetString(0))
                End While
            End Using
        End Using
        Return _rows
    End Function
End Module
