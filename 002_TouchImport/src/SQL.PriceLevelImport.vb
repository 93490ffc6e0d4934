Option Compare Text

Imports System.Data.SqlClient


Partial Module SQL

    ''' <summary>
    ''' Returns the rows of a dstouch table whose PLU is the stock item's Plu, compared trimmed. A
    ''' table that was not loaded gives no rows.
    ''' </summary>
    Private Function Find_Touch_Rows(ByVal TableName As String, ByVal Plu As Object) As List(Of DataRow)

        Find_Touch_Rows = New List(Of DataRow)
        If dstouch Is Nothing OrElse dstouch.Tables(TableName) Is Nothing Then Exit Function

        For Each row As DataRow In dstouch.Tables(TableName).Rows
            If row("PLU").ToString.Trim = Plu.ToString.Trim Then Find_Touch_Rows.Add(row)
        Next

    End Function

    ''' <summary>
    ''' Returns the item's first price level from the pricelevels table, or 0 when it has none. This
    ''' is the sell price the stock record gets on the 9.0 path, where the stock table has no
    ''' prices of its own.
    ''' </summary>
    Public Function Get_Beltarix_Price(ByRef dr As OleDb.OleDbDataReader, ByVal StockSellIdx As Guid) As Decimal

        For Each row As DataRow In Find_Touch_Rows("pricelevels", dr("Plu"))
            If row("NPRICELVL") = 1 Then Return row("NPRICE")
        Next
        Return 0

    End Function

    ''' <summary>
    ''' Upserts one price level of a sell item into TOUCH_PriceLevels, matched on the sell id and
    ''' the level number. A new level gets CuniqueId, or a new id when that is blank.
    ''' </summary>
    Private Function Import_Price_Level(ByVal StockSellIdx As Guid, ByVal Level As Object, ByVal Price As Object, ByVal SellUnitIdx As Guid, ByVal CuniqueId As String) As Boolean

        cmdTouchPriceLevelFind.Parameters("@StockSellIdx").Value = StockSellIdx
        cmdTouchPriceLevelFind.Parameters("@NPricelvl").Value = Level

        If Identify_Item_Cmd(cmdTouchPriceLevelFind) <= "" Then

            cmdTouchPriceLevelInsert.Parameters("@StockSellidx").Value = StockSellIdx
            ' The find above reads cuniqueid back, so a blank one would be inserted again on every
            ' run.
            If CuniqueId.Trim = "" Then CuniqueId = Create_Foxpro_Guid()
            cmdTouchPriceLevelInsert.Parameters("@cuniqueid").Value = CuniqueId.Trim
            cmdTouchPriceLevelInsert.Parameters("@nPriceLvl").Value = Level
            cmdTouchPriceLevelInsert.Parameters("@nPrice").Value = Price
            cmdTouchPriceLevelInsert.Parameters("@SellUnitIdx").Value = SellUnitIdx

            Return Execute_Command(cmdTouchPriceLevelInsert, "Insert Touch Price Level")

        End If

        cmdTouchPriceLevelUpdate.Parameters("@StockSellidx").Value = StockSellIdx
        cmdTouchPriceLevelUpdate.Parameters("@nPriceLvl").Value = Level
        cmdTouchPriceLevelUpdate.Parameters("@nPrice").Value = Price
        cmdTouchPriceLevelUpdate.Parameters("@SellUnitIdx").Value = SellUnitIdx

        Return Execute_Command(cmdTouchPriceLevelUpdate, "Update Touch Price Level")

    End Function

    ''' <summary>
    ''' Imports the item's rows of the pricelevels table (9.0 path). Level 1 also becomes the
    ''' back-office sell price and unit, which the sell insert leaves at 0; levels 2 to 6 fill
    ''' Touch_Sell's numbered qty, price and unit. Returns False at the first command that fails.
    ''' </summary>
    Public Function Import_Touch_Price_Levels(ByRef dr As OleDb.OleDbDataReader, ByVal StockSellIdx As Guid) As Boolean

        For Each row As DataRow In Find_Touch_Rows("pricelevels", dr("Plu"))

            ' A unit that is blank or not found is stored as Default_Guid, as on the sell insert.
            Dim SellUnitIdx As Guid = Identify_Item_Default(cmdBeltarixIdentifyUnit, row("SELLUNIT").ToString.Trim)

            If Not Import_Price_Level(StockSellIdx, row("NPRICELVL"), row("NPRICE"), SellUnitIdx, row("CUNIQUEID").ToString) Then Return False

            If row("NPRICELVL") >= 1 AndAlso row("NPRICELVL") <= 6 Then
                Dim cmdPrice As SqlCommand = {cmdBeltarixSellPrice1Update, cmdBeltarixSellPrice2Update, cmdBeltarixSellPrice3Update,
                    cmdBeltarixSellPrice4Update, cmdBeltarixSellPrice5Update, cmdBeltarixSellPrice6Update}(row("NPRICELVL") - 1)
                If cmdPrice.Parameters.Contains("@qty") Then cmdPrice.Parameters("@qty").Value = row("QTY")
                cmdPrice.Parameters("@price").Value = row("NPRICE")
                cmdPrice.Parameters("@unitidx").Value = SellUnitIdx
                cmdPrice.Parameters("@stocksellidx").Value = StockSellIdx
                If Not Execute_Command(cmdPrice, "Update Beltarix Sell Price") Then Return False
            End If

        Next

        Return True

    End Function

    ''' <summary>
    ''' The older stock table holds its levels in each row: price1 to price6 with their units in
    ''' Qtydes1 to Qtydes6. They become levels 1 to 6 in TOUCH_PriceLevels. Returns False at the
    ''' first command that fails.
    ''' </summary>
    Public Function Import_Touch_Price_Levels_Old(ByRef dr As OleDb.OleDbDataReader, ByVal iSellIdx As Guid) As Boolean

        For iLevel As Integer = 1 To 6
            Dim SellUnitIdx As Guid = Identify_Item_Default(cmdBeltarixIdentifyUnit, dr.Item("Qtydes" & iLevel).ToString.Trim)
            If Not Import_Price_Level(iSellIdx, iLevel, dr.Item("price" & iLevel), SellUnitIdx, "") Then Return False
        Next

        Return True

    End Function

    ''' <summary>
    ''' Adds the item's alternate codes from the stockalt table to Touch_SellAlt. A code already
    ''' stored for this sell id is left as it is, so a second run adds nothing. Returns False at the
    ''' first insert that fails.
    ''' </summary>
    Public Function Import_Stock_Alt(ByVal StockSellIdx As Guid, ByVal Plu As Object) As Boolean

        For Each row As DataRow In Find_Touch_Rows("stockalt", Plu)

            Dim AltSku As String = row("ALTSKU").ToString.Trim
            If AltSku = "" Then Continue For

            cmdStockAltFind.Parameters("@StockSellId").Value = StockSellIdx
            cmdStockAltFind.Parameters("@ALTSKU").Value = AltSku

            If Identify_Item_Cmd(cmdStockAltFind) <= "" Then

                cmdStockAltInsert.Parameters("@StockSellId").Value = StockSellIdx
                cmdStockAltInsert.Parameters("@ALTSKU").Value = AltSku
                cmdStockAltInsert.Parameters("@PRILEV").Value = row("PRILEV")
                cmdStockAltInsert.Parameters("@Cuniqueid").Value = row("CUNIQUEID").ToString.Trim

                If Not Execute_Command(cmdStockAltInsert, "Insert Touch Sell Alt") Then Return False

            End If

        Next

        Return True

    End Function

    ''' <summary>
    ''' Links the stock item to its supplier with the supplier's reference code. The command adds
    ''' the link with the cost as first price, or only renews the reference of an existing one.
    ''' </summary>
    Public Function Import_Stock_Supplier(ByVal StockIdx As Guid, ByVal SupplierIdx As Guid, ByVal UnitIdx As Guid, ByVal SupplierRef As Object, ByVal Cost As Object) As Boolean

        cmdStockSupplierUpdateAdd.Parameters("@StockIdx").Value = StockIdx
        cmdStockSupplierUpdateAdd.Parameters("@SupplierIdx").Value = SupplierIdx
        cmdStockSupplierUpdateAdd.Parameters("@UnitIdx").Value = UnitIdx
        cmdStockSupplierUpdateAdd.Parameters("@supref").Value = SupplierRef.ToString.Trim
        cmdStockSupplierUpdateAdd.Parameters("@price").Value = Cost

        Return Execute_Command(cmdStockSupplierUpdateAdd, "Update Stock Supplier")

    End Function

End Module
