Option Compare Text
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient

Partial Module SQL

    ''' <summary>
    ''' The last value handed out by Create_Foxpro_Guid, so that two calls in the same millisecond
    ''' still get different ids.
    ''' </summary>
    Private lastFoxproId As Long

#Region "Command helpers"

    ''' <summary>
    ''' Runs an insert or update. A failure is logged with the description and gives False.
    ''' </summary>
    Public Function Execute_Command(ByVal cmd As SqlCommand, ByVal description As String) As Boolean
        Try
            cmd.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            Log.Write_Log_File("Unable to " & description & " error=" & ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Runs a lookup and returns the first column of its first row, or Nothing when there is no
    ''' row or the lookup fails (logged).
    ''' </summary>
    Private Function Lookup_Command(ByVal cmd As SqlCommand) As Object
        Try
            Dim oResult As Object = cmd.ExecuteScalar()
            If IsDBNull(oResult) Then Return Nothing
            Return oResult
        Catch ex As Exception
            Log.Write_Log_File("Unable to find " & cmd.CommandText & " error=" & ex.Message)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' The Guid found by a key lookup, or Blank_Guid when nothing matches.
    ''' </summary>
    Public Function Find_Command(ByVal cmd As SqlCommand) As Guid
        Dim oResult As Object = Lookup_Command(cmd)
        If IsNothing(oResult) Then Return Blank_Guid
        Return New Guid(oResult.ToString)
    End Function

    ''' <summary>
    ''' The value found as text, or "" when nothing matches.
    ''' </summary>
    Public Function Identify_Item_Cmd(ByVal cmd As SqlCommand) As String
        Dim oResult As Object = Lookup_Command(cmd)
        If IsNothing(oResult) Then Return ""
        Return oResult.ToString
    End Function

    ''' <summary>
    ''' The number found, or iDefault when nothing matches.
    ''' </summary>
    Public Function Identify_Item_Int(ByVal cmd As SqlCommand, ByVal iDefault As Integer) As Integer
        Dim oResult As Object = Lookup_Command(cmd)
        If IsNothing(oResult) Then Return iDefault
        Return CInt(oResult)
    End Function

    ''' <summary>
    ''' Looks up a linked row by @Value. Nothing found gives Blank_Guid.
    ''' </summary>
    Public Function Identify_Item_Blank(ByVal cmd As SqlCommand, ByVal value As Object) As Guid
        cmd.Parameters("@Value").Value = value
        Return Find_Command(cmd)
    End Function

    ''' <summary>
    ''' Looks up a linked row by @Value. Nothing found gives Default_Guid.
    ''' </summary>
    Public Function Identify_Item_Default(ByVal cmd As SqlCommand, ByVal value As Object) As Guid
        cmd.Parameters("@Value").Value = value
        Dim iFound As Guid = Find_Command(cmd)
        If iFound = Blank_Guid Then Return Default_Guid
        Return iFound
    End Function

    ''' <summary>
    ''' A new id in the form of the Touch cuniqueid fields: "_" and nine base-36 characters taken
    ''' from the time in milliseconds, ten characters in all.
    ''' </summary>
    Public Function Create_Foxpro_Guid() As String
        Const strDigits As String = "0123456789ABCDEFGHIJKLMNOPQRSTUVWXYZ"
        Dim lValue As Long = Date.UtcNow.Ticks \ TimeSpan.TicksPerMillisecond
        If lValue <= lastFoxproId Then lValue = lastFoxproId + 1
        lastFoxproId = lValue
        Dim strId As String = ""
        For i As Integer = 1 To 9
            strId = strDigits.Chars(CInt(lValue Mod 36)) & strId
            lValue = lValue \ 36
        Next
        Return "_" & strId
    End Function

#End Region

#Region "Touch Customer Cards and Addresses"

    ''' <summary>
    ''' Upserts one customer card, matched on the card id together with its customer's id.
    ''' Returns False when the command fails.
    ''' </summary>
    Public Function Import_Touch_Customer_Card(ByVal dr As DataRow) As Boolean
        ' Fields are read under their parameters' names. A free table's field name holds at most
        ' ten characters, so the owning customer's id is in CUSTOMERCU.
        cmdTouchCustomerCardFind.Parameters("@CUNIQUEID").Value = dr("CUNIQUEID")
        cmdTouchCustomerCardFind.Parameters("@CUSTOMERCUNIQUEID").Value = dr("CUSTOMERCU")
        If Identify_Item_Cmd(cmdTouchCustomerCardFind) > "" Then
            ''UPDATE RECORD
            cmdTouchCustomerCardUpdate.Parameters("@CUNIQUEID").Value = dr("CUNIQUEID")
            cmdTouchCustomerCardUpdate.Parameters("@CUSTOMERCUNIQUEID").Value = dr("CUSTOMERCU")
            cmdTouchCustomerCardUpdate.Parameters("@CNUMBER").Value = dr("CNUMBER").trim
            cmdTouchCustomerCardUpdate.Parameters("@CNAME").Value = dr("CNAME").trim
            cmdTouchCustomerCardUpdate.Parameters("@CPHOTO").Value = dr("CPHOTO")
            If Not Execute_Command(cmdTouchCustomerCardUpdate, "Update Touch Customer Card") Then Return False
        Else
            ''INSERT RECORD
            cmdTouchCustomerCardInsert.Parameters("@CUNIQUEID").Value = dr("CUNIQUEID")
            cmdTouchCustomerCardInsert.Parameters("@CUSTOMERCUNIQUEID").Value = dr("CUSTOMERCU")
            cmdTouchCustomerCardInsert.Parameters("@CNUMBER").Value = dr("CNUMBER").trim
            cmdTouchCustomerCardInsert.Parameters("@CNAME").Value = dr("CNAME").trim
            cmdTouchCustomerCardInsert.Parameters("@CPHOTO").Value = dr("CPHOTO")
            If Not Execute_Command(cmdTouchCustomerCardInsert, "Insert Touch Customer Card") Then Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Upserts one customer address, matched on the address id together with its customer's id
    ''' (field CUSTOMERCU, as for cards). Returns False when the command fails.
    ''' </summary>
    Public Function Import_Touch_Customer_Address(ByVal dr As DataRow) As Boolean
        Dim cmdAddress As SqlCommand
        cmdTouchCustomerAddressFind.Parameters("@CUNIQUEID").Value = dr("CUNIQUEID")
        cmdTouchCustomerAddressFind.Parameters("@CUSTOMERCUNIQUEID").Value = dr("CUSTOMERCU")
        ' The insert and the update take the same parameters, so one list fills either.
        If Identify_Item_Cmd(cmdTouchCustomerAddressFind) > "" Then
            cmdAddress = cmdTouchCustomerAddressUpdate
        Else
            cmdAddress = cmdTouchCustomerAddressInsert
        End If
        cmdAddress.Parameters("@CUSTOMERCUNIQUEID").Value = dr("CUSTOMERCU")
        cmdAddress.Parameters("@CUNIQUEID").Value = dr("CUNIQUEID")
        For Each strField As String In New String() {"CADDRESS1", "CADDRESS2", "CADDRESS3", "CTOWN", "CCOUNTY", "CCOUNTRY", "CPOSTCODE", _
                                                     "CMOBILE", "CTEL", "CTEL2", "CFAX", "TEL", "TEL2", "FAX", "EMAIL", "CPHONEAREA", "CMOBAREA", _
                                                     "CPHONEARE2", "CFAXAREA", "CPHONECTY", "CPHONECTY2", "CMOBCTY", "CFAXCTY"}
            cmdAddress.Parameters("@" & strField).Value = dr(strField).trim
        Next
        Return Execute_Command(cmdAddress, IIf(cmdAddress Is cmdTouchCustomerAddressUpdate, "Update", "Insert") & " Touch Customer Address")
    End Function

#End Region

End Module
