<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Points the program's data folder (AppData = XDG_CONFIG_HOME under Mono) at a temporary
''' folder and starts it as Sub Main does, before the form.
''' </summary>
Public Module AppData
    Private bLoaded As Boolean

    Public Sub Load()
        If bLoaded Then Exit Sub
        Dim sDir As String = Path.Combine(Path.GetTempPath(), "trtest" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(sDir)
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", sDir)
        modMain.AppLoad()
        bLoaded = True
    End Sub
End Module
