Imports System.Collections.ObjectModel
Imports System.Reflection
Imports Microsoft.VisualBasic.ApplicationServices

''' <summary>
''' Under the test runner the started program is the runner, so My.Application of a part would
''' describe the runner. StartAs makes it describe the part as the started program on this
''' thread: its folder (My.Application.Info) and its command-line arguments.
''' </summary>
Public Module AppHost

    ''' <summary>The repository's folder, above tests/bin/Debug/net48.</summary>
    Public ReadOnly RepositoryRoot As String = Path.GetFullPath(Path.Combine(TestContext.CurrentContext.TestDirectory, "..", "..", "..", ".."))

    Public Sub StartAs(ByVal part As Assembly, ByVal ParamArray args() As String)
        Dim myProject = part.GetTypes().First(Function(t) t.FullName.EndsWith(".My.MyProject"))
        Dim app = myProject.GetProperty("Application", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)
        GetType(ApplicationBase).GetField("m_AssemblyInfo", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(app, New AssemblyInfo(part))
        GetType(ConsoleApplicationBase).GetProperty("InternalCommandLine", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(app, New ReadOnlyCollection(Of String)(args))
    End Sub

End Module
