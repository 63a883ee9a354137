' Admin page that lists every password folder in a Telerik grid and lets a security administrator
' edit, inspect, delete or export them. Page_Load runs setup only on the first request: it loads
' the saved grid layout, turns away users without the "PS Password Folders" role, and trims the UI
' for the emergency account and passive nodes. Folder actions pass the folder ID to other pages
' through Session("PasswordListID"). Deletions then rebind the grid, which refills it through
' NeedDataSource. The export writes a per-user CSV, streams it as a password-protected zip and
' deletes the CSV.
Imports System.Data.SqlClient
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Telerik.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web
Imports Passwordstate

Partial Class admin_passwords_folders
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        If Not Page.IsPostBack Then

            Common.QuerySessionStatus(Page.Request.Url.AbsolutePath)

            litHead.Text = Environment.NewLine & Common.ReturnCSSStyling()

            ' The layout is keyed by grid name and screen resolution, the same key
            ' SaveGridSettings uses when the layout actions combo saves.
            GridSetting.LoadGridSettings("PasswordFolders_Admin", Session("ScreenResolution"), RadGrid1)


            ' Redirect with endResponse True stops processing here, so nothing below runs for
            ' users without the role.
            If SecurityAdmin.QueryIfSecurityAdminRole("PS Password Folders") = False Then
                Response.Redirect("/error/nonsecurityadmin.aspx", True)
            End If

            Session("NavigatedFromAdministration") = True

            ' The emergency access account cannot add folders.
            If Session("UserID") = "Passwordstate\EmergencyAccess" Then
                Add_Div.Visible = False
            End If

            ' On a passive node the layout actions combo is disabled, so grid settings cannot be
            ' changed or saved there.
            If Session("PassiveNode") = True Then
                GridActionsComboBox.Enabled = False
            End If

        End If

    End Sub

    Protected Sub RadMenu1_ItemClick(ByVal sender As Object, ByVal e As Telerik.Web.UI.RadMenuEventArgs)

        ' The item Value packs several fields joined by character 191. Only element 0, the folder
        ' ID, is used.
        Dim splitArray() As String = e.Item.Value.ToString().Split(New Char() {ChrW(191)})

        ' Cases match the menu item's display text, so renaming an item in the menu stops its
        ' action from running.
        Select Case e.Item.Text

            Case "View Folder Permissions"

                Session("PasswordListID") = splitArray(0)
                Response.Redirect("/passwords/shared/viewfolderpermissions.aspx")

            Case "View Nested Password Lists"

                Session("PasswordListID") = splitArray(0)

                Dim sb As New System.Text.StringBuilder
                ' The session ID is set before the popup opens, so the nested lists page can read
                ' it.
                sb.Append("top.openMyRadWindow('/admin/passwords/nestedpasswordlists.aspx', 520, 550);")
                ScriptManager.RegisterStartupScript(Me, Me.GetType, "OpenWindow", sb.ToString, True)

            Case "Delete Folder"

                PasswordList.DeleteFolder(splitArray(0))
                ' Rebind triggers NeedDataSource so deleted rows disappear from the grid.
                RadGrid1.Rebind()

            Case "Delete Folder and all Nested Items"

                PasswordList.DeleteFolderAndAllNestedItems(splitArray(0))
                RadGrid1.Rebind()

                Dim script As New System.Text.StringBuilder
                script.Append("displayDeleteFinished();")
                ScriptManager.RegisterStartupScript(Me, Me.GetType, "RunJavascript", script.ToString, True)

        End Select


    End Sub

    ''' <summary>
    ''' For the EditFolder command, CommandArgument carries the folder ID.
    ''' </summary>
    Protected Sub RadGrid1_ItemCommand(ByVal source As Object, ByVal e As GridCommandEventArgs) Handles RadGrid1.ItemCommand

        If e.CommandName = "EditFolder" Then
            Session("NavigatedFromAdministration") = True
            Session("PasswordListID") = e.CommandArgument
            Response.Redirect("/passwords/shared/editfolder.aspx")
        End If

    End Sub

    Protected Sub RadGrid1_NeedDataSource(ByVal source As Object, ByVal e As Telerik.Web.UI.GridNeedDataSourceEventArgs) Handles RadGrid1.NeedDataSource

        RadGrid1.DataSource = PasswordList.QueryPasswordFolders_Admin("")
    End Sub

    ''' <summary>
    ''' Removes every filter option not in the allowed list. The index advances only when an item is
    ''' kept, because RemoveAt shifts later items down. For example, [NoFilter, Between, Contains]:
    ''' NoFilter is kept and i becomes 1; Between is removed, so Contains moves to index 1 and is
    ''' then kept.
    ''' </summary>
    Private Sub RadGrid1_Init(sender As Object, e As EventArgs) Handles RadGrid1.Init

        Dim menu As Telerik.Web.UI.GridFilterMenu = RadGrid1.FilterMenu

        Dim i As Integer = 0
        While i < menu.Items.Count
            If menu.Items(i).Text <> "NoFilter" And
               menu.Items(i).Text <> "Contains" And
               menu.Items(i).Text <> "DoesNotContain" And
               menu.Items(i).Text <> "StartsWith" And
               menu.Items(i).Text <> "EndsWith" And
               menu.Items(i).Text <> "EqualTo" And
               menu.Items(i).Text <> "NotEqualTo" And
               menu.Items(i).Text <> "GreaterThan" And
               menu.Items(i).Text <> "LessThan" And
               menu.Items(i).Text <> "GreaterThanOrEqualTo" And
               menu.Items(i).Text <> "LessThanOrEqualTo" Then
                menu.Items.RemoveAt(i)
            Else
                i = i + 1
            End If
        End While

    End Sub

    Protected Sub GridActionsComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As Telerik.Web.UI.RadComboBoxSelectedIndexChangedEventArgs) Handles GridActionsComboBox.SelectedIndexChanged

        ' "0" turns paging off, "Save" keeps the current page size, and any other value is a page
        ' size. For "50", paging is enabled, PageSize becomes 50 and "50" is saved.
        Dim pageSize As String = Me.GridActionsComboBox.SelectedValue

        If pageSize = "0" Then
            RadGrid1.AllowPaging = False
        Else
            If pageSize = "Save" Then
                ' The integer page size is converted to a string, so the saved value is the size
                ' currently in use.
                pageSize = RadGrid1.PageSize
            Else
                RadGrid1.AllowPaging = True
                RadGrid1.PageSize = CInt(pageSize)
            End If
        End If

        GridSetting.SaveGridSettings("PasswordFolders_Admin", Session("ScreenResolution"), RadGrid1, pageSize)

        ' Resetting to the first page keeps the page index valid after the page size changes.
        RadGrid1.CurrentPageIndex = 0
        RadGrid1.Rebind()

        ' Reselecting the prompt item lets the same action fire SelectedIndexChanged again later.
        GridActionsComboBox.SelectedValue = "Grid Layout Actions..."

        Dim script As New System.Text.StringBuilder
        script.Append("displayPopupMessage('Grid Settings Successfully Saved.');")
        ScriptManager.RegisterStartupScript(Me, Me.GetType, "runJavaScript", script.ToString, True)

    End Sub


    Protected Sub ExportPasswordsButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ExportPasswordsButton.Click

        ' ReportRunning stays True for the whole export and is cleared in the Finally block.
        Session("ReportRunning") = True

        Dim path As String = Server.MapPath("~")

        Dim fileName As String
        Dim passwords As String = Password.ExportAllPasswordsInFolder(PasswordListID.Value, FolderName.Value)
        Dim uniqueID As String = Session("UserID").Replace("\", "-")

        If System.IO.File.Exists(path & "upload\results-" & uniqueID & ".csv") Then
            System.IO.File.Delete(path & "upload\results-" & uniqueID & ".csv")
        End If

        System.IO.File.WriteAllText(path & "\upload\results-" & uniqueID & ".csv", passwords)

        Response.Clear()
        ' With buffering off, the zip bytes go straight to the client as they are written.
        Response.BufferOutput = False

        fileName = String.Format("results-{0}.zip", Date.Now.ToString("yyyy-MMM-dd-HHmmss"))
        Response.ContentType = "application/zip"
        Response.AddHeader("content-disposition", "inline; filename=""" & fileName & """")

        Try
            If System.IO.File.Exists(path & "upload\results-" & uniqueID & ".csv") Then
                Using zip As New Ionic.Zip.ZipFile
                    ' The zip password comes from the session and is removed in Finally, so it
                    ' serves a single export.
                    zip.Password = Session("ZipProtection")

                    ' AES-256 is set only outside FIPS mode; in FIPS mode Encryption keeps the
                    ' library's default while the password still applies.
                    If HttpContext.Current.Session("FIPSMode") = True Then
                    Else
                        zip.Encryption = Ionic.Zip.EncryptionAlgorithm.WinZipAes256
                    End If

                    ' The empty directory argument stores the CSV at the root of the archive.
                    zip.AddFile(path & "upload\results-" & uniqueID & ".csv", "")
                    zip.Save(Response.OutputStream)

                End Using
            End If
        Finally
            ' The plain-text export is removed even if streaming the zip fails.
            If System.IO.File.Exists(path & "upload\results-" & uniqueID & ".csv") Then
                System.IO.File.Delete(path & "upload\results-" & uniqueID & ".csv")
            End If

            Session.Remove("ZipProtection")
            Session("ReportRunning") = False
        End Try
        ' Ending the response keeps the page's own HTML from being appended to the zip stream.
        HttpContext.Current.Response.End()

    End Sub

    Protected Sub RadGrid1_PreRender(sender As Object, e As EventArgs) Handles RadGrid1.PreRender

        ' The column's visibility is applied on every render, so the session flag set by the
        ' toggle takes effect after the rebind.
        If Session("ShowPasswordListIDs") = True Then
            RadGrid1.MasterTableView.GetColumn("PasswordListID").Visible = True
        Else
            RadGrid1.MasterTableView.GetColumn("PasswordListID").Visible = False
        End If

    End Sub

    Protected Sub ToggleIDsButton_Click(sender As Object, e As EventArgs) Handles ToggleIDsButton.Click

        If Session("ShowPasswordListIDs") = True Then
            Session("ShowPasswordListIDs") = False
            RadGrid1.Rebind()
        Else
            Session("ShowPasswordListIDs") = True
            RadGrid1.Rebind()
        End If

    End Sub


End Class
