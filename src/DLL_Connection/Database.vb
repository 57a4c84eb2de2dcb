Imports System.Configuration
Imports MySqlConnector

Namespace Global.DLL_Connection
    Public Enum DB_SERVER_TYPE
        MSSQL = 0
        MYSQL = 1
    End Enum

    ''' <summary>
    ''' A statement with the values of its ? placeholders, in order. Plain SQL text converts to a
    ''' statement with no values.
    ''' </summary>
    Public Class SqlStatement
        Public ReadOnly sText As String
        Public ReadOnly oValues() As Object

        Public Sub New(ByVal psText As String, ByVal ParamArray poValues() As Object)
            sText = psText
            oValues = poValues
        End Sub

        Public Shared Widening Operator CType(ByVal psText As String) As SqlStatement
            Return New SqlStatement(psText)
        End Operator

        ''' <summary>
        ''' Quotes a table or column name that a caller passes, so it is read as an identifier.
        ''' </summary>
        Public Shared Function sName(ByVal psName As String) As String
            Return "`" & Replace(psName, "`", "``") & "`"
        End Function
    End Class

    ''' <summary>
    ''' One connection to the database of the host's connection string "tcma", and the rows of the
    ''' last statement loaded into it.
    ''' </summary>
    Public Class Database
        Private Shared oRandom As New Random()
        Private ErrorLog As New DLL_Error_Log.clsErrorLog()
        Public Connection As MySqlConnection
        Public DataTable As New DataTable

        Public ReadOnly Property DataView As DataView
            Get
                Return DataTable.DefaultView
            End Get
        End Property

        Public Sub New()
            Connection = New MySqlConnection(ConfigurationManager.ConnectionStrings("tcma").ConnectionString)
        End Sub

        ''' <summary>
        ''' Runs the statement and keeps its rows; a statement without rows leaves an empty table.
        ''' </summary>
        Public Sub New(ByVal pSQL As SqlStatement)
            Me.New()
            setClsDB(pSQL, Connection, True)
        End Sub

        Private Function NewCommand(ByVal pSQL As SqlStatement) As MySqlCommand
            Dim cmd As New MySqlCommand(pSQL.sText, Connection)
            For Each oValue As Object In pSQL.oValues
                cmd.Parameters.Add(New MySqlParameter() With {.Value = If(oValue, DBNull.Value)})
            Next
            Return cmd
        End Function

        ''' <summary>
        ''' Loads the rows of pSQL over pConn into this instance. pbNewTable True gives a new
        ''' DataTable; False adds the rows to the current one.
        ''' </summary>
        Public Sub setClsDB(ByVal pSQL As SqlStatement, ByVal pConn As MySqlConnection, ByVal pbNewTable As Boolean)
            Connection = pConn
            If pbNewTable Then DataTable = New DataTable
            Using da As New MySqlDataAdapter(NewCommand(pSQL))
                da.Fill(DataTable)
            End Using
        End Sub

        ''' <summary>
        ''' The named column of the first row, or "" when there is no row.
        ''' </summary>
        Public Function sExReader(ByVal pSQL As SqlStatement, ByVal psColumn As String) As String
            Try
                Connection.Open()
                Using rd As MySqlDataReader = NewCommand(pSQL).ExecuteReader()
                    Return If(rd.Read(), rd(psColumn).ToString, "")
                End Using
            Finally
                Connection.Close()
            End Try
        End Function

        ''' <summary>
        ''' Runs the statement in database psDatabase ("" keeps the connection's own). On failure
        ''' it returns False, after logging the error with psLogText when pbLogError is True.
        ''' </summary>
        Public Function bExNonQuery(ByVal pSQL As SqlStatement, ByVal pbLogError As Boolean, ByVal psLogText As String, ByVal psDatabase As String) As Boolean
            Try
                Connection.Open()
                If psDatabase <> "" Then Connection.ChangeDatabase(psDatabase)
                NewCommand(pSQL).ExecuteNonQuery()
                Return True
            Catch ex As Exception
                If pbLogError Then ErrorLog.errLog(ex, psLogText)
                Return False
            Finally
                Connection.Close()
            End Try
        End Function

        ''' <summary>
        ''' Draws a new numeric key, psPrefix followed by a number in Integer range.
        ''' </summary>
        Public Function sGetPrimaryKey(ByVal psKeyName As String, ByVal psPrefix As String) As String
            Return psPrefix & oRandom.Next(1, Integer.MaxValue)
        End Function

        Public Function bHasPrimaryKey(ByVal psTable As String, ByVal psColumn As String, ByVal psKey As String) As Boolean
            Return CInt(sExReader(New SqlStatement("SELECT COUNT(*) AS n FROM " & SqlStatement.sName(psTable) & " WHERE " & SqlStatement.sName(psColumn) & " = ?", psKey), "n")) > 0
        End Function
    End Class
End Namespace
