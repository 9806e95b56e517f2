''' <summary>The program started with arguments, as a user starts it.</summary>
Public Class CommandLineTests

    ''' <summary>
    ''' The program is run from the folder the tests run from, so the build has to place
    ''' DBInspector.exe beside the test assembly.
    ''' </summary>
    Private Shared ReadOnly Exe As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "DBInspector.exe")

    ''' <summary>
    ''' Runs the program under mono with the given arguments and returns its exit code. The
    ''' executable path is wrapped in double quotes so a folder with spaces stays one argument. A
    ''' run that has not ended within 60 seconds fails the test at the assertion, before the exit
    ''' code is read.
    ''' </summary>
    Private Shared Function Run(ByVal Arguments As String) As Integer
        Dim Start As New ProcessStartInfo("mono", """" & Exe & """ " & Arguments) With {.UseShellExecute = False}
        Using P As Process = Process.Start(Start)
            Assert.True(P.WaitForExit(60000))
            Return P.ExitCode
        End Using
    End Function

    ''' <summary>
    ''' Deletes any file left by an earlier run, so that what is read back afterwards can only have
    ''' been written by this run.
    ''' </summary>
    Private Shared Function TempFile(ByVal Name As String) As String
        Dim FileName As String = Path.Combine(Path.GetTempPath(), Name)
        File.Delete(FileName)
        Return FileName
    End Function

    <Fact>
    Public Sub HelpWritesTheFlagsToTheLog()
        Dim Text As String = TempFile("dbinspector-help.txt")
        ' With -logto the help text goes to the named file as plain text, with no HTML markup.
        Run("-help -logto " & Text)
        Dim Log As String = File.ReadAllText(Text)
        Assert.Contains("Database Inspector Flags", Log)
        Assert.Contains("-saveto", Log)
        Assert.Contains("-sourceserver", Log)
        Assert.Contains("-sourcefile", Log)
        Assert.DoesNotContain("<html", Log)

        ' Without -logto the help goes to Log.html beside the program, as HTML, and -? shows the
        ' same flags as -help.
        Dim Html As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Log.html")
        File.Delete(Html)
        Run("-?")
        Log = File.ReadAllText(Html)
        Assert.Contains("<html", Log)
        Assert.Contains("-destinationworkgroup", Log)
    End Sub

    <Fact>
    Public Sub CompareFromTheCommandLineIsRefusedUnregistered()
        Dim Text As String = TempFile("dbinspector-compare.txt")
        Dim Script As String = TempFile("dbinspector-compare.sql")
        ' Without registration the compare is refused: the refusal is logged and no script file is
        ' written.
        Run("-type mysql -saveto " & Script & " -logto " & Text)
        Assert.Contains("The command line utility is only available to registered users", File.ReadAllText(Text))
        Assert.False(File.Exists(Script))
    End Sub

End Class
