' Imports one customer row from a source DataRow into the database, as an insert or an update. The
' module-level command cmdTouchCustomerFind first checks for an existing record by its unique id.
' Identify_Item_Cmd runs that lookup, and its result selects either cmdTouchCustomerUpdate or
' cmdTouchCustomerInsert. The chosen command's named parameters are filled from the row's columns
' and then run through Execute_Command. All three commands and the bBlankFound flag are shared
' module state, so the commands must already exist with every named parameter before this is
' called. Option Strict Off is what lets the code call .trim late-bound on the Object values a
' DataRow returns.
Option Compare Text
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient

Partial Module SQL

#Region "Touch Customer"

    ''' <summary>
    ''' Upserts a single row and returns True once the insert or update command succeeds. It returns
    ''' False when the row has a blank id or when Execute_Command reports a failure, so a caller
    ''' looping over a table can count or stop on False.
    ''' </summary>
    Public Function Import_Touch_Customer(ByVal dr As DataRow) As Boolean
        ' A blank or whitespace-only id, such as "   ", trims to "" and ends the import of this
        ' row before any database call. bBlankFound is only ever set here, never cleared, so after
        ' a batch it tells the caller that at least one row was skipped.
        If dr("id").trim = "" Then bBlankFound = True : Return False
        ' The existence check keys on CUNIQUEID, not on id. Two source rows with the same id but
        ' different unique ids therefore take separate insert or update paths. The value is passed
        ' untrimmed.
        cmdTouchCustomerFind.Parameters("@CUNIQUEID").Value = dr("CUNIQUEID")
        ' Any non-empty result counts as a match and takes the update path. An empty result, which
        ' is not greater than "", falls through to the insert branch below.
        If Identify_Item_Cmd(cmdTouchCustomerFind) > "" Then
            ''UPDATE RECORD
            cmdTouchCustomerUpdate.Parameters("@id").Value = dr("id").trim
            ' Text columns are trimmed before binding so padded source values are stored without
            ' trailing spaces. Numeric, date and flag columns further down are bound as they come
            ' from the row.
            cmdTouchCustomerUpdate.Parameters("@name").Value = dr("name").trim
            cmdTouchCustomerUpdate.Parameters("@addr1").Value = dr("addr1").trim
            cmdTouchCustomerUpdate.Parameters("@addr2").Value = dr("addr2").trim
            cmdTouchCustomerUpdate.Parameters("@town").Value = dr("town").trim
            cmdTouchCustomerUpdate.Parameters("@county").Value = dr("county").trim
            cmdTouchCustomerUpdate.Parameters("@postcode").Value = dr("postcode").trim
            ' The source column is named tel but the parameter is @telephone. Each mapping pairs a
            ' row column name with a command parameter name, and the two sides need not match.
            cmdTouchCustomerUpdate.Parameters("@telephone").Value = dr("tel").trim
            ' Date columns are passed through without conversion. Whatever the DataRow holds,
            ' including DBNull, goes straight to the parameter and is interpreted by the
            ' parameter's declared type.
            cmdTouchCustomerUpdate.Parameters("@firstdate").Value = dr("firstdate")
            cmdTouchCustomerUpdate.Parameters("@expirydate").Value = dr("expirydate")
            cmdTouchCustomerUpdate.Parameters("@lastsale").Value = dr("lastsale")
            ' Sales totals and counts are copied unchanged. The import performs no arithmetic or
            ' validation on these amounts.
            cmdTouchCustomerUpdate.Parameters("@salesvalue").Value = dr("salesvalue")
            cmdTouchCustomerUpdate.Parameters("@salescount").Value = dr("salescount")
            cmdTouchCustomerUpdate.Parameters("@stop").Value = dr("stop")
            cmdTouchCustomerUpdate.Parameters("@followon").Value = dr("followon").trim
            cmdTouchCustomerUpdate.Parameters("@comments").Value = dr("comments").trim
            ' The loyalty point values are copied as-is. The per-day pts/tod pairs that follow
            ' also carry no derived value here.
            cmdTouchCustomerUpdate.Parameters("@loypoints").Value = dr("loypoints")
            cmdTouchCustomerUpdate.Parameters("@pointstod").Value = dr("pointstod")
            cmdTouchCustomerUpdate.Parameters("@redeemtod").Value = dr("redeemtod")
            cmdTouchCustomerUpdate.Parameters("@redeemval").Value = dr("redeemval")
            cmdTouchCustomerUpdate.Parameters("@fax").Value = dr("fax").trim
            cmdTouchCustomerUpdate.Parameters("@email").Value = dr("email").trim
            ' Each weekday has its own points and "tod" pair, Sunday through Saturday. All
            ' fourteen are copied so that none keeps a stale value from the previous row processed
            ' by this shared command.
            cmdTouchCustomerUpdate.Parameters("@sunpts").Value = dr("sunpts")
            cmdTouchCustomerUpdate.Parameters("@suntod").Value = dr("suntod")
            cmdTouchCustomerUpdate.Parameters("@monpts").Value = dr("monpts")
            cmdTouchCustomerUpdate.Parameters("@montod").Value = dr("montod")
            cmdTouchCustomerUpdate.Parameters("@tuepts").Value = dr("tuepts")
            cmdTouchCustomerUpdate.Parameters("@tuetod").Value = dr("tuetod")
            cmdTouchCustomerUpdate.Parameters("@wedpts").Value = dr("wedpts")
            cmdTouchCustomerUpdate.Parameters("@wedtod").Value = dr("wedtod")
            cmdTouchCustomerUpdate.Parameters("@thrpts").Value = dr("thrpts")
            cmdTouchCustomerUpdate.Parameters("@thrtod").Value = dr("thrtod")
            cmdTouchCustomerUpdate.Parameters("@fripts").Value = dr("fripts")
            cmdTouchCustomerUpdate.Parameters("@fritod").Value = dr("fritod")
            cmdTouchCustomerUpdate.Parameters("@satpts").Value = dr("satpts")
            cmdTouchCustomerUpdate.Parameters("@sattod").Value = dr("sattod")
            ' The photo column is bound without trim, so its content reaches the command
            ' unchanged.
            cmdTouchCustomerUpdate.Parameters("@photo").Value = dr("photo")
            cmdTouchCustomerUpdate.Parameters("@weekmax").Value = dr("weekmax")
            cmdTouchCustomerUpdate.Parameters("@poffset").Value = dr("poffset")
            ' card_info is bound untrimmed, like the other non-text columns. Only the values
            ' ending in .trim are altered before binding.
            cmdTouchCustomerUpdate.Parameters("@card_info").Value = dr("card_info")
            cmdTouchCustomerUpdate.Parameters("@ndiscount").Value = dr("ndiscount")
            cmdTouchCustomerUpdate.Parameters("@tel2").Value = dr("tel2").trim
            cmdTouchCustomerUpdate.Parameters("@lmailflag").Value = dr("lmailflag")
            cmdTouchCustomerUpdate.Parameters("@dhisbday").Value = dr("dhisbday")
            cmdTouchCustomerUpdate.Parameters("@dherbday").Value = dr("dherbday")
            cmdTouchCustomerUpdate.Parameters("@dwedding").Value = dr("dwedding")
            ' The source column ccustgrp feeds the parameter @CustomerGroupCuniqueid. Renaming
            ' either side requires changing this line and its twin in the insert branch.
            cmdTouchCustomerUpdate.Parameters("@CustomerGroupCuniqueid").Value = dr("ccustgrp")
            cmdTouchCustomerUpdate.Parameters("@lexported").Value = dr("lexported")
            cmdTouchCustomerUpdate.Parameters("@lnewcust").Value = dr("lnewcust")
            cmdTouchCustomerUpdate.Parameters("@laccount").Value = dr("laccount")
            cmdTouchCustomerUpdate.Parameters("@dsignedin").Value = dr("dsignedin")
            cmdTouchCustomerUpdate.Parameters("@luncexport").Value = dr("luncexport")
            cmdTouchCustomerUpdate.Parameters("@cmobile").Value = dr("cmobile").trim
            cmdTouchCustomerUpdate.Parameters("@ccensus").Value = dr("ccensus").trim
            cmdTouchCustomerUpdate.Parameters("@caddr3").Value = dr("caddr3").trim
            cmdTouchCustomerUpdate.Parameters("@ccountry").Value = dr("ccountry").trim
            cmdTouchCustomerUpdate.Parameters("@cstatepc").Value = dr("cstatepc").trim
            cmdTouchCustomerUpdate.Parameters("@ctitle").Value = dr("ctitle").trim
            cmdTouchCustomerUpdate.Parameters("@cfname").Value = dr("cfname").trim
            cmdTouchCustomerUpdate.Parameters("@cmname").Value = dr("cmname").trim
            cmdTouchCustomerUpdate.Parameters("@clname").Value = dr("clname").trim
            cmdTouchCustomerUpdate.Parameters("@cknownas").Value = dr("cknownas").trim
            ' The source column is csalutatio while the parameter is @csalutaio. Both spellings
            ' must stay exactly as they are in the row schema and in the command's parameter
            ' collection, or the name lookup fails.
            cmdTouchCustomerUpdate.Parameters("@csalutaio").Value = dr("csalutatio").trim
            ' Age fields are numeric and are therefore bound without trimming.
            cmdTouchCustomerUpdate.Parameters("@nhisage").Value = dr("nhisage")
            cmdTouchCustomerUpdate.Parameters("@nherage").Value = dr("nherage")
            cmdTouchCustomerUpdate.Parameters("@cpartner").Value = dr("cpartner").trim
            cmdTouchCustomerUpdate.Parameters("@cpnumber").Value = dr("cpnumber").trim
            cmdTouchCustomerUpdate.Parameters("@cinterests").Value = dr("cinterests").trim
            cmdTouchCustomerUpdate.Parameters("@ccontactby").Value = dr("ccontactby").trim
            cmdTouchCustomerUpdate.Parameters("@cudf1").Value = dr("cudf1").trim
            cmdTouchCustomerUpdate.Parameters("@cudf2").Value = dr("cudf2").trim
            cmdTouchCustomerUpdate.Parameters("@cudf3").Value = dr("cudf3").trim
            cmdTouchCustomerUpdate.Parameters("@cudfms1").Value = dr("cudfms1").trim
            cmdTouchCustomerUpdate.Parameters("@cphonecty").Value = dr("cphonecty").trim
            cmdTouchCustomerUpdate.Parameters("@cphonearea").Value = dr("cphonearea").trim
            cmdTouchCustomerUpdate.Parameters("@cphonecty2").Value = dr("cphonecty2").trim
            ' The row column cphoneare2 maps to the parameter @cphonearea2. Here the row-side name
            ' is the shorter spelling.
            cmdTouchCustomerUpdate.Parameters("@cphonearea2").Value = dr("cphoneare2").trim
            cmdTouchCustomerUpdate.Parameters("@cfaxcty").Value = dr("cfaxcty").trim
            cmdTouchCustomerUpdate.Parameters("@cfaxarea").Value = dr("cfaxarea").trim
            cmdTouchCustomerUpdate.Parameters("@cmobcty").Value = dr("cmobcty").trim
            cmdTouchCustomerUpdate.Parameters("@cmobarea").Value = dr("cmobarea").trim
            cmdTouchCustomerUpdate.Parameters("@cgender").Value = dr("cgender").trim
            cmdTouchCustomerUpdate.Parameters("@cfinger").Value = dr("cfinger").trim
            ' The reference dates dhisref and dherref are copied without change, following the
            ' same rule as the other d-prefixed date columns.
            cmdTouchCustomerUpdate.Parameters("@dhisref").Value = dr("dhisref")
            cmdTouchCustomerUpdate.Parameters("@dherref").Value = dr("dherref")
            cmdTouchCustomerUpdate.Parameters("@dlastedit").Value = dr("dlastedit")
            ' The row column lexempt maps to the parameter @lexmpt, which is spelled differently.
            ' The same pairing appears in the insert branch.
            cmdTouchCustomerUpdate.Parameters("@lexmpt").Value = dr("lexempt")
            cmdTouchCustomerUpdate.Parameters("@cudf4").Value = dr("cudf4").trim
            cmdTouchCustomerUpdate.Parameters("@cudfms2").Value = dr("cudfms2").trim
            cmdTouchCustomerUpdate.Parameters("@nmoneyheld").Value = dr("nmoneyheld")
            ' Day, month and year for each birthday and the wedding are stored as separate parts.
            ' They are bound alongside the full dates set earlier (dhisbday, dherbday, dwedding),
            ' and nothing here reconciles the two forms.
            cmdTouchCustomerUpdate.Parameters("@chisbdayd").Value = dr("chisbdayd")
            cmdTouchCustomerUpdate.Parameters("@chisbdaym").Value = dr("chisbdaym")
            cmdTouchCustomerUpdate.Parameters("@chisbdayy").Value = dr("chisbdayy")
            cmdTouchCustomerUpdate.Parameters("@cherbdayd").Value = dr("cherbdayd")
            cmdTouchCustomerUpdate.Parameters("@cherbdaym").Value = dr("cherbdaym")
            cmdTouchCustomerUpdate.Parameters("@cherbdayy").Value = dr("cherbdayy")
            cmdTouchCustomerUpdate.Parameters("@cweddayd").Value = dr("cweddayd")
            cmdTouchCustomerUpdate.Parameters("@cweddaym").Value = dr("cweddaym")
            cmdTouchCustomerUpdate.Parameters("@cweddayy").Value = dr("cweddayy")
            cmdTouchCustomerUpdate.Parameters("@ltextmsg").Value = dr("ltextmsg")
            cmdTouchCustomerUpdate.Parameters("@nagerange").Value = dr("nagerange")
            cmdTouchCustomerUpdate.Parameters("@ngender").Value = dr("ngender")
            cmdTouchCustomerUpdate.Parameters("@lemailmsg").Value = dr("lemailmsg")
            cmdTouchCustomerUpdate.Parameters("@caddressid").Value = dr("caddressid").trim
            cmdTouchCustomerUpdate.Parameters("@ncreditlmt").Value = dr("ncreditlmt")
            cmdTouchCustomerUpdate.Parameters("@ccompany").Value = dr("ccompany").trim
            ' The unique id bound here is the same value used for the lookup above. The update
            ' therefore carries the key that matched the existing record.
            cmdTouchCustomerUpdate.Parameters("@cuniqueid").Value = dr("cuniqueid")
            cmdTouchCustomerUpdate.Parameters("@linscomp").Value = dr("linscomp")
            cmdTouchCustomerUpdate.Parameters("@lnodelnote").Value = dr("lnodelnote")
            cmdTouchCustomerUpdate.Parameters("@npaycount").Value = dr("npaycount")
            cmdTouchCustomerUpdate.Parameters("@npayvalue").Value = dr("npayvalue")
            cmdTouchCustomerUpdate.Parameters("@dlastpay").Value = dr("dlastpay")
            cmdTouchCustomerUpdate.Parameters("@noverride").Value = dr("noverride")
            cmdTouchCustomerUpdate.Parameters("@npaycred").Value = dr("npaycred")
            cmdTouchCustomerUpdate.Parameters("@nminpay").Value = dr("nminpay")
            cmdTouchCustomerUpdate.Parameters("@lvoucher").Value = dr("lvoucher")
            cmdTouchCustomerUpdate.Parameters("@lemailstmt").Value = dr("lemailstmt")
            cmdTouchCustomerUpdate.Parameters("@cdelpluid").Value = dr("cdelpluid")
            cmdTouchCustomerUpdate.Parameters("@nstatus").Value = dr("nstatus")
            ' ndailychge is the last column mapped. Both branches set the same list of parameters
            ' in the same order, so a new column has to be added to both.
            cmdTouchCustomerUpdate.Parameters("@ndailychge").Value = dr("ndailychge")

            ' The label string is handed to Execute_Command alongside the command. On failure the
            ' function returns False at once and skips the final Return True.
            If Not Execute_Command(cmdTouchCustomerUpdate, "Update Touch Customer") Then Return False
        Else
            ''INSERT RECORD
            cmdTouchCustomerInsert.Parameters("@id").Value = dr("id").trim
            cmdTouchCustomerInsert.Parameters("@name").Value = dr("name").trim
            cmdTouchCustomerInsert.Parameters("@addr1").Value = dr("addr1").trim
            cmdTouchCustomerInsert.Parameters("@addr2").Value = dr("addr2").trim
            cmdTouchCustomerInsert.Parameters("@town").Value = dr("town").trim
            cmdTouchCustomerInsert.Parameters("@county").Value = dr("county").trim
            cmdTouchCustomerInsert.Parameters("@postcode").Value = dr("postcode").trim
            ' As in the update path, tel feeds @telephone. Parameters are addressed by name, so a
            ' name missing from this command's collection makes the indexer throw at run time.
            cmdTouchCustomerInsert.Parameters("@telephone").Value = dr("tel").trim
            cmdTouchCustomerInsert.Parameters("@firstdate").Value = dr("firstdate")
            cmdTouchCustomerInsert.Parameters("@expirydate").Value = dr("expirydate")
            cmdTouchCustomerInsert.Parameters("@lastsale").Value = dr("lastsale")
            cmdTouchCustomerInsert.Parameters("@salesvalue").Value = dr("salesvalue")
            cmdTouchCustomerInsert.Parameters("@salescount").Value = dr("salescount")
            cmdTouchCustomerInsert.Parameters("@stop").Value = dr("stop")
            cmdTouchCustomerInsert.Parameters("@followon").Value = dr("followon").trim
            cmdTouchCustomerInsert.Parameters("@comments").Value = dr("comments").trim
            cmdTouchCustomerInsert.Parameters("@loypoints").Value = dr("loypoints")
            cmdTouchCustomerInsert.Parameters("@pointstod").Value = dr("pointstod")
            cmdTouchCustomerInsert.Parameters("@redeemtod").Value = dr("redeemtod")
            cmdTouchCustomerInsert.Parameters("@redeemval").Value = dr("redeemval")
            cmdTouchCustomerInsert.Parameters("@fax").Value = dr("fax").trim
            cmdTouchCustomerInsert.Parameters("@email").Value = dr("email").trim
            cmdTouchCustomerInsert.Parameters("@sunpts").Value = dr("sunpts")
            cmdTouchCustomerInsert.Parameters("@suntod").Value = dr("suntod")
            cmdTouchCustomerInsert.Parameters("@monpts").Value = dr("monpts")
            cmdTouchCustomerInsert.Parameters("@montod").Value = dr("montod")
            cmdTouchCustomerInsert.Parameters("@tuepts").Value = dr("tuepts")
            cmdTouchCustomerInsert.Parameters("@tuetod").Value = dr("tuetod")
            cmdTouchCustomerInsert.Parameters("@wedpts").Value = dr("wedpts")
            cmdTouchCustomerInsert.Parameters("@wedtod").Value = dr("wedtod")
            cmdTouchCustomerInsert.Parameters("@thrpts").Value = dr("thrpts")
            cmdTouchCustomerInsert.Parameters("@thrtod").Value = dr("thrtod")
            cmdTouchCustomerInsert.Parameters("@fripts").Value = dr("fripts")
            cmdTouchCustomerInsert.Parameters("@fritod").Value = dr("fritod")
            cmdTouchCustomerInsert.Parameters("@satpts").Value = dr("satpts")
            cmdTouchCustomerInsert.Parameters("@sattod").Value = dr("sattod")
            cmdTouchCustomerInsert.Parameters("@photo").Value = dr("photo")
            cmdTouchCustomerInsert.Parameters("@weekmax").Value = dr("weekmax")
            cmdTouchCustomerInsert.Parameters("@poffset").Value = dr("poffset")
            cmdTouchCustomerInsert.Parameters("@card_info").Value = dr("card_info")
            cmdTouchCustomerInsert.Parameters("@ndiscount").Value = dr("ndiscount")
            cmdTouchCustomerInsert.Parameters("@tel2").Value = dr("tel2").trim
            cmdTouchCustomerInsert.Parameters("@lmailflag").Value = dr("lmailflag")
            cmdTouchCustomerInsert.Parameters("@dhisbday").Value = dr("dhisbday")
            cmdTouchCustomerInsert.Parameters("@dherbday").Value = dr("dherbday")
            cmdTouchCustomerInsert.Parameters("@dwedding").Value = dr("dwedding")
            ' The insert branch also receives ccustgrp, bound to @CustomerGroupCuniqueid.
            cmdTouchCustomerInsert.Parameters("@CustomerGroupCuniqueid").Value = dr("ccustgrp")
            cmdTouchCustomerInsert.Parameters("@lexported").Value = dr("lexported")
            cmdTouchCustomerInsert.Parameters("@lnewcust").Value = dr("lnewcust")
            cmdTouchCustomerInsert.Parameters("@laccount").Value = dr("laccount")
            cmdTouchCustomerInsert.Parameters("@dsignedin").Value = dr("dsignedin")
            cmdTouchCustomerInsert.Parameters("@luncexport").Value = dr("luncexport")
            cmdTouchCustomerInsert.Parameters("@cmobile").Value = dr("cmobile").trim
            cmdTouchCustomerInsert.Parameters("@ccensus").Value = dr("ccensus").trim
            cmdTouchCustomerInsert.Parameters("@caddr3").Value = dr("caddr3").trim
            cmdTouchCustomerInsert.Parameters("@ccountry").Value = dr("ccountry").trim
            cmdTouchCustomerInsert.Parameters("@cstatepc").Value = dr("cstatepc").trim
            cmdTouchCustomerInsert.Parameters("@ctitle").Value = dr("ctitle").trim
            cmdTouchCustomerInsert.Parameters("@cfname").Value = dr("cfname").trim
            cmdTouchCustomerInsert.Parameters("@cmname").Value = dr("cmname").trim
            cmdTouchCustomerInsert.Parameters("@clname").Value = dr("clname").trim
            cmdTouchCustomerInsert.Parameters("@cknownas").Value = dr("cknownas").trim
            ' The insert branch uses the same csalutatio-to-@csalutaio pairing as the update
            ' branch.
            cmdTouchCustomerInsert.Parameters("@csalutaio").Value = dr("csalutatio").trim
            cmdTouchCustomerInsert.Parameters("@nhisage").Value = dr("nhisage")
            cmdTouchCustomerInsert.Parameters("@nherage").Value = dr("nherage")
            cmdTouchCustomerInsert.Parameters("@cpartner").Value = dr("cpartner").trim
            cmdTouchCustomerInsert.Parameters("@cpnumber").Value = dr("cpnumber").trim
            cmdTouchCustomerInsert.Parameters("@cinterests").Value = dr("cinterests").trim
            cmdTouchCustomerInsert.Parameters("@ccontactby").Value = dr("ccontactby").trim
            cmdTouchCustomerInsert.Parameters("@cudf1").Value = dr("cudf1").trim
            cmdTouchCustomerInsert.Parameters("@cudf2").Value = dr("cudf2").trim
            cmdTouchCustomerInsert.Parameters("@cudf3").Value = dr("cudf3").trim
            cmdTouchCustomerInsert.Parameters("@cudfms1").Value = dr("cudfms1").trim
            cmdTouchCustomerInsert.Parameters("@cphonecty").Value = dr("cphonecty").trim
            cmdTouchCustomerInsert.Parameters("@cphonearea").Value = dr("cphonearea").trim
            cmdTouchCustomerInsert.Parameters("@cphonecty2").Value = dr("cphonecty2").trim
            ' The insert branch also uses the row column cphoneare2 with the parameter
            ' @cphonearea2.
            cmdTouchCustomerInsert.Parameters("@cphonearea2").Value = dr("cphoneare2").trim
            cmdTouchCustomerInsert.Parameters("@cfaxcty").Value = dr("cfaxcty").trim
            cmdTouchCustomerInsert.Parameters("@cfaxarea").Value = dr("cfaxarea").trim
            cmdTouchCustomerInsert.Parameters("@cmobcty").Value = dr("cmobcty").trim
            cmdTouchCustomerInsert.Parameters("@cmobarea").Value = dr("cmobarea").trim
            cmdTouchCustomerInsert.Parameters("@cgender").Value = dr("cgender").trim
            cmdTouchCustomerInsert.Parameters("@cfinger").Value = dr("cfinger").trim
            cmdTouchCustomerInsert.Parameters("@dhisref").Value = dr("dhisref")
            cmdTouchCustomerInsert.Parameters("@dherref").Value = dr("dherref")
            cmdTouchCustomerInsert.Parameters("@dlastedit").Value = dr("dlastedit")
            ' The lexempt-to-@lexmpt mapping is repeated here for the insert command.
            cmdTouchCustomerInsert.Parameters("@lexmpt").Value = dr("lexempt")
            cmdTouchCustomerInsert.Parameters("@cudf4").Value = dr("cudf4").trim
            cmdTouchCustomerInsert.Parameters("@cudfms2").Value = dr("cudfms2").trim
            cmdTouchCustomerInsert.Parameters("@nmoneyheld").Value = dr("nmoneyheld")
            cmdTouchCustomerInsert.Parameters("@chisbdayd").Value = dr("chisbdayd")
            cmdTouchCustomerInsert.Parameters("@chisbdaym").Value = dr("chisbdaym")
            cmdTouchCustomerInsert.Parameters("@chisbdayy").Value = dr("chisbdayy")
            cmdTouchCustomerInsert.Parameters("@cherbdayd").Value = dr("cherbdayd")
            cmdTouchCustomerInsert.Parameters("@cherbdaym").Value = dr("cherbdaym")
            cmdTouchCustomerInsert.Parameters("@cherbdayy").Value = dr("cherbdayy")
            cmdTouchCustomerInsert.Parameters("@cweddayd").Value = dr("cweddayd")
            cmdTouchCustomerInsert.Parameters("@cweddaym").Value = dr("cweddaym")
            cmdTouchCustomerInsert.Parameters("@cweddayy").Value = dr("cweddayy")
            cmdTouchCustomerInsert.Parameters("@ltextmsg").Value = dr("ltextmsg")
            cmdTouchCustomerInsert.Parameters("@nagerange").Value = dr("nagerange")
            cmdTouchCustomerInsert.Parameters("@ngender").Value = dr("ngender")
            cmdTouchCustomerInsert.Parameters("@lemailmsg").Value = dr("lemailmsg")
            cmdTouchCustomerInsert.Parameters("@caddressid").Value = dr("caddressid")
            cmdTouchCustomerInsert.Parameters("@ncreditlmt").Value = dr("ncreditlmt")
            cmdTouchCustomerInsert.Parameters("@ccompany").Value = dr("ccompany").trim
            ' For a new record, the unique id that found no match at the lookup is stored as the
            ' record's key value.
            cmdTouchCustomerInsert.Parameters("@cuniqueid").Value = dr("cuniqueid")
            cmdTouchCustomerInsert.Parameters("@linscomp").Value = dr("linscomp")
            cmdTouchCustomerInsert.Parameters("@lnodelnote").Value = dr("lnodelnote")
            cmdTouchCustomerInsert.Parameters("@npaycount").Value = dr("npaycount")
            cmdTouchCustomerInsert.Parameters("@npayvalue").Value = dr("npayvalue")
            cmdTouchCustomerInsert.Parameters("@dlastpay").Value = dr("dlastpay")
            cmdTouchCustomerInsert.Parameters("@noverride").Value = dr("noverride")
            cmdTouchCustomerInsert.Parameters("@npaycred").Value = dr("npaycred")
            cmdTouchCustomerInsert.Parameters("@nminpay").Value = dr("nminpay")
            cmdTouchCustomerInsert.Parameters("@lvoucher").Value = dr("lvoucher")
            cmdTouchCustomerInsert.Parameters("@lemailstmt").Value = dr("lemailstmt")
            cmdTouchCustomerInsert.Parameters("@cdelpluid").Value = dr("cdelpluid")
            cmdTouchCustomerInsert.Parameters("@nstatus").Value = dr("nstatus")
            ' This is the final mapping before execution. Every parameter has been reassigned for
            ' this row, so values from the previous row bound to this shared command do not carry
            ' over.
            cmdTouchCustomerInsert.Parameters("@ndailychge").Value = dr("ndailychge")

            ' An insert failure returns False, exactly as an update failure does, so the caller
            ' cannot tell the two failure cases apart from the result alone.
            If Not Execute_Command(cmdTouchCustomerInsert, "Insert Touch Customer") Then Return False
        End If

        ' This point is reached only after the chosen insert or update command has run
        ' successfully.
        Return True
    End Function

#End Region

End Module
