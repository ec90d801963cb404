' Stand-in for the media player playa!trax.exe, which the install starts from the install folder.
' It appends one line with the time to playa!trax.log beside itself, prints it and exits.
Module Player
    Sub Main()
        Dim line As String = "started " & DateTime.Now.ToString("o")
        Dim folder As String = IO.Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly().Location)
        IO.File.AppendAllText(IO.Path.Combine(folder, "playa!trax.log"), line & Environment.NewLine)
        Console.WriteLine(line)
    End Sub
End Module
