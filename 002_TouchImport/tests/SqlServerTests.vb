Imports System.Data.SqlClient

''' <summary>The SQL Server stand-in as SqlClient sees it: login, typed parameters, batches, procedures, server list.</summary>
<Collection("SqlServer")>
Public Class SqlServerTests
    ''' <summary>
    ''' The one fixture shared by the collection; rows written here stay in the database that the
    ''' other test classes see.
    ''' </summary>
    Private ReadOnly db As SqlServerFixture

    Public Sub New(fixture As SqlServerFixture)
        db = fixture
    End Sub

    <Fact>
    Public Sub Positional_Insert_Keeps_The_Guid()
        Dim g As Guid = Guid.NewGuid()
        ' cmdBeltarixGroupInsert's text (SQL.GroupCommands.vb)
        db.Q("INSERT INTO [Prog_Group] Values(@GroupIdx,@IdCode,@Desc,'','','','','','',0)", "@GroupIdx", g, "@IdCode", "G1", "@Desc", "Drinks")
        ' The lower-case table name and "g1" against the stored "G1" need case-insensitive names
        ' and comparison.
        Assert.Equal(g, db.Q("SELECT GroupIdx FROM prog_group WHERE [ID_CODE]=@Id", "@Id", "g1"))
    End Sub

    <Fact>
    Public Sub Stock_Level_Batch_Adds_Each_Time()
        Dim stock As Guid = Guid.NewGuid(), sell As Guid = Guid.NewGuid(), location As Guid = Guid.NewGuid()
        ' Links a stock item to a selling line with barcode BC7, which the batch resolves to
        ' @StockIdx.
        db.Q("INSERT INTO Prog_Stock_Sell (StockSellIdx, StockIdx) VALUES (@s, @k) INSERT INTO Touch_Sell (StockSellIdx, PLU_Number, cuniqueid) VALUES (@s, 1, 'BC7')", "@s", sell, "@k", stock)
        Using c As New SqlConnection(db.ConnectionString)
            c.Open()
            ' cmdCurrentStockUpdateAdd's batch (SQL.ChargeSheetCommands.vb)
            Dim cmd As New SqlCommand("Declare @StockIdx uniqueidentifier set @stockidx = (SELECT StockIdx FROM Prog_Stock_Sell Inner Join Touch_Sell On Prog_Stock_Sell.StockSellIdx = Touch_Sell.StockSellIdx WHERE Touch_Sell.cuniqueid=@Barcode) if @Stockidx IS NOT NULL begin   if not exists (select * from Status_Current_Stock_By_Location where LocationIdx=@LocationIdx AND StockIdx=@StockIdx)   begin     Insert Into Status_Current_Stock_By_Location (LocationIdx, StockIdx, CurrentStockLevel, LastActivity) VALUES (@LocationIdx, @StockIdx, @Level,GetDate())   end else   begin    Update Status_Current_Stock_By_Location Set CurrentStockLevel=CurrentStockLevel+@Level, LastActivity=GetDate() WHERE LocationIdx=@LocationIdx AND StockIdx=@StockIdx   end  " & vbTab & "INSERT INTO Transaction_Movement (HistoryDate,Transaction_Record_Type,MovementIdx,Movement_Type,Description,Source_LocationIdx,Destination_LocationIdx,SupplierIdx,CreatedDate,Created_UserIdx,ActivityDate,Activity_UserIdx,HeaderStatus,Reference_Code,StockIdx,PQtyBase,SQtyBase,PQtyThis,SQtyThis,PQtyTotal,SQtyTotal,OldCostPrice,OldSupplierCostPrice,NewCostPrice,Quantity,Value,Comment,UnitIdx,TaxIdx) VALUES   (@HistDate,10,@MovementIdx,10,'Imported Stock level','00000001-0001-0001-0001-000000000001',@Locationidx,'00000001-0001-0001-0001-000000000001',GETDATE(),'00000001-0001-0001-0001-000000000001',GETDATE(),'00000001-0001-0001-0001-000000000001',0,'IMPORT',@stockidx,0,@Level,0,@Level,0,0,0,0,0,@Level,0,'Imported','00000001-0001-0001-0001-000000000001','00000001-0001-0001-0001-000000000001') end", c)
            ' Typed parameters, unlike Q's AddWithValue, match what the importer's command
            ' declares.
            cmd.Parameters.Add("@LocationIdx", SqlDbType.UniqueIdentifier).Value = location
            cmd.Parameters.Add("@Barcode", SqlDbType.Char).Value = "BC7"
            cmd.Parameters.Add("@Level", SqlDbType.Decimal).Value = 5D
            cmd.Parameters.Add("@HistDate", SqlDbType.DateTime).Value = Date.Now
            cmd.Parameters.Add("@MovementIdx", SqlDbType.UniqueIdentifier).Value = Guid.NewGuid()
            ' The first run finds no stock row for this location, so it inserts level 5.
            cmd.ExecuteNonQuery()
            ' A new MovementIdx keeps the second movement distinct; the run then updates the level
            ' to 5 + 5 = 10, and the two runs leave two movement rows.
            cmd.Parameters("@MovementIdx").Value = Guid.NewGuid()
            cmd.ExecuteNonQuery()
        End Using
        Assert.Equal(10D, CDec(db.Q("SELECT CurrentStockLevel FROM Status_Current_Stock_By_Location WHERE LocationIdx=@l AND StockIdx=@k", "@l", location, "@k", stock)))
        Assert.Equal(2, db.Q("SELECT COUNT(*) FROM Transaction_Movement WHERE StockIdx=@k", "@k", stock))
    End Sub

    <Fact>
    Public Sub Wrong_Password_Is_Refused()
        ' Only the password part of the connection string is swapped.
        Dim c As New SqlConnection(db.ConnectionString.Replace(SqlServerFixture.Password, "wrong"))
        Dim ex = Assert.Throws(Of SqlException)(Sub() c.Open())
        Assert.Contains("Login failed for user 'sa'", ex.Message)
    End Sub

    <Fact>
    Public Sub PluFirst_Returns_The_First_Free_Number()
        ' Numbers 9001 and 9002 are taken, so starting from 9001 the first free number is 9003.
        db.Q("INSERT INTO Touch_Sell (StockSellIdx, PLU_Number) VALUES (NEWID(), 9001) INSERT INTO Touch_Sell (StockSellIdx, PLU_Number) VALUES (NEWID(), 9002)")
        ' "@MinPlu=@MinPlu" passes the command's parameter to the procedure's parameter of the
        ' same name.
        Assert.Equal(9003L, CLng(db.Q("EXEC sp_TOUCHPluFirst @MinPlu=@MinPlu", "@MinPlu", 9001L)))
    End Sub

    <Fact>
    Public Sub Server_List_Shows_The_Stand_In()
        ' TouchImport's own System.Data.Sql.SqlDataSourceEnumerator (System.Data's has the same name here)
        Dim enumerator As Object = Reflection.Assembly.Load("TouchImport").GetType("System.Data.Sql.SqlDataSourceEnumerator").GetProperty("Instance").GetValue(Nothing)
        ' The object is late-bound, so GetDataSources is resolved at run time.
        Dim servers As DataTable = enumerator.GetDataSources()
        ' The fixture's server is local, so it must be listed first by its loopback address.
        Assert.Equal("127.0.0.1", servers.Rows(0)("ServerName"))
    End Sub
End Class
