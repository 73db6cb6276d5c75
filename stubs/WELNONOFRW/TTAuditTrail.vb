'-----------------------------------------------------------------------------------------------------
' STAND-IN: part of the replacement for the maker's framework assembly WELNONOFRW.
' Audit trail: one row in tblAuditTrail for each screen action.
'-----------------------------------------------------------------------------------------------------
Namespace WELNONOFRW.FRW.TTAuditTrail
    Public Class DAL_AuditTrial
        Public Function FnCallFrmUIInsertAudit(ByVal StrUnqId As String, ByVal StrAudType As String, ByVal StrUsrId As String, ByVal StrMnuId As String, ByVal StrAudDate As String, ByVal StrAction As String) As Integer
            Try
                Return TTDataAccess.FnExecute("INSERT INTO tblAuditTrail (UnqId, AudType, UsrId, MnuId, AudDate, Action) VALUES (@UnqId, @AudType, @UsrId, @MnuId, @AudDate, @Action)", False, _
                    "UnqId", StrUnqId, "AudType", StrAudType, "UsrId", StrUsrId, "MnuId", StrMnuId, "AudDate", StrAudDate, "Action", StrAction)
            Catch
                Throw
            End Try
        End Function
    End Class
End Namespace
