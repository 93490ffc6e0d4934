' Imports one data category per public method, in a single pattern: a Load_*_Data call fills named
' tables in the shared dataset dstouch, the row count goes to the Status list and the log, and
' each row is then passed in table order to a matching Import_Touch_* function. Each method ends
' at the first row whose function returns False, except for two cases: methods that tolerate blank
' rows through the shared bBlankFound flag, and Import_Stocks, which ignores the result. The stock
' methods skip dstouch and read the stock table twice through an OleDb reader on m_conn, once to
' count and once to import. Option Compare Text makes this file's string comparisons
' case-insensitive.
Option Compare Text

Module Import

    ''' <summary>
    ''' Read by the group, department, supplier, unit, operator, customer and customer group loops
    ''' right after a row import returns False: True turns that failure into a message box and a
    ''' skip, and False stops the pass. Each of those methods clears the flag before its loop and
    ''' again after each message, so a True seen by the loop was set while that row's import call
    ''' ran.
    ''' </summary>
    Public bBlankFound As Boolean = False
    Public SupplierImport() As Integer = {0, 1, 2, 4}

    ''' <summary>
    ''' Runs two passes in order, tax rates and then tax shift profiles. A False on any rate row
    ''' returns before the shift profiles are touched.
    ''' </summary>
    Public Sub Import_Tax()
        ' One-based row number, used both for progress and for the failure text: a failure on the
        ' third row shows "Failed at 3".
        Dim intCount As Integer = 1

        Status.Add_Item("Loading Tax Rates")
        Load_Tax_Data()
        ' "VATRATES" and "vatrates" reach the same table because a DataSet's name lookup falls
        ' back to a case-insensitive match when only one table matches, so the mixed casing used
        ' throughout this module is harmless.
        Status.Update_Item(" .. ", dstouch.Tables("VATRATES").Rows.Count.ToString & " loaded")
        Log.Write_Log_File("Importing Tax Rates (" & dstouch.Tables("vatrates").Rows.Count.ToString & ")")
        Status.Add_Item("Importing tax Rates")

        ' Rows are handed over in table order. On a False the method returns at once: the rows
        ' handed over before the failing one are not undone here, "Complete" is never shown, and
        ' the final log line is not written.
        For Each myRow As DataRow In dstouch.Tables("VATRATES").Rows
            Status.Update_Item("....", intCount.ToString)
            If (Import_Touch_Tax(myRow) = False) Then
                Status.Update_Item("....", "Failed at " & intCount.ToString)
                Exit Sub
            End If
            intCount = intCount + 1
        Next

        Status.Update_Item("....", "Complete")

        intCount = 1
        ' TAXSHIFTPROFILES was loaded with VATRATES by Load_Tax_Data above. Tables returns Nothing
        ' for an unknown name, and the count would then throw.
        Status.Add_Item("Loading VAT Shifts")
        Status.Update_Item(" .. ", dstouch.Tables("TAXSHIFTPROFILES").Rows.Count.ToString & " loaded")
        Log.Write_Log_File("Importing VAT Shifts (" & dstouch.Tables("TAXSHIFTPROFILES").Rows.Count.ToString & ")")
        Status.Add_Item("Importing VAT Shifts")

        For Each myRow As DataRow In dstouch.Tables("TAXSHIFTPROFILES").Rows
            Status.Update_Item("....", intCount.ToString)
            If (Import_Touch_VATShift(myRow) = False) Then
                Status.Update_Item("....", "Failed at " & intCount.ToString)
                Exit Sub
            End If
            intCount = intCount + 1
        Next

        Status.Update_Item("....", "Complete")
        Log.Write_Log_File("Imported Tax Rates")
    End Sub

    ''' <summary>
    ''' Imports groups with blank tolerance. A row whose import fails while bBlankFound is True
    ''' produces a warning and is skipped. Any other failure ends the pass.
    ''' </summary>
    Public Sub Import_Group()
        Dim intCount As Integer = 1
        ' Cleared before loading, so a True left over from an earlier import method cannot turn
        ' the first real failure here into a skipped blank.
        bBlankFound = False

        Status.Add_Item("Loading Groups")
        Load_Group_Data()
        Status.Update_Item(" .. ", dstouch.Tables("GROUPS").Rows.Count.ToString & " loaded")
        Log.Write_Log_File("Importing Groups (" & dstouch.Tables("GROUPS").Rows.Count.ToString & ")")
        Status.Add_Item("Importing Groups")

        For Each myRow As DataRow In dstouch.Tables("GROUPS").Rows
            Status.Update_Item("....", intCount.ToString)
            ' After a False, the flag decides the outcome. If it is False, the pass stops. If it
            ' is True, a dialog is shown, the flag is cleared and the loop carries on. A skipped
            ' row still advances intCount, so later numbers keep matching table positions.
            If (Import_Touch_Group(myRow) = False) Then
                If (bBlankFound = False) Then
                    Status.Update_Item("....", "Failed at " & intCount.ToString)
                    Exit Sub
                Else
                    ' MsgBox is modal, so the whole import pauses at each blank row until OK is
                    ' pressed; three blank rows mean three dialogs.
                    MsgBox("Blank Group Detected", MsgBoxStyle.OkOnly, "Invalid Import Data")
                    bBlankFound = False
                End If
            End If
            intCount = intCount + 1
        Next
        Status.Update_Item("....", "Complete")
        Log.Write_Log_File("Imported Groups")
    End Sub

    ''' <summary>
    ''' Uses the same blank-tolerant scheme as Import_Group, with the same dialog text. Here the
    ''' flag is cleared after the load and status lines rather than before them.
    ''' </summary>
    Public Sub Import_Department()
        Dim intCount As Integer = 1


        Status.Add_Item("Loading Departments")

        Load_Department_Data()
        Status.Update_Item(" .. ", dstouch.Tables("depart").Rows.Count.ToString & " loaded")
        Log.Write_Log_File("Importing Departments (" & dstouch.Tables("depart").Rows.Count.ToString & ")")
        Status.Add_Item("Importing Departments")
        bBlankFound = False

        For Each myRow As DataRow In dstouch.Tables("DEPART").Rows
            Status.Update_Item("....", intCount.ToString)
            If (Import_Touch_Department(myRow) = False) Then
                If (bBlankFound = False) Then
                    Status.Update_Item("....", "Failed at " & intCount.ToString)
                    Exit Sub
                Else
                    MsgBox("Blank Group Detected", MsgBoxStyle.OkOnly, "Invalid Import Data")
                    bBlankFound = False
                End If
            End If
            intCount = intCount + 1
        Next
        Status.Update_Item("....", "Complete")
        Log.Write_Log_File("Imported Departments")
    End Sub

    ''' <summary>
    ''' Imports suppliers with the same blank-tolerant loop as groups, including the "Blank Group
    ''' Detected" dialog.
    ''' </summary>
    Public Sub Import_Supplier()
        Dim intCount As Integer = 1

        Status.Add_Item("Loading Suppliers")
        Load_Supplier_Data()
        Status.Update_Item(" .. ", dstouch.Tables("supplier").Rows.Count.ToString & " loaded")
        Log.Write_Log_File("Importing Suppliers (" & dstouch.Tables("supplier").Rows.Count.ToString & ")")
        Status.Add_Item("Importing Suppliers")
        bBlankFound = False

        For Each myRow As DataRow In dstouch.Tables("supplier").Rows
            Status.Update_Item("....", intCount.ToString)
            If (Import_Touch_Supplier(myRow) = False) Then
                If (bBlankFound = False) Then
                    Status.Update_Item("....", "Failed at " & intCount.ToString)
                    Exit Sub
                Else
                    MsgBox("Blank Group Detected", MsgBoxStyle.OkOnly, "Invalid Import Data")
                    bBlankFound = False
                End If
            End If
            intCount = intCount + 1
        Next
        Status.Update_Item("....", "Complete")
        Log.Write_Log_File("Imported Suppliers")
    End Sub

    ''' <summary>
    ''' Runs two passes, questions and then their choices. The choices pass shows no loaded count
    ''' and ends with the log line only, without a "Complete" status.
    ''' </summary>
    Public Sub Import_Question()
        Dim intCount As Integer = 1

        Status.Add_Item("Loading Questions")
        Load_Question_Data()
        Status.Update_Item(" .. ", dstouch.Tables("questions").Rows.Count.ToString & " loaded")
        Log.Write_Log_File("Importing Questions (" & dstouch.Tables("questions").Rows.Count.ToString & ")")
        Status.Add_Item("Importing Questions")

        For Each myRow As DataRow In dstouch.Tables("questions").Rows
            Status.Update_Item("....", intCount.ToString)
            If (Import_Touch_Question(myRow) = False) Then
                Status.Update_Item("....", "Failed at " & intCount.ToString)
                Exit Sub
            End If
            intCount = intCount + 1
        Next
        Status.Update_Item("....", "Complete")

        ' Restarts numbering so that a failure in the choices pass reports its position in
        ' QuestionChoice, not a running total across both tables.
        intCount = 1

        Status.Add_Item("Importing Choices")
        ' QuestionChoice was loaded with questions by Load_Question_Data above.
        For Each myRow As DataRow In dstouch.Tables("QuestionChoice").Rows
            Status.Update_Item("....", intCount.ToString)
            If (Import_Touch_Question_Choice(myRow) = False) Then
                Status.Update_Item("....", "Failed at " & intCount.ToString)
                Exit Sub
            End If
            intCount = intCount + 1
        Next

        Log.Write_Log_File("Imported Questions")
    End Sub

    ''' <summary>
    ''' Imports price shifts in a single stop-on-first-failure pass.
    ''' </summary>
    Public Sub Import_Shift()
        Dim intCount As Integer = 1

        Status.Add_Item("Loading Price Shifts")
        Load_Shifts_Data()
        Status.Update_Item(" .. ", dstouch.Tables("priceshift").Rows.Count.ToString & " loaded")
        Log.Write_Log_File("Importing Price Shifts (" & dstouch.Tables("priceshift").Rows.Count.ToString & ")")
        Status.Add_Item("Importing Price Shifts")
        ' "priceShift" here and "priceshift" in the count lines resolve to the same table through
        ' the case-insensitive name lookup.
        For Each myRow As DataRow In dstouch.Tables("priceShift").Rows
            Status.Update_Item("....", intCount.ToString)
            If (Import_Touch_Shift(myRow) = False) Then
                Status.Update_Item("....", "Failed at " & intCount.ToString)
                Exit Sub
            End If
            intCount = intCount + 1
        Next

        Status.Update_Item("....", "Complete")
        Log.Write_Log_File("Imported Price Shifts")
    End Sub

    ''' <summary>
    ''' Imports condiments in a single pass, stopping at the first row whose import returns False.
    ''' </summary>
    Public Sub Import_Condiment()
        Dim intCount As Integer = 1

        Status.Add_Item("Loading Condiments")
        Load_Condiment_Data()
        Status.Update_Item(" .. ", dstouch.Tables("condi").Rows.Count.ToString & " loaded")
        Log.Write_Log_File("Importing Condiments (" & dstouch.Tables("condi").Rows.Count.ToString & ")")
        Status.Add_Item("Importing Condiments")
        For Each myRow As DataRow In dstouch.Tables("condi").Rows
            Status.Update_Item("....", intCount.ToString)
            If (Import_Touch_Condiment(myRow) = False) Then
                Status.Update_Item("....", "Failed at " & intCount.ToString)
                Exit Sub
            End If
            intCount = intCount + 1
        Next

        Status.Update_Item("....", "Complete")
        Log.Write_Log_File("Imported Condiments")
    End Sub

    ''' <summary>
    ''' Runs four passes in order: buttons, charge sheet buttons, department buttons and screen
    ''' titles. A failure in one pass returns before the later passes run. Load_Screen_Data loads
    ''' all four tables. tillidx is passed unchanged to every row.
    ''' </summary>
    Public Sub Import_Screen(ByVal tillidx As Guid)
        Dim intCount As Integer = 1

        Status.Add_Item("Loading Buttons")
        Load_Screen_Data()
        Status.Update_Item(" .. ", dstouch.Tables("button").Rows.Count.ToString & " loaded")
        Log.Write_Log_File("Importing Buttons (" & dstouch.Tables("button").Rows.Count.ToString & ")")
        Status.Add_Item("Importing Buttons")
        For Each myRow As DataRow In dstouch.Tables("button").Rows
            Status.Update_Item("....", intCount.ToString)
            If (Import_Touch_Button(myRow, tillidx) = False) Then
                Status.Update_Item("....", "Failed at " & intCount.ToString)
                Exit Sub
            End If
            intCount = intCount + 1
        Next

        Status.Update_Item("....", "Complete")
        Log.Write_Log_File("Imported Buttons")

        Status.Add_Item("Loading Charge Sheet Buttons")
        Status.Update_Item(" .. ", dstouch.Tables("chargesheetbuttons").Rows.Count.ToString & " loaded")
        Log.Write_Log_File("Importing Charge Sheet Buttons (" & dstouch.Tables("chargesheetbuttons").Rows.Count.ToString & ")")
        Status.Add_Item("Importing Charge Sheet Buttons")
        ' Reset after the status lines so that the charge sheet button numbers start again from 1.
        intCount = 1

        For Each myRow As DataRow In dstouch.Tables("chargesheetbuttons").Rows
            Status.Update_Item("....", intCount.ToString)
            If (Import_Touch_ChargeSheetButton(myRow, tillidx) = False) Then
                Status.Update_Item("....", "Failed at " & intCount.ToString)
                Exit Sub
            End If
            intCount = intCount + 1
        Next

        Status.Update_Item("....", "Complete")
        Log.Write_Log_File("Imported Charge Sheet Buttons")

        Status.Add_Item("Loading Department Buttons")
        Status.Update_Item(" .. ", dstouch.Tables("departmentbuttons").Rows.Count.ToString & " loaded")
        Log.Write_Log_File("Importing Department Buttons (" & dstouch.Tables("departmentbuttons").Rows.Count.ToString & ")")
        Status.Add_Item("Importing Department Buttons")
        intCount = 1

        For Each myRow As DataRow In dstouch.Tables("departmentbuttons").Rows
            Status.Update_Item("....", intCount.ToString)
            If (Import_Touch_DepartmentButton(myRow, tillidx) = False) Then
                Status.Update_Item("....", "Failed at " & intCount.ToString)
                Exit Sub
            End If
            intCount = intCount + 1
        Next

        Status.Update_Item("....", "Complete")
        Log.Write_Log_File("Imported Department Buttons")

        Status.Add_Item("Loading Screen Titles")
        Status.Update_Item(" .. ", dstouch.Tables("screen_titles").Rows.Count.ToString & " loaded")
        Log.Write_Log_File("Importing Screen Titles (" & dstouch.Tables("screen_titles").Rows.Count.ToString & ")")
        Status.Add_Item("Importing Screen Titles")
        intCount = 1
        For Each myRow As DataRow In dstouch.Tables("screen_titles").Rows
            Status.Update_Item("....", intCount.ToString)
            ' intCount - 1 gives each title a zero-based position, so the first title row gets 0
            ' and the fifth gets 4. The other three passes in this method pass no position.
            If (Import_Touch_ScreenTitle(myRow, tillidx, intCount - 1) = False) Then
                Status.Update_Item("....", "Failed at " & intCount.ToString)
                Exit Sub
            End If
            intCount = intCount + 1
        Next
        Status.Update_Item("....", "Complete")
        Log.Write_Log_File("Imported Screen Titles")

    End Sub

    ''' <summary>
    ''' Imports units of sale with the blank-tolerant loop used for groups.
    ''' </summary>
    Public Sub Import_Unit()
        Dim intCount As Integer = 1


        Status.Add_Item("Loading Unit Of Sale")
        Load_Unit_Data()
        Status.Update_Item(" .. ", dstouch.Tables("unitofsale").Rows.Count.ToString & " loaded")
        Log.Write_Log_File("Importing Units Of Sales (" & dstouch.Tables("unitofsale").Rows.Count.ToString & ")")
        Status.Add_Item("Importing Units Of Sale")
        bBlankFound = False

        For Each myRow As DataRow In dstouch.Tables("unitofsale").Rows
            Status.Update_Item("....", intCount.ToString)
            If (Import_Touch_Unit(myRow) = False) Then
                If (bBlankFound = False) Then
                    Status.Update_Item("....", "Failed at " & intCount.ToString)
                    Exit Sub
                Else
                    MsgBox("Blank Group Detected", MsgBoxStyle.OkOnly, "Invalid Import Data")
                    bBlankFound = False
                End If
            End If
            intCount = intCount + 1
        Next
        Status.Update_Item("....", "Complete")
        Log.Write_Log_File("Imported Units Of Sales")
    End Sub

    ''' <summary>
    ''' Imports open price barcodes in a single pass, stopping at the first failure.
    ''' </summary>
    Public Sub Import_Open()
        Dim intCount As Integer = 1

        Status.Add_Item("Loading Open Price Barcodes")
        Load_Open_Data()
        Status.Update_Item(" .. ", dstouch.Tables("open_price").Rows.Count.ToString & " loaded")
        Log.Write_Log_File("Importing Open Price Barcodes (" & dstouch.Tables("open_price").Rows.Count.ToString & ")")
        Status.Add_Item("Importing Open Price Barcodes")

        For Each myRow As DataRow In dstouch.Tables("open_price").Rows
            Status.Update_Item("....", intCount.ToString)
            If (Import_Touch_Open(myRow) = False) Then
                Status.Update_Item("....", "Failed at " & intCount.ToString)
                Exit Sub
            End If
            intCount = intCount + 1
        Next
        Status.Update_Item("....", "Complete")
        Log.Write_Log_File("Imported Open Price Barcodes")
    End Sub

    ''' <summary>
    ''' Reads stock straight from m_conn through a data reader instead of dstouch. The same command
    ''' runs twice: the first pass only counts rows, and the second imports them.
    ''' </summary>
    Public Sub Import_Stock()

        ' Starts at 0 because the first reader loop counts rows; a three-row table leaves it at 3,
        ' which is then shown as "3 loaded".
        Dim intCount As Integer = 0

        Status.Add_Item("Loading Stock Items")

        ' Both loads run before either reader pass, so whatever they put in place already exists
        ' when the first stock row is imported.
        Load_StockAlt_Data()
        Load_StockPriceLevel_Data()

        ' One command object serves both passes, so the count and the import run the same query
        ' text.
        Dim mySelect As New OleDb.OleDbCommand("SELECT * FROM `stock`", m_conn)
        Dim myDR As OleDb.OleDbDataReader
        myDR = mySelect.ExecuteReader
        While myDR.Read
            intCount = intCount + 1
        End While

        ' The counting reader must be closed before ExecuteReader runs again, because an OleDb
        ' connection allows only one open reader at a time.
        myDR.Close()

        Status.Update_Item(" .. ", intCount.ToString & " loaded")
        Log.Write_Log_File("Importing Stock Items (" & intCount.ToString & ")")

        Status.Add_Item("Importing Stock Items")
        intCount = 1

        ' Re-executing re-runs the query, so the number shown as loaded and the number actually
        ' walked can differ if the table changes between the two passes.
        myDR = mySelect.ExecuteReader
        While myDR.Read
            Status.Update_Item("....", intCount.ToString)
            ' The reader itself is handed over while it sits on the current row; the loop moves it
            ' forward with Read only after the call returns.
            If (Import_Touch_Stock_90(myDR) = False) Then
                Status.Update_Item("....", "Failed at " & intCount.ToString)
                ' Closed on the failure path as well, so the connection is not left holding an
                ' open reader when the method returns early.
                myDR.Close()
                Exit Sub
            End If
            intCount = intCount + 1
        End While

        myDR.Close()
        Status.Update_Item("....", "Complete")
        Log.Write_Log_File("Imported Stock")
    End Sub

    ''' <summary>
    ''' Uses the same two-pass count-then-import reader scheme as Import_Stock. The differences are
    ''' that Load_StockPriceLevel_Data is not called and the rows go to Import_Touch_Stock instead
    ''' of Import_Touch_Stock_90.
    ''' </summary>
    Public Sub Import_Stock_Old()

        Dim intCount As Integer = 0

        Status.Add_Item("Loading Stock Items")

        Load_StockAlt_Data()

        Dim mySelect As New OleDb.OleDbCommand("SELECT * FROM `stock`", m_conn)
        Dim myDR As OleDb.OleDbDataReader
        myDR = mySelect.ExecuteReader
        While myDR.Read
            intCount = intCount + 1
        End While

        myDR.Close()

        Status.Update_Item(" .. ", intCount.ToString & " loaded")
        Log.Write_Log_File("Importing Stock Items (" & intCount.ToString & ")")

        Status.Add_Item("Importing Stock Items")
        intCount = 1

        myDR = mySelect.ExecuteReader
        While myDR.Read
            Status.Update_Item("....", intCount.ToString)
            If (Import_Touch_Stock(myDR) = False) Then
                Status.Update_Item("....", "Failed at " & intCount.ToString)
                myDR.Close()
                Exit Sub
            End If
            intCount = intCount + 1
        End While

        myDR.Close()
        Status.Update_Item("....", "Complete")
        Log.Write_Log_File("Imported Stock")
    End Sub

    ''' <summary>
    ''' Imports operators with the blank-tolerant loop. tillidx is passed unchanged with every row.
    ''' </summary>
    Public Sub Import_Operator(ByVal tillidx As Guid)
        Dim intCount As Integer = 1

        Status.Add_Item("Loading Operators")
        Load_Operator_Data()
        Status.Update_Item(" .. ", dstouch.Tables("operator").Rows.Count.ToString & " loaded")
        Log.Write_Log_File("Importing Operators (" & dstouch.Tables("operator").Rows.Count.ToString & ")")
        Status.Add_Item("Importing Operators")
        bBlankFound = False

        For Each myRow As DataRow In dstouch.Tables("operator").Rows
            Status.Update_Item("....", intCount.ToString)
            If (Import_Touch_Operator(myRow, tillidx) = False) Then
                If (bBlankFound = False) Then
                    Status.Update_Item("....", "Failed at " & intCount.ToString)
                    Exit Sub
                Else
                    MsgBox("Blank Group Detected", MsgBoxStyle.OkOnly, "Invalid Import Data")
                    bBlankFound = False
                End If
            End If
            intCount = intCount + 1
        Next
        Status.Update_Item("....", "Complete")
        Log.Write_Log_File("Imported Operators")
    End Sub

    ''' <summary>
    ''' Imports mix and match offers in a single pass, passing tillidx unchanged with every row.
    ''' </summary>
    Public Sub Import_MixMatch(ByVal tillidx As Guid)
        Dim intCount As Integer = 1

        Status.Add_Item("Loading Mix and Match")
        Load_MixMatch_Data()
        Status.Update_Item(" .. ", dstouch.Tables("mixandmatchoffers").Rows.Count.ToString & " loaded")
        Log.Write_Log_File("Importing Mix and Match (" & dstouch.Tables("mixandmatchoffers").Rows.Count.ToString & ")")
        Status.Add_Item("Importing Mix and Match")

        For Each myRow As DataRow In dstouch.Tables("mixandmatchoffers").Rows
            Status.Update_Item("....", intCount.ToString)
            If (Import_Touch_MixMatch(myRow, tillidx) = False) Then
                Status.Update_Item("....", "Failed at " & intCount.ToString)
                Exit Sub
            End If
            intCount = intCount + 1
        Next

        Status.Update_Item("....", "Complete")
        Log.Write_Log_File("Imported Mix and Match")
    End Sub

    ''' <summary>
    ''' Imports stock locations in a single pass, stopping at the first failure.
    ''' </summary>
    Public Sub Import_Location()
        Dim intCount As Integer = 1

        Status.Add_Item("Loading Locations")
        Load_Location_Data()
        Status.Update_Item(" .. ", dstouch.Tables("stocklocations").Rows.Count.ToString & " loaded")
        Log.Write_Log_File("Importing Locations (" & dstouch.Tables("stocklocations").Rows.Count.ToString & ")")
        Status.Add_Item("Importing Locations")

        For Each myRow As DataRow In dstouch.Tables("stocklocations").Rows
            Status.Update_Item("....", intCount.ToString)
            If (Import_Touch_Location(myRow) = False) Then
                Status.Update_Item("....", "Failed at " & intCount.ToString)
                Exit Sub
            End If
            intCount = intCount + 1
        Next

        Status.Update_Item("....", "Complete")
        Log.Write_Log_File("Imported Locations")
    End Sub

    ''' <summary>
    ''' Imports hotcodes in a single pass, stopping at the first failure.
    ''' </summary>
    Public Sub Import_Hotcode()
        Dim intCount As Integer = 1

        Status.Add_Item("Loading Hotcodes")
        Load_Hotcode_Data()
        Status.Update_Item(" .. ", dstouch.Tables("Hotcodes").Rows.Count.ToString & " loaded")
        Log.Write_Log_File("Importing Hotcodes (" & dstouch.Tables("Hotcodes").Rows.Count.ToString & ")")
        Status.Add_Item("Importing Hotcodes")

        For Each myRow As DataRow In dstouch.Tables("Hotcodes").Rows
            Status.Update_Item("....", intCount.ToString)
            If (Import_Touch_Hotcode(myRow) = False) Then
                Status.Update_Item("....", "Failed at " & intCount.ToString)
                Exit Sub
            End If
            intCount = intCount + 1
        Next

        Status.Update_Item("....", "Complete")
        Log.Write_Log_File("Imported Hotcodes")
    End Sub

    ''' <summary>
    ''' Imports reasons. Besides the row, each call receives its one-based position: the first
    ''' reason gets 1.
    ''' </summary>
    Public Sub Import_Reason()
        Dim intCount As Integer = 1

        Status.Add_Item("Loading Reasons")
        Load_Reason_Data()
        Status.Update_Item(" .. ", dstouch.Tables("reasons").Rows.Count.ToString & " loaded")
        Log.Write_Log_File("Importing Reasons (" & dstouch.Tables("reasons").Rows.Count.ToString & ")")
        Status.Add_Item("Importing Reasons")

        For Each myRow As DataRow In dstouch.Tables("reasons").Rows
            Status.Update_Item("....", intCount.ToString)
            If (Import_Touch_Reason(myRow, intCount) = False) Then
                Status.Update_Item("....", "Failed at " & intCount.ToString)
                Exit Sub
            End If
            intCount = intCount + 1
        Next

        Status.Update_Item("....", "Complete")
        Log.Write_Log_File("Imported Reasons")
    End Sub

    ''' <summary>
    ''' Imports foreign exchange rows in a single pass, stopping at the first failure.
    ''' </summary>
    Public Sub Import_Exchange()
        Dim intCount As Integer = 1

        Status.Add_Item("Loading Foreign Exchanges")
        Load_Exchange_Data()
        Status.Update_Item(" .. ", dstouch.Tables("Exchange").Rows.Count.ToString & " loaded")
        Log.Write_Log_File("Importing Foreign Exchanges (" & dstouch.Tables("Exchange").Rows.Count.ToString & ")")
        Status.Add_Item("Importing Foreign Exchanges")

        For Each myRow As DataRow In dstouch.Tables("Exchange").Rows
            Status.Update_Item("....", intCount.ToString)
            If (Import_Touch_Exchange(myRow) = False) Then
                Status.Update_Item("....", "Failed at " & intCount.ToString)
                Exit Sub
            End If
            intCount = intCount + 1
        Next

        Status.Update_Item("....", "Complete")
        Log.Write_Log_File("Imported Foreign Exchanges")
    End Sub

    ''' <summary>
    ''' Runs two passes, commission names and then commission rates. A failure among the names
    ''' returns before any rate is imported.
    ''' </summary>
    Public Sub Import_Commission()
        Dim intCount As Integer = 1

        Status.Add_Item("Loading Commission")
        Load_Commission_Data()
        ' Both counts share one status line, for example "5/12 loaded" for five names and twelve
        ' rates. The log line records only the names count.
        Status.Update_Item(" .. ", dstouch.Tables("comm_names").Rows.Count.ToString & "/" & dstouch.Tables("comm_rates").Rows.Count.ToString & " loaded")
        Log.Write_Log_File("Importing Commission Names (" & dstouch.Tables("comm_names").Rows.Count.ToString & ")")
        Status.Add_Item("Importing Commission Names")
        For Each myRow As DataRow In dstouch.Tables("comm_names").Rows
            Status.Update_Item("....", intCount.ToString)
            If (Import_Touch_CommName(myRow) = False) Then
                Status.Update_Item("....", "Failed at " & intCount.ToString)
                Exit Sub
            End If
            intCount = intCount + 1
        Next

        ' Restarts numbering for the rates pass. The names pass ends with no "Complete" status of
        ' its own.
        intCount = 1

        Status.Add_Item("Importing Commission Rates")
        For Each myRow As DataRow In dstouch.Tables("comm_rates").Rows
            Status.Update_Item("....", intCount.ToString)
            ' Rates also receive their one-based position in comm_rates, so the first rate gets 1.
            If (Import_Touch_CommRate(myRow, intCount) = False) Then
                Status.Update_Item("....", "Failed at " & intCount.ToString)
                Exit Sub
            End If
            intCount = intCount + 1
        Next

        Status.Update_Item("....", "Complete")
        Log.Write_Log_File("Imported Commission")
    End Sub

    ''' <summary>
    ''' Imports loyalty points profiles in a single pass, stopping at the first failure.
    ''' </summary>
    Public Sub Import_Loyalty()
        Dim intCount As Integer = 1

        Status.Add_Item("Loading Loyalty Profiles")
        Load_Loyalty_Data()
        Status.Update_Item(" .. ", dstouch.Tables("loyaltypointsprofiles").Rows.Count.ToString & " loaded")
        Log.Write_Log_File("Importing Loyalty Profiles (" & dstouch.Tables("loyaltypointsprofiles").Rows.Count.ToString & ")")
        Status.Add_Item("Importing Loyalty Profiles")
        For Each myRow As DataRow In dstouch.Tables("loyaltypointsprofiles").Rows
            Status.Update_Item("....", intCount.ToString)
            If (Import_Touch_Loyalty(myRow) = False) Then
                Status.Update_Item("....", "Failed at " & intCount.ToString)
                Exit Sub
            End If
            intCount = intCount + 1
        Next

        Status.Update_Item("....", "Complete")
        Log.Write_Log_File("Imported Loyalty Profiles")
    End Sub

    ''' <summary>
    ''' Imports customer display rows. Each call gets the row's one-based position as well as the
    ''' row.
    ''' </summary>
    Public Sub Import_CustDisp()
        Dim intCount As Integer = 1

        Status.Add_Item("Loading Customer Display")
        Load_CustDisp_Data()
        Status.Update_Item(" .. ", dstouch.Tables("custdisp").Rows.Count.ToString & " loaded")
        Log.Write_Log_File("Importing Customer Display (" & dstouch.Tables("custdisp").Rows.Count.ToString & ")")
        Status.Add_Item("Importing Customer Display")
        For Each myRow As DataRow In dstouch.Tables("custdisp").Rows
            Status.Update_Item("....", intCount.ToString)
            If (Import_Touch_CustDisp(myRow, intCount) = False) Then
                Status.Update_Item("....", "Failed at " & intCount.ToString)
                Exit Sub
            End If
            intCount = intCount + 1
        Next

        Status.Update_Item("....", "Complete")
        Log.Write_Log_File("Imported Customer Display")
    End Sub

    ''' <summary>
    ''' Imports tenders, picking one of two row import functions according to IODTenderVersion.
    ''' </summary>
    Public Sub Import_Tender()
        Dim intCount As Integer = 1

        Status.Add_Item("Loading Tenders")
        Load_Tender_Data()
        Status.Update_Item(" .. ", dstouch.Tables("tenders").Rows.Count.ToString & " loaded")
        Log.Write_Log_File("Importing Tenders (" & dstouch.Tables("tenders").Rows.Count.ToString & ")")
        Status.Add_Item("Importing Tenders")

        Dim ReturnValue As Boolean

        For Each myRow As DataRow In dstouch.Tables("tenders").Rows
            Status.Update_Item("....", intCount.ToString)
            ' The version is tested again for every row, so a value of 9 sends every row to
            ' Import_Touch_Tender_V9 and any other value sends every row to Import_Touch_Tender.
            ' Both receive the one-based position.
            If (IODTenderVersion = 9) Then
                ReturnValue = Import_Touch_Tender_V9(myRow, intCount)
            Else
                ReturnValue = Import_Touch_Tender(myRow, intCount)
            End If

            If (ReturnValue = False) Then
                Status.Update_Item("....", "Failed at " & intCount.ToString)
                Exit Sub
            End If
            intCount = intCount + 1
        Next
        Status.Update_Item("....", "Complete")
        Log.Write_Log_File("Imported Tenders")
    End Sub

    ''' <summary>
    ''' Imports receipt rows, passing each row's one-based position together with tillidx.
    ''' </summary>
    Public Sub Import_Receipt(ByVal tillidx As Guid)
        Dim intCount As Integer = 1

        Status.Add_Item("Loading Receipt")


        Load_Receipt_Data()
        Status.Update_Item(" .. ", dstouch.Tables("receipt").Rows.Count.ToString & " loaded")
        Log.Write_Log_File("Importing Receipt (" & dstouch.Tables("receipt").Rows.Count.ToString & ")")
        Status.Add_Item("Importing Receipt")

        For Each myRow As DataRow In dstouch.Tables("receipt").Rows
            Status.Update_Item("....", intCount.ToString)
            If (Import_Touch_Receipt(myRow, intCount, tillidx) = False) Then
                Status.Update_Item("....", "Failed at " & intCount.ToString)
                Exit Sub
            End If
            intCount = intCount + 1
        Next
        Status.Update_Item("....", "Complete")
        Log.Write_Log_File("Imported Receipt")
    End Sub

    ''' <summary>
    ''' Runs three passes in order: customers, then cards, then addresses. Only the customer pass
    ''' tolerates blank rows; a False from a card or address row always stops the method.
    ''' </summary>
    Public Sub Import_Customer()
        Dim intCount As Integer = 1

        Status.Add_Item("Loading Customers")

        Load_Customer_Data()
        ' Three counts share one line, for example "120/80/95 loaded" for customers, cards and
        ' addresses.
        Status.Update_Item(" .. ", dstouch.Tables("Customer").Rows.Count.ToString & "/" & dstouch.Tables("CustomerCards").Rows.Count.ToString & "/" & dstouch.Tables("CustomerAddresses").Rows.Count.ToString & " loaded")
        Log.Write_Log_File("Importing Customers (" & dstouch.Tables("Customer").Rows.Count.ToString & ")")
        Status.Add_Item("Importing Customers")
        bBlankFound = False

        For Each myRow As DataRow In dstouch.Tables("Customer").Rows
            Status.Update_Item("....", intCount.ToString)
            If (Import_Touch_Customer(myRow) = False) Then
                If (bBlankFound = False) Then
                    Status.Update_Item("....", "Failed at " & intCount.ToString)
                    Exit Sub
                Else
                    MsgBox("Blank Group Detected", MsgBoxStyle.OkOnly, "Invalid Import Data")
                    bBlankFound = False
                End If
            End If
            intCount = intCount + 1
        Next
        Status.Update_Item("....", "Complete")

        ' Restarts numbering so that card failures report their position within CustomerCards.
        intCount = 1

        Status.Add_Item("Importing Customer Cards")
        For Each myRow As DataRow In dstouch.Tables("CustomerCards").Rows
            Status.Update_Item("....", intCount.ToString)
            If (Import_Touch_Customer_Card(myRow) = False) Then
                Status.Update_Item("....", "Failed at " & intCount.ToString)
                Exit Sub
            End If
            intCount = intCount + 1
        Next
        Status.Update_Item("....", "Complete")

        ' Restarts numbering again for the address pass.
        intCount = 1

        Status.Add_Item("Importing Customer Addresses")
        For Each myRow As DataRow In dstouch.Tables("CustomerAddresses").Rows
            Status.Update_Item("....", intCount.ToString)
            If (Import_Touch_Customer_Address(myRow) = False) Then
                Status.Update_Item("....", "Failed at " & intCount.ToString)
                Exit Sub
            End If
            intCount = intCount + 1
        Next
        Status.Update_Item("....", "Complete")
        Log.Write_Log_File("Imported Customers")
    End Sub

    ''' <summary>
    ''' Imports customer groups with the blank-tolerant loop. It writes no closing log line, only
    ''' the "Complete" status.
    ''' </summary>
    Public Sub Import_CustomerGroup()
        Dim intCount As Integer = 1

        Status.Add_Item("Loading Customer Groups")

        Load_CustomerGroup_Data()
        Status.Update_Item(" .. ", dstouch.Tables("CustomerGroups").Rows.Count.ToString & " loaded")
        Log.Write_Log_File("Importing Customer Groups (" & dstouch.Tables("CustomerGroups").Rows.Count.ToString & ")")
        Status.Add_Item("Importing Customer Groups")
        bBlankFound = False

        For Each myRow As DataRow In dstouch.Tables("CustomerGroups").Rows
            Status.Update_Item("....", intCount.ToString)
            If (Import_Touch_CustomerGroup(myRow) = False) Then
                If (bBlankFound = False) Then
                    Status.Update_Item("....", "Failed at " & intCount.ToString)
                    Exit Sub
                Else
                    MsgBox("Blank Group Detected", MsgBoxStyle.OkOnly, "Invalid Import Data")
                    bBlankFound = False
                End If
            End If
            intCount = intCount + 1
        Next
        Status.Update_Item("....", "Complete")
    End Sub

    ''' <summary>
    ''' Imports a single chalkboard loaded from strPath, as one unit for tillidx rather than row by
    ''' row.
    ''' </summary>
    Public Sub Import_Chalkboard(ByVal strPath As String, ByVal tillidx As Guid)
        Status.Add_Item("Loading Chalkboard")
        ' When Load_Chalkboard returns False, "File not found" is shown and the method returns
        ' before anything is written to the log.
        If (Load_Chalkboard(strPath) = True) Then
            Log.Write_Log_File("Importing Chalkboard")
            Status.Add_Item("Importing Chalkboard")
            ' There is exactly one unit of work, so progress is fixed at "1" and a failure always
            ' reads "Failed at 1".
            Status.Update_Item("....", "1")
            If (Import_Touch_Chalkboard(tillidx) = False) Then
                Status.Update_Item("....", "Failed at 1")
                Exit Sub
            End If
        Else
            Status.Update_Item("....", "File not found")
            Exit Sub
        End If
        Status.Update_Item("....", "Complete")
        Log.Write_Log_File("Imported Chalkboard")
    End Sub

    ''' <summary>
    ''' Imports post sale comments in a single pass, stopping at the first failure.
    ''' </summary>
    Public Sub Import_Postsale()
        Dim intCount As Integer = 1

        Status.Add_Item("Loading Post Sale Comments")
        Load_Postsale_Data()
        Status.Update_Item(" .. ", dstouch.Tables("post_comments").Rows.Count.ToString & " loaded")
        Log.Write_Log_File("Importing post sale comments (" & dstouch.Tables("post_comments").Rows.Count.ToString & ")")
        Status.Add_Item("Importing Post Sale Comments")

        For Each myRow As DataRow In dstouch.Tables("post_comments").Rows
            Status.Update_Item("....", intCount.ToString)
            If (Import_Touch_Postsale(myRow) = False) Then
                Status.Update_Item("....", "Failed at " & intCount.ToString)
                Exit Sub
            End If
            intCount = intCount + 1
        Next

        Status.Update_Item("....", "Complete")
        Log.Write_Log_File("Imported Post Sale Comments")
    End Sub

    ''' <summary>
    ''' Imports menus in a single pass, stopping at the first failure.
    ''' </summary>
    Public Sub Import_Menu()
        Dim intCount As Integer = 1

        Status.Add_Item("Loading Menus")
        Load_Menu_Data()
        Status.Update_Item(" .. ", dstouch.Tables("Menus").Rows.Count.ToString & " loaded")
        Log.Write_Log_File("Importing Menus (" & dstouch.Tables("Menus").Rows.Count.ToString & ")")
        Status.Add_Item("Importing Menus")

        For Each myRow As DataRow In dstouch.Tables("Menus").Rows
            Status.Update_Item("....", intCount.ToString)
            If (Import_Touch_Menu(myRow) = False) Then
                Status.Update_Item("....", "Failed at " & intCount.ToString)
                Exit Sub
            End If
            intCount = intCount + 1
        Next

        Status.Update_Item("....", "Complete")
        Log.Write_Log_File("Imported Menus")
    End Sub

    ''' <summary>
    ''' Imports at most the first 24 enquiry rows. intCount advances for every row, but only rows
    ''' numbered below 25 are imported.
    ''' </summary>
    Public Sub Import_Enquiry()
        Dim intCount As Integer = 1

        Status.Add_Item("Loading Enquiry Display")
        Load_Enquiry_Data()
        Status.Update_Item(" .. ", dstouch.Tables("enquiry").Rows.Count.ToString & " loaded")
        Log.Write_Log_File("Importing enquiry display (" & dstouch.Tables("enquiry").Rows.Count.ToString & ")")
        Status.Add_Item("Importing Enquiry Display")
        For Each myRow As DataRow In dstouch.Tables("enquiry").Rows
            ' With 30 rows, rows 1 to 24 are imported and rows 25 to 30 are passed over silently;
            ' "Complete" still follows, and the loaded count still shows 30.
            If (intCount < 25) Then
                Status.Update_Item("....", intCount.ToString)
                If (Import_Touch_Enquiry(myRow, intCount) = False) Then
                    Status.Update_Item("....", "Failed at " & intCount.ToString)
                    Exit Sub
                End If
            End If
            intCount = intCount + 1
        Next

        Status.Update_Item("....", "Complete")
        Log.Write_Log_File("Imported Enquiry Display")
    End Sub

    ''' <summary>
    ''' Runs three passes in order: charge sheets, their titles and their remotes. A failure in any
    ''' pass returns before the later passes run.
    ''' </summary>
    Public Sub Import_ChargeSheets(ByVal tillidx As Guid)
        Dim intCount As Integer = 1

        Status.Add_Item("Loading Charge Sheets")
        Load_ChargeSheet_Data()
        Status.Update_Item(" .. ", dstouch.Tables("Charges").Rows.Count.ToString & " loaded")
        ' "Charges" and "charges" name the same table through the case-insensitive lookup.
        Log.Write_Log_File("Importing Charge Sheets (" & dstouch.Tables("charges").Rows.Count.ToString & ")")
        Status.Add_Item("Importing Charge Sheets")

        For Each myRow As DataRow In dstouch.Tables("charges").Rows
            Status.Update_Item("....", intCount.ToString)
            ' These charge sheet calls take tillidx first and the row second, the reverse of the
            ' screen button calls.
            If (Import_Touch_ChargeSheets(tillidx, myRow) = False) Then
                Status.Update_Item("....", "Failed at " & intCount.ToString)
                Exit Sub
            End If
            intCount = intCount + 1
        Next

        Status.Update_Item("....", "Complete")

        intCount = 1

        ' The title and remote passes read tables already in dstouch; the only load call in this
        ' method is Load_ChargeSheet_Data above. Neither pass shows a loaded count, and the titles
        ' pass ends without a "Complete" status.
        Log.Write_Log_File("Importing Charge Sheet Titles (" & dstouch.Tables("chargesheet_titles").Rows.Count.ToString & ")")
        Status.Add_Item("Importing Charge Sheet Titles")
        For Each myRow As DataRow In dstouch.Tables("chargesheet_titles").Rows
            Status.Update_Item("....", intCount.ToString)
            If (Import_Touch_ChargeSheetTitle(tillidx, myRow) = False) Then
                Status.Update_Item("....", "Failed at " & intCount.ToString)
                Exit Sub
            End If
            intCount = intCount + 1
        Next

        intCount = 1

        ' Numbering was reset just above, so a failure here reports its position within the
        ' remotes table.
        Log.Write_Log_File("Importing Charge Sheet Remotes (" & dstouch.Tables("CHARGESHEETWAVESOFTREMOTES").Rows.Count.ToString & ")")
        Status.Add_Item("Importing Charge Sheet Remotes")
        For Each myRow As DataRow In dstouch.Tables("CHARGESHEETWAVESOFTREMOTES").Rows
            Status.Update_Item("....", intCount.ToString)
            If (Import_Touch_ChargeSheetWavesoft(tillidx, myRow) = False) Then
                Status.Update_Item("....", "Failed at " & intCount.ToString)
                Exit Sub
            End If
            intCount = intCount + 1
        Next
        Status.Update_Item("....", "Complete")
        Log.Write_Log_File("Imported Charge Sheets")
    End Sub

    ''' <summary>
    ''' Imports stock levels for the default location into the location found for tillidx. AddMode
    ''' is passed unchanged with every row.
    ''' </summary>
    Public Sub Import_Stocks(ByVal tillidx As Guid, ByVal AddMode As Boolean)
        ' Starts unset, and the same variable is passed with every row.
        Dim stockidx As Guid = Nothing
        Dim intCount As Integer = 1

        Dim locationName As String

        Status.Add_Item("Loading Stocks")

        ' An empty name ends the method silently, after "Loading Stocks" but before any data is
        ' loaded or logged.
        locationName = Identify_Default_Location()

        If (locationName = "") Then
            Exit Sub
        End If

        Dim locationidx As Guid

        ' As with the name, a lookup that yields the unset Guid ends the method quietly before
        ' Load_Stocks_Data runs.
        locationidx = Identify_Beltarix_Location(tillidx)

        If (locationidx = Nothing) Then
            Exit Sub
        End If

        ' The StockLevels table is filled for the location name found above, so the rows imported
        ' depend on that name.
        Load_Stocks_Data(locationName)
        Status.Update_Item(" .. ", dstouch.Tables("StockLevels").Rows.Count.ToString & " loaded")
        Log.Write_Log_File("Importing Stocks (" & dstouch.Tables("StockLevels").Rows.Count.ToString & ")")
        Status.Add_Item("Importing Stocks")

        For Each myRow As DataRow In dstouch.Tables("StockLevels").Rows
            Status.Update_Item("....", intCount.ToString)
            ' The call's outcome is not checked, so every row in StockLevels is attempted and this
            ' method never shows "Failed at".
            Import_Touch_Stocks(locationidx, myRow, intCount, stockidx, AddMode)
            intCount = intCount + 1
        Next
        Status.Update_Item("....", "Complete")
        Log.Write_Log_File("Imported Stocks")
    End Sub

End Module
