Imports System.Data.SqlClient
Imports System.IO

''' <summary>The saved connection settings, the program's SQL connection and the till list.</summary>
<Collection("SqlServer")>
Public Class ConnectionTests
    Private ReadOnly db As SqlServerFixture

    Public Sub New(fixture As SqlServerFixture)
        db = fixture
    End Sub

    <Fact>
    Public Sub Settings_Start_As_Localhost_Trusted_And_Come_Back_With_The_Password()
        ' Deleting the file first makes Load_Sql_Settings start from nothing, and the assert
        ' expects that to give localhost, a trusted login and an empty database name.
        File.Delete("Settings.cfg")
        Load_Sql_Settings()
        Assert.Equal({"localhost", "True", ""}, {selectedServer, selectedTrusted.ToString, selectedDatabase})
        ' Two saves in a row check that the second replaces the first, so "other" must not survive
        ' into the reload.
        Save_Sql_Settings("other", True, "", "", "")
        Save_Sql_Settings(db.Server, False, "sa", "Touch#2026", "TouchImport")
        ' Clearing the global password first proves that the value checked below comes back from
        ' the file and not from memory.
        selectedPassword = ""
        Load_Sql_Settings()
        Assert.Equal({db.Server, "False", "sa", "Touch#2026", "TouchImport"}, {selectedServer, selectedTrusted.ToString, selectedUsername, selectedPassword, selectedDatabase})
        ' The password is read back intact, but its plain text must not appear anywhere in the
        ' file.
        Assert.DoesNotContain("Touch#2026", File.ReadAllText("Settings.cfg"))
        ' A file that cannot be read is left as it is, not replaced by an empty one.
        File.WriteAllText("Settings.cfg", "<Settings><Sql>")
        ' The truncated XML cannot be read, and the next assert requires that loading it leaves
        ' the file byte for byte as written.
        Load_Sql_Settings()
        Assert.Equal("<Settings><Sql>", File.ReadAllText("Settings.cfg"))
        ' Removing the file again means no other test picks up these settings.
        File.Delete("Settings.cfg")
    End Sub

    <Fact>
    Public Sub Init_Sql_Opens_The_Database_And_Reads_Its_Version()
        Init_Sql(db.Server, False, SqlServerFixture.User, SqlServerFixture.Password, SqlServerFixture.Database)
        Assert.True(Open_Sql())
        Close_Sql()
        ' The version is checked after Close_Sql, so Open_Sql must have set Database_Version and
        ' closing must not clear it.
        Assert.Equal("2.0.3.1", Database_Version)
    End Sub

    <Fact>
    Public Sub Load_Tills_Lists_The_Tills_By_Name_And_Fails_On_A_Wrong_Password()
        Dim bar As Guid = Guid.NewGuid()
        Using c As New SqlConnection(db.ConnectionString)
            c.Open()
            ' Both tills share the 'C5 ' prefix so the later Select can pick them out from any
            ' other TILL_ECR rows; the two statements run as one batch.
            Dim cmd As New SqlCommand("INSERT INTO Till_ECR (TillIdx, TillName, ECR_Type) VALUES (@a, 'C5 Bar', 7) INSERT INTO Till_ECR (TillIdx, TillName, ECR_Type) VALUES (@b, 'C5 Restaurant', 7)", c)
            cmd.Parameters.AddWithValue("@a", bar)
            cmd.Parameters.AddWithValue("@b", Guid.NewGuid())
            cmd.ExecuteNonQuery()
        End Using
        Assert.True(Load_Tills(db.Server, False, SqlServerFixture.User, SqlServerFixture.Password, SqlServerFixture.Database))
        ' DataTable.Select uses '*' as its LIKE wildcard.
        Dim tills = dsSql.Tables("TILL_ECR").Select("TillName LIKE 'C5 *'")
        Assert.Equal({"C5 Bar", "C5 Restaurant"}, tills.Select(Function(r) r("TillName").ToString).ToArray())
        ' The rows are expected in name order, so row 0 is "C5 Bar" and must carry the Guid
        ' inserted as @a.
        Assert.Equal(bar, tills(0)("TillIdx"))
        ' A failed login is expected to return False rather than throw.
        Assert.False(Load_Tills(db.Server, False, SqlServerFixture.User, "wrong", SqlServerFixture.Database))
    End Sub

    <Fact>
    Public Sub Database_List_Logs_In_With_The_Typed_User_And_Leaves_Out_System_Databases()
        Using f As New Form1
            f.chkTrusted.Checked = False
            f.comboServers.Text = db.Server
            f.textUsername.Text = SqlServerFixture.User
            f.textPassword.Text = SqlServerFixture.Password
            selectedDatabase = ""
            ' Refresh_Database_List is private, so it is called by reflection; it must log in with
            ' the user and password typed into the form above.
            GetType(Form1).GetMethod("Refresh_Database_List", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, Nothing)
            Dim names = f.comboDatabase.Items.Cast(Of Object).Select(Function(o) o.ToString).ToList()
            Assert.Contains(SqlServerFixture.Database, names)
            Assert.DoesNotContain("master", names)
        End Using
    End Sub
End Class
