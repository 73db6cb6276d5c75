'-----------------------------------------------------------------------------------------------------
' STAND-IN: part of the replacement for the maker's framework assembly WELNONOFRW.
' The framework's own database access: Npgsql with the site's connection string "WELNONO".
'-----------------------------------------------------------------------------------------------------
Imports System.Configuration
Imports Npgsql

Namespace WELNONOFRW.FRW
    Friend Module TTDataAccess
#Region "Database Access"
        Friend Function FnOpenConnection() As NpgsqlConnection
            Dim objConn As NpgsqlConnection
            Try
                objConn = New NpgsqlConnection(ConfigurationManager.ConnectionStrings("WELNONO").ConnectionString)
                objConn.Open()
                Return objConn
            Catch
                Throw
            End Try
        End Function

        '//Runs one statement; ArrParams holds name, value, name, value ...
        Friend Function FnExecute(ByVal StrSql As String, ByVal blnScalar As Boolean, ByVal ParamArray ArrParams() As Object) As Object
            Dim i As Integer
            Try
                Using objConn As NpgsqlConnection = FnOpenConnection(), objCmd As New NpgsqlCommand(StrSql, objConn)
                    For i = 0 To UBound(ArrParams) - 1 Step 2
                        objCmd.Parameters.AddWithValue(ArrParams(i), If(ArrParams(i + 1), DBNull.Value))
                    Next
                    If blnScalar Then Return objCmd.ExecuteScalar()
                    Return objCmd.ExecuteNonQuery()
                End Using
            Catch
                Throw
            End Try
        End Function
#End Region
    End Module
End Namespace
