' Stand-in for the setup's host, Windows Installer, which runs ptic.dll as its Install and Uninstall
' custom actions. Command line as InstallUtil's: InstallHost.exe [/u] [/name=value ...] <path of ptic.dll>
Imports System.Collections
Imports System.Configuration.Install
Imports System.IO
Imports System.Linq
Imports System.Reflection

Public Module InstallHost
    Public Sub Main(ByVal args() As String)
        Dim uninstall As Boolean = False
        Dim context As New InstallContext()
        ' The path comes last, as it may itself start with "/".
        Dim assemblyPath As String = Path.GetFullPath(args(args.Length - 1))
        For Each arg As String In args.Take(args.Length - 1)
            If arg.ToLower() = "/u" OrElse arg.ToLower() = "-u" Then
                uninstall = True
            Else
                Dim parts() As String = arg.Substring(1).Split(New Char() {"="c}, 2)
                context.Parameters(parts(0)) = If(parts.Length > 1, parts(1), "")
            End If
        Next
        Dim statePath As String = Path.ChangeExtension(assemblyPath, ".InstallState")
        Dim formatter As New Runtime.Serialization.Formatters.Binary.BinaryFormatter()
        For Each t As Type In Assembly.LoadFile(assemblyPath).GetExportedTypes()
            Dim attrs() As Object = t.GetCustomAttributes(GetType(ComponentModel.RunInstallerAttribute), False)
            If Not t.IsSubclassOf(GetType(Installer)) OrElse attrs.Length = 0 OrElse Not CType(attrs(0), ComponentModel.RunInstallerAttribute).RunInstaller Then
                Continue For
            End If
            Dim inst As Installer = CType(Activator.CreateInstance(t), Installer)
            inst.Context = context
            Dim state As IDictionary = New Hashtable()
            If uninstall Then
                If File.Exists(statePath) Then
                    Using s As Stream = File.OpenRead(statePath)
                        state = CType(formatter.Deserialize(s), IDictionary)
                    End Using
                End If
                Raise(inst, "OnBeforeUninstall", state)
                inst.Uninstall(state)
                Raise(inst, "OnAfterUninstall", state)
            Else
                Raise(inst, "OnBeforeInstall", state)
                inst.Install(state)
                Raise(inst, "OnAfterInstall", state)
                Using s As Stream = File.Create(statePath)
                    formatter.Serialize(s, state)
                End Using
            End If
        Next
    End Sub

    ' The On... methods are protected, so they are called as the host's own reflection calls them.
    Private Sub Raise(ByVal inst As Installer, ByVal name As String, ByVal state As IDictionary)
        GetType(Installer).GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(inst, New Object() {state})
    End Sub
End Module
