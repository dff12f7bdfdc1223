''' <summary>
''' Translates interface strings from French, which Trad returns unchanged, into the language in
''' LangueTrad. It uses a Translate table with Mot and Trad columns, read from
''' AppPath\&lt;language&gt;.lang.xml. Any word not found is added with itself as translation and
''' the file is rewritten at once, so using the program fills a file ready for translating. Loading
''' happens inside Trad only when the language changes.
''' </summary>
Module ModTrad
    Private LesData As DataSet
    Const ExtConf As String = ".lang.xml"
    ''' <summary>
    ''' Initial value chosen so the language check in Trad fails on the first lookup and forces a
    ''' load.
    ''' </summary>
    Private FichierLangCharger As String = "aucun1235687"
    Private LangEnCours As String = ""

    Public LangueTrad As String = "Français"


    Private Sub ChargerLang(ByVal File As String)
        Dim LeFichierLangCharger As String = AppPath & "\" & File & ExtConf

        LesData = New DataSet("Translate")

        If System.IO.File.Exists(LeFichierLangCharger) Then
            LesData.ReadXml(LeFichierLangCharger)
        Else
            ' With no file, an empty table is built and saved immediately, which creates the file.
            LesData.Tables.Add("Translate")
            With LesData.Tables("Translate")
                .Columns.Add("Mot", GetType(String))
                .Columns.Add("Trad", GetType(String))
            End With

            SauveLang(File)
        End If

        FichierLangCharger = File
    End Sub

    Public Sub SauveLang(ByVal File As String)
        Dim LeFichier As String = AppPath & "\" & File & ExtConf

        Try
            ' Write errors are ignored; the table in memory keeps the added words.
            LesData.WriteXml(LeFichier)
        Catch ex As Exception
        End Try

    End Sub

    Private Sub AjouterMotLang(ByVal File As String, ByVal Mot As String, ByVal Trad As String)
        Dim uneNewData As DataRow = LesData.Tables("Translate").NewRow

        uneNewData("Mot") = Mot
        uneNewData("Trad") = Trad

        LesData.Tables("Translate").Rows.Add(uneNewData)

        SauveLang(File)

    End Sub

    Public Function Trad(ByVal Mot As String) As String
        If LangueTrad = "Français" Then Return Mot
        Dim ChaineLue As String = ""
        Dim LesRows() As System.Data.DataRow
        Dim LeFilter As String
        Dim LaTable As DataTable


        ' The filter quotes Mot with single quotes, so apostrophes become backticks for the lookup
        ' and in the stored keys, and are restored on return: "l'heure" is stored as "l`heure".
        Mot = ApostropheToGood(Mot)

        If FichierLangCharger <> LangueTrad Then
            ChargerLang(LangueTrad)
            LangEnCours = LangueTrad
        End If

        LeFilter = "Mot = '" & Mot & "'"

        LaTable = LesData.Tables("Translate")

        LesRows = LaTable.Select(LeFilter, "")

        ' With duplicate keys, the first matching row wins.
        If LesRows.GetUpperBound(0) > -1 Then
            'Traduction trouvée
            ChaineLue = LesRows(0).Item("Trad")
        Else
            'Traduction non trouvée
            AjouterMotLang(LangEnCours, Mot, Mot)
            ChaineLue = Mot
        End If

        ChaineLue = GoodToApostrophe(ChaineLue)

        Return ChaineLue
    End Function

    Public Function TradLangDispo() As String()
        Dim LesLangues() As String = System.IO.Directory.GetFiles(AppPath, "*" & ExtConf)
        Dim i As Integer
        Dim uneLangue As IO.FileInfo
        ' The array has one slot more than the files found, with slot 0 holding Français: two
        ' language files give three entries.
        Dim Retour(LesLangues.GetUpperBound(0) + 1) As String

        Retour(0) = "Français"

        For i = 0 To LesLangues.GetUpperBound(0)
            uneLangue = New IO.FileInfo(LesLangues(i))
            ' Replace removes the extension text wherever it appears in the name.
            Retour(i + 1) = uneLangue.Name.Replace(ExtConf, "")

        Next

        Return Retour

    End Function

    Private Function ApostropheToGood(ByVal lachaine As String) As String
        Dim i As Integer
        Dim ChaineLue As String = ""
        Dim uneLettre As String

        For i = 1 To Len(lachaine)
            uneLettre = Mid(lachaine, i, 1)
            If uneLettre = "'" Then
                ChaineLue = ChaineLue & "`"
            Else
                ChaineLue = ChaineLue & uneLettre
            End If
        Next

        Return ChaineLue
    End Function

    Private Function GoodToApostrophe(ByVal lachaine As String) As String
        Dim i As Integer
        Dim ChaineLue As String = ""
        Dim uneLettre As String

        For i = 1 To Len(lachaine)
            uneLettre = Mid(lachaine, i, 1)
            If uneLettre = "`" Then
                ChaineLue = ChaineLue & "'"
            Else
                ChaineLue = ChaineLue & uneLettre
            End If
        Next

        Return ChaineLue
    End Function

End Module
