Module ModMKGPXtoKML
    Public LatMin As Double
    Public LatMax As Double
    Public LonMin As Double
    Public LonMax As Double
    Public LatCenter As Double
    Public LonCenter As Double
    Public BarMax As Integer
    Public BarValue As Integer
    Public BarVisible As Boolean

    Public Function TestConvertionPossible() As Boolean
        Dim TestOK As Boolean

        ' Conversion needs either the input file or the load folder to exist, and the save folder
        ' must exist.
        TestOK = (System.IO.File.Exists(FileInput) Or System.IO.Directory.Exists(PathLoad)) And System.IO.Directory.Exists(PathSave)

        Return TestOK
    End Function


    Public Sub OpenKML()
        ' Opens the KML with whatever application the shell associates with it. Mono tries to run
        ' the file itself, so there it is handed to xdg-open, which does not map backslashes.
        If Environment.OSVersion.Platform = PlatformID.Unix Then
            System.Diagnostics.Process.Start("xdg-open", Chr(34) & FichierKML.Replace("\", "/") & Chr(34))
        Else
            System.Diagnostics.Process.Start(FichierKML)
        End If
    End Sub

End Module
