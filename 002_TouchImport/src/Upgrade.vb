Imports System.IO

Module Upgrade

    ''' <summary>
    ''' The name this program goes by on the upgrade service: the one its web reference and settings
    ''' folder were made under (BeltarixPosImport_UpgradeService_BeltarixUpgrade, ObriMex\BeltarixPosImport).
    ''' The service offers updates whose priority is at most the one asked.
    ''' </summary>
    Private Const UpgradeApplication As String = "BeltarixPosImport"
    Private Const UpgradePriority As Integer = 1

    ''' <summary>
    ''' The update file Update_Waiting found; Apply_Update fetches it.
    ''' </summary>
    Private sUpdateFile As String = ""

    ''' <summary>
    ''' True when the service offers a version newer than the running one. UpgradeCheck answers
    ''' "Version|FileName", or "" when it has none.
    ''' </summary>
    Public Function Update_Waiting() As Boolean
        Dim sAnswer() As String
        sUpdateFile = ""
        Try
            Dim svcUpgrade As New UpgradeService.BeltarixUpgradeService
            sAnswer = Split(svcUpgrade.UpgradeCheck(UpgradeApplication, UpgradePriority), "|")
            If UBound(sAnswer) < 1 Then
                Write_Log_File("No update available")
                Return False
            End If
            If New Version(sAnswer(0)) <= My.Application.Info.Version Then
                Write_Log_File("Latest version " & sAnswer(0) & " is not newer than " & My.Application.Info.Version.ToString)
                Return False
            End If
            sUpdateFile = sAnswer(1)
            Write_Log_File("Update " & sAnswer(0) & " available (" & sUpdateFile & ")")
            Return True
        Catch ex As Exception
            Write_Log_File("Update check failed: " & ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Fetches the update file, saves it in the temp folder and starts it. False when any step fails.
    ''' </summary>
    Public Function Apply_Update() As Boolean
        Dim iLength As Integer
        Dim bUpdate() As Byte
        Dim sPath As String
        If sUpdateFile = "" Then Return False
        Try
            Dim svcUpgrade As New UpgradeService.BeltarixUpgradeService
            Write_Log_File("Fetching update " & sUpdateFile)
            iLength = svcUpgrade.GetUpdateLength(sUpdateFile)
            bUpdate = svcUpgrade.GetUpdateFile(sUpdateFile)
            If bUpdate Is Nothing OrElse bUpdate.Length <> iLength Then
                Write_Log_File("Update file incomplete")
                Return False
            End If
            sPath = Path.Combine(Path.GetTempPath(), Path.GetFileName(sUpdateFile))
            File.WriteAllBytes(sPath, bUpdate)
            Write_Log_File("Starting update " & sPath)
            Process.Start(sPath)
            Return True
        Catch ex As Exception
            Write_Log_File("Update failed: " & ex.Message)
            Return False
        End Try
    End Function

End Module
