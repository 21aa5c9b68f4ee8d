Imports System.IO
Imports Xunit

Public Class DeleteSubDirectoriesTests

    ''' <summary>Runs the program in a folder, as a user starts it there, and returns what it printed.</summary>
    Private Shared Function RunIn(ByVal folder As String) As String
        ' The program is looked for beside the test assembly.
        Dim exe = Path.Combine(Path.GetDirectoryName(GetType(DeleteSubDirectoriesTests).Assembly.Location), "DeleteSubDirectories.exe")
        Dim info As New ProcessStartInfo()
        ' Under Mono the exe is started through the mono runtime, quoted so that a path with
        ' spaces stays one argument.
        If Type.GetType("Mono.Runtime") IsNot Nothing Then
            info.FileName = "mono"
            info.Arguments = """" & exe & """"
        Else
            info.FileName = exe
        End If
        ' The program acts on the folder it is started in, so the working directory picks the tree
        ' it works on.
        info.WorkingDirectory = folder
        info.UseShellExecute = False
        info.RedirectStandardOutput = True
        ' Sends Mono's trace output to standard output, the stream this method returns.
        info.EnvironmentVariables("MONO_TRACE_LISTENER") = "Console.Out"
        Using p = Process.Start(info)
            ' Reading all output before WaitForExit keeps a full output pipe from blocking the
            ' child while the test waits.
            Dim output = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return output
        End Using
    End Function

    ''' <summary>
    ''' Temp holds a file and a nested folder, so removing it needs a recursive delete.
    ''' </summary>
    Private Shared Function MakeTree(ByVal root As String) As String
        For Each name In {"ChartsData", "Downloads", "Old", "Temp"}
            Directory.CreateDirectory(Path.Combine(root, name))
        Next
        File.WriteAllText(Path.Combine(root, "Temp", "a.txt"), "x")
        Directory.CreateDirectory(Path.Combine(root, "Temp", "inner"))
        Return root
    End Function

    <Fact>
    Public Sub DeletesEverySubfolderButTheKeptOnesOnlyInItsOwnFolder()
        Dim baseDir = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Dim own = MakeTree(Path.Combine(baseDir, "FasTrade"))
        ' The same tree under a folder not named FasTrade must stay whole: all four folders and
        ' Temp's file.
        Dim other = MakeTree(Path.Combine(baseDir, "Elsewhere"))
        Try
            RunIn(own)
            Dim left = Directory.GetDirectories(own).Select(Function(d) Path.GetFileName(d)).OrderBy(Function(n) n).ToArray()
            Assert.Equal({"ChartsData", "Downloads"}, left)

            RunIn(other)
            Assert.Equal(4, Directory.GetDirectories(other).Length)
            Assert.True(File.Exists(Path.Combine(other, "Temp", "a.txt")))
        Finally
            ' Removes both trees whether or not the asserts pass.
            Directory.Delete(baseDir, True)
        End Try
    End Sub

End Class
