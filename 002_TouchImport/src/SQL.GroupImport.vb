Option Compare Text

Imports System.Data.SqlClient

Partial Module SQL

    'Tax rate and VAT shift SQL
    Private cmdTouchTaxInsert As SqlCommand
    Private cmdTouchTaxUpdate As SqlCommand
    Private cmdTouchTaxFind As SqlCommand
    Private cmdTouchTaxFind85 As SqlCommand

    Private cmdTouchVATShiftInsert As SqlCommand
    Private cmdTouchVATShiftUpdate As SqlCommand
    Private cmdTouchVATShiftFind As SqlCommand
    Private cmdTouchVATShiftFind85 As SqlCommand

    ''' <summary>
    ''' Tax rates are keyed on TaxIdx, found by Cuniqueid, or by Number (the rate number the stock
    ''' items' vatcode refers to) when the row has no Cuniqueid.
    ''' </summary>
    Private Sub Init_Tax_Commands()
        cmdTouchTaxInsert = New SqlCommand("INSERT INTO [Touch_Tax] Values(@TaxIdx,@Number,@Desc,@Rate,@Cuniqueid)", cnnSql)
        cmdTouchTaxInsert.Parameters.Add("@TaxIdx", SqlDbType.UniqueIdentifier)
        cmdTouchTaxInsert.Parameters.Add("@Number", SqlDbType.SmallInt)
        cmdTouchTaxInsert.Parameters.Add("@Desc", SqlDbType.VarChar)
        cmdTouchTaxInsert.Parameters.Add("@Rate", SqlDbType.Decimal)
        cmdTouchTaxInsert.Parameters.Add("@Cuniqueid", SqlDbType.VarChar)

        cmdTouchTaxUpdate = New SqlCommand("UPDATE [Touch_Tax] Set [Number]=@Number, [Description]=@Desc, [Rate]=@Rate WHERE [TaxIdx]=@TaxIdx", cnnSql)
        cmdTouchTaxUpdate.Parameters.Add("@Number", SqlDbType.SmallInt)
        cmdTouchTaxUpdate.Parameters.Add("@Desc", SqlDbType.VarChar)
        cmdTouchTaxUpdate.Parameters.Add("@Rate", SqlDbType.Decimal)
        cmdTouchTaxUpdate.Parameters.Add("@TaxIdx", SqlDbType.UniqueIdentifier)

        cmdTouchTaxFind = New SqlCommand("SELECT TaxIdx FROM TOUCH_Tax WHERE Cuniqueid=@Cuniqueid", cnnSql)
        cmdTouchTaxFind.Parameters.Add("@Cuniqueid", SqlDbType.VarChar)

        cmdTouchTaxFind85 = New SqlCommand("SELECT TaxIdx FROM TOUCH_Tax WHERE Number=@Number", cnnSql)
        cmdTouchTaxFind85.Parameters.Add("@Number", SqlDbType.SmallInt)
    End Sub

    ''' <summary>
    ''' A VAT shift moves sales from one tax rate number to another. Keyed like the tax rates.
    ''' </summary>
    Private Sub Init_VATShift_Commands()
        cmdTouchVATShiftInsert = New SqlCommand("INSERT INTO [Touch_VATShift] Values(@VATShiftIdx,@Number,@Title,@Nfromvat,@Ntovat,@Cuniqueid)", cnnSql)
        cmdTouchVATShiftInsert.Parameters.Add("@VATShiftIdx", SqlDbType.UniqueIdentifier)
        cmdTouchVATShiftInsert.Parameters.Add("@Number", SqlDbType.SmallInt)
        cmdTouchVATShiftInsert.Parameters.Add("@Title", SqlDbType.VarChar)
        cmdTouchVATShiftInsert.Parameters.Add("@Nfromvat", SqlDbType.SmallInt)
        cmdTouchVATShiftInsert.Parameters.Add("@Ntovat", SqlDbType.SmallInt)
        cmdTouchVATShiftInsert.Parameters.Add("@Cuniqueid", SqlDbType.VarChar)

        cmdTouchVATShiftUpdate = New SqlCommand("UPDATE [Touch_VATShift] Set [Number]=@Number, [Title]=@Title, [Nfromvat]=@Nfromvat, [Ntovat]=@Ntovat WHERE [VATShiftIdx]=@VATShiftIdx", cnnSql)
        cmdTouchVATShiftUpdate.Parameters.Add("@Number", SqlDbType.SmallInt)
        cmdTouchVATShiftUpdate.Parameters.Add("@Title", SqlDbType.VarChar)
        cmdTouchVATShiftUpdate.Parameters.Add("@Nfromvat", SqlDbType.SmallInt)
        cmdTouchVATShiftUpdate.Parameters.Add("@Ntovat", SqlDbType.SmallInt)
        cmdTouchVATShiftUpdate.Parameters.Add("@VATShiftIdx", SqlDbType.UniqueIdentifier)

        cmdTouchVATShiftFind = New SqlCommand("SELECT VATShiftIdx FROM TOUCH_VATShift WHERE Cuniqueid=@Cuniqueid", cnnSql)
        cmdTouchVATShiftFind.Parameters.Add("@Cuniqueid", SqlDbType.VarChar)

        cmdTouchVATShiftFind85 = New SqlCommand("SELECT VATShiftIdx FROM TOUCH_VATShift WHERE Number=@Number", cnnSql)
        cmdTouchVATShiftFind85.Parameters.Add("@Number", SqlDbType.SmallInt)
    End Sub

#Region "Row helpers"
    ''' <summary>
    ''' Sets every parameter of cmd from the Touch field of the same name (FoxPro field names stop
    ''' at ten characters), trimmed when it is text. A blank text for a parameter that is not text
    ''' (a time, for example) goes as NULL. keys holds name, value pairs for the parameters that
    ''' do not come from the row.
    ''' </summary>
    Private Sub Set_Touch_Values(ByVal cmd As SqlCommand, ByVal dr As DataRow, ByVal ParamArray keys() As Object)
        For Each p As SqlParameter In cmd.Parameters
            Dim strName As String = p.ParameterName.TrimStart("@"c)
            Dim i As Integer = 0
            While i < keys.Length AndAlso keys(i) <> strName
                i += 2
            End While
            If i < keys.Length Then
                p.Value = keys(i + 1)
            Else
                Dim oValue As Object = dr(Left(strName, 10))
                If TypeOf oValue Is String Then
                    oValue = oValue.Trim()
                    If oValue = "" AndAlso p.SqlDbType <> SqlDbType.VarChar AndAlso p.SqlDbType <> SqlDbType.Char Then oValue = DBNull.Value
                End If
                p.Value = oValue
            End If
        Next
    End Sub

    ''' <summary>
    ''' Runs the update when the row was found, otherwise the insert, with every parameter set as
    ''' Set_Touch_Values does. Returns False when the command fails.
    ''' </summary>
    Private Function Write_Touch_Row(ByVal bFound As Boolean, ByVal dr As DataRow, ByVal cmdInsert As SqlCommand, ByVal cmdUpdate As SqlCommand, ByVal strWhat As String, ByVal ParamArray keys() As Object) As Boolean
        Dim cmd As SqlCommand = IIf(bFound, cmdUpdate, cmdInsert)
        Set_Touch_Values(cmd, dr, keys)
        Return Execute_Command(cmd, IIf(bFound, "Update ", "Insert ") & strWhat)
    End Function

    ''' <summary>
    ''' Finds a Touch row by Cuniqueid, or through the Find85 command (by ID or Number) when the row
    ''' has no Cuniqueid; a new id is then written into the row for the insert. Blank_Guid when not
    ''' found.
    ''' </summary>
    Private Function Find_Touch_Row(ByVal dr As DataRow, ByVal cmdFind As SqlCommand, ByVal cmdFind85 As SqlCommand) As Guid
        Dim cmd As SqlCommand = IIf(dr("Cuniqueid").trim = "", cmdFind85, cmdFind)
        Set_Touch_Values(cmd, dr)
        Find_Touch_Row = Find_Command(cmd)
        If cmd Is cmdFind85 Then dr("Cuniqueid") = Create_Foxpro_Guid()
    End Function
#End Region

#Region "Tax Import"
    Public Function Import_Touch_Tax(ByVal dr As DataRow) As Boolean
        Dim TaxIdx As Guid = Find_Touch_Row(dr, cmdTouchTaxFind, cmdTouchTaxFind85)
        Dim bFound As Boolean = TaxIdx <> Blank_Guid
        If Not bFound Then TaxIdx = Guid.NewGuid()
        Return Write_Touch_Row(bFound, dr, cmdTouchTaxInsert, cmdTouchTaxUpdate, "Touch Tax", "TaxIdx", TaxIdx)
    End Function

    Public Function Import_Touch_VATShift(ByVal dr As DataRow) As Boolean
        Dim VATShiftIdx As Guid = Find_Touch_Row(dr, cmdTouchVATShiftFind, cmdTouchVATShiftFind85)
        Dim bFound As Boolean = VATShiftIdx <> Blank_Guid
        If Not bFound Then VATShiftIdx = Guid.NewGuid()
        Return Write_Touch_Row(bFound, dr, cmdTouchVATShiftInsert, cmdTouchVATShiftUpdate, "Touch VAT Shift", "VATShiftIdx", VATShiftIdx)
    End Function
#End Region

#Region "Group, Department, Supplier and Unit Import"
    ''' <summary>
    ''' Writes Touch_Group and Prog_Group under one GroupIdx. A blank ID skips the row (bBlankFound).
    ''' A new Touch group takes the key of a back-office group with the same code, so the two rows
    ''' stay linked.
    ''' </summary>
    Public Function Import_Touch_Group(ByVal dr As DataRow) As Boolean
        If dr("ID").trim = "" Then bBlankFound = True : Return False
        Dim GroupIdx As Guid = Find_Touch_Row(dr, cmdTouchGroupFind, cmdTouchGroupFind85)
        cmdBeltarixGroupFind.Parameters("@IdCode").Value = dr("ID").trim
        Dim ProgIdx As Guid = Find_Command(cmdBeltarixGroupFind)
        Dim bFound As Boolean = GroupIdx <> Blank_Guid
        If Not bFound Then GroupIdx = IIf(ProgIdx = Blank_Guid, Guid.NewGuid(), ProgIdx)
        If Not Write_Touch_Row(bFound, dr, cmdTouchGroupInsert, cmdTouchGroupUpdate, "Touch Group", "GroupIdx", GroupIdx) Then Return False
        bFound = ProgIdx <> Blank_Guid
        If Not bFound Then ProgIdx = GroupIdx
        Return Write_Touch_Row(bFound, dr, cmdBeltarixGroupInsert, cmdBeltarixGroupUpdate, "Beltarix Group", "GroupIdx", ProgIdx, "IdCode", dr("ID").trim, "Desc", dr("ID").trim)
    End Function

    ''' <summary>
    ''' Writes Touch_Department and Prog_Department under one DepartmentIdx, the back-office row
    ''' under the group whose ID the Touch field Group holds (Default_Guid when there is none).
    ''' </summary>
    Public Function Import_Touch_Department(ByVal dr As DataRow) As Boolean
        If dr("ID").trim = "" Then bBlankFound = True : Return False
        Dim DepartmentIdx As Guid = Find_Touch_Row(dr, cmdTouchDepartmentFind, cmdTouchDepartmentFind85)
        cmdTouchDepartmentGroupFind.Parameters("@ID").Value = dr("Group").trim
        Dim GroupIdx As Guid = Find_Command(cmdTouchDepartmentGroupFind)
        If GroupIdx = Blank_Guid Then GroupIdx = Default_Guid
        cmdBeltarixDepartmentFind.Parameters("@IdCode").Value = dr("ID").trim
        Dim ProgIdx As Guid = Find_Command(cmdBeltarixDepartmentFind)
        Dim bFound As Boolean = DepartmentIdx <> Blank_Guid
        If Not bFound Then DepartmentIdx = IIf(ProgIdx = Blank_Guid, Guid.NewGuid(), ProgIdx)
        If Not Write_Touch_Row(bFound, dr, cmdTouchDepartmentInsert, cmdTouchDepartmentUpdate, "Touch Department", "DepartmentIdx", DepartmentIdx) Then Return False
        bFound = ProgIdx <> Blank_Guid
        If Not bFound Then ProgIdx = DepartmentIdx
        Return Write_Touch_Row(bFound, dr, cmdBeltarixDepartmentInsert, cmdBeltarixDepartmentUpdate, "Beltarix Department", "DepartmentIdx", ProgIdx, "GroupIdx", GroupIdx, "IdCode", dr("ID").trim, "Desc", dr("ID").trim)
    End Function

    ''' <summary>
    ''' Writes Touch_Supplier and Prog_Supplier under one SupplierIdx. SupplierImport(n) says which
    ''' back-office address field (0 Address Line 1, 1 Address Line 2, 2 Town, 3 County, 4 Postcode,
    ''' 5 Country) the Touch field Addr(n+1) fills; -1 leaves that field out, and two fields sent to
    ''' one place are joined with a space.
    ''' </summary>
    Public Function Import_Touch_Supplier(ByVal dr As DataRow) As Boolean
        If dr("ID").trim = "" Then bBlankFound = True : Return False
        Dim Address() As String = {"", "", "", "", "", ""}
        For i As Integer = 0 To 3
            If SupplierImport(i) >= 0 AndAlso SupplierImport(i) <= 5 Then
                Address(SupplierImport(i)) = Trim(Address(SupplierImport(i)) & " " & dr("Addr" & (i + 1)).trim)
            End If
        Next
        Dim SupplierIdx As Guid = Find_Touch_Row(dr, cmdTouchSupplierFind, cmdTouchSupplierFind85)
        cmdBeltarixSupplierFind.Parameters("@IdCode").Value = dr("ID").trim
        Dim ProgIdx As Guid = Find_Command(cmdBeltarixSupplierFind)
        Dim bFound As Boolean = SupplierIdx <> Blank_Guid
        If Not bFound Then SupplierIdx = IIf(ProgIdx = Blank_Guid, Guid.NewGuid(), ProgIdx)
        If Not Write_Touch_Row(bFound, dr, cmdTouchSupplierInsert, cmdTouchSupplierUpdate, "Touch Supplier", "SupplierIdx", SupplierIdx) Then Return False
        bFound = ProgIdx <> Blank_Guid
        If Not bFound Then ProgIdx = SupplierIdx
        Return Write_Touch_Row(bFound, dr, cmdBeltarixSupplierInsert, cmdBeltarixSupplierUpdate, "Beltarix Supplier", "SupplierIdx", ProgIdx, _
                               "IdCode", dr("ID").trim, "Desc", dr("ID").trim, "Adr1", Address(0), "Adr2", Address(1), "Town", Address(2), _
                               "County", Address(3), "Postcode", Address(4), "Country", Address(5))
    End Function

    ''' <summary>
    ''' Writes Touch_Unit and Prog_Unit under one UnitIdx; the back-office quantity is the unit's rate.
    ''' </summary>
    Public Function Import_Touch_Unit(ByVal dr As DataRow) As Boolean
        If dr("ID").trim = "" Then bBlankFound = True : Return False
        Dim UnitIdx As Guid = Find_Touch_Row(dr, cmdTouchUnitFind, cmdTouchUnitFind85)
        cmdBeltarixUnitFind.Parameters("@IdCode").Value = dr("ID").trim
        Dim ProgIdx As Guid = Find_Command(cmdBeltarixUnitFind)
        Dim bFound As Boolean = UnitIdx <> Blank_Guid
        If Not bFound Then UnitIdx = IIf(ProgIdx = Blank_Guid, Guid.NewGuid(), ProgIdx)
        If Not Write_Touch_Row(bFound, dr, cmdTouchUnitInsert, cmdTouchUnitUpdate, "Touch Unit", "UnitIdx", UnitIdx) Then Return False
        bFound = ProgIdx <> Blank_Guid
        If Not bFound Then ProgIdx = UnitIdx
        Return Write_Touch_Row(bFound, dr, cmdBeltarixUnitInsert, cmdBeltarixUnitUpdate, "Beltarix Unit", "UnitIdx", ProgIdx, "IdCode", dr("ID").trim, "Desc", dr("ID").trim, "Quantity", dr("rate"))
    End Function
#End Region

#Region "Location Import"
    ''' <summary>
    ''' Writes Touch_Location (by CUNIQUEID) and Organisation_Location under the same LocationIdx.
    ''' The back-office update runs first, so a changed code is stored before the find by ID_CODE
    ''' decides whether the location still has to be added.
    ''' </summary>
    Public Function Import_Touch_Location(ByVal dr As DataRow) As Boolean
        cmdTouchLocationFind.Parameters("@CUNIQUEID").Value = dr("CUNIQUEID").trim
        Dim LocationIdx As Guid = Find_Command(cmdTouchLocationFind)
        Dim bFound As Boolean = LocationIdx <> Blank_Guid
        If Not bFound Then LocationIdx = Guid.NewGuid()
        If Not Write_Touch_Row(bFound, dr, cmdTouchLocationInsert, cmdTouchLocationUpdate, "Touch Location", "LocationIdx", LocationIdx) Then Return False
        If Not Write_Touch_Row(True, dr, Nothing, cmdBeltarixLocationUpdate, "Beltarix Location", "LocationIdx", LocationIdx, "ID_CODE", dr("CCODE").trim, "DESCRIPTION", dr("CDESC").trim) Then Return False
        cmdBeltarixLocationFind.Parameters("@ID_CODE").Value = dr("CCODE").trim
        If Identify_Item_Cmd(cmdBeltarixLocationFind) > "" Then Return True
        Return Write_Touch_Row(False, dr, cmdBeltarixLocationInsert, Nothing, "Beltarix Location", "LocationIdx", LocationIdx, "ID_CODE", dr("CCODE").trim, "DESCRIPTION", dr("CDESC").trim)
    End Function
#End Region

End Module
