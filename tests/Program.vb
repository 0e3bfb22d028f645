Imports WeldaLor.My

' The tests' own start, for the paths that end the program with Environment.Exit: run as a
' separate process, it starts the main window answering the given buttons, then closes it.
Public Module Program

    Public Sub Main(args As String())
        Harness.Answer(args)
        MyProject.Forms.Form1.Close()
    End Sub

    ' Runs this start in a separate process and returns its exit code.
    Public Function RunSeparately(ParamArray answers As String()) As Integer
        Dim arguments = String.Join(" ", {Reflection.Assembly.GetExecutingAssembly().Location}.Concat(answers).Select(Function(a) """" & a & """"))
        Using child = Process.Start(New ProcessStartInfo("mono", arguments) With {.UseShellExecute = False})
            Assert.IsTrue(child.WaitForExit(60000))
            Return child.ExitCode
        End Using
    End Function

End Module
