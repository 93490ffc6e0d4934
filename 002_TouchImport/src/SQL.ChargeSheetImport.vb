' Copies charge sheet records from a till's exported data rows into SQL Server, one row per call,
' and tags each record with the till's Guid. Each of the three import functions takes the same
' path. It fills a shared find command with the row's key and runs it through Identify_Item_Cmd,
' then fills and executes either the insert or the update command for that table through
' Execute_Command. An empty find result means no matching record exists yet, so importing the same
' row again updates it instead of adding a duplicate. The command objects are module-level state
' used by every call, so calls must not overlap, and each call sets every parameter it uses before
' executing.
Option Compare Text
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports System.Data.SqlDbType

Partial Module SQL

    ''' <summary>
    ''' Upserts one charge sheet header, keyed by TillIdx plus the row's NCHARGENO. It returns False
    ''' as soon as the insert or update reports failure and True otherwise; the outcome of the find
    ''' itself is not checked. The DataRow must contain every column named below, because each one
    ''' is read by name.
    ''' </summary>
    Public Function Import_Touch_ChargeSheets(ByVal TillIdx As Guid, ByVal dr As DataRow) As Boolean

        ' Only the key values go into the find command; its result alone decides between the
        ' insert and the update.
        cmdTouchChargeSheetFind.Parameters("@TillIdx").Value = TillIdx
        cmdTouchChargeSheetFind.Parameters("@NCHARGENO").Value = dr("NCHARGENO")
        ' No string sorts below an empty string, so <= "" holds only for an empty result, and that
        ' result selects the insert branch.
        If Identify_Item_Cmd(cmdTouchChargeSheetFind) <= "" Then
            ' Insert branch, worked through: for TillIdx G and NCHARGENO 5 the find returned
            ' nothing, so a new record is created for (G, 5). Importing the same row a second time
            ' then takes the Else branch.
            cmdTouchChargeSheetInsert.Parameters("@TILLIDX").Value = TillIdx
            cmdTouchChargeSheetInsert.Parameters("@NCHARGENO").Value = dr("NCHARGENO")
            ' Trim is called late-bound on the Object read from the row, which Option Strict Off
            ' allows. The trimmed columns (TITLE, COMMENT1-3, PROMPT1-9) must therefore hold
            ' strings, while every other column passes through exactly as read.
            cmdTouchChargeSheetInsert.Parameters("@TITLE").Value = dr("TITLE").trim
            cmdTouchChargeSheetInsert.Parameters("@COUNT").Value = dr("COUNT")
            cmdTouchChargeSheetInsert.Parameters("@REFLINES").Value = dr("REFLINES")
            cmdTouchChargeSheetInsert.Parameters("@FINALREC").Value = dr("FINALREC")
            cmdTouchChargeSheetInsert.Parameters("@RECONENTRY").Value = dr("RECONENTRY")
            cmdTouchChargeSheetInsert.Parameters("@SIGNATURE").Value = dr("SIGNATURE")
            cmdTouchChargeSheetInsert.Parameters("@ENDOFDAY").Value = dr("ENDOFDAY")
            cmdTouchChargeSheetInsert.Parameters("@COVERS").Value = dr("COVERS")
            cmdTouchChargeSheetInsert.Parameters("@AUTODEL").Value = dr("AUTODEL")
            cmdTouchChargeSheetInsert.Parameters("@COMMENT1").Value = dr("COMMENT1").trim
            cmdTouchChargeSheetInsert.Parameters("@COMMENT2").Value = dr("COMMENT2").trim
            cmdTouchChargeSheetInsert.Parameters("@COMMENT3").Value = dr("COMMENT3").trim
            cmdTouchChargeSheetInsert.Parameters("@BOOKING").Value = dr("BOOKING")
            cmdTouchChargeSheetInsert.Parameters("@HOURSDAY").Value = dr("HOURSDAY")
            cmdTouchChargeSheetInsert.Parameters("@BLOCKS").Value = dr("BLOCKS")
            cmdTouchChargeSheetInsert.Parameters("@STARTTIME").Value = dr("STARTTIME")
            cmdTouchChargeSheetInsert.Parameters("@ENDTIME").Value = dr("ENDTIME")
            cmdTouchChargeSheetInsert.Parameters("@A4RECEIPT").Value = dr("A4RECEIPT")
            cmdTouchChargeSheetInsert.Parameters("@DURATION").Value = dr("DURATION")
            cmdTouchChargeSheetInsert.Parameters("@DEFGRID").Value = dr("DEFGRID")
            cmdTouchChargeSheetInsert.Parameters("@PROMPT1").Value = dr("PROMPT1").trim
            cmdTouchChargeSheetInsert.Parameters("@PROMPT2").Value = dr("PROMPT2").trim
            cmdTouchChargeSheetInsert.Parameters("@PROMPT3").Value = dr("PROMPT3").trim
            cmdTouchChargeSheetInsert.Parameters("@PROMPT4").Value = dr("PROMPT4").trim
            cmdTouchChargeSheetInsert.Parameters("@PROMPT5").Value = dr("PROMPT5").trim
            cmdTouchChargeSheetInsert.Parameters("@PROMPT6").Value = dr("PROMPT6").trim
            cmdTouchChargeSheetInsert.Parameters("@PROMPT7").Value = dr("PROMPT7").trim
            cmdTouchChargeSheetInsert.Parameters("@PROMPT8").Value = dr("PROMPT8").trim
            cmdTouchChargeSheetInsert.Parameters("@PROMPT9").Value = dr("PROMPT9").trim
            cmdTouchChargeSheetInsert.Parameters("@CUSTDATA").Value = dr("CUSTDATA")
            cmdTouchChargeSheetInsert.Parameters("@DEPOSIT").Value = dr("DEPOSIT")
            cmdTouchChargeSheetInsert.Parameters("@BOOK_RECE").Value = dr("BOOK_RECE")
            cmdTouchChargeSheetInsert.Parameters("@COMPREFS").Value = dr("COMPREFS")
            cmdTouchChargeSheetInsert.Parameters("@A4CONFIRM").Value = dr("A4CONFIRM")
            cmdTouchChargeSheetInsert.Parameters("@LCOMPCHG").Value = dr("LCOMPCHG")
            cmdTouchChargeSheetInsert.Parameters("@CPLU").Value = dr("CPLU")
            cmdTouchChargeSheetInsert.Parameters("@LDAILYCHG").Value = dr("LDAILYCHG")
            cmdTouchChargeSheetInsert.Parameters("@CDAILYPLU").Value = dr("CDAILYPLU")
            cmdTouchChargeSheetInsert.Parameters("@LCOMPCUST").Value = dr("LCOMPCUST")
            cmdTouchChargeSheetInsert.Parameters("@LUSESEATS").Value = dr("LUSESEATS")
            cmdTouchChargeSheetInsert.Parameters("@NMAXSEATS").Value = dr("NMAXSEATS")
            cmdTouchChargeSheetInsert.Parameters("@LDRYCLEAN").Value = dr("LDRYCLEAN")
            cmdTouchChargeSheetInsert.Parameters("@LWAVESOFT").Value = dr("LWAVESOFT")
            ' A failed insert ends the function with False; the text argument names the operation
            ' for Execute_Command.
            If Execute_Command(cmdTouchChargeSheetInsert, "Insert Touch Charge Sheets") = False Then Return False
        Else
            ' Update branch: it uses the same data columns as the insert, in the same order and
            ' with the same trimming. A column added to one branch must also be added to the
            ' other, or the two paths will store different data.
            cmdTouchChargeSheetUpdate.Parameters("@TITLE").Value = dr("TITLE").trim
            cmdTouchChargeSheetUpdate.Parameters("@COUNT").Value = dr("COUNT")
            cmdTouchChargeSheetUpdate.Parameters("@REFLINES").Value = dr("REFLINES")
            cmdTouchChargeSheetUpdate.Parameters("@FINALREC").Value = dr("FINALREC")
            cmdTouchChargeSheetUpdate.Parameters("@RECONENTRY").Value = dr("RECONENTRY")
            cmdTouchChargeSheetUpdate.Parameters("@SIGNATURE").Value = dr("SIGNATURE")
            cmdTouchChargeSheetUpdate.Parameters("@ENDOFDAY").Value = dr("ENDOFDAY")
            cmdTouchChargeSheetUpdate.Parameters("@COVERS").Value = dr("COVERS")
            cmdTouchChargeSheetUpdate.Parameters("@AUTODEL").Value = dr("AUTODEL")
            cmdTouchChargeSheetUpdate.Parameters("@COMMENT1").Value = dr("COMMENT1").trim
            cmdTouchChargeSheetUpdate.Parameters("@COMMENT2").Value = dr("COMMENT2").trim
            cmdTouchChargeSheetUpdate.Parameters("@COMMENT3").Value = dr("COMMENT3").trim
            cmdTouchChargeSheetUpdate.Parameters("@BOOKING").Value = dr("BOOKING")
            cmdTouchChargeSheetUpdate.Parameters("@HOURSDAY").Value = dr("HOURSDAY")
            cmdTouchChargeSheetUpdate.Parameters("@BLOCKS").Value = dr("BLOCKS")
            cmdTouchChargeSheetUpdate.Parameters("@STARTTIME").Value = dr("STARTTIME")
            cmdTouchChargeSheetUpdate.Parameters("@ENDTIME").Value = dr("ENDTIME")
            cmdTouchChargeSheetUpdate.Parameters("@A4RECEIPT").Value = dr("A4RECEIPT")
            cmdTouchChargeSheetUpdate.Parameters("@DURATION").Value = dr("DURATION")
            cmdTouchChargeSheetUpdate.Parameters("@DEFGRID").Value = dr("DEFGRID")
            cmdTouchChargeSheetUpdate.Parameters("@PROMPT1").Value = dr("PROMPT1").trim
            cmdTouchChargeSheetUpdate.Parameters("@PROMPT2").Value = dr("PROMPT2").trim
            cmdTouchChargeSheetUpdate.Parameters("@PROMPT3").Value = dr("PROMPT3").trim
            cmdTouchChargeSheetUpdate.Parameters("@PROMPT4").Value = dr("PROMPT4").trim
            cmdTouchChargeSheetUpdate.Parameters("@PROMPT5").Value = dr("PROMPT5").trim
            cmdTouchChargeSheetUpdate.Parameters("@PROMPT6").Value = dr("PROMPT6").trim
            cmdTouchChargeSheetUpdate.Parameters("@PROMPT7").Value = dr("PROMPT7").trim
            cmdTouchChargeSheetUpdate.Parameters("@PROMPT8").Value = dr("PROMPT8").trim
            cmdTouchChargeSheetUpdate.Parameters("@PROMPT9").Value = dr("PROMPT9").trim
            cmdTouchChargeSheetUpdate.Parameters("@CUSTDATA").Value = dr("CUSTDATA")
            cmdTouchChargeSheetUpdate.Parameters("@DEPOSIT").Value = dr("DEPOSIT")
            cmdTouchChargeSheetUpdate.Parameters("@BOOK_RECE").Value = dr("BOOK_RECE")
            cmdTouchChargeSheetUpdate.Parameters("@COMPREFS").Value = dr("COMPREFS")
            cmdTouchChargeSheetUpdate.Parameters("@A4CONFIRM").Value = dr("A4CONFIRM")
            cmdTouchChargeSheetUpdate.Parameters("@LCOMPCHG").Value = dr("LCOMPCHG")
            cmdTouchChargeSheetUpdate.Parameters("@CPLU").Value = dr("CPLU")
            cmdTouchChargeSheetUpdate.Parameters("@LDAILYCHG").Value = dr("LDAILYCHG")
            cmdTouchChargeSheetUpdate.Parameters("@CDAILYPLU").Value = dr("CDAILYPLU")
            cmdTouchChargeSheetUpdate.Parameters("@LCOMPCUST").Value = dr("LCOMPCUST")
            cmdTouchChargeSheetUpdate.Parameters("@LUSESEATS").Value = dr("LUSESEATS")
            cmdTouchChargeSheetUpdate.Parameters("@NMAXSEATS").Value = dr("NMAXSEATS")
            cmdTouchChargeSheetUpdate.Parameters("@LDRYCLEAN").Value = dr("LDRYCLEAN")
            cmdTouchChargeSheetUpdate.Parameters("@LWAVESOFT").Value = dr("LWAVESOFT")

            ' The key parameters are set after the data fields, and SqlClient matches parameters
            ' by name, so their position has no effect. They must still be set, because the shared
            ' command would otherwise keep the key from the previous call and update that sheet
            ' instead.
            cmdTouchChargeSheetUpdate.Parameters("@TILLIDX").Value = TillIdx
            cmdTouchChargeSheetUpdate.Parameters("@NCHARGENO").Value = dr("NCHARGENO")
            If Execute_Command(cmdTouchChargeSheetUpdate, "Update Touch Charge Sheets") = False Then Return False
        End If

        ' Reached only when the chosen insert or update did not report failure.
        Return True

    End Function

    ''' <summary>
    ''' Upserts one charge sheet title, keyed by TillIdx, NCHARGE and NSHEET together, so one charge
    ''' number can have several title records. For example, (G, 5, 1) and (G, 5, 2) are separate
    ''' records.
    ''' </summary>
    Public Function Import_Touch_ChargeSheetTitle(ByVal TillIdx As Guid, ByVal dr As DataRow) As Boolean

        cmdTouchChargeSheetTitleFind.Parameters("@TillIdx").Value = TillIdx
        cmdTouchChargeSheetTitleFind.Parameters("@NCHARGE").Value = dr("NCHARGE")
        cmdTouchChargeSheetTitleFind.Parameters("@NSHEET").Value = dr("NSHEET")
        ' Same empty-result test as the header import: nothing found for this three-part key means
        ' insert.
        If Identify_Item_Cmd(cmdTouchChargeSheetTitleFind) <= "" Then
            cmdTouchChargeSheetTitleInsert.Parameters("@TILLIDX").Value = TillIdx
            cmdTouchChargeSheetTitleInsert.Parameters("@NCHARGE").Value = dr("NCHARGE")
            cmdTouchChargeSheetTitleInsert.Parameters("@NSHEET").Value = dr("NSHEET")
            ' Only CTITLE is trimmed; CTSUFFIX and CUNIQUEID are stored exactly as read.
            cmdTouchChargeSheetTitleInsert.Parameters("@CTITLE").Value = dr("CTITLE").trim
            cmdTouchChargeSheetTitleInsert.Parameters("@IDURATION").Value = dr("IDURATION")
            cmdTouchChargeSheetTitleInsert.Parameters("@CTSUFFIX").Value = dr("CTSUFFIX")
            cmdTouchChargeSheetTitleInsert.Parameters("@CUNIQUEID").Value = dr("CUNIQUEID")
            If Execute_Command(cmdTouchChargeSheetTitleInsert, "Insert Touch Charge Sheet Title") = False Then Return False
        Else
            ' Here the key values are set first and together with the data; the result is the
            ' same, since parameters are bound by name.
            cmdTouchChargeSheetTitleUpdate.Parameters("@TILLIDX").Value = TillIdx
            cmdTouchChargeSheetTitleUpdate.Parameters("@NCHARGE").Value = dr("NCHARGE")
            cmdTouchChargeSheetTitleUpdate.Parameters("@NSHEET").Value = dr("NSHEET")
            cmdTouchChargeSheetTitleUpdate.Parameters("@CTITLE").Value = dr("CTITLE").trim
            cmdTouchChargeSheetTitleUpdate.Parameters("@IDURATION").Value = dr("IDURATION")
            cmdTouchChargeSheetTitleUpdate.Parameters("@CTSUFFIX").Value = dr("CTSUFFIX")
            cmdTouchChargeSheetTitleUpdate.Parameters("@CUNIQUEID").Value = dr("CUNIQUEID")
            ' A failed update returns False. Nothing written by earlier calls is touched, so rows
            ' already imported stay in place.
            If Execute_Command(cmdTouchChargeSheetTitleUpdate, "Update Touch Charge Sheet Title") = False Then Return False
        End If

        Return True

    End Function

    Public Function Import_Touch_ChargeSheetWavesoft(ByVal TillIdx As Guid, ByVal dr As DataRow) As Boolean

        cmdTouchChargeSheetWavesoftFind.Parameters("@TillIdx").Value = TillIdx
        cmdTouchChargeSheetWavesoftFind.Parameters("@NCHARGENO").Value = dr("NCHARGE")
        ' CUNIQUEID is matched exactly as read, without trimming, so any padding in the source
        ' value is part of the key. Trimming it in the insert or update alone would stop later
        ' finds from matching the stored record.
        cmdTouchChargeSheetWavesoftFind.Parameters("@CUNIQUEID").Value = dr("CUNIQUEID")
        If Identify_Item_Cmd(cmdTouchChargeSheetWavesoftFind) <= "" Then
            cmdTouchChargeSheetWavesoftInsert.Parameters("@TILLIDX").Value = TillIdx
            cmdTouchChargeSheetWavesoftInsert.Parameters("@NCHARGENO").Value = dr("NCHARGE")
            cmdTouchChargeSheetWavesoftInsert.Parameters("@CUNIQUEID").Value = dr("CUNIQUEID")
            cmdTouchChargeSheetWavesoftInsert.Parameters("@NFROM").Value = dr("NFROM")
            cmdTouchChargeSheetWavesoftInsert.Parameters("@NTO").Value = dr("NTO")
            cmdTouchChargeSheetWavesoftInsert.Parameters("@NREMOTE").Value = dr("NREMOTE")
            ' The text argument reads Remote rather than Wavesoft; it only labels the operation,
            ' and a failure still returns False.
            If Execute_Command(cmdTouchChargeSheetWavesoftInsert, "Insert Touch Charge Sheet Remote") = False Then Return False
        Else
            cmdTouchChargeSheetWavesoftUpdate.Parameters("@TILLIDX").Value = TillIdx
            cmdTouchChargeSheetWavesoftUpdate.Parameters("@NCHARGENO").Value = dr("NCHARGE")
            cmdTouchChargeSheetWavesoftUpdate.Parameters("@CUNIQUEID").Value = dr("CUNIQUEID")
            cmdTouchChargeSheetWavesoftUpdate.Parameters("@NFROM").Value = dr("NFROM")
            cmdTouchChargeSheetWavesoftUpdate.Parameters("@NTO").Value = dr("NTO")
            cmdTouchChargeSheetWavesoftUpdate.Parameters("@NREMOTE").Value = dr("NREMOTE")
            If Execute_Command(cmdTouchChargeSheetWavesoftUpdate, "Update Touch Charge Sheet Remote") = False Then Return False
        End If

        ' Reached only when the insert or update for this record did not report failure.
        Return True

    End Function


End Module
