''' <summary>
''' Writes, appends and reads whole text files: SauveFichierTexte creates or overwrites the file,
''' AddFichierTexte appends to it, and LitFichierTexte rebuilds its content line by line.
''' </summary>
Module ModFichiers
    Public Sub SauveFichierTexte(ByVal LeFichier As String, ByVal LeTexte As String)
        Dim Writer As System.IO.StreamWriter = System.IO.File.CreateText(LeFichier)
        Writer.Write(LeTexte)
        Writer.Close()
    End Sub
    Public Sub AddFichierTexte(ByVal LeFichier As String, ByVal LeTexte As String)
        Dim Writer As System.IO.StreamWriter = System.IO.File.AppendText(LeFichier)
        Writer.Write(LeTexte)
        Writer.Close()
    End Sub
    Public Function LitFichierTexte(ByVal LeFichier As String) As String
        If System.IO.File.Exists(LeFichier) Then
            Dim LeTexte As String = ""
            Dim MaLigne As String
            Dim objReader As System.IO.StreamReader = System.IO.File.OpenText(LeFichier)

            MaLigne = objReader.ReadLine()

            While MaLigne IsNot Nothing
                ' Each line read gets vbCrLf added, whatever its original ending, so a file
                ' without a final newline comes back with one; a missing file gives an empty
                ' string instead.
                LeTexte = LeTexte & MaLigne & vbCrLf
                MaLigne = objReader.ReadLine()
                DoEvents()
            End While
            objReader.Close()
            Return LeTexte
        Else
            Return ""
        End If
    End Function
End Module
