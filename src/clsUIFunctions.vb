Imports System.Xml
'-----------------------------------------------------------------------------------------------------
'Class		: clsUIFunctions
'Purpose		: Common screen functions: delimiters, GetIt, unauthorised keys and the ERRMSG message
'-----------------------------------------------------------------------------------------------------
Public Class clsUIFunctions
    Private ObjWELNONO As New DAL_WELNONO.clsWELNONO

    ''' <summary>
    ''' Reads the separator for a purpose from tblDelimiter on every call; both GetIt methods ask
    ''' for the "GetIt" purpose, so the text they split and the keys they build share one separator.
    ''' </summary>
    Public Function FnGetDelimiter(ByVal StrPurpose As String) As String
        Try
            Return ObjWELNONO.FnGetValue("SELECT Delimiter FROM tblDelimiter WHERE Purpose = @Purpose", "Purpose", StrPurpose)
        Catch
            Throw
        End Try
    End Function

    '//ERRMSG with one message of the given type (Validations, BRExceptions, Process) and its MSGVALUE
    Public Shared Function FnBuildErrMsg(ByVal StrMsgType As String, ByVal StrText As String) As String
        Dim XDoc As New XmlDocument
        Dim XRoot As XmlElement
        Try
            XRoot = XDoc.AppendChild(XDoc.CreateElement("ERRMSG"))
            ' An empty or Nothing type compares equal to "" in VB, so the type node is skipped and
            ' only MSGVALUE is written.
            If StrMsgType <> "" Then XRoot.AppendChild(XDoc.CreateElement(StrMsgType)).AppendChild(XDoc.CreateElement("MSG")).InnerText = StrText
            ' A Nothing text still yields an empty MSGVALUE element rather than a missing one.
            XRoot.AppendChild(XDoc.CreateElement("MSGVALUE")).InnerText = If(StrText, "")
            Return XDoc.OuterXml
        Catch
            Throw
        End Try
    End Function

#Region "GetIt"
    '//Text typed in GetIt: acronym, then optionally mode and key fields, split by the GetIt delimiter.
    '//Nothing when the role has no screen with that acronym.
    Public Function FnGetItCommon(ByVal StrGetItValue As String, ByVal StrScrId As String, ByVal StrUsrId As String, ByVal StrJobRole As String) As Collection
        Dim StrSep As String = FnGetDelimiter("GetIt")
        Dim StrParts() As String
        Dim dsMnu As DataSet
        Dim ColnGetIt As Collection
        Dim StrUrl As String
        Try
            ' With "|" as the separator, " abc|M|01|123 " splits into abc, M, 01 and 123. The
            ' acronym is compared case-insensitively in the query.
            StrParts = Split(Trim(StrGetItValue), StrSep)
            dsMnu = ObjWELNONO.FnGetDataSet("SELECT m.MId, m.ScrId, m.MenuPath, r.AccessRights, m.Link, m.ScrType FROM tblMenu m JOIN tblRoleMenu r ON r.MId = m.MId WHERE r.JobRole = @Role AND UPPER(m.ScrAcronym) = UPPER(@Acr)", "Role", StrJobRole, "Acr", StrParts(0))
            ' Only the first matching menu row is used when the role reaches several screens with
            ' the same acronym.
            If dsMnu.Tables(0).Rows.Count = 0 Then Return Nothing
            ColnGetIt = New Collection
            With dsMnu.Tables(0).Rows(0)
                ' Row values are concatenated into the query string as they are, without URL
                ' encoding.
                StrUrl = .Item("Link") & "?ACR=" & .Item("AccessRights") & "&MID=" & .Item("MId") & "&SCR=" & .Item("ScrId") & "&MPT=" & .Item("MenuPath")
                ' A value of -1 is what callers can test to know the screen was found.
                ColnGetIt.Add(-1, "HasValues")
                ColnGetIt.Add(.Item("MId"), "MnuId")
                ColnGetIt.Add(.Item("ScrId"), "ScreenId")
                ColnGetIt.Add(.Item("MenuPath"), "MenuPath")
                ColnGetIt.Add(.Item("AccessRights"), "AccessRights")
                ColnGetIt.Add(UCase(StrParts(0)), "ScrAcronym")
                ColnGetIt.Add(.Item("ScrType"), "ScrType")
                ' Parts from the third on are joined back with the separator, so "abc|M|01|123"
                ' gives Mode "M", KeyFields "01|123" and SplitLength 4. This is the branch|SI id
                ' form that FnGetUnAuthorizedId matches as a prefix.
                ColnGetIt.Add(If(StrParts.Length > 1, StrParts(1), ""), "Mode")
                ColnGetIt.Add(If(StrParts.Length > 2, Join(StrParts.Skip(2).ToArray(), StrSep), ""), "KeyFields")
                ColnGetIt.Add(StrParts.Length, "SplitLength")
                ' Screens of type N or EV get a script that opens the URL in a window named GetIt.
                ' Other types get the bare URL.
                Select Case UCase(.Item("ScrType"))
                    Case "N", "EV"
                        ColnGetIt.Add("<SCRIPT language='javascript'>window.open('" & StrUrl & "','GetIt');</SCRIPT>", "PageType")
                    Case Else
                        ColnGetIt.Add(StrUrl, "PageType")
                End Select
            End With
            Return ColnGetIt
        Catch
            Throw
        End Try
    End Function

    '//Keys (branch and SI id joined by the GetIt delimiter) of the unauthorised records, those starting with KeyFields
    Public Function FnGetUnAuthorizedId(ByVal StrUnqId As String, ByVal StrScrId As String, ByVal StrKeyFields As String) As String()
        Dim StrSep As String = FnGetDelimiter("GetIt")
        Dim dsKeys As DataSet
        Try
            ' This is a prefix match, so an empty or Nothing KeyFields returns every unauthorised
            ' record, sorted by key. Any % or _ inside the keys acts as a LIKE wildcard.
            dsKeys = ObjWELNONO.FnGetDataSet("SELECT OprBrID || @Sep || SIID FROM SI_tTskSIHdr WHERE RecState = 'U' AND (OprBrID || @Sep || SIID) LIKE @Key || '%' ORDER BY 1", "Sep", StrSep, "Key", If(StrKeyFields, ""))
            ' No matching rows gives an empty array, not Nothing.
            Return dsKeys.Tables(0).Rows.Cast(Of DataRow).Select(Function(dr) CStr(dr(0))).ToArray()
        Catch
            Throw
        End Try
    End Function
#End Region
End Class
