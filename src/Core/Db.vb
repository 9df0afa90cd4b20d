Imports System.Configuration
Imports System.Globalization
Imports Mono.Data.Sqlite

Namespace Cylaza.Mediware.CAS.Core
    ''' <summary>Queries on the CAS database; parameters are named @p0, @p1, ... in the order given.</summary>
    Friend Module Db
        ''' <summary>
        ''' Each call opens a new connection from the "CAS" connection string and hands it to the
        ''' caller. Table and Scalar close it with Using, while SaveAdvanceEntry keeps it open for
        ''' as long as its transaction runs.
        ''' </summary>
        Friend Function Open() As SqliteConnection
            Dim con As New SqliteConnection(ConfigurationManager.ConnectionStrings("CAS").ConnectionString)
            con.Open()
            Return con
        End Function

        Friend Function Table(ByVal sql As String, ByVal ParamArray values() As Object) As DataTable
            Dim dt As New DataTable
            ' The connection and command are disposed before returning, so the filled table stands
            ' on its own. A query that matches nothing gives a table with its columns and zero
            ' rows.
            Using con As SqliteConnection = Open(), cmd As SqliteCommand = Command(con, Nothing, sql, values)
                Using da As New SqliteDataAdapter(cmd)
                    da.Fill(dt)
                End Using
            End Using
            Return dt
        End Function

        Friend Function Scalar(ByVal sql As String, ByVal ParamArray values() As Object) As Object
            ' ExecuteScalar gives the first column of the first row. It gives Nothing when there
            ' is no row and DBNull when that value is NULL.
            Using con As SqliteConnection = Open(), cmd As SqliteCommand = Command(con, Nothing, sql, values)
                Return cmd.ExecuteScalar()
            End Using
        End Function

        Friend Function Text(ByVal sql As String, ByVal ParamArray values() As Object) As String
            ' Convert.ToString turns both Nothing and DBNull into "", so callers test for "" to
            ' mean either no row or NULL.
            Return Convert.ToString(Scalar(sql, values))
        End Function

        Friend Function Execute(ByVal tx As SqliteTransaction, ByVal sql As String, ByVal ParamArray values() As Object) As Integer
            ' The command runs on the transaction's own connection, so its change commits or rolls
            ' back with the rest of the transaction. The result is the number of rows affected.
            Using cmd As SqliteCommand = Command(tx.Connection, tx, sql, values)
                Return cmd.ExecuteNonQuery()
            End Using
        End Function

        ''' <summary>The hospital of the signed-in user, else the first one.</summary>
        Friend Function SessionHoCode() As Object
            Dim ctx As System.Web.HttpContext = System.Web.HttpContext.Current
            If ctx IsNot Nothing AndAlso ctx.Session IsNot Nothing AndAlso ctx.Session("HoCode") IsNot Nothing Then
                Return ctx.Session("HoCode")
            End If
            ' Without a web request, a session or a stored hospital, the lowest ho_code is used.
            ' An empty hospital table gives DBNull.
            Return Scalar("SELECT MIN(ho_code) FROM hospital")
        End Function

        ''' <summary>SQL giving a stored date and time as dd/MM/yyyy hh:mm:ss AM|PM.</summary>
        Friend Function DateTimeText(ByVal column As String) As String
            ' The column is pasted into the SQL as text, so it must be a column expression, not
            ' user input. The hour is turned into 12-hour form: 14 gives (14+11)%12+1 = 2, padded
            ' to "02" with "PM", and 00 gives (0+11)%12+1 = 12 with "AM".
            Return "strftime('%d/%m/%Y ', " & column & ") || substr('0' || ((strftime('%H', " & column & ") + 11) % 12 + 1), -2) || " &
                   "strftime(':%M:%S ', " & column & ") || CASE WHEN strftime('%H', " & column & ") < '12' THEN 'AM' ELSE 'PM' END"
        End Function

        ''' <summary>An amount typed as text ("", "1,000.00"); NULL when empty.</summary>
        Friend Function Amount(ByVal text As String) As Object
            If String.IsNullOrEmpty(text) Then Return DBNull.Value
            ' CDec reads with the current culture, so "1,000.00" becomes 1000.00 where a comma
            ' groups digits. Text that is not a number throws.
            Return CDec(text)
        End Function

        Private Function Command(ByVal con As SqliteConnection, ByVal tx As SqliteTransaction, ByVal sql As String, ByVal values() As Object) As SqliteCommand
            Dim cmd As New SqliteCommand(sql, con, tx)
            ' Values are bound by position, so value i fills @pi. Every @pN in the SQL needs a
            ' value, and any extra values are bound but never read.
            For i As Integer = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, Value(values(i)))
            Next
            Return cmd
        End Function

        Private Function Value(ByVal v As Object) As Object
            ' Nothing and an unset Date (Date.MinValue) are stored as NULL. Other dates are stored
            ' as invariant yyyy-MM-dd HH:mm:ss text, which SQLite's date() and strftime can read
            ' and which sorts in time order.
            If v Is Nothing Then Return DBNull.Value
            If TypeOf v Is Date Then
                If CDate(v) = Date.MinValue Then Return DBNull.Value
                Return CDate(v).ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture)
            End If
            Return v
        End Function
    End Module
End Namespace
