Option Compare Text

Imports System.Data.SqlClient

Partial Module SQL

    ''' <summary>
    ''' True when the find returns a row, even one whose selected text is blank or NULL (reason
    ''' titles and receipt lines may be blank). A failed find is logged and gives False.
    ''' </summary>
    Private Function Row_Found(ByVal cmd As SqlCommand) As Boolean
        Try
            Return cmd.ExecuteScalar() IsNot Nothing
        Catch ex As Exception
            Log.Write_Log_File("Unable to find " & cmd.CommandText & " error=" & ex.Message)
            Return False
        End Try
    End Function

#Region "Till Operators and Mix and Match"
    ''' <summary>
    ''' Upserts one operator of the till, matched on the till and the operator's ID. A blank ID skips
    ''' the row (bBlankFound).
    ''' </summary>
    Public Function Import_Touch_Operator(ByVal dr As DataRow, ByVal TillIdx As Guid) As Boolean
        If dr("ID").trim = "" Then bBlankFound = True : Return False
        Set_Touch_Values(cmdTouchOperatorFind, dr, "TillIdx", TillIdx)
        Dim OperatorIdx As Guid = Find_Command(cmdTouchOperatorFind)
        Dim bFound As Boolean = OperatorIdx <> Blank_Guid
        If Not bFound Then OperatorIdx = Guid.NewGuid()
        Return Write_Touch_Row(bFound, dr, cmdTouchOperatorInsert, cmdTouchOperatorUpdate, "Touch Operator", "TillIdx", TillIdx, "OperatorIdx", OperatorIdx)
    End Function

    ''' <summary>
    ''' Upserts one mix and match offer of the till, matched on the till and cuniqueid.
    ''' </summary>
    Public Function Import_Touch_MixMatch(ByVal dr As DataRow, ByVal TillIdx As Guid) As Boolean
        Set_Touch_Values(cmdTouchMixMatchFind, dr, "TillIdx", TillIdx)
        Dim MixMatchIdx As Guid = Find_Command(cmdTouchMixMatchFind)
        Dim bFound As Boolean = MixMatchIdx <> Blank_Guid
        If Not bFound Then MixMatchIdx = Guid.NewGuid()
        Return Write_Touch_Row(bFound, dr, cmdTouchMixMatchInsert, cmdTouchMixMatchUpdate, "Touch Mix Match", "TillIdx", TillIdx, "MixMatchIdx", MixMatchIdx)
    End Function
#End Region

#Region "Hotcodes, Reasons, Exchange, Commission, Loyalty and Customer Display"
    Public Function Import_Touch_Hotcode(ByVal dr As DataRow) As Boolean
        Set_Touch_Values(cmdTouchHotcodeFind, dr)
        Return Write_Touch_Row(Identify_Item_Cmd(cmdTouchHotcodeFind) > "", dr, cmdTouchHotcodeInsert, cmdTouchHotcodeUpdate, "Touch Hotcode")
    End Function

    ''' <summary>
    ''' Upserts reason line Position. Its title is also the text the tills show for that reason
    ''' number (Touch_Texts), changed where such a text already exists.
    ''' </summary>
    Public Function Import_Touch_Reason(ByVal dr As DataRow, ByVal Position As Integer) As Boolean
        cmdTouchReasonFind.Parameters("@LineNumber").Value = Position
        If Not Write_Touch_Row(Row_Found(cmdTouchReasonFind), dr, cmdTouchReasonInsert, cmdTouchReasonUpdate, "Touch Reason", "LineNumber", Position) Then Return False
        Return Write_Touch_Row(True, dr, Nothing, cmdTouchTextsUpdate, "Touch Texts", "value", dr("Title").trim, "Number", Position)
    End Function

    Public Function Import_Touch_Exchange(ByVal dr As DataRow) As Boolean
        Set_Touch_Values(cmdTouchExchangeFind, dr)
        Return Write_Touch_Row(Identify_Item_Cmd(cmdTouchExchangeFind) > "", dr, cmdTouchExchangeInsert, cmdTouchExchangeUpdate, "Touch Exchange")
    End Function

    Public Function Import_Touch_CommName(ByVal dr As DataRow) As Boolean
        Set_Touch_Values(cmdTouchCommNameFind, dr)
        Return Write_Touch_Row(Identify_Item_Cmd(cmdTouchCommNameFind) > "", dr, cmdTouchCommNameInsert, cmdTouchCommNameUpdate, "Touch Commission Name")
    End Function

    ''' <summary>
    ''' Commission rates are stored as line Position.
    ''' </summary>
    Public Function Import_Touch_CommRate(ByVal dr As DataRow, ByVal Position As Integer) As Boolean
        cmdTouchCommRateFind.Parameters("@LineNumber").Value = Position
        Return Write_Touch_Row(Identify_Item_Int(cmdTouchCommRateFind, -1) <> -1, dr, cmdTouchCommRateInsert, cmdTouchCommRateUpdate, "Touch Commission Rate", "LineNumber", Position)
    End Function

    Public Function Import_Touch_Loyalty(ByVal dr As DataRow) As Boolean
        Set_Touch_Values(cmdTouchLoyaltyFind, dr)
        Return Write_Touch_Row(Identify_Item_Cmd(cmdTouchLoyaltyFind) > "", dr, cmdTouchLoyaltyInsert, cmdTouchLoyaltyUpdate, "Touch Loyalty")
    End Function

    Public Function Import_Touch_CustDisp(ByVal dr As DataRow, ByVal Position As Integer) As Boolean
        cmdTouchCustDispFind.Parameters("@LineNumber").Value = Position
        Return Write_Touch_Row(Identify_Item_Int(cmdTouchCustDispFind, -1) <> -1, dr, cmdTouchCustDispInsert, cmdTouchCustDispUpdate, "Touch Customer Display", "LineNumber", Position)
    End Function
#End Region

#Region "Tenders and Receipt"
    ''' <summary>
    ''' Upserts tender line Position with the 25-column commands of the older tender table.
    ''' </summary>
    Public Function Import_Touch_Tender(ByVal dr As DataRow, ByVal Position As Integer) As Boolean
        cmdTouchTenderFind.Parameters("@LineNumber").Value = Position
        Return Write_Touch_Row(Identify_Item_Int(cmdTouchTenderFind, -1) <> -1, dr, cmdTouchTenderInsert, cmdTouchTenderUpdate, "Touch Tender", "LineNumber", Position)
    End Function

    ''' <summary>
    ''' The same for a version 9 tender table, with its six extra columns.
    ''' </summary>
    Public Function Import_Touch_Tender_V9(ByVal dr As DataRow, ByVal Position As Integer) As Boolean
        cmdTouchTenderFind.Parameters("@LineNumber").Value = Position
        Return Write_Touch_Row(Identify_Item_Int(cmdTouchTenderFind, -1) <> -1, dr, cmdTouchTenderInsertV9, cmdTouchTenderUpdateV9, "Touch Tender", "LineNumber", Position)
    End Function

    ''' <summary>
    ''' Upserts receipt line Position of the till.
    ''' </summary>
    Public Function Import_Touch_Receipt(ByVal dr As DataRow, ByVal Position As Integer, ByVal TillIdx As Guid) As Boolean
        Set_Touch_Values(cmdTouchReceiptFind, dr, "TillIdx", TillIdx, "LineNumber", Position)
        Return Write_Touch_Row(Row_Found(cmdTouchReceiptFind), dr, cmdTouchReceiptInsert, cmdTouchReceiptUpdate, "Touch Receipt", "TillIdx", TillIdx, "LineNumber", Position)
    End Function
#End Region

#Region "Stock Levels"
    ''' <summary>
    ''' Sets (or, in AddMode, adds to) the stock level at LocationIdx of the item whose Touch
    ''' cuniqueid the row holds, and writes its movement row. The batch finds the item itself, so
    ''' StockIdx is not used.
    ''' </summary>
    Public Function Import_Touch_Stocks(ByVal LocationIdx As Guid, ByVal dr As DataRow, ByVal Position As Integer, ByVal StockIdx As Guid, ByVal AddMode As Boolean) As Boolean
        Dim cmd As SqlCommand = IIf(AddMode, cmdCurrentStockUpdateAdd, cmdCurrentStockUpdate)
        Set_Touch_Values(cmd, dr, "LocationIdx", LocationIdx, "Barcode", dr("cuniqueid").trim, "Level", dr("nlevel"), _
                         "HistDate", Now, "MovementIdx", Guid.NewGuid())
        Return Execute_Command(cmd, "Update Stock Level")
    End Function

    ''' <summary>
    ''' The code of the Touch folder's default stock location (stocklocations, LDEFAULT set), or ""
    ''' when it has none.
    ''' </summary>
    Public Function Identify_Default_Location() As String
        Load_Location_Data()
        For Each dr As DataRow In dstouch.Tables("stocklocations").Rows
            If dr("LDEFAULT") Then Return dr("CCODE").trim
        Next
        Return ""
    End Function

    ''' <summary>
    ''' The back-office location of the till, or Guid.Empty when it has none.
    ''' </summary>
    Public Function Identify_Beltarix_Location(ByVal TillIdx As Guid) As Guid
        Using cmdFind As New SqlCommand("SELECT LocationIdx FROM Till_ECR WHERE TillIdx=@TillIdx", cnnSql)
            cmdFind.Parameters.Add("@TillIdx", SqlDbType.UniqueIdentifier).Value = TillIdx
            Return Find_Command(cmdFind)
        End Using
    End Function
#End Region

End Module
