Namespace SAM
    '-----------------------------------------------------------------------------------------------------
    'Class		: ClsSecurity
    'Purpose		: Menu rights of a job role (tblRoleMenu)
    '-----------------------------------------------------------------------------------------------------
    Public Class ClsSecurity
        Private ObjWELNONO As New DAL_WELNONO.clsWELNONO
        Private objTdll As New WELNONOFRW.FRW.TTDeveloper.StrManip

        '//(0) "-1" when the role may use the menu; else (0) "0" and (1) the ERRMSG with the reason
        Public Function FuncisMnuValid(ByVal StrUnqId As String, ByVal StrUsrId As String, ByVal StrMnuId As String, ByVal StrDateTime As String, ByVal StrBrId As String, ByVal StrJobRole As String, ByVal StrErrMsg As String) As String()
            Dim StrLang As String
            Try
                ' Any non-empty AccessRights value grants access; the value itself is not
                ' inspected, and only the role and menu arguments are used in the lookup.
                If ObjWELNONO.FnGetValue("SELECT AccessRights FROM tblRoleMenu WHERE JobRole = @Role AND MId = @MId", "Role", StrJobRole, "MId", StrMnuId) <> "" Then
                    Return New String() {"-1", ""}
                End If
                ' Reached only on denial: the user's language decides which text of the message is
                ' read.
                StrLang = ObjWELNONO.FnGetValue("SELECT LangId FROM tblUser WHERE UsrId = @UsrId", "UsrId", StrUsrId)
                ' Resource SEC001 is read in that language and wrapped by FnBuildErrMsg under the
                ' "Validations" heading.
                Return New String() {"0", clsUIFunctions.FnBuildErrMsg("Validations", objTdll.FNReadResource("SEC001", StrLang, "MSG"))}
            Catch
                ' Rethrows the original exception unchanged, so callers see database or resource
                ' failures with their stack intact.
                Throw
            End Try
        End Function
    End Class
End Namespace
