' Adds setup steps that run after the program is installed and after it is uninstalled. After
' install, the shortcut file shipped beside this assembly is copied to the desktop and the Quick
' Launch folder, or stale copies are removed, depending on installer parameters that StringToBool
' reads; the program can also be started. After uninstall, both shortcuts are deleted. The user is
' then asked whether to delete or back up the install folder, and whether to clear the registry
' settings. If cleared, the "reg1" key and data values are read first and written back afterwards.
Imports System.IO
Imports System.Configuration.Install


''' <summary>
''' RunInstallerAttribute(True) lets installer tools such as InstallUtil or a setup custom action
''' find and run this class.
''' </summary>
<System.ComponentModel.RunInstallerAttribute(True)> _
Public Class Installer1
    Inherits System.Configuration.Install.Installer

    'Installer overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' disposing is True only when called through Dispose(), so the designer's components are
        ' released then and not from a finalizer.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
    End Sub


    Public Sub New()
        MyBase.New()

        'This call is required by the Component Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Each of the three steps has its own Try with an empty Catch, so a failed shortcut or launch
    ''' neither skips the later steps nor fails the install.
    ''' </summary>
    Private Sub Installer1_AfterInstall(ByVal sender As Object, ByVal e As System.Configuration.Install.InstallEventArgs) Handles MyBase.AfterInstall
        Dim locationPath As String
        ' The trailing separator lets file names be joined on directly, e.g. "...\App\" &
        ' "Playa!TraX.lnk".
        locationPath = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & System.IO.Path.DirectorySeparatorChar
        Dim shortcutTemplate As String = locationPath & "Playa!TraX.lnk"
        Dim dshortcut As String
        Try
            dshortcut = System.Environment.GetFolderPath(System.Environment.SpecialFolder.Desktop) & System.IO.Path.DirectorySeparatorChar & "Playa!TraX.lnk"
            ' A parameter that was never passed gives Nothing, which StringToBool turns into
            ' False, so the shortcut is removed rather than created.
            If StringToBool(Context.Parameters("dshortcut")) = True Then
                ' Overwrite is True so a reinstall replaces a shortcut left by an earlier install
                ' instead of throwing.
                System.IO.File.Copy(shortcutTemplate, dshortcut, True)
            Else
                If File.Exists(dshortcut) Then
                    File.Delete(dshortcut)
                End If
            End If
        Catch
        End Try
        Dim qshortcut As String
        Try
            qshortcut = _
                System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData) & _
                System.IO.Path.DirectorySeparatorChar & _
                "Microsoft" & _
                System.IO.Path.DirectorySeparatorChar & _
                "Internet Explorer" & _
                System.IO.Path.DirectorySeparatorChar & _
                "Quick Launch" & _
                System.IO.Path.DirectorySeparatorChar
            If StringToBool(Context.Parameters("qshortcut")) = True Then
                ' The Quick Launch folder may not exist in a new profile, and File.Copy throws if
                ' the target folder is missing.
                If Not System.IO.Directory.Exists(qshortcut) Then
                    System.IO.Directory.CreateDirectory(qshortcut)
                End If
                System.IO.File.Copy(shortcutTemplate, qshortcut & "Playa!TraX.lnk", True)
            Else
                If File.Exists(qshortcut & "Playa!TraX.lnk") Then
                    File.Delete(qshortcut & "Playa!TraX.lnk")
                End If
            End If
        Catch
        End Try
        Try
            If StringToBool(Context.Parameters("lapp")) = True Then
                ' UseShellExecute set to True starts the program through the shell.
                Dim info As New ProcessStartInfo(locationPath & "playa!trax.exe")
                info.UseShellExecute = True
                System.Diagnostics.Process.Start(info)
            End If
        Catch

        End Try


    End Sub
    ''' <summary>
    ''' Compares without regard to case. Nothing, "", "0", "false" and "no" give False. Any other
    ''' text, such as "1", "Yes" or even "off", gives True.
    ''' </summary>
    Private Function StringToBool(ByVal arg As String) As Boolean
        Dim l_string As String
        ' In VB, comparing a string with Nothing is also true for "", and returning here keeps
        ' ToLower from being called on Nothing.
        If arg = Nothing Then
            Return False
        End If
        l_string = arg.ToLower
        If l_string = String.Empty Then
            Return False
        End If


        If l_string = "0" Then
            Return False
        End If
        If l_string = "false" Then
            Return False
        End If
        If l_string = "no" Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Both shortcuts are removed whatever parameters were used at install time.
    ''' </summary>
    Private Sub Installer1_AfterUninstall(ByVal sender As Object, ByVal e As System.Configuration.Install.InstallEventArgs) Handles MyBase.AfterUninstall
        Dim i As Integer
        Dim dshortcut As String
        Try
            dshortcut = System.Environment.GetFolderPath(System.Environment.SpecialFolder.Desktop) & System.IO.Path.DirectorySeparatorChar & "Playa!TraX.lnk"
            If File.Exists(dshortcut) Then
                File.Delete(dshortcut)
            End If
        Catch
        End Try
        Dim qshortcut As String
        Try
            qshortcut = _
                System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData) & _
                System.IO.Path.DirectorySeparatorChar & _
                "Microsoft" & _
                System.IO.Path.DirectorySeparatorChar & _
                "Internet Explorer" & _
                System.IO.Path.DirectorySeparatorChar & _
                "Quick Launch" & _
                System.IO.Path.DirectorySeparatorChar & _
                "Playa!TraX.lnk"
            If File.Exists(qshortcut) Then
                File.Delete(qshortcut)
            End If
        Catch
        End Try
        ' A No answer leaves the install folder untouched and goes straight to the registry
        ' question.
        If MsgBox("Do you wish to remove all Playa!TraX Customized Files?. This includes OSD, EQ Preset, Screen Captures, Voice Control, Playlists, Icons, and Skins. If you are reinstalling Playa!TraX you may wish to select 'No'. If you choose 'Yes' you will have the option to backup the files first.", MsgBoxStyle.YesNo, "Confirm File Delete") = MsgBoxResult.Yes Then
            Dim InstallLocation As String
            Dim DesktopLocation As String
            InstallLocation = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & System.IO.Path.DirectorySeparatorChar
            Try
                Try
                    If MsgBox("Do you wish to Backup Playa!TraX Data Files?.", MsgBoxStyle.YesNo, "Confirm Data File Backup") = MsgBoxResult.Yes Then
                        DesktopLocation = System.Environment.GetFolderPath(System.Environment.SpecialFolder.Desktop) & System.IO.Path.DirectorySeparatorChar & "Playa!TraX Backup " & _
                            System.Guid.NewGuid.ToString
                        Try
                            ' The folder is renamed to a new desktop folder, and the GUID suffix
                            ' keeps repeated backups from colliding. If the move fails, the
                            ' message is shown and the rethrow is absorbed by the outer empty
                            ' Catch, so nothing is deleted and the registry question still
                            ' follows.
                            System.IO.Directory.Move(InstallLocation, DesktopLocation)
                        Catch
                            MsgBox("Playa!TraX Data Files could not be moved to your Desktop, so they have not been removed.", MsgBoxStyle.OkOnly, "Playa!TraX Data Files Not Backed up")
                            Throw
                        End Try
                        Try
                            ' This clears whatever is left at the install location after the move;
                            ' its errors are ignored.
                            System.IO.Directory.Delete(InstallLocation, True)
                        Catch
                        End Try
                        Try
                            System.IO.Directory.CreateDirectory(InstallLocation)
                        Catch
                        End Try
                        Try
                            ' ptic.dll and ptic.installstate are copied back from the backup, so
                            ' these two files exist again at the install location.
                            File.Copy(DesktopLocation & System.IO.Path.DirectorySeparatorChar & "ptic.dll", InstallLocation & System.IO.Path.DirectorySeparatorChar & "ptic.dll")
                        Catch
                        End Try
                        Try
                            File.Copy(DesktopLocation & System.IO.Path.DirectorySeparatorChar & "ptic.installstate", InstallLocation & System.IO.Path.DirectorySeparatorChar & "ptic.installstate")
                        Catch
                        End Try
                        MsgBox("Playa!TraX Data Files have been moved to your Desktop", MsgBoxStyle.OkOnly, "Playa!TraX Data Files Backed up")
                    Else
                        Try
                            ' Without a backup, the whole install folder is deleted recursively.
                            System.IO.Directory.Delete(InstallLocation, True)
                        Catch
                        End Try

                    End If

                Catch
                End Try
            Catch
            End Try
        End If
        If MsgBox("Do you wish to remove all Playa!TraX Registry Settings?. These are general settings for Playa!TraX and are not critical for a reinstall.", MsgBoxStyle.YesNo, "Confirm Registry Settings Delete") = MsgBoxResult.Yes Then
            ' Reg(10) holds eleven entries, indexes 0 to 10, matching data0 through data10.
            Dim Reg(10) As String
            Dim Regkey As String
            Try
                For i = 0 To 10
                    ' GetSetting reads the per-user VB program-settings registry area and returns
                    ' "" for a missing value.
                    Reg(i) = GetSetting("Playa!TraX Media Player", "reg1", "data" & i.ToString, "")
                Next i
                Regkey = GetSetting("Playa!TraX Media Player", "reg1", "key", "")
                ' DeleteSetting with only the application name removes every section. The values
                ' saved above are written back below, so only reg1's key and data entries survive.
                DeleteSetting("Playa!TraX Media Player")
            Catch
            End Try
            Try
                ' Empty values are not written back, so entries that were missing before stay
                ' absent.
                If Regkey <> "" Then
                    SaveSetting("Playa!TraX Media Player", "reg1", "key", Regkey)
                End If
                For i = 0 To 10
                    If Reg(i) <> "" Then
                        SaveSetting("Playa!TraX Media Player", "reg1", "data" & i.ToString, Reg(i))
                    End If
                Next i
            Catch

            End Try

        End If
    End Sub
End Class
