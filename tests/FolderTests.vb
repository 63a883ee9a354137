' Folder A holds folder B (holding list L1) and list L2, folder C list L3; Z10 to Z19 are empty.
Public Class FolderTests

    ''' <summary>
    ''' The database is reset to the tree in the header comment, with two holders of the folders
    ''' role, before the default admin signs in.
    ''' </summary>
    Public Sub New()
        Sql("DELETE FROM Passwords; DELETE FROM PasswordLists; DELETE FROM GridSettings; DELETE FROM SecurityAdmins;
INSERT INTO SecurityAdmins VALUES ('DOMAIN\admin', 'PS Password Folders'), ('Passwordstate\EmergencyAccess', 'PS Password Folders');
INSERT INTO PasswordLists VALUES (1, NULL, 'A', 1), (2, 1, 'B', 1), (3, 2, 'L1', 0), (4, 1, 'L2', 0), (5, NULL, 'C', 1), (6, 5, 'L3', 0);
WITH RECURSIVE n(i) AS (SELECT 10 UNION SELECT i + 1 FROM n WHERE i < 19) INSERT INTO PasswordLists SELECT i, NULL, 'Z' || i, 1 FROM n;
INSERT INTO Passwords VALUES (1, 3, 'p1', 'u1', 'a""b'), (2, 4, 'p2', 'u2', 'x'), (3, 6, 'p3', 'u3', 'y');")
        SignIn()
    End Sub

    <Fact>
    Public Sub Job1_OpensThePageForSecurityAdminsAlone()
        Assert.True(Page.Contains("styles.css"" /></head>") And Page.Contains("Add_Div") And Not Page.Contains("disabled"))
        ' With PassiveNode set, this security admin sees the actions combo box disabled and no Add
        ' panel.
        SignIn("UserID=Passwordstate%5CEmergencyAccess&PassiveNode=True")
        Assert.True(Page.Contains("disabled"" id=""GridActionsComboBox_Input") And Not Page.Contains("Add_Div"))
        ' With no UserID, sign-in only writes its form, so folders.aspx redirects back to sign-in.
        ' Adding UserID=bob signs in a user who is not in SecurityAdmins.
        SignIn("")
        Open(Location() & "&UserID=bob")
        Assert.Equal("/folders.aspx", Location())
        Open("/folders.aspx")
        Assert.Equal("/error/nonsecurityadmin.aspx", Location())
    End Sub

    <Fact>
    Public Sub Job2_ShowsEveryFolderPageByPage()
        ' The thirteen folders are sorted by name, so page one shows ten of them and page two the
        ' last three.
        Assert.Equal("A B C Z10 Z11 Z12 Z13 Z14 Z15 Z16", Folders())
        PostBack("RadGrid1", "__EVENTARGUMENT=Page$2")
        Assert.Equal("Z17 Z18 Z19", Folders())
    End Sub

    <Fact>
    Public Sub Job3_FiltersWithTheFunctionsKept()
        Assert.Equal(11, Regex.Matches(Page.Split("</select>")(1), "<option").Count)
        ' Neither "Z17" nor the folder names are numeric, so GreaterThan compares them as ordinal
        ' strings and only Z18 and Z19 are left.
        PostBack("RadGrid1$ctl01$f1", "RadGrid1$ctl01$t1=Z17", "RadGrid1$ctl01$f1=GreaterThan")
        Assert.Equal("Z18 Z19", Folders())
    End Sub

    <Fact>
    Public Sub Job4_EditsAFolder()
        ' In the grid's control IDs, ctl01 is the header row and ctl02 is the first data row,
        ' folder A.
        PostBack("RadGrid1$ctl02$EditFolderButton")
        Assert.Equal("/passwords/shared/editfolder.aspx", Location())
    End Sub

    <Fact>
    Public Sub Job5_ViewsFolderPermissions()
        ' __EVENTARGUMENT is the index of the clicked item in the row's menu.
        PostBack("RadGrid1$ctl02$RadMenu1", "__EVENTARGUMENT=0")
        Assert.Equal("/passwords/shared/viewfolderpermissions.aspx", Location())
    End Sub

    <Fact>
    Public Sub Job6_ViewsNestedPasswordLists()
        PostBack("RadGrid1$ctl02$RadMenu1", "__EVENTARGUMENT=1")
        Assert.Contains("nestedpasswordlists.aspx', 520, 550", Page)
    End Sub

    <Fact>
    Public Sub Job7_DeletesTheFolderAndKeepsWhatItHeld()
        ' Deleting folder B alone moves list L1 up to folder A.
        PostBack("RadGrid1$ctl03$RadMenu1", "__EVENTARGUMENT=2")
        Assert.StartsWith("A C Z10", Folders())
        Assert.Equal("1" & vbLf, Sql("SELECT ParentID FROM PasswordLists WHERE PasswordListID = 3"))
    End Sub

    <Fact>
    Public Sub Job8_DeletesTheFolderAndAllThatItHolds()
        PostBack("RadGrid1$ctl02$RadMenu1", "__EVENTARGUMENT=3")
        Assert.StartsWith("C Z10", Folders())
        Assert.Contains("displayDeleteFinished();", Page)
        ' Deleting A removes A, B, L1 and L2, leaving 12 of the 16 lists, and takes two of the
        ' three passwords with them.
        Assert.Equal("12 1 ", Sql("SELECT COUNT(*) FROM PasswordLists; SELECT COUNT(*) FROM Passwords").Replace(vbLf, " "))
    End Sub

    <Fact>
    Public Sub Job9_SavesTheGridLayout()
        ' After the settings are saved, a new sign-in reloads them, and the first page now ends at
        ' Z19.
        PostBack("GridActionsComboBox$Input", "GridActionsComboBox$Input=0")
        Assert.Contains("Grid Settings Successfully Saved.", Page)
        SignIn()
        Assert.EndsWith("Z19", Folders())
    End Sub

    <Fact>
    Public Sub Job10_ExportsThePasswordsUnderTheFolderInAProtectedZip()
        For Each fipsMode In {False, True}
            SignIn("UserID=DOMAIN%5Cadmin&FIPSMode=" & fipsMode)
            PostBack("ExportPasswordsButton", "PasswordListID=1", "FolderName=A")
            Open("/upload/results-DOMAIN-admin.csv")
            Assert.Equal(Net.HttpStatusCode.NotFound, Response.StatusCode)
            Open("/zippassword.aspx")
            PostBack("", "ZipPassword=", "OKButton=OK")
            Assert.Contains("Please enter a zip password.", Page)
            PostBack("", "ZipPassword=secret", "OKButton=OK")
            Open("/folders.aspx")
            PostBack("ExportPasswordsButton", "PasswordListID=1", "FolderName=A")
            Dim csv As New IO.MemoryStream, zip = Ionic.Zip.ZipFile.Read(Response.Content.ReadAsStream())
            ' In FIPS mode the zip uses the weak PKZip encryption instead of WinZip AES-256.
            Assert.Equal(If(fipsMode, "PkzipWeak", "WinZipAes256"), zip(0).Encryption.ToString())
            zip(0).ExtractWithPassword(csv, "secret")
            ' Only the lists under A are exported, and the quote in L1's password is doubled.
            Assert.Equal("PasswordList,Title,UserName,Password|""A\B\L1"",""p1"",""u1"",""a""""b""|""A\L2"",""p2"",""u2"",""x""|", Text.Encoding.UTF8.GetString(csv.ToArray()).Replace(vbCrLf, "|"))
        Next
    End Sub

    <Fact>
    Public Sub Job11_ShowsOrHidesTheIDsForTheSession()
        ' The toggle is kept in the session, so it still holds on a fresh GET.
        PostBack("ToggleIDsButton")
        Open("/folders.aspx")
        Assert.Contains(">ID<", Page)
        PostBack("ToggleIDsButton")
        Assert.DoesNotContain(">ID<", Page)
    End Sub

End Class
