Imports System.Collections.Generic
Imports System.IO
Imports System.Linq
Imports System.Windows.Forms
Imports Xunit

' Each test lays an install folder as the setup does, then runs ptic.dll through the stand-in host.
Public Class InstallTests
    Private Const App As String = "Playa!TraX Media Player"
    Private ReadOnly desktop As String
    Private ReadOnly quickLaunch As String
    Private ReadOnly installFolder As String
    Private ReadOnly dll As String

    Public Sub New()
        Directory.CreateDirectory(Path.Combine(Environment.GetEnvironmentVariable("HOME"), "Desktop"))
        desktop = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
        quickLaunch = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Microsoft", "Internet Explorer", "Quick Launch")
        ' Each test starts from an empty desktop, no Quick Launch folder and no saved settings,
        ' because all tests share these locations and leftover shortcuts or backups from one test
        ' would decide another's assertions.
        For Each entry As String In Directory.GetFileSystemEntries(desktop)
            If Directory.Exists(entry) Then Directory.Delete(entry, True) Else File.Delete(entry)
        Next
        If Directory.Exists(quickLaunch) Then Directory.Delete(quickLaunch, True)
        ' DeleteSetting raises an error when nothing is saved for the app yet, so that case is
        ' ignored.
        Try
            DeleteSetting(App)
        Catch
        End Try
        ' A fresh GUID-named folder each time keeps every test's ptic.dll, its InstallState file
        ' and the player log apart from other runs.
        installFolder = Path.Combine(Environment.GetEnvironmentVariable("HOME"), "PlayaTraX-" & Guid.NewGuid().ToString())
        Directory.CreateDirectory(installFolder)
        dll = Path.Combine(installFolder, "ptic.dll")
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ptic.dll"), dll)
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "playa!trax.exe"), Path.Combine(installFolder, "playa!trax.exe"))
        ' The shortcut is plain text, so tests can tell a copy made by the install ("template")
        ' from a file they wrote themselves.
        File.WriteAllText(Path.Combine(installFolder, "Playa!TraX.lnk"), "template")
    End Sub

    ' Runs the host, answering its message boxes in order, as a user would.
    Private Sub Run(ByVal answers() As DialogResult, ParamArray args() As String)
        ' Answers are handed out in the order the boxes appear.
        Dim pending As New Queue(Of DialogResult)(answers)
        ' Each form is recorded once answered, so it never takes a second answer from the queue on
        ' a later tick.
        Dim answered As New List(Of Form)
        Using timer As New Timer With {.Interval = 100}
            AddHandler timer.Tick, Sub()
                                       For Each box As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                           If Not answered.Contains(box) Then
                                               answered.Add(box)
                                               ' Setting DialogResult closes a modal form; a box
                                               ' beyond the given answers gets Cancel.
                                               box.DialogResult = If(pending.Count > 0, pending.Dequeue(), DialogResult.Cancel)
                                           End If
                                       Next
                                   End Sub
            timer.Start()
            InstallHost.InstallHost.Main(args.Concat({dll}).ToArray())
        End Using
        ' An unused answer means fewer boxes appeared than the test expected, which fails the
        ' test.
        Assert.Empty(pending)
    End Sub

    Private Sub Install(ParamArray args() As String)
        ' No answers are queued, so any box shown during an install is cancelled.
        Run(New DialogResult() {}, args)
    End Sub

    ''' <summary>
    ''' Of these values only "off" is expected to leave a desktop shortcut; a missing parameter, "",
    ''' "0", "FALSE" and "No" are all expected to leave none.
    ''' </summary>
    <Theory>
    <InlineData(Nothing, False)>
    <InlineData("", False)>
    <InlineData("0", False)>
    <InlineData("FALSE", False)>
    <InlineData("No", False)>
    <InlineData("off", True)>
    Public Sub DesktopShortcutFollowsOption(ByVal value As String, ByVal expected As Boolean)
        Dim shortcut As String = Path.Combine(desktop, "Playa!TraX.lnk")
        ' A prior file makes both outcomes checkable: true must overwrite it with the template,
        ' false must remove it.
        File.WriteAllText(shortcut, "older")
        If value Is Nothing Then Install() Else Install("/dshortcut=" & value)
        If expected Then
            Assert.Equal("template", File.ReadAllText(shortcut))
        Else
            Assert.False(File.Exists(shortcut))
        End If
    End Sub

    <Fact>
    Public Sub QuickLaunchShortcutCreatesFolderThenFalseDeletes()
        Dim shortcut As String = Path.Combine(quickLaunch, "Playa!TraX.lnk")
        Install("/qshortcut=1")
        Assert.Equal("template", File.ReadAllText(shortcut))
        ' A second install with the option off is expected to delete the shortcut the first one
        ' made.
        Install("/qshortcut=0")
        Assert.False(File.Exists(shortcut))
    End Sub

    <Fact>
    Public Sub LappStartsThePlayerOnlyWhenTrue()
        Dim log As String = Path.Combine(installFolder, "playa!trax.log")
        Install("/lapp=0")
        ' Waits 2 s so that a player started by mistake would have had time to write its log.
        Threading.Thread.Sleep(2000)
        Assert.False(File.Exists(log))
        Install("/lapp=1")
        ' Polls up to 100 times at 100 ms, about 10 s, for the started player to write its log.
        For i As Integer = 1 To 100
            If File.Exists(log) Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Assert.True(File.Exists(log))
    End Sub

    <Fact>
    Public Sub UninstallRemovesShortcutsAndKeepsWhatIsDeclined()
        Install("/dshortcut=1", "/qshortcut=1")
        SaveSetting(App, "main", "volume", "5")
        ' Both prompts are declined, yet the shortcuts are still expected gone while the program
        ' and the saved setting stay.
        Run({DialogResult.No, DialogResult.No}, "/u")
        Assert.False(File.Exists(Path.Combine(desktop, "Playa!TraX.lnk")))
        Assert.False(File.Exists(Path.Combine(quickLaunch, "Playa!TraX.lnk")))
        Assert.True(File.Exists(Path.Combine(installFolder, "playa!trax.exe")))
        Assert.Equal("5", GetSetting(App, "main", "volume", ""))
    End Sub

    <Fact>
    Public Sub UninstallBacksUpFilesToDesktopAndKeepsInstallState()
        Install()
        Run({DialogResult.Yes, DialogResult.Yes, DialogResult.OK, DialogResult.No}, "/u")
        ' Single fails unless exactly one backup folder was made.
        Dim backup As String = Directory.GetDirectories(desktop, "Playa!TraX Backup *").Single()
        Assert.True(File.Exists(Path.Combine(backup, "playa!trax.exe")))
        ' Names are lowercased and sorted, so the check holds whatever case the state file was
        ' written with.
        Assert.Equal({"ptic.dll", "ptic.installstate"}, Directory.GetFiles(installFolder).Select(Function(f) Path.GetFileName(f).ToLower()).OrderBy(Function(f) f))
    End Sub

    <Fact>
    Public Sub UninstallKeepsFilesWhenBackupFails()
        Install()
        ' With no desktop folder the backup cannot be written, and the files are then expected to
        ' stay.
        Directory.Delete(desktop, True)
        Run({DialogResult.Yes, DialogResult.Yes, DialogResult.OK, DialogResult.No}, "/u")
        Assert.True(File.Exists(Path.Combine(installFolder, "playa!trax.exe")))
    End Sub

    <Fact>
    Public Sub UninstallWithoutBackupDeletesFiles()
        Install()
        Run({DialogResult.Yes, DialogResult.No, DialogResult.No}, "/u")
        Assert.False(Directory.Exists(installFolder))
        Assert.Empty(Directory.GetDirectories(desktop))
    End Sub

    <Fact>
    Public Sub UninstallRemovesSettingsButRegistration()
        Install()
        SaveSetting(App, "main", "volume", "5")
        SaveSetting(App, "reg1", "other", "x")
        SaveSetting(App, "reg1", "key", "K")
        SaveSetting(App, "reg1", "data0", "D0")
        SaveSetting(App, "reg1", "data10", "D10")
        SaveSetting(App, "reg1", "data3", "")
        ' The second answer approves removing settings; in "reg1" only "key" and the non-empty
        ' "data" entries are expected to survive.
        Run({DialogResult.No, DialogResult.Yes}, "/u")
        ' GetAllSettings returns Nothing for a section that no longer exists.
        Assert.Null(GetAllSettings(App, "main"))
        Dim reg1 = GetAllSettings(App, "reg1")
        ' Column 0 holds names and column 1 values; pairs are sorted for an order-free comparison.
        Assert.Equal({"data0=D0", "data10=D10", "key=K"}, Enumerable.Range(0, reg1.GetLength(0)).Select(Function(i) reg1(i, 0) & "=" & reg1(i, 1)).OrderBy(Function(s) s))
    End Sub
End Class
