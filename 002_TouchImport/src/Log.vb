' Writes timestamped, tab-separated lines to one log file under the common application data
' folder. Open_Log recreates that file empty and must run before Write_Log_File or Close_Log,
' because both use the writer it creates.
Imports System.IO

Module Log


    Dim logStream As StreamWriter
    Public bDebugMessages As Boolean = False

    Public Sub Open_Log()
        Dim sPath As String
        sPath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
        If Not Directory.Exists(sPath & "\BelveTix") Then
            Directory.CreateDirectory(sPath & "\BelveTix")
        End If
        sPath = sPath & "\BelveTix"
        If Not Directory.Exists(sPath & "\Logs") Then
            Directory.CreateDirectory(sPath & "\Logs")
        End If
        If File.Exists(sPath & "\Logs\SyriZaImport.log") Then
            System.IO.File.Delete(sPath & "\Logs\SyriZaImport.log")
        End If
        logStream = New StreamWriter(sPath & "\Logs\SyriZaImport.log")
    End Sub
    Public Sub Close_Log()
        logStream.Close()
    End Sub

    Public Sub Write_Log_File(ByVal Message As String)
        ' The timestamp uses Date.Now's default string conversion, so its format follows the
        ' current culture of the machine.
        logStream.WriteLine(Date.Now & vbTab & Message)
    End Sub

End Module
