' Stand-in for the legacy app: when started it appends a line to its log in the working directory and exits.
Module LegacyApp
    Sub Main()
        IO.File.AppendAllText("IXVAREL App Legacy.log", "IXVAREL App Legacy started" & Environment.NewLine)
    End Sub
End Module
