'-----------------------------------------------------------------------------------------------------
' STAND-IN: part of the replacement for the maker's framework assembly WELNONOFRW.
' Error handling: the exception log and the text that /Includes/TTErrPage.aspx shows.
'-----------------------------------------------------------------------------------------------------
Imports System.IO

Namespace WELNONOFRW.FRW.TTErrorHandler
    Public Class ExceptionManager
        '//Appends the exception to the error log (WELNONO_ERRLOG, else WELNONO_Error.log in the temp folder)
        Public Shared Sub Publish(ByVal ex As Exception)
            Dim StrLogFile As String
            Try
                StrLogFile = Environment.GetEnvironmentVariable("WELNONO_ERRLOG")
                If StrLogFile = "" Then StrLogFile = Path.Combine(Path.GetTempPath(), "WELNONO_Error.log")
                File.AppendAllText(StrLogFile, Now.ToString("yyyy-MM-dd HH:mm:ss") & "  " & ex.ToString() & Environment.NewLine)
            Catch
                Throw
            End Try
        End Sub
    End Class

    Public Class TTException
        Public Shared Function GetErrMsg(ByVal ErrNumber As Integer, ByVal ErrDescription As String, ByVal StrLang As String, ByVal ex As Exception) As String
            Try
                Return "Error " & ErrNumber & ": " & ErrDescription
            Catch
                Throw
            End Try
        End Function
    End Class

    Public Class ErrorHandler
    End Class
End Namespace
