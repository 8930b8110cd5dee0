''' <summary>
''' BSPTool.ini holds the settings of both windows. Each writes its own lines ("Key=value") and
''' keeps the lines of the other's keys.
''' </summary>
Module SettingsFile
    ' Beside the program, as the file dialogs may change the working folder
    Public ReadOnly SettingsPath As String = IO.Path.Combine(My.Application.Info.DirectoryPath, "BSPTool.ini")

    Public Sub SaveSettings(text As String)
        Dim keys = From line In text.Split({vbCrLf}, StringSplitOptions.None) Select line.Substring(0, line.IndexOf("=") + 1)
        Dim others = From line In If(IO.File.Exists(SettingsPath), IO.File.ReadAllLines(SettingsPath), {})
                     Where Not keys.Any(Function(key) line.StartsWith(key, StringComparison.OrdinalIgnoreCase))
        IO.File.WriteAllText(SettingsPath, String.Join(vbCrLf, {text}.Concat(others)))
    End Sub
End Module
