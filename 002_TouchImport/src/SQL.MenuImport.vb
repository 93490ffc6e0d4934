' Writes Touch setup records (customer groups, chalkboard text, post-sale comments, menus and
' enquiry display lines) to SQL Server through SqlCommand objects held at module level. Each
' function loads a key into a Find command and asks Identify_Item_Cmd or Identify_Item_Int whether
' a record exists. It then fills an Insert or Update command and runs it through Execute_Command;
' post-sale comments are only ever inserted. Because the commands are shared, every call
' overwrites their parameter values before executing. The functions return False when a write
' reports failure, or for a blank customer group id, and True otherwise.
Option Compare Text

Imports System.Data.SqlClient


Partial Module SQL

    ''' <summary>
    ''' Upserts one customer group row keyed on CUNIQUEID, not on CGROUPID. Both branches bind the
    ''' same fifteen columns, so a change to the column list must be made in both the Insert and the
    ''' Update blocks.
    ''' </summary>
    Public Function Import_Touch_CustomerGroup(ByVal dr As DataRow) As Boolean

        ' Under Option Compare Text the test is true for an empty or all-space id, because Trim
        ' reduces either to "". Such a row sets the shared bBlankFound flag and returns False
        ' before any database command runs.
        If dr("cgroupid").trim = "" Then
            bBlankFound = True
            Return False
        End If

        ' The lookup uses only the unique id, so a row whose group id changed but whose unique id
        ' matches updates the existing record rather than adding a second one.
        cmdTouchCustomerGroupFind.Parameters("@CUNIQUEID").Value = dr("CUNIQUEID")

        ' In VB any non-empty string sorts after "", so `<= ""` holds only when Identify_Item_Cmd
        ' gives an empty string or Nothing. In that case the group is treated as new.
        If Identify_Item_Cmd(cmdTouchCustomerGroupFind) <= "" Then

            cmdTouchCustomerGroupInsert.Parameters("@CGROUPID").Value = dr("CGROUPID")
            ' The description is trimmed before binding, while the other fields pass through
            ' exactly as read from the row.
            cmdTouchCustomerGroupInsert.Parameters("@CDESC").Value = dr("CDESC").trim
            cmdTouchCustomerGroupInsert.Parameters("@LACCOUNT").Value = dr("LACCOUNT")
            cmdTouchCustomerGroupInsert.Parameters("@NCREDITLMT").Value = dr("NCREDITLMT")
            cmdTouchCustomerGroupInsert.Parameters("@NDISCOUNT").Value = dr("NDISCOUNT")
            cmdTouchCustomerGroupInsert.Parameters("@NPAYCRED").Value = dr("NPAYCRED")
            cmdTouchCustomerGroupInsert.Parameters("@NMINPAY").Value = dr("NMINPAY")
            cmdTouchCustomerGroupInsert.Parameters("@NOFFSET").Value = dr("NOFFSET")
            cmdTouchCustomerGroupInsert.Parameters("@NOVERRIDE").Value = dr("NOVERRIDE")
            cmdTouchCustomerGroupInsert.Parameters("@MPLLIST").Value = dr("MPLLIST")
            cmdTouchCustomerGroupInsert.Parameters("@MCPLLIST").Value = dr("MCPLLIST")
            cmdTouchCustomerGroupInsert.Parameters("@DTLASTEDIT").Value = dr("DTLASTEDIT")
            cmdTouchCustomerGroupInsert.Parameters("@LCLUB").Value = dr("LCLUB")
            cmdTouchCustomerGroupInsert.Parameters("@LAUTODISC").Value = dr("LAUTODISC")
            cmdTouchCustomerGroupInsert.Parameters("@CUNIQUEID").Value = dr("CUNIQUEID")

            ' A failed insert stops the function with False. The message string passed in labels
            ' the operation for Execute_Command.
            If Not Execute_Command(cmdTouchCustomerGroupInsert, "Insert Touch Customer Group") Then Return False

        Else

            ' Existing group: the same values are bound to the Update command, with CUNIQUEID
            ' last, and the record is overwritten field by field.
            cmdTouchCustomerGroupUpdate.Parameters("@CGROUPID").Value = dr("CGROUPID")
            cmdTouchCustomerGroupUpdate.Parameters("@CDESC").Value = dr("CDESC").trim
            cmdTouchCustomerGroupUpdate.Parameters("@LACCOUNT").Value = dr("LACCOUNT")
            cmdTouchCustomerGroupUpdate.Parameters("@NCREDITLMT").Value = dr("NCREDITLMT")
            cmdTouchCustomerGroupUpdate.Parameters("@NDISCOUNT").Value = dr("NDISCOUNT")
            cmdTouchCustomerGroupUpdate.Parameters("@NPAYCRED").Value = dr("NPAYCRED")
            cmdTouchCustomerGroupUpdate.Parameters("@NMINPAY").Value = dr("NMINPAY")
            cmdTouchCustomerGroupUpdate.Parameters("@NOFFSET").Value = dr("NOFFSET")
            cmdTouchCustomerGroupUpdate.Parameters("@NOVERRIDE").Value = dr("NOVERRIDE")
            cmdTouchCustomerGroupUpdate.Parameters("@MPLLIST").Value = dr("MPLLIST")
            cmdTouchCustomerGroupUpdate.Parameters("@MCPLLIST").Value = dr("MCPLLIST")
            cmdTouchCustomerGroupUpdate.Parameters("@DTLASTEDIT").Value = dr("DTLASTEDIT")
            cmdTouchCustomerGroupUpdate.Parameters("@LCLUB").Value = dr("LCLUB")
            cmdTouchCustomerGroupUpdate.Parameters("@LAUTODISC").Value = dr("LAUTODISC")
            cmdTouchCustomerGroupUpdate.Parameters("@CUNIQUEID").Value = dr("CUNIQUEID")

            If Not Execute_Command(cmdTouchCustomerGroupUpdate, "Update Touch Customer Group") Then Return False

        End If

        Return True

    End Function

    ''' <summary>
    ''' Keeps a single chalkboard record for each till id, inserting it the first time and updating
    ''' it after that. The text comes from the module variable rtftext rather than a parameter, so
    ''' the caller must set rtftext before the call; whatever it holds at that moment is written.
    ''' </summary>
    Public Function Import_Touch_Chalkboard(ByVal TillIdx As Guid) As Boolean

        cmdTouchChalkboardFind.Parameters("@TillIdx").Value = TillIdx

        ' An empty lookup result means no chalkboard exists yet for this till.
        If Identify_Item_Cmd(cmdTouchChalkboardFind) <= "" Then

            cmdTouchChalkboardInsert.Parameters("@TILLIDX").Value = TillIdx
            cmdTouchChalkboardInsert.Parameters("@CHALKBOARD").Value = rtftext

            If Not Execute_Command(cmdTouchChalkboardInsert, "Insert Touch Chalkboard") Then Return False

        Else

            cmdTouchChalkboardUpdate.Parameters("@TILLIDX").Value = TillIdx
            cmdTouchChalkboardUpdate.Parameters("@CHALKBOARD").Value = rtftext

            If Not Execute_Command(cmdTouchChalkboardUpdate, "Update Touch Chalkboard") Then Return False

        End If

        Return True

    End Function

    ''' <summary>
    ''' Adds post-sale comments only. The trimmed comment text is itself the lookup key, so text
    ''' that is already found is skipped and nothing existing is changed.
    ''' </summary>
    Public Function Import_Touch_Postsale(ByVal dr As DataRow) As Boolean

        cmdTouchPostSaleFind.Parameters("@Comment").Value = dr("Comment").trim

        ' There is no Else branch: a match simply falls through to return True.
        If Identify_Item_Cmd(cmdTouchPostSaleFind) <= "" Then

            ' Each new comment gets a freshly generated Guid as its key; no id is read from the
            ' source row.
            cmdTouchPostSaleInsert.Parameters("@CommentIdx").Value = Guid.NewGuid
            ' The same trimmed text is stored that was searched for, so " Thanks" and "Thanks"
            ' resolve to one record on a later run.
            cmdTouchPostSaleInsert.Parameters("@Comment").Value = dr("Comment").trim

            If Not Execute_Command(cmdTouchPostSaleInsert, "Insert Touch Post Sale Comment") Then Return False

        End If

        Return True

    End Function

    ''' <summary>
    ''' Upserts one menu keyed on its menu number. It copies the title and sixteen
    ''' option/description pairs, with source columns OptionN and DesN mapped to MenuOptionN and
    ''' MenuDesN.
    ''' </summary>
    Public Function Import_Touch_Menu(ByVal dr As DataRow) As Boolean

        cmdTouchMenuFind.Parameters("@MenuNumber").Value = dr("Menuno")

        ' -1 is passed to Identify_Item_Int as its fallback and is also the value tested here. A
        ' result of -1 sends the row down the insert path, and any other value sends it to update.
        If Identify_Item_Int(cmdTouchMenuFind, -1) = -1 Then


            cmdTouchMenuInsert.Parameters("@MenuNumber").Value = dr("Menuno")
            cmdTouchMenuInsert.Parameters("@Title").Value = dr("Title")
            cmdTouchMenuInsert.Parameters("@MenuOption1").Value = dr("Option1")
            cmdTouchMenuInsert.Parameters("@MenuDes1").Value = dr("Des1")
            cmdTouchMenuInsert.Parameters("@MenuOption2").Value = dr("Option2")
            cmdTouchMenuInsert.Parameters("@MenuDes2").Value = dr("Des2")
            cmdTouchMenuInsert.Parameters("@MenuOption3").Value = dr("Option3")
            cmdTouchMenuInsert.Parameters("@MenuDes3").Value = dr("Des3")
            cmdTouchMenuInsert.Parameters("@MenuOption4").Value = dr("Option4")
            cmdTouchMenuInsert.Parameters("@MenuDes4").Value = dr("Des4")
            cmdTouchMenuInsert.Parameters("@MenuOption5").Value = dr("Option5")
            cmdTouchMenuInsert.Parameters("@MenuDes5").Value = dr("Des5")
            cmdTouchMenuInsert.Parameters("@MenuOption6").Value = dr("Option6")
            cmdTouchMenuInsert.Parameters("@MenuDes6").Value = dr("Des6")
            cmdTouchMenuInsert.Parameters("@MenuOption7").Value = dr("Option7")
            cmdTouchMenuInsert.Parameters("@MenuDes7").Value = dr("Des7")
            cmdTouchMenuInsert.Parameters("@MenuOption8").Value = dr("Option8")
            cmdTouchMenuInsert.Parameters("@MenuDes8").Value = dr("Des8")
            cmdTouchMenuInsert.Parameters("@MenuOption9").Value = dr("Option9")
            cmdTouchMenuInsert.Parameters("@MenuDes9").Value = dr("Des9")
            cmdTouchMenuInsert.Parameters("@MenuOption10").Value = dr("Option10")
            cmdTouchMenuInsert.Parameters("@MenuDes10").Value = dr("Des10")
            cmdTouchMenuInsert.Parameters("@MenuOption11").Value = dr("Option11")
            cmdTouchMenuInsert.Parameters("@MenuDes11").Value = dr("Des11")
            cmdTouchMenuInsert.Parameters("@MenuOption12").Value = dr("Option12")
            cmdTouchMenuInsert.Parameters("@MenuDes12").Value = dr("Des12")
            cmdTouchMenuInsert.Parameters("@MenuOption13").Value = dr("Option13")
            cmdTouchMenuInsert.Parameters("@MenuDes13").Value = dr("Des13")
            cmdTouchMenuInsert.Parameters("@MenuOption14").Value = dr("Option14")
            cmdTouchMenuInsert.Parameters("@MenuDes14").Value = dr("Des14")
            cmdTouchMenuInsert.Parameters("@MenuOption15").Value = dr("Option15")
            cmdTouchMenuInsert.Parameters("@MenuDes15").Value = dr("Des15")
            cmdTouchMenuInsert.Parameters("@MenuOption16").Value = dr("Option16")
            cmdTouchMenuInsert.Parameters("@MenuDes16").Value = dr("Des16")

            ' A failed insert returns False and the update path is not attempted.
            If Not Execute_Command(cmdTouchMenuInsert, "Insert Touch Menu") Then Return False

        Else

            ' For an existing menu all thirty-four values are rebound to the Update command, so
            ' options left blank in the source overwrite the stored ones.
            cmdTouchMenuUpdate.Parameters("@MenuNumber").Value = dr("Menuno")
            cmdTouchMenuUpdate.Parameters("@Title").Value = dr("Title")
            cmdTouchMenuUpdate.Parameters("@MenuOption1").Value = dr("Option1")
            cmdTouchMenuUpdate.Parameters("@MenuDes1").Value = dr("Des1")
            cmdTouchMenuUpdate.Parameters("@MenuOption2").Value = dr("Option2")
            cmdTouchMenuUpdate.Parameters("@MenuDes2").Value = dr("Des2")
            cmdTouchMenuUpdate.Parameters("@MenuOption3").Value = dr("Option3")
            cmdTouchMenuUpdate.Parameters("@MenuDes3").Value = dr("Des3")
            cmdTouchMenuUpdate.Parameters("@MenuOption4").Value = dr("Option4")
            cmdTouchMenuUpdate.Parameters("@MenuDes4").Value = dr("Des4")
            cmdTouchMenuUpdate.Parameters("@MenuOption5").Value = dr("Option5")
            cmdTouchMenuUpdate.Parameters("@MenuDes5").Value = dr("Des5")
            cmdTouchMenuUpdate.Parameters("@MenuOption6").Value = dr("Option6")
            cmdTouchMenuUpdate.Parameters("@MenuDes6").Value = dr("Des6")
            cmdTouchMenuUpdate.Parameters("@MenuOption7").Value = dr("Option7")
            cmdTouchMenuUpdate.Parameters("@MenuDes7").Value = dr("Des7")
            cmdTouchMenuUpdate.Parameters("@MenuOption8").Value = dr("Option8")
            cmdTouchMenuUpdate.Parameters("@MenuDes8").Value = dr("Des8")
            cmdTouchMenuUpdate.Parameters("@MenuOption9").Value = dr("Option9")
            cmdTouchMenuUpdate.Parameters("@MenuDes9").Value = dr("Des9")
            cmdTouchMenuUpdate.Parameters("@MenuOption10").Value = dr("Option10")
            cmdTouchMenuUpdate.Parameters("@MenuDes10").Value = dr("Des10")
            cmdTouchMenuUpdate.Parameters("@MenuOption11").Value = dr("Option11")
            cmdTouchMenuUpdate.Parameters("@MenuDes11").Value = dr("Des11")
            cmdTouchMenuUpdate.Parameters("@MenuOption12").Value = dr("Option12")
            cmdTouchMenuUpdate.Parameters("@MenuDes12").Value = dr("Des12")
            cmdTouchMenuUpdate.Parameters("@MenuOption13").Value = dr("Option13")
            cmdTouchMenuUpdate.Parameters("@MenuDes13").Value = dr("Des13")
            cmdTouchMenuUpdate.Parameters("@MenuOption14").Value = dr("Option14")
            cmdTouchMenuUpdate.Parameters("@MenuDes14").Value = dr("Des14")
            cmdTouchMenuUpdate.Parameters("@MenuOption15").Value = dr("Option15")
            cmdTouchMenuUpdate.Parameters("@MenuDes15").Value = dr("Des15")
            cmdTouchMenuUpdate.Parameters("@MenuOption16").Value = dr("Option16")
            cmdTouchMenuUpdate.Parameters("@MenuDes16").Value = dr("Des16")

            ' As with the insert, a failed execution returns False to the caller.
            If Not Execute_Command(cmdTouchMenuUpdate, "Insert Touch Menu") Then Return False

        End If

        Return True

    End Function

    ''' <summary>
    ''' Upserts one enquiry display line. The key is the line argument supplied by the caller, not a
    ''' column of the row, so each row's position must be passed in and two rows given the same
    ''' number write to the same record.
    ''' </summary>
    Public Function Import_Touch_Enquiry(ByVal dr As DataRow, line As Integer) As Boolean

        cmdTouchEnquiryFind.Parameters("@LineNumber").Value = line

        ' An empty lookup result for this line number means the line is inserted; otherwise its
        ' display text is replaced.
        If Identify_Item_Cmd(cmdTouchEnquiryFind) <= "" Then

            cmdTouchEnquiryInsert.Parameters("@LineNumber").Value = line
            ' Only the Display column is read from the row; the row holds nothing else this
            ' function needs.
            cmdTouchEnquiryInsert.Parameters("@Display").Value = dr("Display")

            If Not Execute_Command(cmdTouchEnquiryInsert, "Insert Touch Enquiry Display") Then Return False

        Else

            cmdTouchEnquiryUpdate.Parameters("@LineNumber").Value = line
            cmdTouchEnquiryUpdate.Parameters("@Display").Value = dr("Display")

            ' Returns False when the update fails, and True once either write succeeds.
            If Not Execute_Command(cmdTouchEnquiryUpdate, "Update Touch Enquiry Display") Then Return False

        End If

        Return True

    End Function

End Module
