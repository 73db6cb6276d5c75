Namespace Global.OM_STINSTRN
    '-----------------------------------------------------------------------------------------------------
    'Class		: OM_MainPage
    'Purpose		: Menus (tblMenu): the menu above a screen, the top menu and the child menus
    '-----------------------------------------------------------------------------------------------------
    Public Class OM_MainPage
        ''' <summary>
        ''' No transaction is opened on this object, so every menu query runs on a connection of its
        ''' own.
        ''' </summary>
        Private ObjWELNONO As New WELNONO.DAL_WELNONO.clsWELNONO
        Private Const StrMnuCols As String = "SELECT COALESCE(m.MId,'') AS ""MId"", COALESCE(m.ScrId,'') AS ""ScrId"", COALESCE(m.MenuPath,'') AS ""MenuPath"", COALESCE(r.AccessRights,'') AS ""AccessRights"", COALESCE(m.Link,'') AS ""link"", COALESCE(m.MnuType,'') AS ""MnuType"" FROM tblMenu m LEFT JOIN tblRoleMenu r ON r.MId = m.MId AND r.JobRole = @Role "

        '//The menu one level above StrMnuId; no table when there is none
        Public Function FnGetUpMenuDetl(ByVal StrKey As String, ByVal StrMnuId As String, ByVal StrUsrId As String, ByVal StrJobRole As String) As DataSet
            Try
                Return FnMenuRow("WHERE m.MId = (SELECT ParentMId FROM tblMenu WHERE MId = @MId)", StrMnuId, StrJobRole)
            Catch
                Throw
            End Try
        End Function

        '//The top menu above StrMnuId (itself when it has no parent)
        Public Function FnGetTopMenuDetl(ByVal StrKey As String, ByVal StrMnuId As String, ByVal StrUsrId As String, ByVal StrJobRole As String) As DataSet
            Try
                ' The recursive query starts at @MId and adds each parent in turn. It keeps the
                ' row whose ParentMId is null, so a menu with no parent qualifies at the first
                ' step.
                Return FnMenuRow("WHERE m.MId = (WITH RECURSIVE up AS (SELECT MId, ParentMId FROM tblMenu WHERE MId = @MId UNION ALL SELECT p.MId, p.ParentMId FROM tblMenu p JOIN up ON p.MId = up.ParentMId) SELECT MId FROM up WHERE ParentMId IS NULL LIMIT 1)", StrMnuId, StrJobRole)
            Catch
                Throw
            End Try
        End Function

        Private Function FnMenuRow(ByVal StrWhere As String, ByVal StrMnuId As String, ByVal StrJobRole As String) As DataSet
            Dim dsMnu As DataSet
            Try
                ' Parameters go in as name/value pairs: Role and then MId.
                dsMnu = ObjWELNONO.FnGetDataSet(StrMnuCols & StrWhere, "Role", StrJobRole, "MId", StrMnuId)
                ' When no menu matches, every table is removed, so callers test Tables.Count
                ' rather than a row count.
                If dsMnu.Tables(0).Rows.Count = 0 Then dsMnu.Tables.Clear()
                Return dsMnu
            Catch
                Throw
            End Try
        End Function

        '//Table "menus" (the parent) and its child menus that the role may open; a column "Exit" when there are none
        Public Function FnGetChildMnuDetl(ByVal StrKey As String, ByVal StrToolTxt As String, ByVal StrUsrId As String, ByVal StrPrntMnuId As String, ByVal StrJobRole As String) As DataSet
            Dim dsMnu As DataSet
            Dim dsItems As DataSet
            Try
                ' The inner join keeps only children that have a rights row for the role; they are
                ' ordered by MId.
                dsItems = ObjWELNONO.FnGetDataSet("SELECT m.ParentMId AS ""PMId"", m.MId AS ""MId"", m.MenuPath AS ""MenuPath"", m.Link AS ""link"" FROM tblMenu m JOIN tblRoleMenu r ON r.MId = m.MId AND r.JobRole = @Role WHERE m.ParentMId = @MId ORDER BY m.MId", "Role", StrJobRole, "MId", StrPrntMnuId)
                dsMnu = New DataSet
                If dsItems.Tables(0).Rows.Count = 0 Then
                    ' When there are no children, the single table "menus" has one column, Exit,
                    ' holding one row "Exit".
                    dsMnu.Tables.Add("menus").Columns.Add("Exit")
                    dsMnu.Tables(0).Rows.Add("Exit")
                    Return dsMnu
                End If
                ' Otherwise "menus" holds the parent ID. It is followed by a copy of the children
                ' table, keeping the name Fill gave it; a copy is needed because a DataTable can
                ' belong to only one DataSet.
                dsMnu.Tables.Add("menus").Columns.Add("MId")
                dsMnu.Tables(0).Rows.Add(StrPrntMnuId)
                dsMnu.Tables.Add(dsItems.Tables(0).Copy())
                Return dsMnu
            Catch
                Throw
            End Try
        End Function
    End Class
End Namespace
