Imports System.IO
Imports System.Reflection
Imports System.Reflection.Emit

''' <summary>
''' Starts the upgrade service stand-in (stubs/UpgradeService, built with the tests) on a free port, serving a temp folder.
''' </summary>
Public Class UpgradeServiceFixture
    Implements IDisposable
    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "updates-" & Guid.NewGuid().ToString("N"))
    Public ReadOnly Url As String
    Private ReadOnly pService As Process

    Public Sub New()
        Dim sStub As String = AppDomain.CurrentDomain.BaseDirectory
        ' The walk climbs parent folders from the test's base directory until one holds
        ' stubs/UpgradeService.
        Do Until Directory.Exists(Path.Combine(sStub, "stubs", "UpgradeService"))
            sStub = Path.GetDirectoryName(sStub.TrimEnd("/"c, "\"c))
        Loop
        sStub = Path.Combine(sStub, "stubs", "UpgradeService")
        ' Port 0 makes the system pick a free port. The listener is stopped at once so the service
        ' can bind it, which assumes nothing takes the port in between.
        Dim lFree As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        lFree.Start()
        Dim iPort As Integer = CType(lFree.LocalEndpoint, Net.IPEndPoint).Port
        lFree.Stop()
        Directory.CreateDirectory(Folder)
        ' DOTNET_HOST_PATH names the dotnet host when the tests run under the dotnet tool;
        ' otherwise "dotnet" is looked up on the PATH.
        Dim sDotnet As String = If(Environment.GetEnvironmentVariable("DOTNET_HOST_PATH"), "dotnet")
        pService = Process.Start(New ProcessStartInfo(sDotnet, String.Format("bin/Debug/net10.0/UpgradeService.dll --port {0} --folder ""{1}""", iPort, Folder)) With {.WorkingDirectory = sStub, .UseShellExecute = False, .RedirectStandardOutput = True})
        ' The first line the service writes serves as its ready signal. Reading it blocks until
        ' the service is listening, before any test calls it.
        pService.StandardOutput.ReadLine() ' "... listening on ..."
        Url = "http://127.0.0.1:" & iPort & "/BeltarixUpgradeService.asmx"
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The service is killed and waited for before the folder is deleted, so it no longer
        ' serves files from it.
        pService.Kill()
        pService.WaitForExit()
        Directory.Delete(Folder, True)
    End Sub
End Class

Public Class UpdateTests
    Implements IClassFixture(Of UpgradeServiceFixture), IDisposable
    Private ReadOnly fx As UpgradeServiceFixture
    ''' <summary>
    ''' Versions offered below are built from the running assembly's own version, one major number
    ''' up or equal.
    ''' </summary>
    Private ReadOnly vRunning As Version = GetType(Upgrade).Assembly.GetName().Version

    Public Sub New(fixture As UpgradeServiceFixture)
        fx = fixture
        ' This is set in every test's constructor, so the dead address one test writes does not
        ' carry over into later tests.
        Global.TouchImport.My.MySettings.Default("BeltarixPosImport_UpgradeService_BeltarixUpgrade") = fx.Url
        Open_Log()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Close_Log()
    End Sub

    Private Sub Offer(sVersion As String, sFile As String)
        ' Each offer overwrites updates.csv with a single line for BeltarixPosImport, so only the
        ' latest offer is visible.
        File.WriteAllText(Path.Combine(fx.Folder, "updates.csv"), "BeltarixPosImport,1," & sVersion & "," & sFile & vbLf)
    End Sub

    ' A harmless update: a tiny program that only writes a marker file.
    Private Shared Sub Make_Update(sPath As String, sMarker As String)
        Dim ab = AppDomain.CurrentDomain.DefineDynamicAssembly(New AssemblyName(Path.GetFileNameWithoutExtension(sPath)), AssemblyBuilderAccess.Save, Path.GetDirectoryName(sPath))
        Dim tb = ab.DefineDynamicModule("Update", Path.GetFileName(sPath)).DefineType("Update")
        ' Main takes no arguments, returns nothing, and calls File.WriteAllText(marker, "ran").
        Dim mb = tb.DefineMethod("Main", MethodAttributes.Public Or MethodAttributes.Static, Nothing, Type.EmptyTypes)
        Dim il = mb.GetILGenerator()
        il.Emit(OpCodes.Ldstr, sMarker)
        il.Emit(OpCodes.Ldstr, "ran")
        il.Emit(OpCodes.Call, GetType(File).GetMethod("WriteAllText", {GetType(String), GetType(String)}))
        il.Emit(OpCodes.Ret)
        tb.CreateType()
        ' Setting the entry point makes the saved file a runnable program that starts at Main.
        ab.SetEntryPoint(mb)
        ' Save takes a bare file name; the folder was fixed when the assembly was defined.
        ab.Save(Path.GetFileName(sPath))
    End Sub

    <Fact>
    Public Sub Newer_Version_Is_Fetched_Byte_For_Byte_And_Started()
        Dim sName As String = "TouchUpdate" & Guid.NewGuid().ToString("N") & ".exe"
        Dim sMarker As String = Path.Combine(fx.Folder, "ran.txt")
        Make_Update(Path.Combine(fx.Folder, sName), sMarker)
        ' One major version above the running one counts as newer.
        Offer(New Version(vRunning.Major + 1, 0, 0, 0).ToString, sName)
        Assert.True(Update_Waiting())
        Assert.True(Apply_Update())
        Dim sSaved As String = Path.Combine(Path.GetTempPath(), sName)
        ' The update is saved under the temp path with its offered name and must match the served
        ' file byte for byte.
        Assert.Equal(File.ReadAllBytes(Path.Combine(fx.Folder, sName)), File.ReadAllBytes(sSaved))
        Dim dStart As Date = Date.Now
        ' The update runs as its own process, so the test polls up to 30 seconds for its marker.
        Do Until File.Exists(sMarker) OrElse (Date.Now - dStart).TotalSeconds > 30
            Threading.Thread.Sleep(100)
        Loop
        Assert.True(File.Exists(sMarker))
        File.Delete(sSaved)
    End Sub

    <Fact>
    Public Sub No_Newer_Version_Means_No_Update()
        ' Offering exactly the running version is not treated as an update.
        Offer(vRunning.ToString, "Same.exe")
        Assert.False(Update_Waiting())
        Assert.False(Apply_Update())
    End Sub

    <Fact>
    Public Sub Unreachable_Service_Means_No_Update()
        Offer(New Version(vRunning.Major + 1, 0).ToString, "Newer.exe")
        ' Port 9 on loopback is given as an address the test service does not listen on.
        ' Update_Waiting must answer False rather than throw.
        Global.TouchImport.My.MySettings.Default("BeltarixPosImport_UpgradeService_BeltarixUpgrade") = "http://127.0.0.1:9/BeltarixUpgradeService.asmx"
        Assert.False(Update_Waiting())
    End Sub
End Class
