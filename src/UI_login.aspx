<%@ Page Language="VB" AutoEventWireup="true" %>
<%--
  STAND-IN for the sign-in service, which is not part of this program: a user id from tblUser signs in
  with no password check. It sets the session variables the screens read, then lists the menus that the
  user's job role may open (tblRoleMenu), as links with ACR, MID, SCR and MPT.
--%>
<script runat="server">
    Private ObjWELNONO As New WELNONO.DAL_WELNONO.clsWELNONO

    Private Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs)
        Dim dsUsr As DataSet
        Try
            If Request.QueryString("SignOut") = "Y" Then Session.Clear()
            If IsPostBack Then
                dsUsr = ObjWELNONO.FnGetDataSet("SELECT u.UsrId, u.JobRole, u.LangId, b.BrId, b.BrName, b.CyId, b.DefLangId, s.BnkName, s.CmpName, s.PrdDesc, s.BusnsDt FROM tblUser u JOIN tblBranch b ON b.BrId = u.BrId CROSS JOIN tblSystem s WHERE UPPER(u.UsrId) = UPPER(@Usr)", "Usr", Trim(txtUsrId.Text))
                If dsUsr.Tables(0).Rows.Count = 0 Then
                    lblMsg.Text = "Unknown user."
                Else
                    Session.Clear()
                    With dsUsr.Tables(0).Rows(0)
                        Session("evUsrId") = .Item("UsrId")
                        Session("evJobRole") = .Item("JobRole")
                        Session("evUsrBrwLang") = .Item("LangId")
                        Session("evBrId") = .Item("BrId")
                        Session("evBrName") = .Item("BrName")
                        Session("evBrCyId") = .Item("CyId")
                        Session("evBrDefLangId") = .Item("DefLangId")
                        Session("evBnkName") = .Item("BnkName")
                        Session("evCmpName") = .Item("CmpName")
                        Session("evPrdDesc") = .Item("PrdDesc")
                        Session("evBusnsDt") = Format(.Item("BusnsDt"), WELNONO.Global_asax.DateFormat)
                        Session("evLogDt") = Format(Now, WELNONO.Global_asax.DateFormat)
                        Session("evLogTime") = Now.ToString("HH:mm:ss")
                        Session("evDateTime") = Format(Now, WELNONO.Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString
                    End With
                End If
            End If
            If Session("evUsrId") <> "" Then
                lblUser.Text = Session("evUsrId") & " [" & Session("evJobRole") & "], " & Session("evBrName") & ", business date " & Session("evBusnsDt")
                rptMenus.DataSource = ObjWELNONO.FnGetDataSet("SELECT m.MenuPath, m.Link || '?ACR=' || r.AccessRights || '&MID=' || m.MId || '&SCR=' || m.ScrId || '&MPT=' || m.MenuPath AS Url FROM tblMenu m JOIN tblRoleMenu r ON r.MId = m.MId WHERE r.JobRole = @Role AND m.MnuType <> 'M' ORDER BY m.MId", "Role", Session("evJobRole")).Tables(0)
                rptMenus.DataBind()
            End If
        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Throw
        End Try
    End Sub
</script>
<!DOCTYPE html>
<html>
<head><title>Sign in</title><link rel="stylesheet" href="/Includes/WELNONOFRW.css" /></head>
<body>
  <form id="Form1" runat="server">
    <h3>Sign in (stand-in)</h3>
    User id: <asp:TextBox ID="txtUsrId" runat="server" /> <asp:Button ID="btnSignIn" runat="server" Text="Sign in" />
    <asp:Label ID="lblMsg" runat="server" />
    <p><asp:Label ID="lblUser" runat="server" /></p>
    <ul>
      <asp:Repeater ID="rptMenus" runat="server">
        <ItemTemplate><li><a class="menu" href="<%# Server.HtmlEncode(Eval("Url")) %>"><%# Server.HtmlEncode(Eval("MenuPath")) %></a></li></ItemTemplate>
      </asp:Repeater>
    </ul>
  </form>
</body>
</html>
