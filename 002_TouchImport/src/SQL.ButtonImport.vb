' Copies touch-screen layout rows from DataRow objects into SQL tables using a
' find-then-insert-or-update pattern, with one function per kind of row. Each function fills the
' key parameters of a find command and asks Find_Command for an existing Guid, treating Blank_Guid
' as no match. It then either creates a new Guid and runs the insert command, or runs the update
' command against the row it found. The command objects belong to the wider SQL module and are
' reused on every call, so each call rewrites every parameter it relies on before executing. A
' False result means Execute_Command reported failure for that row.
Option Compare Text
Imports System.Data.SqlClient
Partial Module SQL



    ''' <summary>
    ''' Inserts or updates one button row for the given till, matched by the till plus the row's
    ''' NButtonno and Npageno columns. For example, a row for button 5 on page 2 of till T with no
    ''' stored match makes Find_Command return Blank_Guid, so a fresh Guid G is inserted. Importing
    ''' the same row again finds G and takes the update branch, so repeated imports do not create a
    ''' second copy of the button.
    ''' </summary>
    Public Function Import_Touch_Button(ByVal dr As DataRow, ByVal TillIdx As Guid) As Boolean
        Dim ButtonIdx As Guid
        ' All three key parameters are overwritten before each find, because the command is shared
        ' and would otherwise still hold the previous row's values.
        cmdTouchButtonFind.Parameters("@TillIdx").Value = TillIdx
        cmdTouchButtonFind.Parameters("@Nbuttonno").Value = dr("NButtonno")
        cmdTouchButtonFind.Parameters("@Npageno").Value = dr("Npageno")
        ButtonIdx = Find_Command(cmdTouchButtonFind)
        ' Blank_Guid is the not-found result of Find_Command; any other value is the id of the
        ' stored button and is reused by the update below.
        If ButtonIdx = Blank_Guid Then
            ' The id is generated on the client and sent with the insert, so the new row's key is
            ' known here without reading it back.
            ButtonIdx = System.Guid.NewGuid
            cmdTouchButtonInsert.Parameters("@TillIdx").Value = TillIdx
            cmdTouchButtonInsert.Parameters("@ButtonIdx").Value = ButtonIdx
            ' Trim is called late-bound on the column value, so Info and the three Line columns
            ' must hold strings; surrounding spaces are removed before storing.
            cmdTouchButtonInsert.Parameters("@Info").Value = dr("Info").trim
            cmdTouchButtonInsert.Parameters("@forecolour").Value = dr("forecolour")
            cmdTouchButtonInsert.Parameters("@backcolour").Value = dr("backcolour")
            cmdTouchButtonInsert.Parameters("@line1").Value = dr("Line1").trim
            cmdTouchButtonInsert.Parameters("@line2").Value = dr("Line2").trim
            cmdTouchButtonInsert.Parameters("@line3").Value = dr("Line3").trim
            cmdTouchButtonInsert.Parameters("@font").Value = dr("font")
            cmdTouchButtonInsert.Parameters("@size").Value = dr("size")
            cmdTouchButtonInsert.Parameters("@bold").Value = dr("bold")
            cmdTouchButtonInsert.Parameters("@italic").Value = dr("italic")
            cmdTouchButtonInsert.Parameters("@height").Value = dr("height")
            cmdTouchButtonInsert.Parameters("@width").Value = dr("width")
            cmdTouchButtonInsert.Parameters("@visible").Value = dr("visible")
            cmdTouchButtonInsert.Parameters("@password").Value = dr("password")
            ' Button and page numbers are sent only on insert; the update branch does not touch
            ' them because they are the lookup key.
            cmdTouchButtonInsert.Parameters("@nbuttonno").Value = dr("nButtonno")
            cmdTouchButtonInsert.Parameters("@npageno").Value = dr("npageno")
            cmdTouchButtonInsert.Parameters("@nbuttonw").Value = dr("nbuttonw")
            cmdTouchButtonInsert.Parameters("@nbuttonh").Value = dr("nbuttonh")
            cmdTouchButtonInsert.Parameters("@mterminals").Value = dr("mterminals")
            cmdTouchButtonInsert.Parameters("@lactive").Value = dr("lactive")
            cmdTouchButtonInsert.Parameters("@dupdated").Value = dr("dupdated")
            cmdTouchButtonInsert.Parameters("@ctheme").Value = dr("ctheme")
            cmdTouchButtonInsert.Parameters("@ntype").Value = dr("ntype")
            ' On failure the function returns immediately and the row is not retried.
            If Not Execute_Command(cmdTouchButtonInsert, "Insert Touch Button") Then
                Return False
            End If
        Else
            cmdTouchButtonUpdate.Parameters("@Info").Value = dr("Info").trim
            cmdTouchButtonUpdate.Parameters("@forecolour").Value = dr("forecolour")
            cmdTouchButtonUpdate.Parameters("@backcolour").Value = dr("backcolour")
            cmdTouchButtonUpdate.Parameters("@line1").Value = dr("Line1").trim
            cmdTouchButtonUpdate.Parameters("@line2").Value = dr("Line2").trim
            cmdTouchButtonUpdate.Parameters("@line3").Value = dr("Line3").trim
            cmdTouchButtonUpdate.Parameters("@font").Value = dr("font")
            cmdTouchButtonUpdate.Parameters("@size").Value = dr("size")
            cmdTouchButtonUpdate.Parameters("@bold").Value = dr("bold")
            cmdTouchButtonUpdate.Parameters("@italic").Value = dr("italic")
            cmdTouchButtonUpdate.Parameters("@height").Value = dr("height")
            cmdTouchButtonUpdate.Parameters("@width").Value = dr("width")
            cmdTouchButtonUpdate.Parameters("@visible").Value = dr("visible")
            cmdTouchButtonUpdate.Parameters("@password").Value = dr("password")
            cmdTouchButtonUpdate.Parameters("@nbuttonw").Value = dr("nbuttonw")
            cmdTouchButtonUpdate.Parameters("@nbuttonh").Value = dr("nbuttonh")
            cmdTouchButtonUpdate.Parameters("@mterminals").Value = dr("mterminals")
            cmdTouchButtonUpdate.Parameters("@lactive").Value = dr("lactive")
            cmdTouchButtonUpdate.Parameters("@dupdated").Value = dr("dupdated")
            cmdTouchButtonUpdate.Parameters("@ctheme").Value = dr("ctheme")
            cmdTouchButtonUpdate.Parameters("@ntype").Value = dr("ntype")

            ' The update is aimed at the existing row through the id returned by the find,
            ' together with the till.
            cmdTouchButtonUpdate.Parameters("@ButtonIdx").Value = ButtonIdx
            cmdTouchButtonUpdate.Parameters("@TillIdx").Value = TillIdx
            If Not Execute_Command(cmdTouchButtonUpdate, "Update Touch Button") Then
                Return False
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' Uses the same find-then-insert-or-update flow for department buttons, but the key is the
    ''' till and nbuttonno only, with no page. Two source rows with the same number for one till
    ''' therefore end up as one stored row, and the later import overwrites the earlier one.
    ''' </summary>
    Public Function Import_Touch_DepartmentButton(ByVal dr As DataRow, ByVal TillIdx As Guid) As Boolean
        Dim ButtonIdx As Guid
        cmdTouchDepartmentButtonFind.Parameters("@TillIdx").Value = TillIdx
        cmdTouchDepartmentButtonFind.Parameters("@nbuttonno").Value = dr("nbuttonno")
        ButtonIdx = Find_Command(cmdTouchDepartmentButtonFind)
        If ButtonIdx = Blank_Guid Then
            ButtonIdx = System.Guid.NewGuid
            cmdTouchDepartmentButtonInsert.Parameters("@TillIdx").Value = TillIdx
            cmdTouchDepartmentButtonInsert.Parameters("@ButtonIdx").Value = ButtonIdx
            ' cuniqueid is copied as it is and takes no part in matching. caction and ccaption are
            ' trimmed late-bound, so they must hold strings.
            cmdTouchDepartmentButtonInsert.Parameters("@Cuniqueid").Value = dr("cuniqueid")
            cmdTouchDepartmentButtonInsert.Parameters("@Caction").Value = dr("caction").trim
            cmdTouchDepartmentButtonInsert.Parameters("@forecolour").Value = dr("forecolour")
            cmdTouchDepartmentButtonInsert.Parameters("@backcolour").Value = dr("backcolour")
            cmdTouchDepartmentButtonInsert.Parameters("@ccaption").Value = dr("ccaption").trim
            cmdTouchDepartmentButtonInsert.Parameters("@cfont").Value = dr("cfont")
            cmdTouchDepartmentButtonInsert.Parameters("@nfontsize").Value = dr("nfontsize")
            cmdTouchDepartmentButtonInsert.Parameters("@lbold").Value = dr("lbold")
            cmdTouchDepartmentButtonInsert.Parameters("@litalic").Value = dr("litalic")
            cmdTouchDepartmentButtonInsert.Parameters("@lvisible").Value = dr("lvisible")
            cmdTouchDepartmentButtonInsert.Parameters("@cpassword").Value = dr("cpassword")
            ' nbuttonno is stored on insert only; on update it stays as the key that located the
            ' row.
            cmdTouchDepartmentButtonInsert.Parameters("@nbuttonno").Value = dr("nbuttonno")
            cmdTouchDepartmentButtonInsert.Parameters("@dupdated").Value = dr("dupdated")
            cmdTouchDepartmentButtonInsert.Parameters("@nwidth").Value = dr("nwidth")
            cmdTouchDepartmentButtonInsert.Parameters("@ctheme").Value = dr("ctheme")
            If Not Execute_Command(cmdTouchDepartmentButtonInsert, "Insert Touch DepartmentButton") Then
                Return False
            End If
        Else
            ' cuniqueid is rewritten on update as well, so a changed value in the source replaces
            ' the stored one.
            cmdTouchDepartmentButtonUpdate.Parameters("@Cuniqueid").Value = dr("cuniqueid")
            cmdTouchDepartmentButtonUpdate.Parameters("@Caction").Value = dr("caction").trim
            cmdTouchDepartmentButtonUpdate.Parameters("@forecolour").Value = dr("forecolour")
            cmdTouchDepartmentButtonUpdate.Parameters("@backcolour").Value = dr("backcolour")
            cmdTouchDepartmentButtonUpdate.Parameters("@ccaption").Value = dr("ccaption").trim
            cmdTouchDepartmentButtonUpdate.Parameters("@cfont").Value = dr("cfont")
            cmdTouchDepartmentButtonUpdate.Parameters("@nfontsize").Value = dr("nfontsize")
            cmdTouchDepartmentButtonUpdate.Parameters("@lbold").Value = dr("lbold")
            cmdTouchDepartmentButtonUpdate.Parameters("@litalic").Value = dr("litalic")
            cmdTouchDepartmentButtonUpdate.Parameters("@lvisible").Value = dr("lvisible")
            cmdTouchDepartmentButtonUpdate.Parameters("@cpassword").Value = dr("cpassword")
            cmdTouchDepartmentButtonUpdate.Parameters("@dupdated").Value = dr("dupdated")
            cmdTouchDepartmentButtonUpdate.Parameters("@nwidth").Value = dr("nwidth")
            cmdTouchDepartmentButtonUpdate.Parameters("@ctheme").Value = dr("ctheme")
            cmdTouchDepartmentButtonUpdate.Parameters("@TillIdx").Value = TillIdx
            cmdTouchDepartmentButtonUpdate.Parameters("@ButtonIdx").Value = ButtonIdx
            If Not Execute_Command(cmdTouchDepartmentButtonUpdate, "Update Touch DepartmentButton") Then
                Return False
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' Charge sheet buttons follow the department-button flow exactly, with the same till plus
    ''' nbuttonno key and the same columns, but run through their own find, insert and update
    ''' commands.
    ''' </summary>
    Public Function Import_Touch_ChargeSheetButton(ByVal dr As DataRow, ByVal TillIdx As Guid) As Boolean
        Dim ButtonIdx As Guid
        cmdTouchChargeSheetButtonFind.Parameters("@TillIdx").Value = TillIdx
        cmdTouchChargeSheetButtonFind.Parameters("@nbuttonno").Value = dr("nbuttonno")
        ButtonIdx = Find_Command(cmdTouchChargeSheetButtonFind)
        If ButtonIdx = Blank_Guid Then
            ButtonIdx = System.Guid.NewGuid
            cmdTouchChargeSheetButtonInsert.Parameters("@TillIdx").Value = TillIdx
            cmdTouchChargeSheetButtonInsert.Parameters("@ButtonIdx").Value = ButtonIdx
            cmdTouchChargeSheetButtonInsert.Parameters("@Cuniqueid").Value = dr("cuniqueid")
            cmdTouchChargeSheetButtonInsert.Parameters("@Caction").Value = dr("caction").trim
            cmdTouchChargeSheetButtonInsert.Parameters("@forecolour").Value = dr("forecolour")
            cmdTouchChargeSheetButtonInsert.Parameters("@backcolour").Value = dr("backcolour")
            cmdTouchChargeSheetButtonInsert.Parameters("@ccaption").Value = dr("ccaption").trim
            cmdTouchChargeSheetButtonInsert.Parameters("@cfont").Value = dr("cfont")
            cmdTouchChargeSheetButtonInsert.Parameters("@nfontsize").Value = dr("nfontsize")
            cmdTouchChargeSheetButtonInsert.Parameters("@lbold").Value = dr("lbold")
            cmdTouchChargeSheetButtonInsert.Parameters("@litalic").Value = dr("litalic")
            cmdTouchChargeSheetButtonInsert.Parameters("@lvisible").Value = dr("lvisible")
            cmdTouchChargeSheetButtonInsert.Parameters("@cpassword").Value = dr("cpassword")
            cmdTouchChargeSheetButtonInsert.Parameters("@nbuttonno").Value = dr("nbuttonno")
            cmdTouchChargeSheetButtonInsert.Parameters("@dupdated").Value = dr("dupdated")
            cmdTouchChargeSheetButtonInsert.Parameters("@nwidth").Value = dr("nwidth")
            cmdTouchChargeSheetButtonInsert.Parameters("@ctheme").Value = dr("ctheme")
            If Not Execute_Command(cmdTouchChargeSheetButtonInsert, "Insert Touch chargesheetButton") Then
                Return False
            End If
        Else
            cmdTouchChargeSheetButtonUpdate.Parameters("@Cuniqueid").Value = dr("cuniqueid")
            cmdTouchChargeSheetButtonUpdate.Parameters("@Caction").Value = dr("caction").trim
            cmdTouchChargeSheetButtonUpdate.Parameters("@forecolour").Value = dr("forecolour")
            cmdTouchChargeSheetButtonUpdate.Parameters("@backcolour").Value = dr("backcolour")
            cmdTouchChargeSheetButtonUpdate.Parameters("@ccaption").Value = dr("ccaption").trim
            cmdTouchChargeSheetButtonUpdate.Parameters("@cfont").Value = dr("cfont")
            cmdTouchChargeSheetButtonUpdate.Parameters("@nfontsize").Value = dr("nfontsize")
            cmdTouchChargeSheetButtonUpdate.Parameters("@lbold").Value = dr("lbold")
            cmdTouchChargeSheetButtonUpdate.Parameters("@litalic").Value = dr("litalic")
            cmdTouchChargeSheetButtonUpdate.Parameters("@lvisible").Value = dr("lvisible")
            cmdTouchChargeSheetButtonUpdate.Parameters("@cpassword").Value = dr("cpassword")
            cmdTouchChargeSheetButtonUpdate.Parameters("@dupdated").Value = dr("dupdated")
            cmdTouchChargeSheetButtonUpdate.Parameters("@nwidth").Value = dr("nwidth")
            cmdTouchChargeSheetButtonUpdate.Parameters("@ctheme").Value = dr("ctheme")
            cmdTouchChargeSheetButtonUpdate.Parameters("@TillIdx").Value = TillIdx
            cmdTouchChargeSheetButtonUpdate.Parameters("@ButtonIdx").Value = ButtonIdx
            If Not Execute_Command(cmdTouchChargeSheetButtonUpdate, "Update Touch chargesheetButton") Then
                Return False
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' Screen titles are keyed by the till and the PageNo argument rather than by a column of dr,
    ''' so the caller decides which page the row belongs to.
    ''' </summary>
    Public Function Import_Touch_ScreenTitle(ByVal dr As DataRow, ByVal TillIdx As Guid, ByVal PageNo As Integer) As Boolean
        Dim ScreenTitleIdx As Guid
        cmdTouchScreenTitleFind.Parameters("@TillIdx").Value = TillIdx
        cmdTouchScreenTitleFind.Parameters("@pageno").Value = PageNo
        ScreenTitleIdx = Find_Command(cmdTouchScreenTitleFind)
        If ScreenTitleIdx = Blank_Guid Then
            ScreenTitleIdx = System.Guid.NewGuid
            cmdTouchScreenTitleInsert.Parameters("@TillIdx").Value = TillIdx
            cmdTouchScreenTitleInsert.Parameters("@PageNo").Value = PageNo
            ' Title is trimmed late-bound and must be a string; Nnobuttons and Lactive are passed
            ' through unchanged.
            cmdTouchScreenTitleInsert.Parameters("@Title").Value = dr("Title").trim
            cmdTouchScreenTitleInsert.Parameters("@Nnobuttons").Value = dr("Nnobuttons")
            cmdTouchScreenTitleInsert.Parameters("@lactive").Value = dr("Lactive")
            If Not Execute_Command(cmdTouchScreenTitleInsert, "Insert Touch ScreenTitle") Then
                Return False
            End If
        Else
            cmdTouchScreenTitleUpdate.Parameters("@Title").Value = dr("Title").trim
            cmdTouchScreenTitleUpdate.Parameters("@Nnobuttons").Value = dr("Nnobuttons")
            cmdTouchScreenTitleUpdate.Parameters("@lactive").Value = dr("Lactive")
            ' The update matches on till and page number, the same pair the find used, rather than
            ' on the id the find returned.
            cmdTouchScreenTitleUpdate.Parameters("@TillIdx").Value = TillIdx
            cmdTouchScreenTitleUpdate.Parameters("@PageNo").Value = PageNo
            If Not Execute_Command(cmdTouchScreenTitleUpdate, "Update Touch ScreenTitle") Then
                Return False
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' Open-price entries take no till. They are matched by Cuniqueid when the row has one, and
    ''' otherwise by Prefix.
    ''' </summary>
    Public Function Import_Touch_Open(ByVal dr As DataRow) As Boolean
        Dim OpenPriceIdx As Guid

        ' A blank or all-space Cuniqueid means the source row has no id yet. Option Compare Text
        ' makes this comparison case-insensitive, which makes no difference for the empty string.
        If dr("Cuniqueid").trim = "" Then
            ' Without an id, the only key left is the prefix, which is looked up untrimmed,
            ' exactly as it came from the row.
            cmdTouchOpenFind85.Parameters("@Prefix").Value = dr("Prefix")
            OpenPriceIdx = Find_Command(cmdTouchOpenFind85)
            ' A new id from Create_Foxpro_Guid is written back into the caller's DataRow, so the
            ' caller sees it after the call. The update branch never sends Cuniqueid, so when the
            ' prefix finds a match, the new id lives only in the row and not in the table.
            dr("Cuniqueid") = Create_Foxpro_Guid()
        Else
            ' When the row already carries an id, the prefix is ignored for matching and only
            ' Cuniqueid decides between insert and update.
            cmdTouchOpenFind.Parameters("@Cuniqueid").Value = dr("Cuniqueid")
            OpenPriceIdx = Find_Command(cmdTouchOpenFind)
        End If

        ' Either lookup leaves Blank_Guid when nothing matches, which leads to an insert under a
        ' newly generated OpenPriceIdx.
        If OpenPriceIdx = Blank_Guid Then
            OpenPriceIdx = System.Guid.NewGuid
            cmdTouchOpenInsert.Parameters("@OpenPriceIdx").Value = OpenPriceIdx
            cmdTouchOpenInsert.Parameters("@Cuniqueid").Value = dr("Cuniqueid")
            ' The prefix is trimmed for storage even though the prefix lookup above used the
            ' untrimmed value.
            cmdTouchOpenInsert.Parameters("@Prefix").Value = dr("Prefix").trim
            ' The source column pri_len feeds the @prilen parameter in both branches.
            cmdTouchOpenInsert.Parameters("@prilen").Value = dr("pri_len")
            If Not Execute_Command(cmdTouchOpenInsert, "Insert Touch Open") Then
                Return False
            End If
        Else
            cmdTouchOpenUpdate.Parameters("@Prefix").Value = dr("Prefix").trim
            cmdTouchOpenUpdate.Parameters("@prilen").Value = dr("pri_len")
            ' The update is keyed by OpenPriceIdx alone, so only the prefix and price length
            ' change on an existing entry.
            cmdTouchOpenUpdate.Parameters("@OpenPriceIdx").Value = OpenPriceIdx
            If Not Execute_Command(cmdTouchOpenUpdate, "Update Touch Open") Then
                Return False
            End If
        End If


        ' Reached only when the chosen insert or update reported success.
        Return True
    End Function


End Module
