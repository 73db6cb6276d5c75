' Builds the child menu XML for this standing-instruction settings page, opens reports in a popup
' window, and fills the page's labels with captions. ProcChildMenu fetches menu tables for the
' current user, job role and parent menu ID. It chains those tables into a nested hierarchy,
' renames every item level to one element name, and hands the result to the Xml2 control.
' ProcGenerateRpt registers a startup script that opens a given path in a new window.
' ProcAsgnValToCaptn sets each label from FnAsgnCaptn, which receives the passed XML document, an
' English default and a resource entry keyed by the page code. Each method rethrows any exception
' unchanged.
Imports System.Data.SqlClient
Imports System.Xml
Imports System.Data
Imports System.String
Imports System.Web
Imports System
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Xml.Serialization

Imports OM_STINSTRN
Partial Public Class UL_SISettings_View
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' StrToolTxt is only passed through to FnGetChildMnuDetl; the rest of the request comes from
    ''' the query string, hidden field and session.
    ''' </summary>
    Private Sub ProcChildMenu(ByVal StrToolTxt As String)
        Dim DR As DataRelation
        Try

            Dim ds As New DataSet, i As Integer, MasterTabCount As Integer, PrntPgID As String, x As Integer, strXMLstrg As String
            Dim xmlDoc As New System.Xml.XmlDocument, mInT As DateTime, MsmInT As TimeSpan, MaInT As DateTime

            ' A non-empty MID in the query string wins; otherwise the parent menu ID comes from
            ' the MId slot of the hidden page value.
            If Not Request.QueryString("MID") = "" Then
                PrntPgID = Request.QueryString("MID")
            Else
                PrntPgID = FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.MId)
            End If
            ' The first argument joins user ID, screen ID, the formatted current date, two spaces
            ' and the time of day into one string.
            ds = ObjOmMgr.FnGetChildMnuDetl(Session("evUsrId") + FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.ScrId) + Format(Now.Date, Global_asax.DateFormat) + "  " + Now.TimeOfDay.ToString, StrToolTxt, Session("evUsrId"), PrntPgID, Session("evJobRole"))
            ' The data set name becomes the root element of GetXml, so the XML starts with
            ' menubars.
            ds.DataSetName = "menubars"

            'checking the ds.table(1).rows count is 0 because when there are no submenu for any menu then there also one row is getting filled which we need to discard
            'checking the ds.Table(0).columns(0).columnname for exit.  because first column(menu id) will be exit(when no child menus) and the ds.tables(0).rows will be 1(there also one row is getting filled)
            If ds.Tables.Count > 0 Then
                ' The first table's rows serialize as menus elements, the top level of the
                ' hierarchy.
                ds.Tables(0).TableName = "menus"
                If ds.Tables(0).Columns(0).ColumnName = "Exit" Then
                    Xml2.Visible = False
                    Exit Sub
                End If
            End If

            If ds.Tables.Count > 1 Then
                ' An empty second table means there are no submenus, so the control is hidden.
                If ds.Tables(1).Rows.Count = 0 Then
                    Xml2.Visible = False
                    Exit Sub
                End If
                ds.Tables(1).TableName = "items"
                ' Creating constraints requires the menu IDs in the first column of menus to be
                ' unique, and each item key to match a menu. A violation throws and is rethrown.
                ' Nested makes items serialize inside their menu.
                DR = New DataRelation("items", ds.Tables(0).Columns(0), ds.Tables(1).Columns(0), True)
                ds.Relations.Add(DR)
                DR.Nested = True
            End If

            ' Table 1 is renamed again here from items to items1, and each table's second column
            ' links to the next table's first column. With three tables, items1 links to items2,
            ' and the last pass adds no relation. Numbered names keep relation names unique within
            ' the data set.
            For MasterTabCount = 1 To ds.Tables.Count - 1
                ds.Tables(MasterTabCount).TableName = "items" + CStr(MasterTabCount)
                If MasterTabCount + 1 <= ds.Tables.Count - 1 Then
                    DR = New DataRelation("items" + CStr(MasterTabCount), ds.Tables(MasterTabCount).Columns(1), ds.Tables(MasterTabCount + 1).Columns(0), True)
                    ds.Relations.Add(DR)
                    DR.Nested = True
                End If

            Next
            ' GetXml writes child rows inside their parents because every relation is nested.
            strXMLstrg = ds.GetXml

            If ds.Tables.Count > 1 Then
                For x = 1 To ds.Tables.Count - 1
                    ' The numbered tags are collapsed so every level uses the items element; for
                    ' example, items2 tags become items tags.
                    strXMLstrg = Microsoft.VisualBasic.Strings.Replace(strXMLstrg, "<items" & x & ">", "<items>")
                    strXMLstrg = Microsoft.VisualBasic.Strings.Replace(strXMLstrg, "</items" & x & ">", "</items>")
                Next
            End If
            ' The XML is loaded and shown only when the procedure returned at least one table.
            If ds.Tables.Count > 0 Then
                xmlDoc.LoadXml(strXMLstrg)
                Xml2.Document = xmlDoc
                Xml2.Visible = True
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Private Sub ProcGenerateRpt(ByVal StrReportPath As String)
        Dim StrScript As String
        Try
            ' Backslashes are doubled so the JavaScript string literal keeps them; C:\r\a.rpt
            ' becomes C:\\r\\a.rpt.
            StrReportPath = StrReportPath.Replace("\", "\\")
            StrScript = "<script language='javascript'>window.open('" & StrReportPath & _
            "','OpenReport','width=450,height=400,menubar=yes,resizable=yes,status=no,location=no,titlebar=no,scrollbars=yes,modal=yes')</script>"
            ' The fixed key OpenReport means a second registration in the same request is ignored,
            ' so only one report window opens per postback.
            RegisterStartupScript("OpenReport", StrScript)
        Catch ex As Exception
            Throw
        End Try
    End Sub
    Private Sub ProcAsgnValToCaptn(ByRef xmlDoc As System.Xml.XmlDocument)
        Dim StrPgCode As String
        Try
            ' The page code is the MId value from the hidden field. Each resource key is this
            ' code, an underscore and the field key; code P1 gives P1_SIID.
            StrPgCode = FnRetPageHdnVal(HdnPageQryStrVal.Value, PageHdnValEnum.MId)

            ' Each call passes the document, an English default, the field key and the localized
            ' resource text in strlang.
            LTXTPGCaption.Text = FnAsgnCaptn(xmlDoc, "Standing Instruction Settings", "PGCaption", objTdll.FNReadResource(StrPgCode & "_PGCaption", strlang, "CAPTION"))
            LTXTOprBrID.Text = FnAsgnCaptn(xmlDoc, "Branch ID", "OprBrID", objTdll.FNReadResource(StrPgCode & "_OprBrID", strlang, "CAPTION"))
            LTXTSIID.Text = FnAsgnCaptn(xmlDoc, "Standing Instruction ID", "SIID", objTdll.FNReadResource(StrPgCode & "_SIID", strlang, "CAPTION"))
            LMULSIDescr.Text = FnAsgnCaptn(xmlDoc, "Description", "SIDescr", objTdll.FNReadResource(StrPgCode & "_SIDescr", strlang, "CAPTION"))
            LCHKInActive.Text = FnAsgnCaptn(xmlDoc, "InActive", "InActive", objTdll.FNReadResource(StrPgCode & "_InActive", strlang, "CAPTION"))
            ' The debit and credit operation labels share one default caption, but their distinct
            ' keys let each take its own resource text.
            LVLBDr_OprtnID.Text = FnAsgnCaptn(xmlDoc, "Operation ID", "Dr_OprtnID", objTdll.FNReadResource(StrPgCode & "_Dr_OprtnID", strlang, "CAPTION"))
            LVLBDr_AcctID.Text = FnAsgnCaptn(xmlDoc, "Account ID", "Dr_AcctID", objTdll.FNReadResource(StrPgCode & "_Dr_AcctID", strlang, "CAPTION"))
            LVLBCr_OprtnID.Text = FnAsgnCaptn(xmlDoc, "Operation ID", "Cr_OprtnID", objTdll.FNReadResource(StrPgCode & "_Cr_OprtnID", strlang, "CAPTION"))
            LVLBCr_BrID.Text = FnAsgnCaptn(xmlDoc, "Branch ID", "Cr_BrID", objTdll.FNReadResource(StrPgCode & "_Cr_BrID", strlang, "CAPTION"))
            LVLBCr_AcctID.Text = FnAsgnCaptn(xmlDoc, "Account ID", "Cr_AcctID", objTdll.FNReadResource(StrPgCode & "_Cr_AcctID", strlang, "CAPTION"))
            LVLBCr_Amt.Text = FnAsgnCaptn(xmlDoc, "Amount", "Cr_Amt", objTdll.FNReadResource(StrPgCode & "_Cr_Amt", strlang, "CAPTION"))
            LVLBSeqNo.Text = FnAsgnCaptn(xmlDoc, "Sequence No", "SeqNo", objTdll.FNReadResource(StrPgCode & "_SeqNo", strlang, "CAPTION"))
            LCHKCarryForward.Text = FnAsgnCaptn(xmlDoc, "CarryForward", "CarryForward", objTdll.FNReadResource(StrPgCode & "_CarryForward", strlang, "CAPTION"))
            LVLBMaxTimes.Text = FnAsgnCaptn(xmlDoc, "MaxTimes", "MaxTimes", objTdll.FNReadResource(StrPgCode & "_MaxTimes", strlang, "CAPTION"))
            LCHKFreeze.Text = FnAsgnCaptn(xmlDoc, "Freeze", "Freeze", objTdll.FNReadResource(StrPgCode & "_Freeze", strlang, "CAPTION"))
            LVLBFreezeUpto.Text = FnAsgnCaptn(xmlDoc, "Freeze Upto", "FreezeUpto", objTdll.FNReadResource(StrPgCode & "_FreezeUpto", strlang, "CAPTION"))
            LCHKResetFailure.Text = FnAsgnCaptn(xmlDoc, "ResetFailure", "ResetFailure", objTdll.FNReadResource(StrPgCode & "_ResetFailure", strlang, "CAPTION"))
            LVLBStartDt.Text = FnAsgnCaptn(xmlDoc, "Start Date", "StartDt", objTdll.FNReadResource(StrPgCode & "_StartDt", strlang, "CAPTION"))
            LVLBEndDt.Text = FnAsgnCaptn(xmlDoc, "End Date", "EndDt", objTdll.FNReadResource(StrPgCode & "_EndDt", strlang, "CAPTION"))
            LVLBLstExecDt.Text = FnAsgnCaptn(xmlDoc, "LstExecDt", "LstExecDt", objTdll.FNReadResource(StrPgCode & "_LstExecDt", strlang, "CAPTION"))
            LVLBNxtExecDt.Text = FnAsgnCaptn(xmlDoc, "NxtExecDt", "NxtExecDt", objTdll.FNReadResource(StrPgCode & "_NxtExecDt", strlang, "CAPTION"))
            LBTNFrequency.Text = FnAsgnCaptn(xmlDoc, "Frequency", "Frequency", objTdll.FNReadResource(StrPgCode & "_Frequency", strlang, "CAPTION"))
            LVLBCyID.Text = FnAsgnCaptn(xmlDoc, "Currency ID", "CyID", objTdll.FNReadResource(StrPgCode & "_CyID", strlang, "CAPTION"))
            LTXTGN_DebitDetails.Text = FnAsgnCaptn(xmlDoc, "DebitDetails", "DebitDetails", objTdll.FNReadResource(StrPgCode & "_DebitDetails", strlang, "CAPTION"))
            LTXTGN_CreditDetails.Text = FnAsgnCaptn(xmlDoc, "CreditDetails", "CreditDetails", objTdll.FNReadResource(StrPgCode & "_CreditDetails", strlang, "CAPTION"))
            LTXTGN_FailureProcess.Text = FnAsgnCaptn(xmlDoc, "FailureProcess", "FailureProcess", objTdll.FNReadResource(StrPgCode & "_FailureProcess", strlang, "CAPTION"))
        Catch ex As Exception
            Throw
        End Try

    End Sub

End Class
