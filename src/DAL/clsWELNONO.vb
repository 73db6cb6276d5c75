#Region "Imports"
Imports System.Configuration
Imports Npgsql
#End Region

Namespace DAL_WELNONO
    '-----------------------------------------------------------------------------------------------------
    'Class		: clsWELNONO
    'Purpose		: Data access of the application: PostgreSQL through Npgsql, connection string "WELNONO"
    '                 of Web.config; every value goes in as a parameter (name, value, name, value ...)
    '-----------------------------------------------------------------------------------------------------
    Public Class clsWELNONO
        ''' <summary>
        ''' The open transaction and its connection are set only between ProcBeginTrans and
        ''' ProcEndTrans. FnCommand binds every command to objTrans, and FnRun checks it to choose
        ''' which connection a statement uses.
        ''' </summary>
        Private objConn As NpgsqlConnection
        Private objTrans As NpgsqlTransaction

#Region "Transaction"
        ''' <summary>
        ''' Every FnGetDataSet, FnGetValue and FnExecute call made after this and before
        ''' ProcEndTrans runs on this one connection inside the transaction, so its reads see its
        ''' own uncommitted writes.
        ''' </summary>
        Public Sub ProcBeginTrans()
            Try
                objConn = FnOpenConnection()
                objTrans = objConn.BeginTransaction()
            Catch
                Throw
            End Try
        End Sub

        Public Sub ProcEndTrans(ByVal blnCommit As Boolean)
            Try
                ' With no open transaction it returns at once, so a caller may call it on any
                ' path, including a Catch.
                If IsNothing(objTrans) Then Exit Sub
                If blnCommit Then objTrans.Commit() Else objTrans.Rollback()
                ' Both fields are cleared after the close, so later FnRun calls open connections
                ' of their own again.
                objConn.Close()
                objTrans = Nothing
                objConn = Nothing
            Catch
                Throw
            End Try
        End Sub
#End Region

#Region "Commands"
        Private Function FnOpenConnection() As NpgsqlConnection
            Dim objNewConn As NpgsqlConnection
            Try
                ' The connection string is looked up by its name on every open; each call outside
                ' a transaction gets a new connection.
                objNewConn = New NpgsqlConnection(ConfigurationManager.ConnectionStrings("WELNONO").ConnectionString)
                objNewConn.Open()
                Return objNewConn
            Catch
                Throw
            End Try
        End Function

        Private Function FnCommand(ByVal objCmdConn As NpgsqlConnection, ByVal StrSql As String, ByVal ArrParams() As Object) As NpgsqlCommand
            Dim objCmd As NpgsqlCommand
            Dim i As Integer
            Try
                objCmd = New NpgsqlCommand(StrSql, objCmdConn, objTrans)
                For i = 0 To UBound(ArrParams) - 1 Step 2
                    objCmd.Parameters.AddWithValue(ArrParams(i), If(ArrParams(i + 1), DBNull.Value))
                Next
                Return objCmd
            Catch
                Throw
            End Try
        End Function

        '//Runs the statement on the open transaction, or on a connection of its own
        Private Function FnRun(ByVal StrSql As String, ByVal ArrParams() As Object, ByVal StrKind As String) As Object
            Dim objCmdConn As NpgsqlConnection
            Dim dsRet As DataSet
            Try
                ' Outside a transaction a connection is opened just for this statement and closed
                ' in the Finally; inside one, the shared connection is reused.
                objCmdConn = If(IsNothing(objTrans), FnOpenConnection(), objConn)
                Try
                    Using objCmd As NpgsqlCommand = FnCommand(objCmdConn, StrSql, ArrParams)
                        ' "DS" fills a DataSet with every result table. "SCALAR" gives the first
                        ' column of the first row. Any other kind runs the statement and gives the
                        ' affected row count.
                        Select Case StrKind
                            Case "DS"
                                dsRet = New DataSet
                                Using objAdp As New NpgsqlDataAdapter(objCmd)
                                    objAdp.Fill(dsRet)
                                End Using
                                Return dsRet
                            Case "SCALAR"
                                Return objCmd.ExecuteScalar()
                            Case Else
                                Return objCmd.ExecuteNonQuery()
                        End Select
                    End Using
                Finally
                    ' Only a connection opened for this call is closed, because the transaction's
                    ' connection must stay open until ProcEndTrans. The Finally runs after the
                    ' Return value has been computed, so the result is kept.
                    If IsNothing(objTrans) Then objCmdConn.Close()
                End Try
            Catch
                Throw
            End Try
        End Function

        Public Function FnGetDataSet(ByVal StrSql As String, ByVal ParamArray ArrParams() As Object) As DataSet
            Try
                Return FnRun(StrSql, ArrParams, "DS")
            Catch
                Throw
            End Try
        End Function

        '//First column of the first row as a string; "" when there is none
        Public Function FnGetValue(ByVal StrSql As String, ByVal ParamArray ArrParams() As Object) As String
            Dim objVal As Object
            Try
                objVal = FnRun(StrSql, ArrParams, "SCALAR")
                ' Any non-null value comes back as its text, so a COUNT(*) query yields "0" and
                ' callers compare strings.
                If IsNothing(objVal) OrElse IsDBNull(objVal) Then Return ""
                Return CStr(objVal)
            Catch
                Throw
            End Try
        End Function

        Public Function FnExecute(ByVal StrSql As String, ByVal ParamArray ArrParams() As Object) As Integer
            Try
                ' This is the affected row count of ExecuteNonQuery; it is 0 when the WHERE
                ' matches nothing, which is not an error.
                Return FnRun(StrSql, ArrParams, "NONQUERY")
            Catch
                Throw
            End Try
        End Function
#End Region
    End Class
End Namespace
