' Imports question records, their answer choices, shifts and condiments from DataRows into SQL
' Server, one row per call, by updating a matching record or inserting a new one. Each import
' first runs a find command to get the stored key, then fills either the insert or the update
' command from the row's columns and runs it through Execute_Command, returning False as soon as
' that reports failure. All commands are module-level SqlCommand objects reused across calls, so
' parameter values carry over from row to row and calls must not overlap. Option Compare Text
' makes the string tests against "" compare as text.
Option Compare Text

Imports System.Data.SqlClient

Partial Module SQL
    ''' <summary>
    ''' Commands for question rows. The two find commands locate an existing key, one by Cuniqueid
    ''' and one by Number for rows without an identifier, and the insert and update commands write
    ''' the row. Each must hold a command with the parameter names used below before an import runs,
    ''' since none is checked for Nothing.
    ''' </summary>
    Private cmdTouchQuestionInsert As SqlCommand
    Private cmdTouchQuestionUpdate As SqlCommand
    Private cmdTouchQuestionFind As SqlCommand
    Private cmdTouchQuestionFind85 As SqlCommand

    ''' <summary>
    ''' Commands for choice rows, which are matched on the pair CQUESTID and CUNIQUEID rather than
    ''' on a generated key.
    ''' </summary>
    Private cmdTouchQuestionChoiceInsert As SqlCommand
    Private cmdTouchQuestionChoiceUpdate As SqlCommand
    Private cmdTouchQuestionChoiceFind As SqlCommand

    ''' <summary>
    ''' Sentinel that find results are compared with; a key equal to it means no stored record
    ''' matched, and the insert branch is taken.
    ''' </summary>
    Public Blank_Guid As Guid

#Region "Question Import"
    ''' <summary>
    ''' Upserts one question row and returns True once the insert or update succeeds. Example: a row
    ''' whose Cuniqueid is "   " trims to "", so the lookup uses Number; if that finds nothing, the
    ''' row gets a fresh QuestionIdx and the newly generated Cuniqueid is written by the insert.
    ''' </summary>
    Public Function Import_Touch_Question(ByVal dr As DataRow) As Boolean
        Dim iindex As Guid
        ' Cuniqueid is read late-bound and trimmed, so the column must hold a string. A blank or
        ' whitespace-only value means the row has no identifier yet.
        If dr("Cuniqueid").trim() = "" Then
            cmdTouchQuestionFind85.Parameters("@Number").Value = dr("Number")
            iindex = Find_Command(cmdTouchQuestionFind85)
            ' The generated identifier is written back into the caller's DataRow, so the row is
            ' changed even if the later command fails. Only the insert sends it to the database.
            dr("Cuniqueid") = Create_Foxpro_Guid()
        Else
            ' With an identifier present, the lookup uses it alone, and Number plays no part in
            ' finding the record.
            cmdTouchQuestionFind.Parameters("@Cuniqueid").Value = dr("Cuniqueid")
            iindex = Find_Command(cmdTouchQuestionFind)
        End If
        ' Only the key from the find decides the branch, so a row with a blank Cuniqueid can still
        ' update a record that matched on Number.
        If iindex = Blank_Guid Then
            ' The key for a new record is made here and passed as @QuestionIdx; the sentinel value
            ' from the find is discarded.
            iindex = Guid.NewGuid()
            cmdTouchQuestionInsert.Parameters("@QuestionIdx").Value = iindex
            cmdTouchQuestionInsert.Parameters("@Number").Value = dr("Number")
            ' Only title and question are trimmed. The other columns go to the parameters as
            ' stored.
            cmdTouchQuestionInsert.Parameters("@Title").Value = dr("title").trim()
            cmdTouchQuestionInsert.Parameters("@Question").Value = dr("question").trim()
            cmdTouchQuestionInsert.Parameters("@Freetext").Value = dr("freetext")
            cmdTouchQuestionInsert.Parameters("@Type").Value = dr("type")
            cmdTouchQuestionInsert.Parameters("@Min").Value = dr("min")
            cmdTouchQuestionInsert.Parameters("@Max").Value = dr("max")
            cmdTouchQuestionInsert.Parameters("@unique").Value = dr("unique")
            cmdTouchQuestionInsert.Parameters("@Ldonotprnt").Value = dr("Ldonotprnt")
            cmdTouchQuestionInsert.Parameters("@Lsurvey").Value = dr("Lsurvey")
            cmdTouchQuestionInsert.Parameters("@Cuniqueid").Value = dr("Cuniqueid")
            cmdTouchQuestionInsert.Parameters("@nminage").Value = dr("nminage")
            ' Execute_Command gets a label naming the step. A False result stops here and is
            ' passed to the caller.
            If Not Execute_Command(cmdTouchQuestionInsert, "Insert Touch Question") Then Return False
        Else
            ' The update fills the same fields as the insert except Cuniqueid, and identifies the
            ' record through the key the find returned.
            cmdTouchQuestionUpdate.Parameters("@Number").Value = dr("Number")
            cmdTouchQuestionUpdate.Parameters("@Title").Value = dr("title").trim()
            cmdTouchQuestionUpdate.Parameters("@Question").Value = dr("question").trim()
            cmdTouchQuestionUpdate.Parameters("@Freetext").Value = dr("freetext")
            cmdTouchQuestionUpdate.Parameters("@Type").Value = dr("type")
            cmdTouchQuestionUpdate.Parameters("@Min").Value = dr("min")
            cmdTouchQuestionUpdate.Parameters("@Max").Value = dr("max")
            cmdTouchQuestionUpdate.Parameters("@unique").Value = dr("unique")
            cmdTouchQuestionUpdate.Parameters("@Ldonotprnt").Value = dr("Ldonotprnt")
            cmdTouchQuestionUpdate.Parameters("@Lsurvey").Value = dr("Lsurvey")
            cmdTouchQuestionUpdate.Parameters("@nminage").Value = dr("nminage")
            cmdTouchQuestionUpdate.Parameters("@QuestionIdx").Value = iindex
            If Not Execute_Command(cmdTouchQuestionUpdate, "Update Touch Question") Then Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Upserts one answer choice keyed by its question id and its own id. The choice text CCHOICE
    ''' is trimmed on both paths.
    ''' </summary>
    Public Function Import_Touch_Question_Choice(ByVal dr As DataRow) As Boolean
        ' Both parameters are set before each find because the shared command still holds the
        ' previous row's values.
        cmdTouchQuestionChoiceFind.Parameters("@CQUESTID").Value = dr("CQUESTID")
        cmdTouchQuestionChoiceFind.Parameters("@CUNIQUEID").Value = dr("CUNIQUEID")
        ' Any non-empty result counts as found; no row gives "" and takes the insert branch.
        If (Identify_Item_Cmd(cmdTouchQuestionChoiceFind)) > "" Then
            ' Both key columns are sent again, so the update receives the same pair the find
            ' matched on.
            cmdTouchQuestionChoiceUpdate.Parameters("@CQUESTID").Value = dr("CQUESTID")
            cmdTouchQuestionChoiceUpdate.Parameters("@CUNIQUEID").Value = dr("CUNIQUEID")
            cmdTouchQuestionChoiceUpdate.Parameters("@CCHOICE").Value = dr("CCHOICE").trim()
            If Not Execute_Command(cmdTouchQuestionChoiceUpdate, "Update Touch Question Choice") Then Return False
        Else
            cmdTouchQuestionChoiceInsert.Parameters("@CCHOICE").Value = dr("CCHOICE").trim()
            cmdTouchQuestionChoiceInsert.Parameters("@CUNIQUEID").Value = dr("CUNIQUEID")
            cmdTouchQuestionChoiceInsert.Parameters("@CQUESTID").Value = dr("CQUESTID")
            If Not Execute_Command(cmdTouchQuestionChoiceInsert, "Insert Touch_Queistin Choice") Then Return False
        End If
        Return True
    End Function
#End Region
#Region "Shift Import"
    ''' <summary>
    ''' Upserts one shift row with the same lookup order as Import_Touch_Question: Cuniqueid when
    ''' present, otherwise Number, with a new Cuniqueid written into the row. Only the title is
    ''' trimmed; dates, times, the seven day columns, Lonstop and mplu are passed unchanged.
    ''' </summary>
    Public Function Import_Touch_Shift(ByVal dr As DataRow) As Boolean
        Dim iindex As Guid
        If dr("Cuniqueid").trim() = "" Then
            cmdTouchShiftFind85.Parameters("@Number").Value = dr("Number")
            iindex = Find_Command(cmdTouchShiftFind85)
            ' As with questions, the DataRow is changed before any command runs, and only the
            ' insert below stores this value.
            dr("Cuniqueid") = Create_Foxpro_Guid()
        Else
            cmdTouchShiftFind.Parameters("@Cuniqueid").Value = dr("Cuniqueid")
            iindex = Find_Command(cmdTouchShiftFind)
        End If
        If iindex = Blank_Guid Then
            iindex = Guid.NewGuid()
            cmdTouchShiftInsert.Parameters("@ShiftIdx").Value = iindex
            cmdTouchShiftInsert.Parameters("@Number").Value = dr("Number")
            cmdTouchShiftInsert.Parameters("@Title").Value = dr("title").trim()
            cmdTouchShiftInsert.Parameters("@plevel").Value = dr("plevel")
            cmdTouchShiftInsert.Parameters("@startdate").Value = dr("startdate")
            cmdTouchShiftInsert.Parameters("@enddate").Value = dr("enddate")
            cmdTouchShiftInsert.Parameters("@starttime").Value = dr("starttime")
            cmdTouchShiftInsert.Parameters("@endtime").Value = dr("endtime")

            cmdTouchShiftInsert.Parameters("@sunday").Value = dr("sunday")
            cmdTouchShiftInsert.Parameters("@monday").Value = dr("monday")
            cmdTouchShiftInsert.Parameters("@tuesday").Value = dr("tuesday")
            cmdTouchShiftInsert.Parameters("@wednesday").Value = dr("wednesday")
            cmdTouchShiftInsert.Parameters("@thursday").Value = dr("thursday")
            cmdTouchShiftInsert.Parameters("@friday").Value = dr("friday")
            cmdTouchShiftInsert.Parameters("@saturday").Value = dr("saturday")


            ' The source column Lonstop feeds the parameter @lonstop; under the text comparison of
            ' parameter names these differ only in case.
            cmdTouchShiftInsert.Parameters("@lonstop").Value = dr("Lonstop")
            cmdTouchShiftInsert.Parameters("@Cuniqueid").Value = dr("Cuniqueid")
            cmdTouchShiftInsert.Parameters("@mplu").Value = dr("mplu")
            If Not Execute_Command(cmdTouchShiftInsert, "Insert Touch Shift") Then Return False
        Else
            cmdTouchShiftUpdate.Parameters("@Number").Value = dr("Number")
            cmdTouchShiftUpdate.Parameters("@Title").Value = dr("title").trim()
            cmdTouchShiftUpdate.Parameters("@plevel").Value = dr("plevel")
            cmdTouchShiftUpdate.Parameters("@startdate").Value = dr("startdate")
            cmdTouchShiftUpdate.Parameters("@enddate").Value = dr("enddate")
            cmdTouchShiftUpdate.Parameters("@starttime").Value = dr("starttime")
            cmdTouchShiftUpdate.Parameters("@endtime").Value = dr("endtime")

            cmdTouchShiftUpdate.Parameters("@sunday").Value = dr("sunday")
            cmdTouchShiftUpdate.Parameters("@monday").Value = dr("monday")
            cmdTouchShiftUpdate.Parameters("@tuesday").Value = dr("tuesday")
            cmdTouchShiftUpdate.Parameters("@wednesday").Value = dr("wednesday")
            cmdTouchShiftUpdate.Parameters("@thursday").Value = dr("thursday")
            cmdTouchShiftUpdate.Parameters("@friday").Value = dr("friday")
            cmdTouchShiftUpdate.Parameters("@saturday").Value = dr("saturday")

            cmdTouchShiftUpdate.Parameters("@lonstop").Value = dr("Lonstop")
            cmdTouchShiftUpdate.Parameters("@mplu").Value = dr("mplu")
            ' The key from the find is set last and names the shift record to change. On this path
            ' the DataRow's Cuniqueid is not sent.
            cmdTouchShiftUpdate.Parameters("@ShiftIdx").Value = iindex
            If Not Execute_Command(cmdTouchShiftUpdate, "Update Touch Shift") Then Return False
        End If
        Return True
    End Function
#End Region
#Region "Touch Condiment Import"
    ''' <summary>
    ''' Upserts one condiment row matched only by Number, with no Cuniqueid step, so a second row
    ''' with the same Number updates the record the first inserted. The title and all sixteen option
    ''' texts are trimmed, and compulsory is passed unchanged.
    ''' </summary>
    Public Function Import_Touch_Condiment(ByVal dr As DataRow) As Boolean
        Dim iindex As Guid
        cmdTouchCondimentFind.Parameters("@Number").Value = dr("Number")
        iindex = Find_Command(cmdTouchCondimentFind)
        ' No match by Number gives a new CondimentIdx, which becomes the record's key for later
        ' finds of this Number.
        If iindex = Blank_Guid Then
            iindex = Guid.NewGuid()
            cmdTouchCondimentInsert.Parameters("@CondimentIdx").Value = iindex
            cmdTouchCondimentInsert.Parameters("@Number").Value = dr("Number")
            cmdTouchCondimentInsert.Parameters("@Title").Value = dr("title").trim()
            cmdTouchCondimentInsert.Parameters("@option1").Value = dr("option1").trim()
            cmdTouchCondimentInsert.Parameters("@option2").Value = dr("option2").trim()
            cmdTouchCondimentInsert.Parameters("@option3").Value = dr("option3").trim()
            cmdTouchCondimentInsert.Parameters("@option4").Value = dr("option4").trim()
            cmdTouchCondimentInsert.Parameters("@option5").Value = dr("option5").trim()
            cmdTouchCondimentInsert.Parameters("@option6").Value = dr("option6").trim()
            cmdTouchCondimentInsert.Parameters("@option7").Value = dr("option7").trim()
            cmdTouchCondimentInsert.Parameters("@option8").Value = dr("option8").trim()
            cmdTouchCondimentInsert.Parameters("@option9").Value = dr("option9").trim()
            cmdTouchCondimentInsert.Parameters("@option10").Value = dr("option10").trim()
            cmdTouchCondimentInsert.Parameters("@option11").Value = dr("option11").trim()
            cmdTouchCondimentInsert.Parameters("@option12").Value = dr("option12").trim()
            cmdTouchCondimentInsert.Parameters("@option13").Value = dr("option13").trim()
            cmdTouchCondimentInsert.Parameters("@option14").Value = dr("option14").trim()
            cmdTouchCondimentInsert.Parameters("@option15").Value = dr("option15").trim()
            cmdTouchCondimentInsert.Parameters("@option16").Value = dr("option16").trim()
            cmdTouchCondimentInsert.Parameters("@compulsory").Value = dr("compulsory")
            If Not Execute_Command(cmdTouchCondimentInsert, "Insert Touch Condiment") Then Return False
        Else
            ' The update sets no @Number; the record keeps the Number it was matched by.
            cmdTouchCondimentUpdate.Parameters("@Title").Value = dr("title").trim()
            cmdTouchCondimentUpdate.Parameters("@option1").Value = dr("option1").trim()
            cmdTouchCondimentUpdate.Parameters("@option2").Value = dr("option2").trim()
            cmdTouchCondimentUpdate.Parameters("@option3").Value = dr("option3").trim()
            cmdTouchCondimentUpdate.Parameters("@option4").Value = dr("option4").trim()
            cmdTouchCondimentUpdate.Parameters("@option5").Value = dr("option5").trim()
            cmdTouchCondimentUpdate.Parameters("@option6").Value = dr("option6").trim()
            cmdTouchCondimentUpdate.Parameters("@option7").Value = dr("option7").trim()
            cmdTouchCondimentUpdate.Parameters("@option8").Value = dr("option8").trim()
            cmdTouchCondimentUpdate.Parameters("@option9").Value = dr("option9").trim()
            cmdTouchCondimentUpdate.Parameters("@option10").Value = dr("option10").trim()
            cmdTouchCondimentUpdate.Parameters("@option11").Value = dr("option11").trim()
            cmdTouchCondimentUpdate.Parameters("@option12").Value = dr("option12").trim()
            cmdTouchCondimentUpdate.Parameters("@option13").Value = dr("option13").trim()
            cmdTouchCondimentUpdate.Parameters("@option14").Value = dr("option14").trim()
            cmdTouchCondimentUpdate.Parameters("@option15").Value = dr("option15").trim()
            cmdTouchCondimentUpdate.Parameters("@option16").Value = dr("option16").trim()
            cmdTouchCondimentUpdate.Parameters("@compulsory").Value = dr("compulsory")
            cmdTouchCondimentUpdate.Parameters("@CondimentIdx").Value = iindex
            If Not Execute_Command(cmdTouchCondimentUpdate, "Update Touch Condiment") Then Return False
        End If
        ' Reached only after the single insert or update has succeeded.
        Return True
    End Function
#End Region
End Module
