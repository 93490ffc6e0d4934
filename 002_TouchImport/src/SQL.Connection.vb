Option Strict Off
Option Explicit On

Imports System.Data.SqlClient

Partial Module SQL

    ''' <summary>
    ''' Connection settings shown on the form. Load_Sql_Settings fills them at start and
    ''' Save_Sql_Settings after a successful connection test.
    ''' </summary>
    Public selectedServer As String
    Public selectedTrusted As Boolean
    Public selectedUsername As String
    Public selectedPassword As String
    Public selectedDatabase As String

    ''' <summary>
    ''' Holds the Till_ECR table read by Load_Tills for the till drop-down.
    ''' </summary>
    Public dsSql As New DataSet

    ''' <summary>
    ''' Allocates PLU numbers for new sell items on its own connection to the same database.
    ''' </summary>
    Private myPluControl As PLUControl

    'Customer, card and address commands, built by Init_Customer_Commands (SQL.CustomerCommands.vb)
    Private cmdTouchCustomerInsert As SqlCommand
    Private cmdTouchCustomerUpdate As SqlCommand
    Private cmdTouchCustomerFind As SqlCommand

    Private cmdTouchCustomerCardInsert As SqlCommand
    Private cmdTouchCustomerCardUpdate As SqlCommand
    Private cmdTouchCustomerCardFind As SqlCommand

    Private cmdTouchCustomerAddressInsert As SqlCommand
    Private cmdTouchCustomerAddressUpdate As SqlCommand
    Private cmdTouchCustomerAddressFind As SqlCommand

    'Sell and stock commands, built by Init_Stock_Commands (SQL.StockCommands.vb)
    Private cmdTouchSellInsert As SqlCommand
    Private cmdTouchSellUpdate As SqlCommand
    Private cmdTouchSellFind As SqlCommand

    Private cmdBeltarixSellInsert As SqlCommand
    Private cmdBeltarixSellUpdate As SqlCommand
    Private cmdBeltarixSellUpdateOld As SqlCommand
    Private cmdBeltarixSellIdxFind As SqlCommand
    Private cmdBeltarixSellStockFind As SqlCommand

    Private cmdBeltarixStockInsert As SqlCommand
    Private cmdBeltarixStockUpdate As SqlCommand
    Private cmdBeltarixStockFind As SqlCommand
    Private cmdBeltarixStockFindCode As SqlCommand

    ''' <summary>
    ''' Lookups of a stock item's linked rows; each takes a single @Value.
    ''' </summary>
    Private cmdBeltarixIdentifySupplier As SqlCommand
    Private cmdBeltarixIdentifyDepartment As SqlCommand
    Private cmdBeltarixIdentifyTax As SqlCommand
    Private cmdBeltarixIdentifyQuestion As SqlCommand
    Private cmdBeltarixIdentifyCondiment As SqlCommand
    Private cmdBeltarixIdentifyShift As SqlCommand
    Private cmdBeltarixIdentifyUnit As SqlCommand
    Private cmdBeltarixIdentifyUnitQty As SqlCommand

    Private cmdStockAltInsert As SqlCommand
    Private cmdStockAltFind As SqlCommand
    Private cmdStockSupplierUpdateAdd As SqlCommand

    ''' <summary>
    ''' The connection string in the form Test_Connection uses on Form1.
    ''' </summary>
    Private Function Sql_Connection_String(ByVal server As String, ByVal trusted As Boolean, ByVal username As String, ByVal password As String, ByVal database As String) As String
        Return "Data Source= """ + server + """;" + _
               IIf(trusted, "Integrated Security=True;", "User Id=""" & username & """;Password=""" & password & """;") + _
               "Database=" + """" + database + """"
    End Function

#Region "Settings"

    ''' <summary>
    ''' Reads the saved connection settings from the settings file. It runs before Init_GlobalData,
    ''' so it opens the file itself rather than using cfgSettings. Nothing saved yet gives
    ''' localhost, trusted, no database.
    ''' </summary>
    Public Sub Load_Sql_Settings()
        Dim cfgSql As New ConfigFile("Settings.cfg", "Settings")
        ' ConfigFile writes keys under their section, so they are read back as Section/Key.
        selectedServer = cfgSql.Read_Config_Value("Sql/Server", "localhost")
        selectedTrusted = cfgSql.Read_Config_Value("Sql/Trusted", True)
        selectedUsername = cfgSql.Read_Config_Value("Sql/Username", "")
        selectedPassword = cfgSql.Read_Coded_Value("Sql/Password", "")
        selectedDatabase = cfgSql.Read_Config_Value("Sql/Database", "")
    End Sub

    ''' <summary>
    ''' Keeps the given settings for this run and writes them to the settings file, the password
    ''' encoded.
    ''' </summary>
    Public Sub Save_Sql_Settings(ByVal server As String, ByVal trusted As Boolean, ByVal username As String, ByVal password As String, ByVal database As String)
        selectedServer = server
        selectedTrusted = trusted
        selectedUsername = username
        selectedPassword = password
        selectedDatabase = database

        Dim cfgSql As New ConfigFile("Settings.cfg", "Settings")
        cfgSql.Write_Config_Value("Sql", "Server", server)
        cfgSql.Write_Config_Value("Sql", "Trusted", trusted)
        cfgSql.Write_Config_Value("Sql", "Username", username)
        cfgSql.Write_Coded_Value("Sql", "Password", password)
        cfgSql.Write_Config_Value("Sql", "Database", database)
        ' The Write_ calls change only the document in memory.
        cfgSql.Save_Config_File()
    End Sub

#End Region

#Region "Connection"

    ''' <summary>
    ''' Builds cnnSql, then every command on it, and the PLU allocator on the same connection
    ''' string. Nothing is opened here; Open_Sql does that.
    ''' </summary>
    Public Sub Init_Sql(ByVal server As String, ByVal trusted As Boolean, ByVal username As String, ByVal password As String, ByVal database As String)
        Dim strConnection As String = Sql_Connection_String(server, trusted, username, password, database)

        cnnSql = New SqlConnection(strConnection)

        Init_Tax_Commands()
        Init_VATShift_Commands()
        Init_Group_Commands()
        Init_Department_Commands()
        Init_Supplier_Commands()
        Init_Question_Commands()
        Init_Shift_Commands()
        Init_Condiment_Commands()
        Init_Button_Commands()
        Init_DepartmentButton_Commands()
        Init_ChargeSheetButton_Commands()
        Init_ScreenTitle_Commands()
        Init_Unit_Commands()
        Init_Open_Commands()
        Init_Operator_Commands()
        Init_MixMatch_Commands()
        Init_Stock_Commands()
        Init_Stock_Commands_90()
        Init_Location_Commands()
        Init_Hotcode_Commands()
        Init_Reason_Commands()
        Init_Exchange_Commands()
        Init_Commission_Commands()
        Init_CustomerGroup_Commands()
        Init_Loyalty_Commands()
        Init_CustDisp_Commands()
        Init_Tender_Commands()
        Init_Receipt_Commands()
        Init_Customer_Commands()
        Init_Chalkboard_Commands()
        Init_Enquiry_Commands()
        Init_PostSale_Commands()
        Init_Menu_Commands()
        Init_ChargeSheet_Commands()
        Init_Stocks_Commands()

        myPluControl = New PLUControl(strConnection)
    End Sub

    ''' <summary>
    ''' Reads the database version on the open cnnSql. An error is left to the caller, Open_Sql.
    ''' </summary>
    Public Function Get_Database_Version() As String
        Using cmdVersion As New SqlCommand("SELECT TOP 1 Version FROM DB_Version", cnnSql)
            Dim oVersion As Object = cmdVersion.ExecuteScalar()
            If IsNothing(oVersion) OrElse IsDBNull(oVersion) Then Return ""
            Return oVersion.ToString.Trim
        End Using
    End Function

    ''' <summary>
    ''' Fills dsSql.Tables("Till_ECR") with TillIdx and TillName, on its own connection from the
    ''' given details. Returns False, leaving dsSql as it was, when the read fails.
    ''' </summary>
    Public Function Load_Tills(ByVal server As String, ByVal trusted As Boolean, ByVal username As String, ByVal password As String, ByVal database As String) As Boolean
        Dim dsTills As New DataSet
        Try
            Using cnnTills As New SqlConnection(Sql_Connection_String(server, trusted, username, password, database))
                Dim daTills As New SqlDataAdapter("SELECT TillIdx, TillName FROM Till_ECR ORDER BY TillName", cnnTills)
                daTills.Fill(dsTills, "Till_ECR")
            End Using
        Catch ex As Exception
            Return False
        End Try
        dsSql = dsTills
        Return True
    End Function

#End Region

End Module
