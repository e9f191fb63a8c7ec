''' <summary>Appends its argument to the file named by OPEN_RECORD, as xdg-open would open it.</summary>
Module OpenRecorder
    Sub Main(ByVal sArgs() As String)
        IO.File.AppendAllText(Environment.GetEnvironmentVariable("OPEN_RECORD"), String.Join(" ", sArgs) & vbLf)
    End Sub
End Module
