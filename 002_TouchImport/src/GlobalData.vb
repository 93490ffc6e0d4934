''' <summary>
''' Sets up shared settings: it creates the common application-data folder if it is missing, then
''' loads Settings.cfg into cfgSettings. Call Init_GlobalData before using cfgSettings.
''' </summary>
Module GlobalData
    Public cfgSettings As ConfigFile
    Public Sub Init_GlobalData()
        Dim sSettingsFolder As String

        sSettingsFolder = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\ObriMex\BeltarixPosImport"
        If Not System.IO.Directory.Exists(sSettingsFolder) Then
            System.IO.Directory.CreateDirectory(sSettingsFolder)
        End If

        cfgSettings = New ConfigFile("Settings.cfg", "Settings")

    End Sub

End Module
