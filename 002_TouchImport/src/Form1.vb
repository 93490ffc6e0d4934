' Main window of an importer that copies data from a folder of .dbf tables into a SQL Server
' database chosen by the user. The constructor fills the server, database and credential controls
' from saved settings, and the dropdowns query the network or the server only when opened. Next is
' enabled only when the folder holds Groups.dbf. Pressing it tests the connection, saves the
' settings, opens the log, the source data and SQL, checks both versions, then runs each ticked
' import in a fixed order while a status form is shown. Option Compare Text makes every string =,
' <, > and Select Case in this file case-insensitive.
Option Compare Text
Option Strict Off
Option Explicit On

Partial Public Class Form1
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Raised while the combo lists are rebuilt and lowered once they are filled.
    ''' </summary>
    Private bLoading As Boolean = True
    ''' <summary>
    ''' True when stock levels should be added to existing values rather than overwrite them. Set by
    ''' the chkStocks prompt and passed to Import_Stocks.
    ''' </summary>
    Public bAddMode As Boolean = False

    Public Sub New()
        InitializeComponent()
        ' The two calls run first because the selected* values read below are only used after
        ' them.
        Load_Sql_Settings()
        Init_GlobalData()
        chkTrusted.Checked = selectedTrusted
        Update_Non_Trusted()
        comboServers.Items.Clear()
        comboServers.Items.Add("localhost")
        ' Under Option Compare Text this matches "localhost" in any case, so a saved "LOCALHOST"
        ' selects the single built-in item rather than adding a duplicate.
        If UCase(selectedServer) = "localhost" Then
            comboServers.SelectedIndex = comboServers.Items.Count - 1
        Else
            comboServers.Items.Add(selectedServer)
            comboServers.SelectedIndex = comboServers.Items.Count - 1
        End If
        comboDatabase.Items.Clear()
        comboDatabase.Items.Add(selectedDatabase)
        comboDatabase.SelectedIndex = comboDatabase.Items.Count - 1
        ' Update_Controls runs next, so Next is enabled at start only if Groups.dbf already exists
        ' in this default folder.
        editPath.Text = "C:\Touch\Data"
        Update_Controls()
        bLoading = False
        Me.Text = "Touch Importer"
        lblVersion.Text = String.Format("Version {0}.{1}.{2} Build {3}  (C) Contoso Ltd 2012-2017", My.Application.Info.Version.Major, My.Application.Info.Version.Minor, My.Application.Info.Version.Build, My.Application.Info.Version.MinorRevision)
    End Sub

    Private Sub comboServers_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles comboServers.DropDown
        ' Enumerating servers can be slow, so it runs only when the list is opened and not at
        ' startup.
        Refresh_Server_List()
    End Sub
    Private Sub comboDatabase_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles comboDatabase.DropDown
        ' The database list depends on the server and credentials typed so far, so it is rebuilt
        ' on each drop-down.
        Refresh_Database_List()
    End Sub
    Private Sub chkTrusted_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkTrusted.CheckedChanged
        Update_Non_Trusted()
    End Sub
    Private Sub butTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butTest.Click
        If Test_Connection() Then MsgBox("Test connection succeeded.", MsgBoxStyle.Exclamation, "SQL Connection Test") Else MsgBox("Test connection failed.", MsgBoxStyle.Critical, "SQL Connection Test")
    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The log is opened only for the update check and closed again at the end. butNext_Click
        ' reopens it for the import.
        Update_Controls()
        If bDebugMessages Then MsgBox("Start of Upgrade Check")

        If bDebugMessages Then MsgBox("Opening Log")
        Open_Log()
        If bDebugMessages Then MsgBox("Log Opened")

        Write_Log_File("Checking for application update")
        If bDebugMessages Then MsgBox("Checking for update")
        If Update_Waiting() Then
            If MsgBox("There is a newer version of this application available" & vbNewLine & vbNewLine & _
                      "Do you wish to install it now?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Beltarix POS Importer") = MsgBoxResult.Yes Then
                ' Only a successful Apply_Update ends the program. If the user declines or the
                ' update fails, the code falls through, closes the log and the form stays usable.
                If Apply_Update() Then
                    Call Close_Log()
                    Application.DoEvents()
                    Application.Exit()
                    Me.Close()
                    Exit Sub
                End If
            End If
        End If

        If bDebugMessages Then MsgBox("Update check complete")

        If bDebugMessages Then MsgBox("Closing Log")
        Close_Log()
        If bDebugMessages Then MsgBox("Log Closed")

    End Sub

    ''' <summary>
    ''' Import options start hidden and Next starts disabled. Every early exit leaves them that way,
    ''' so both appear only for an existing folder that contains Groups.dbf.
    ''' </summary>
    Private Sub Update_Controls()
        butNext.Enabled = False
        groupImportOptions.Visible = False
        ' With text comparison this is true for any non-empty path.
        If editPath.Text > "" Then
            If System.IO.Directory.Exists(editPath.Text) Then
                If System.IO.File.Exists(editPath.Text & "\Groups.dbf") = False Then Exit Sub
                butNext.Enabled = True
                groupImportOptions.Visible = True
            End If
        End If
    End Sub

    Private Sub editPath_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles editPath.LostFocus
        editPath.Text = editPath.Text.Trim
        ' Trailing separators are stripped so that path & "\Groups.dbf" forms one separator;
        ' "C:\Touch\Data\\" becomes "C:\Touch\Data".
        Do While editPath.Text.EndsWith("\") = True
            editPath.Text = Mid(editPath.Text, 1, Len(editPath.Text) - 1)
        Loop
        Call Update_Controls()
    End Sub

    Private Sub butExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butExit.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Lists localhost first, then every instance that SqlDataSourceEnumerator finds, and reselects
    ''' the saved server if it appears. The previous cursor is restored afterwards.
    ''' </summary>
    Private Sub Refresh_Server_List()
        Dim oldcursor As System.Windows.Forms.Cursor
        oldcursor = Me.Cursor
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        bLoading = True
        comboServers.Items.Clear()
        comboServers.Items.Add("localhost")
        If UCase(selectedServer) = "localhost" Then comboServers.SelectedIndex = comboServers.Items.Count - 1
        Dim rsTable As System.Data.Sql.SqlDataSourceEnumerator = System.Data.Sql.SqlDataSourceEnumerator.Instance
        Dim rsMaster As System.Data.DataTable = rsTable.GetDataSources()
        Dim rsRow As System.Data.DataRow

        For Each rsRow In rsMaster.Rows
            ' A named instance is listed as Server\Instance, the name SqlClient connects to.
            Dim strServer As String = rsRow("ServerName") & IIf(rsRow("InstanceName") & "" = "", "", "\" & rsRow("InstanceName"))
            comboServers.Items.Add(strServer)
            If UCase(selectedServer) = UCase(strServer) Then comboServers.SelectedIndex = comboServers.Items.Count - 1
        Next
        Me.Cursor = oldcursor
        bLoading = False
    End Sub

    ''' <summary>
    ''' Keeps the saved database as the first, selected entry and then adds the server's other
    ''' databases. Any connection or query error is swallowed, which leaves only the saved entry.
    ''' </summary>
    Private Sub Refresh_Database_List()
        Dim oldcursor As System.Windows.Forms.Cursor
        oldcursor = Me.Cursor
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        bLoading = True

        comboDatabase.Items.Clear()
        comboDatabase.Items.Add(selectedDatabase)
        comboDatabase.SelectedIndex = comboDatabase.Items.Count - 1

        ' No Database is named here, so the login's default database is used to run sp_databases.
        ' Values are wrapped in double quotes so that names containing semicolons stay whole.
        Dim sqlConnect As New System.Data.SqlClient.SqlConnection("Data Source=""" + comboServers.Text + """;" + _
                                                                  IIf(chkTrusted.Checked, "Integrated Security=True;", "User Id=""" & textUsername.Text.Trim & """;Password=""" & textPassword.Text.Trim & """;"))
        Try
            sqlConnect.Open()
            Dim sqlCmd As New System.Data.SqlClient.SqlCommand
            sqlCmd.Connection = sqlConnect
            sqlCmd.CommandType = CommandType.StoredProcedure
            sqlCmd.CommandText = "sp_databases"

            Dim sqlReader As System.Data.SqlClient.SqlDataReader
            sqlReader = sqlCmd.ExecuteReader()
            If Not IsNothing(sqlReader) Then
                Do While sqlReader.Read()
                    Select Case UCase(sqlReader.Item(0))
                        ' System and report-server databases are skipped, so they never become
                        ' import targets.
                        Case "MASTER", "TEMPDB", "MODEL", "MSDB", "REPORTSERVER", "REPORTSERVERTEMPDB"
                        Case Else
                            ' The saved database is already the first item, so it is not added a
                            ' second time.
                            If UCase(sqlReader.Item(0)) <> UCase(selectedDatabase) Then comboDatabase.Items.Add(sqlReader.Item(0))
                    End Select
                Loop
            End If
            sqlConnect.Close()
            sqlConnect.Dispose()
        Catch ex As Exception
            If IsNothing(sqlConnect) = False Then
                If sqlConnect.State = ConnectionState.Open Then sqlConnect.Close()
                sqlConnect.Dispose()
            End If
        End Try
        Me.Cursor = oldcursor
        bLoading = False
    End Sub

    ''' <summary>
    ''' Trusted mode blanks and locks the credential fields. Turning it off reloads the saved
    ''' username and password, which replaces anything typed before.
    ''' </summary>
    Private Sub Update_Non_Trusted()
        If chkTrusted.Checked Then
            textUsername.Text = ""
            textPassword.Text = ""
            groupAuthentication.Enabled = False
        Else
            textUsername.Text = selectedUsername
            textPassword.Text = selectedPassword
            groupAuthentication.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Success means the connection opened with the chosen server, credentials and database. Any
    ''' exception, including an unknown database, returns False. The cursor is restored on both
    ''' paths.
    ''' </summary>
    Private Function Test_Connection() As Boolean
        Dim oldcursor As System.Windows.Forms.Cursor = Me.Cursor
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        Try
            Using sqlConnect As New System.Data.SqlClient.SqlConnection("Data Source= """ + comboServers.Text.Trim + """;" + _
                                                                        IIf(chkTrusted.Checked, "Integrated Security=True;", _
                                                                            "User Id=""" & textUsername.Text.Trim & """;Password=""" & textPassword.Text.Trim & """;") + _
                                                                        "Database=" + """" + comboDatabase.Text.Trim + """")
                sqlConnect.Open()
                sqlConnect.Close()
                sqlConnect.Dispose()
            End Using
            Me.Cursor = oldcursor
            Return True
        Catch ex As Exception
        End Try
        Me.Cursor = oldcursor
        Return False
    End Function

    ''' <summary>
    ''' The connection is tested before the settings are saved, so settings that fail the test are
    ''' never stored.
    ''' </summary>
    Private Sub butNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butNext.Click
        Me.AddOwnedForm(Status)

        If Test_Connection() = False Then
            MsgBox("You must provide a valid SQL connection", MsgBoxStyle.Exclamation, "SQL Connection Invalid")
            Exit Sub
        End If

        Call Save_Sql_Settings(comboServers.Text.Trim, chkTrusted.Checked, textUsername.Text.Trim, textPassword.Text.Trim, comboDatabase.Text.Trim)

        Call Open_Log()
        Call Init_Touch(editPath.Text)
        dstouch = New DataSet
        ' A failed source open skips every SQL step and ends in the Else branch below, which
        ' closes only the log.
        If Open_Foxpro() = True Then

            If Verify_Version(editPath.Text, "8.8.066") = False Then
                MsgBox("The Touch Version you are trying To import Is Not supported by the application.", MsgBoxStyle.Exclamation, "Invalid Version")
                Call Close_Foxpro()
                Call Close_Log()
                Exit Sub
            End If

            Call Init_Sql(comboServers.Text.Trim, chkTrusted.Checked, textUsername.Text.Trim, textPassword.Text.Trim, comboDatabase.Text.Trim)
            If Open_Sql() Then
                If Database_Version < "2.0.3.1" Then
                    MsgBox("The Beltarix Central database version Is Not supported by the application", MsgBoxStyle.Exclamation, "Invalid Database")
                    Call Close_Foxpro()
                    Call Close_Log()
                    Call Close_Sql()
                    Exit Sub
                End If
                ' The main form is disabled while imports run and is only re-enabled at the end of
                ' the method.
                Me.Enabled = False
                Status.Show(Me)
                Call Status.Init()
                ' Loyalty and customer imports force the customer-group import, which runs earlier
                ' in the sequence than both of them.
                If chkLoyalty.Checked Or chkCustomer.Checked Then chkCustomerGroup.Checked = True
                If chkTax.Checked Then Call Import_Tax()
                If chkGroups.Checked Then Call Import_Group()
                If chkDepartments.Checked Then Call Import_Department()
                If chkSuppliers.Checked Then Call Import_Supplier()
                If chkQuestion.Checked Then Call Import_Question()
                If chkShifts.Checked Then Call Import_Shift()
                If chkCondiment.Checked Then Call Import_Condiment()
                If chkScreen.Checked Then Call Import_Screen(comboTill.SelectedValue)
                If chkUnits.Checked Then Call Import_Unit()
                If chkOpen.Checked Then Call Import_Open()
                If chkOperator.Checked Then Call Import_Operator(comboTill.SelectedValue)
                If chkMixMatch.Checked Then Call Import_MixMatch(comboTill.SelectedValue)
                ' The stock importer depends on TouchPriceLevelTableFound. Without that table the
                ' older routine is used.
                If TouchPriceLevelTableFound = False Then
                    If chkStock.Checked Then Call Import_Stock_Old()
                Else
                    If chkStock.Checked Then Call Import_Stock()
                End If
                If chkLocation.Checked Then Call Import_Location()
                If chkHotcode.Checked Then Call Import_Hotcode()
                If chkReason.Checked Then Call Import_Reason()
                If chkExchange.Checked Then Call Import_Exchange()
                If chkCommission.Checked Then Call Import_Commission()
                If chkCustomerGroup.Checked Then Call Import_CustomerGroup()
                If chkLoyalty.Checked Then Call Import_Loyalty()
                If chkCustDisp.Checked Then Call Import_CustDisp()
                If chkTender.Checked Then Call Import_Tender()
                If chkReceipt.Checked Then Call Import_Receipt(comboTill.SelectedValue)
                If chkCustomer.Checked Then Call Import_Customer()
                If chkChalkboard.Checked Then Call Import_Chalkboard(editPath.Text, comboTill.SelectedValue)
                If chkEnquiry.Checked Then Call Import_Enquiry()
                If chkPostsale.Checked Then Call Import_Postsale()
                If chkMenus.Checked Then Call Import_Menu()
                If chkChargeSheets.Checked Then Call Import_ChargeSheets(comboTill.SelectedValue)
                If chkStocks.Checked Then Call Import_Stocks(comboTill.SelectedValue, bAddMode)
                Call Close_Sql()
            End If
            Call Close_Foxpro()
            Me.BringToFront()
            Call Status.Finish()
        Else
            MsgBox("Selected Beltarix Pos folder Is invalid", MsgBoxStyle.Exclamation, "FOXPRO Connection Invalid")
            Call Close_Log()
            Exit Sub
        End If

        Call Close_Log()
        Status.Dispose()
        Me.Enabled = True
        Me.BringToFront()
    End Sub

    ''' <summary>
    ''' A single handler serves every till-specific option. It updates the stock mode, then shows
    ''' the till picker only while at least one of these boxes is ticked.
    ''' </summary>
    Private Sub chkTillSpecific_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkScreen.CheckStateChanged, _
        chkOperator.CheckStateChanged, chkMixMatch.CheckStateChanged, chkReceipt.CheckStateChanged, chkChalkboard.CheckStateChanged, chkChargeSheets.CheckStateChanged, _
        chkStocks.CheckStateChanged
        Dim cb As System.Windows.Forms.CheckBox
        cb = DirectCast(sender, System.Windows.Forms.CheckBox)
        ' The add-or-overwrite prompt appears only when the event came from chkStocks. Unticking
        ' it resets the mode to overwrite.
        If cb.Name = "chkStocks" Then
            If cb.Checked = False Then
                bAddMode = False
            Else
                bAddMode = (MsgBox("Do you wish To add the stock levels To existing values" & vbNewLine & _
                        "YES = Add To existing values" & vbNewLine & _
                        "NO = Overwrite existing values", MsgBoxStyle.YesNo, "Stock Level Import Mode") = MsgBoxResult.Yes)
            End If
        End If
        ' The caption shows the mode, for example "Stock Levels(ADD)" when adding.
        chkStocks.Text = "Stock Levels" + IIf(bAddMode, "(ADD)", "")
        ' Keeps the till chosen before the list is reloaded so that it can be reselected
        ' afterwards.
        Dim oldvalue As Guid = New Guid()
        If comboTill.SelectedIndex >= 0 Then
            oldvalue = New Guid(comboTill.SelectedValue.ToString)
        End If
        If chkScreen.Checked = False And chkOperator.Checked = False And chkMixMatch.Checked = False And _
            chkReceipt.Checked = False And chkChalkboard.Checked = False And chkChargeSheets.Checked = False And _
                chkStocks.Checked = False Then
            comboTill.Visible = False
            Exit Sub
        End If

        ' Tills are read with the connection values currently on the form, which may not have been
        ' tested or saved yet.
        If Load_Tills(comboServers.Text.Trim, chkTrusted.Checked, textUsername.Text.Trim, textPassword.Text.Trim, comboDatabase.Text.Trim) = False Then
            MsgBox("Failed To retrive POS listing from server, please ensure you have entered the correct connection details", MsgBoxStyle.OkOnly, "Error")
            ' Every till-specific box is unticked, so no till-dependent import can run without a
            ' till list.
            chkScreen.Checked = False
            chkOperator.Checked = False
            chkMixMatch.Checked = False
            chkReceipt.Checked = False
            chkChalkboard.Checked = False
            chkChargeSheets.Checked = False
            chkStocks.Checked = False
            comboTill.Visible = False
            Exit Sub
        End If

        If dsSql.Tables("TILL_ECR").Rows.Count < 1 Then
            MsgBox("You must define a least one Beltarix Pos layout within Beltarix Central before importing screens.", MsgBoxStyle.OkOnly, "Error")
            chkScreen.Checked = False
            chkOperator.Checked = False
            chkMixMatch.Checked = False
            chkReceipt.Checked = False
            chkChalkboard.Checked = False
            chkChargeSheets.Checked = False
            chkStocks.Checked = False
            comboTill.Visible = False
            Exit Sub
        End If

        ' The DataTableCollection lookup ignores case when only one table matches, so "Till_ECR"
        ' and "TILL_ECR" name the same table.
        Me.comboTill.DataSource = dsSql.Tables("Till_ECR")
        Me.comboTill.DisplayMember = "TillName"
        Me.comboTill.ValueMember = "TillIdx"
        Me.comboTill.Refresh()
        ' The first till is the default whenever the earlier choice is no longer in the list.
        Me.comboTill.SelectedIndex = 0

        Dim tempRows() As DataRow = dsSql.Tables("TILL_ECR").Select("TillIdx='" & oldvalue.ToString & "'")
        ' The earlier till is restored only when exactly one row has its TillIdx.
        If tempRows.Length = 1 Then
            comboTill.SelectedValue = oldvalue
        End If
        comboTill.Visible = True
    End Sub

    ''' <summary>
    ''' The dialog opens at the current path. Update_Controls runs even after Cancel so that the
    ''' controls match the path.
    ''' </summary>
    Private Sub butBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butBrowse.Click
        FolderBrowserDialog1.SelectedPath = editPath.Text
        If FolderBrowserDialog1.ShowDialog = DialogResult.OK Then
            editPath.Text = FolderBrowserDialog1.SelectedPath
        End If
        Call Update_Controls()
    End Sub

    ''' <summary>
    ''' Till-specific boxes are left unchanged, so the till prompt is not triggered. Ticking
    ''' Suppliers or Locations here still opens their dialogs if they were unticked.
    ''' </summary>
    Private Sub butAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butAll.Click
        chkGroups.Checked = True
        chkTax.Checked = True
        chkShifts.Checked = True
        chkStock.Checked = True
        chkDepartments.Checked = True
        chkQuestion.Checked = True
        chkOpen.Checked = True
        chkLocation.Checked = True
        chkSuppliers.Checked = True
        chkUnits.Checked = True
        chkCondiment.Checked = True
        chkHotcode.Checked = True
        chkReason.Checked = True
        chkCommission.Checked = True
        chkExchange.Checked = True
        chkTender.Checked = True
        chkCustomer.Checked = True
        chkCustomerGroup.Checked = True
        chkLoyalty.Checked = True
        chkCustDisp.Checked = True
        chkPostsale.Checked = True
        chkEnquiry.Checked = True
        chkMenus.Checked = True
    End Sub

    ''' <summary>
    ''' Only the same general options are cleared. Till-specific choices and the stock mode stay as
    ''' they were.
    ''' </summary>
    Private Sub butNone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butNone.Click
        chkGroups.Checked = False
        chkTax.Checked = False
        chkShifts.Checked = False
        chkStock.Checked = False
        chkDepartments.Checked = False
        chkQuestion.Checked = False
        chkOpen.Checked = False
        chkLocation.Checked = False
        chkSuppliers.Checked = False
        chkUnits.Checked = False
        chkCondiment.Checked = False
        chkHotcode.Checked = False
        chkReason.Checked = False
        chkCommission.Checked = False
        chkExchange.Checked = False
        chkTender.Checked = False
        chkCustomer.Checked = False
        chkCustomerGroup.Checked = False
        chkLoyalty.Checked = False
        chkCustDisp.Checked = False
        chkPostsale.Checked = False
        chkEnquiry.Checked = False
        chkMenus.Checked = False
    End Sub

    Private Sub chkSuppliers_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSuppliers.CheckedChanged
        ' The dialog appears only when the box becomes ticked. Its result is ignored, so Suppliers
        ' stays ticked.
        If chkSuppliers.Checked = False Then Exit Sub
        Dim supOptions As New SupplierOptions
        supOptions.ShowDialog(Me)
        supOptions.Dispose()
    End Sub

    ''' <summary>
    ''' Cancelling the engineer dialog unticks Locations again. CheckedChanged, because Mono raises
    ''' CheckStateChanged only for a click, not when SELECT ALL sets Checked.
    ''' </summary>
    Private Sub chkLocation_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkLocation.CheckedChanged
        If chkLocation.Checked = False Then Exit Sub
        Dim engineerForm As New FormEngineer
        Dim response As Windows.Forms.DialogResult = engineerForm.ShowDialog()
        ' The result is read before the form is disposed, and only OK keeps the box ticked.
        engineerForm.Dispose()
        If response <> Windows.Forms.DialogResult.OK Then chkLocation.Checked = False
    End Sub

End Class
