Module ModMain
    ''' <summary>
    ''' CodeBase is a URI, so this yields a "file:\" prefix (Windows) or "file:/" (Mono) that InitProg strips.
    ''' </summary>
    Public AppPath As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.GetName.CodeBase)
    ''' <summary>
    ''' Both paths use the parent folder of My Documents, not My Documents itself.
    ''' </summary>
    Public PathConfig As String = System.IO.Path.GetDirectoryName(System.Environment.GetFolderPath(System.Environment.SpecialFolder.MyDocuments)) & "\MK GPStoKML Config"
    Public PathMesDocs As String = System.IO.Path.GetDirectoryName(System.Environment.GetFolderPath(System.Environment.SpecialFolder.MyDocuments))
    Public RetourLigne As String = vbCrLf

    Public Sub InitProg()
        ' Must run before AppPath is used to locate language files.
        If Mid(AppPath, 1, 6) = "file:\" Then AppPath = Mid(AppPath, 7)
        If Mid(AppPath, 1, 6) = "file:/" Then AppPath = Mid(AppPath, 6)

    End Sub

    Public Sub DoEvents()
        System.Windows.Forms.Application.DoEvents()
    End Sub

End Module
