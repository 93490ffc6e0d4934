''' <summary>
''' The Touch (FoxPro) side of the import. Each Load_ routine reads the named free tables of the
''' folder into dstouch under the same names.
''' </summary>
Module Touch

    Public m_conn As OleDb.OleDbConnection
    ''' <summary>
    ''' Renewed by Form1 before each run, so a run never sees the tables of the one before.
    ''' </summary>
    Public dstouch As DataSet
    ''' <summary>
    ''' Set by Load_Chalkboard and read by Import_Touch_Chalkboard.
    ''' </summary>
    Public rtftext As String = ""
    ''' <summary>
    ''' Set by Open_Foxpro. True when the folder holds pricelevels.dbf, the price level table of the
    ''' newer stock layout, so Form1 runs Import_Stock rather than Import_Stock_Old.
    ''' </summary>
    Public TouchPriceLevelTableFound As Boolean = False
    ''' <summary>
    ''' Set by Open_Foxpro. True when the folder's stock table holds the price levels in each row
    ''' (the older layout, price2 to price6), which Import_Touch_Price_Levels_Old copies.
    ''' </summary>
    Public IODPriceLevelTableFound As Boolean = False
    ''' <summary>
    ''' Set by Load_Tender_Data: 9 when the tender table has the extended layout (lsplitbill and
    ''' the other five columns Import_Touch_Tender_V9 writes), otherwise 8.
    ''' </summary>
    Public IODTenderVersion As Integer = 8

    Private strTouchPath As String = ""

    Public Sub Init_Touch(ByVal path As String)
        strTouchPath = path
    End Sub

    ''' <summary>
    ''' Returns False on any failure, and m_conn may then be unopened. The two flags are set only
    ''' once the folder is open.
    ''' </summary>
    Public Function Open_Foxpro() As Boolean
        Try
            m_conn = New OleDb.OleDbConnection("provider=vfpoledb.1;Data Source=""" & strTouchPath & """;Password=""""; Collating Sequence=MACHINE")
            m_conn.Open()
            Dim cmd As New OleDb.OleDbCommand("SET NULL OFF", m_conn)
            cmd.ExecuteNonQuery()
            ' DELETED ON makes queries skip rows marked as deleted.
            cmd = New OleDb.OleDbCommand("SET DELETED ON", m_conn)
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            Log.Write_Log_File("Unable to open Touch folder " & strTouchPath & " error=" & ex.Message)
            Return False
        End Try
        TouchPriceLevelTableFound = Table_Found("pricelevels", "")
        IODPriceLevelTableFound = Table_Found("stock", "price2")
        Return True
    End Function

    Public Sub Close_Foxpro()
        If Not IsNothing(m_conn) Then m_conn.Close()
    End Sub

    ''' <summary>
    ''' Reads the version from the first row of the folder's version.dbf (column cversion, e.g.
    ''' "8.8.066") and compares it part by part as numbers, so "8.10.001" is later than "8.8.066".
    ''' A folder without a readable version is taken as older.
    ''' </summary>
    Public Function Verify_Version(ByVal path As String, ByVal minVersion As String) As Boolean
        Dim dtVersion As New DataTable
        Try
            Dim sda As New OleDb.OleDbDataAdapter("SELECT * FROM `" & path & "\version.dbf`", m_conn)
            sda.Fill(dtVersion)
            If dtVersion.Rows.Count = 0 Then Return False

            Dim found() As String = dtVersion.Rows(0)("cversion").ToString.Trim.Split("."c)
            Dim wanted() As String = minVersion.Split("."c)
            For i As Integer = 0 To wanted.Length - 1
                Dim part As Double = If(i < found.Length, Val(found(i)), 0)
                If part <> Val(wanted(i)) Then Return part > Val(wanted(i))
            Next
        Catch ex As Exception
            Log.Write_Log_File("Unable to read Touch version error=" & ex.Message)
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' True when the folder holds the table and, if a column is named, the table has that column.
    ''' Only the field list is looked at; no row is read.
    ''' </summary>
    Private Function Table_Found(ByVal tableName As String, ByVal column As String) As Boolean
        Try
            Dim myDR As OleDb.OleDbDataReader = New OleDb.OleDbCommand("SELECT * FROM `" & tableName & "`", m_conn).ExecuteReader
            Table_Found = (column = "")
            For i As Integer = 0 To myDR.FieldCount - 1
                If String.Compare(myDR.GetName(i), column, True) = 0 Then Table_Found = True
            Next
            myDR.Close()
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' A fresh table is made before the query, so a failed load leaves an empty table ("0 loaded")
    ''' rather than the rows of an earlier load or no table at all.
    ''' </summary>
    Private Function Load_Table(ByVal tableName As String) As Boolean
        If dstouch.Tables.Contains(tableName) Then dstouch.Tables.Remove(tableName)
        Dim dt As DataTable = dstouch.Tables.Add(tableName)
        Try
            Dim sda As New OleDb.OleDbDataAdapter("SELECT * FROM `" & tableName & "`", m_conn)
            sda.Fill(dt)
        Catch ex As Exception
            Log.Write_Log_File("Unable to load " & tableName & " error=" & ex.Message)
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Import_Tax reads both tables after this one call.
    ''' </summary>
    Public Sub Load_Tax_Data()
        Load_Table("vatrates")
        Load_Table("taxshiftprofiles")
    End Sub

    Public Sub Load_Group_Data()
        Load_Table("groups")
    End Sub

    Public Sub Load_Department_Data()
        Load_Table("depart")
    End Sub

    Public Sub Load_Supplier_Data()
        Load_Table("supplier")
    End Sub

    Public Sub Load_Question_Data()
        Load_Table("questions")
        Load_Table("questionchoice")
    End Sub

    Public Sub Load_Shifts_Data()
        Load_Table("priceshift")
    End Sub

    Public Sub Load_Condiment_Data()
        Load_Table("condi")
    End Sub

    ''' <summary>
    ''' Import_Screen reads all four tables after this one call.
    ''' </summary>
    Public Sub Load_Screen_Data()
        Load_Table("button")
        Load_Table("chargesheetbuttons")
        Load_Table("departmentbuttons")
        Load_Table("screen_titles")
    End Sub

    Public Sub Load_Unit_Data()
        Load_Table("unitofsale")
    End Sub

    Public Sub Load_Open_Data()
        Load_Table("open_price")
    End Sub

    ''' <summary>
    ''' Alternate codes (plu, altsku, prilev, cuniqueid), read by Import_Stock_Alt.
    ''' </summary>
    Public Sub Load_StockAlt_Data()
        Load_Table("stockalt")
    End Sub

    ''' <summary>
    ''' Price levels of the newer stock layout, read by Import_Touch_Price_Levels.
    ''' </summary>
    Public Sub Load_StockPriceLevel_Data()
        Load_Table("pricelevels")
    End Sub

    Public Sub Load_Operator_Data()
        Load_Table("operator")
    End Sub

    Public Sub Load_MixMatch_Data()
        Load_Table("mixandmatchoffers")
    End Sub

    Public Sub Load_Location_Data()
        Load_Table("stocklocations")
    End Sub

    Public Sub Load_Hotcode_Data()
        Load_Table("hotcodes")
    End Sub

    Public Sub Load_Reason_Data()
        Load_Table("reasons")
    End Sub

    Public Sub Load_Exchange_Data()
        Load_Table("exchange")
    End Sub

    Public Sub Load_Commission_Data()
        Load_Table("comm_names")
        Load_Table("comm_rates")
    End Sub

    Public Sub Load_Loyalty_Data()
        Load_Table("loyaltypointsprofiles")
    End Sub

    Public Sub Load_CustDisp_Data()
        Load_Table("custdisp")
    End Sub

    ''' <summary>
    ''' Also sets IODTenderVersion from the columns the tender table holds.
    ''' </summary>
    Public Sub Load_Tender_Data()
        Load_Table("tenders")
        IODTenderVersion = IIf(dstouch.Tables("tenders").Columns.Contains("lsplitbill"), 9, 8)
    End Sub

    Public Sub Load_Receipt_Data()
        Load_Table("receipt")
    End Sub

    Public Sub Load_Customer_Data()
        Load_Table("customer")
        Load_Table("customercards")
        Load_Table("customeraddresses")
    End Sub

    Public Sub Load_CustomerGroup_Data()
        Load_Table("customergroups")
    End Sub

    Public Sub Load_Postsale_Data()
        Load_Table("post_comments")
    End Sub

    Public Sub Load_Menu_Data()
        Load_Table("menus")
    End Sub

    Public Sub Load_Enquiry_Data()
        Load_Table("enquiry")
    End Sub

    ''' <summary>
    ''' Import_ChargeSheets reads all three tables after this one call.
    ''' </summary>
    Public Sub Load_ChargeSheet_Data()
        Load_Table("charges")
        Load_Table("chargesheet_titles")
        Load_Table("chargesheetwavesoftremotes")
    End Sub

    ''' <summary>
    ''' Keeps only the rows of stocklevels.dbf whose clocation is the given location, in any case.
    ''' </summary>
    Public Sub Load_Stocks_Data(ByVal locationName As String)
        If Load_Table("StockLevels") = False Then Exit Sub
        Try
            For Each myRow As DataRow In dstouch.Tables("StockLevels").Select()
                If String.Compare(myRow("clocation").ToString.Trim, locationName.Trim, True) <> 0 Then myRow.Delete()
            Next
        Catch ex As Exception
            Log.Write_Log_File("Unable to load stock levels error=" & ex.Message)
            dstouch.Tables("StockLevels").Clear()
        End Try
        dstouch.Tables("StockLevels").AcceptChanges()
    End Sub

    ''' <summary>
    ''' Reads the folder's chalkboard.rtf whole into rtftext. False when the file is missing or
    ''' holds no text.
    ''' </summary>
    Public Function Load_Chalkboard(ByVal path As String) As Boolean
        rtftext = ""
        Try
            rtftext = System.IO.File.ReadAllText(System.IO.Path.Combine(path, "chalkboard.rtf"))
        Catch ex As Exception
            Log.Write_Log_File("Unable to read chalkboard error=" & ex.Message)
        End Try
        Return rtftext > ""
    End Function

End Module
