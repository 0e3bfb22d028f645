' Stand-in for the vendor's updater program, which WeldaLor starts with the MD5 of the new
' version before it exits. It installs nothing: it writes the argument it was given into
' Updater.log beside itself and ends.
Module Updater

    Sub Main(args As String())
        IO.File.AppendAllText(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Updater.log"),
                              DateTime.UtcNow.ToString("yyyy-MM-dd HH:mm:ss") & ": " & String.Join(" ", args) & Environment.NewLine)
    End Sub

End Module
