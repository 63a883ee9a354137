Namespace Passwordstate

    Public Class Common

        Friend Shared Function Query(sql As String, ParamArray values() As Object) As DataTable
            Using connection As New SqliteConnection("Data Source=" & Environment.GetEnvironmentVariable("DB"))
                Dim command As New SqliteCommand("PRAGMA foreign_keys = ON; " & sql, connection)
                For i = 0 To values.Length - 1
                    command.Parameters.AddWithValue("@" & i, values(i))
                Next
                connection.Open()
                Dim table As New DataTable
                table.Load(command.ExecuteReader())
                Return table
            End Using
        End Function

        Public Shared Sub QuerySessionStatus(path As String)
            ' A missing or empty UserID counts as signed out, and the user is sent to sign-in with
            ' path as the return URL.
            If HttpContext.Current.Session("UserID") = "" Then HttpContext.Current.Response.Redirect("/signin.axd?ReturnUrl=" & path)
        End Sub

        Public Shared Function ReturnCSSStyling() As String
            Return "<link rel=""stylesheet"" href=""/styles.css"" />"
        End Function

    End Class

    Public Class SecurityAdmin

        Public Shared Function QueryIfSecurityAdminRole(role As String) As Boolean
            Return Common.Query("SELECT 1 FROM SecurityAdmins WHERE UserID = @0 AND Role = @1", HttpContext.Current.Session("UserID"), role).Rows.Count > 0
        End Function

    End Class

    Public Class GridSetting

        Public Shared Sub SaveGridSettings(gridName As String, screenResolution As String, grid As Telerik.Web.UI.RadGrid, pageSize As String)
            ' Values go in the table's column order: user, grid, resolution, page size, then
            ' paging. INSERT OR REPLACE lets a later save overwrite an earlier row for the same
            ' grid.
            Common.Query("INSERT OR REPLACE INTO GridSettings VALUES (@0, @1, @2, @3, @4)", HttpContext.Current.Session("UserID"), gridName, screenResolution, pageSize, grid.AllowPaging)
        End Sub

        Public Shared Sub LoadGridSettings(gridName As String, screenResolution As String, grid As Telerik.Web.UI.RadGrid)
            For Each row As DataRow In Common.Query("SELECT PageSize, AllowPaging FROM GridSettings WHERE UserID = @0 AND GridName = @1 AND ScreenResolution = @2",
                                                    HttpContext.Current.Session("UserID"), gridName, screenResolution).Rows
                grid.AllowPaging = row(1)
                ' A stored page size of "0" keeps the grid's own page size. The paging flag from
                ' the row is always applied.
                If row(0) <> "0" Then grid.PageSize = row(0)
            Next
        End Sub

    End Class

    Public Class PasswordList

        Public Shared Function QueryPasswordFolders_Admin(filter As String) As DataTable
            Return Common.Query("SELECT PasswordListID, PasswordList FROM PasswordLists WHERE IsFolder = 1 AND PasswordList LIKE '%' || @0 || '%' ORDER BY 2", filter)
        End Function

        Public Shared Sub DeleteFolder(passwordListID As String)
            ' The folder's children are first moved up to its parent so they outlive the delete.
            ' For a top-level folder the subquery gives NULL, so they become top-level.
            Common.Query("UPDATE PasswordLists SET ParentID = (SELECT ParentID FROM PasswordLists WHERE PasswordListID = @0) WHERE ParentID = @0;
                DELETE FROM PasswordLists WHERE PasswordListID = @0", passwordListID)
        End Sub

        Public Shared Sub DeleteFolderAndAllNestedItems(passwordListID As String)
            ' Only the folder's row is deleted here. Whether the lists and passwords under it go
            ' too depends on the schema's foreign keys, which Query switches on.
            Common.Query("DELETE FROM PasswordLists WHERE PasswordListID = @0", passwordListID)
        End Sub

    End Class

    Public Class Password

        Public Shared Function ExportAllPasswordsInFolder(passwordListID As String, folderName As String) As String
            Dim csv As String = "PasswordList,Title,UserName,Password" & vbCrLf
            ' The tree starts at the chosen folder, labelled with folderName, and each level adds
            ' a backslash and the child's name, as in A\B\L1. Only lists that hold passwords give
            ' rows.
            For Each row As DataRow In Common.Query("WITH RECURSIVE Tree(ID, Path) AS (SELECT CAST(@0 AS INTEGER), @1 UNION ALL
                    SELECT PasswordListID, Path || '\' || PasswordList FROM PasswordLists JOIN Tree ON ParentID = ID)
                    SELECT Path, Title, UserName, Password FROM Tree JOIN Passwords ON PasswordListID = ID ORDER BY 1, 2", passwordListID, folderName).Rows
                ' Every field is quoted and its inner quotes are doubled, so a"b is written as
                ' "a""b".
                csv &= String.Join(",", row.ItemArray.Select(Function(field) """" & field.ToString().Replace("""", """""") & """")) & vbCrLf
            Next
            Return csv
        End Function

    End Class

End Namespace
