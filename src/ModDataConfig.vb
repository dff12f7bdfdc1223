''' <summary>
''' Keeps application settings as name/value string rows in one DataSet table, saved to an XML file
''' with a separate schema file. Every entry point loads the file on first use through
''' ChargerConfig, guarded by the shared ConfigChargee flag. LoadConfig reads a setting back into
''' the caller's type, seeding the table with the caller's value when the name is absent. SaveConfig
''' and ModifConfig change rows in memory only; nothing reaches disk until SauveConfig writes the
''' whole table.
''' </summary>
Module ModDataConfig
    Private Const FileSTR As String = "Configs"
    Private Const ExtConf As String = ".XML"
    Private DateSauvegardeConfig As Date
    Private ConfigChargee As Boolean
    Private LesData As DataSet

    Private Sub ChargerConfig()
        ' Set first because SauveConfig, called near the end, checks this flag; left False, it
        ' would call ChargerConfig again and recurse without end.
        ConfigChargee = True
        Dim FileXML As String
        FileXML = PathConfig & "\" & FileSTR & ExtConf
        If Not System.IO.Directory.Exists(PathConfig) Then
            System.IO.Directory.CreateDirectory(PathConfig)
        End If
        If LesData IsNot Nothing Then
            LesData.Dispose()
        End If
        LesData = New DataSet(FileSTR)
        ' Rows are read with the schema file when both files exist. Otherwise, or when the schema
        ' cannot be read, the table is built here and the settings file is read into it.
        If System.IO.File.Exists(FileXML) And System.IO.File.Exists(AppPath & "\" & FileSTR & "S" & ExtConf) Then
            Try
                LesData.ReadXmlSchema(AppPath & "\" & FileSTR & "S" & ExtConf)
                LesData.ReadXml(FileXML)
            Catch ex As Exception
            End Try
        End If
        ' The table is missing when either file is absent or reading failed; the new two-column
        ' table still takes the settings file's rows if it exists, and is then saved so both files
        ' exist next time.
        If Not LesData.Tables.Contains(FileSTR) Then 'si les fichiers n'existent pas on crée des fichiers par défaut
            LesData.Tables.Add(FileSTR)
            With LesData.Tables(FileSTR)
                .Columns.Add("Nom", GetType(String))
                .Columns.Add("Value", GetType(String))
            End With
            Try
                LesData.WriteXmlSchema(AppPath & "\" & FileSTR & "S" & ExtConf)
            Catch ex2 As Exception
            End Try
            Try
                If System.IO.File.Exists(FileXML) Then LesData.ReadXml(FileXML)
            Catch ex3 As Exception
            End Try
            SauveConfig()
        End If
        ' The file normally exists here, either read above or just written by SauveConfig.
        DateSauvegardeConfig = System.IO.File.GetLastWriteTime(FileXML)
    End Sub

    Public Sub SauveConfig()
        If ConfigChargee = False Then
            ChargerConfig()
        End If
        Dim FileXML As String
        FileXML = PathConfig & "\" & FileSTR & ExtConf
        Try
            ' Writes the data only, not the schema; on failure the user is told and the in-memory
            ' rows stay as they were.
            LesData.WriteXml(FileXML)
            DateSauvegardeConfig = System.IO.File.GetLastWriteTime(FileXML)
        Catch ex2 As Exception
            MsgBox("Impossible d'écrire le fichier de Config", MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub ModifConfig(ByVal Nom As String, ByVal Value As String)
        If ConfigChargee = False Then
            ChargerConfig()
        End If
        Dim TabReponse() As DataRow
        Dim Cherche As String
        Dim Table1 As DataTable
        ' For Nom AffSpeed the filter is Nom = 'AffSpeed'; if several rows match only the first is
        ' changed.
        Cherche = "Nom = '" & Nom & "'"
        Table1 = LesData.Tables(FileSTR)
        TabReponse = Table1.Select(Cherche, "")
        If TabReponse.GetUpperBound(0) > -1 Then 'la varible a déjà été créée
            TabReponse(0)("Nom") = Nom
            TabReponse(0)("Value") = Value
        Else
            AjouterConfig(Nom, Value)
        End If
    End Sub

    Private Sub AjouterConfig(ByVal Nom As String, ByVal Value As String)
        If ConfigChargee = False Then
            ChargerConfig()
        End If
        Dim NewLigne As DataRow
        NewLigne = LesData.Tables(FileSTR).NewRow
        NewLigne("Nom") = Nom
        NewLigne("Value") = Value
        LesData.Tables(FileSTR).Rows.Add(NewLigne)
    End Sub

    Private Function RetrouveConfig(ByVal Nom As String) As String
        If ConfigChargee = False Then
            ChargerConfig()
        End If
        Dim TabReponse() As DataRow
        Dim Lecture As String
        Dim Cherche As String
        Dim Table1 As DataTable
        Lecture = ""
        ' Gives an empty string when no row matches, so a missing setting and one stored as empty
        ' text look the same to callers.
        Cherche = "Nom = '" & Nom & "'"
        Table1 = LesData.Tables(FileSTR)
        TabReponse = Table1.Select(Cherche, "")
        If TabReponse.GetUpperBound(0) > -1 Then 'la varible a déjà été créée
            Lecture = TabReponse(0)("Value")
        End If
        Return Lecture
    End Function

    ''' <summary>
    ''' Picks a branch from the runtime type name of Variable. A non-empty stored value is converted
    ''' and returned; otherwise the current value is written into the table as the default and
    ''' returned unchanged. Types not listed are returned unchanged and not stored.
    ''' </summary>
    Public Function LoadConfig(ByVal Variable As Object, ByVal Nom As String)
        Dim TypeVariable As String
        TypeVariable = Variable.GetType.ToString
        If TypeVariable = "System.String" Then
            If RetrouveConfig(Nom) <> "" Then
                Variable = RetrouveConfig(Nom)
            Else
                ModifConfig(Nom, Variable)
            End If
        ElseIf TypeVariable = "System.DateTime" Then
            If RetrouveConfig(Nom) <> "" Then
                Variable = RetrouveConfig(Nom)
            Else
                ModifConfig(Nom, Variable)
            End If
        ElseIf TypeVariable = "System.Boolean" Then
            If RetrouveConfig(Nom) <> "" Then
                ' Only the exact text True gives True; any other non-empty text, such as true or
                ' 1, gives False.
                If RetrouveConfig(Nom) = "True" Then
                    Variable = True
                Else
                    Variable = False
                End If
            Else
                ModifConfig(Nom, Variable.ToString)
            End If
        ElseIf TypeVariable = "System.Double" Then
            If RetrouveConfig(Nom) <> "" Then
                ' CDbl and ToString both follow the current culture, so a value stored under one
                ' culture may not read back under another.
                Variable = CDbl(RetrouveConfig(Nom))
            Else
                ModifConfig(Nom, Variable.ToString)
            End If
        ElseIf TypeVariable = "System.Int16" Then
            If RetrouveConfig(Nom) <> "" Then
                Variable = CInt(RetrouveConfig(Nom))
            Else
                ModifConfig(Nom, Variable.ToString)
            End If
        ElseIf TypeVariable = "System.Int32" Then
            If RetrouveConfig(Nom) <> "" Then
                Variable = CInt(RetrouveConfig(Nom))
            Else
                ModifConfig(Nom, Variable.ToString)
            End If
        ElseIf TypeVariable = "System.Int64" Then
            If RetrouveConfig(Nom) <> "" Then
                Variable = CLng(RetrouveConfig(Nom))
            Else
                ModifConfig(Nom, Variable.ToString)
            End If
        ElseIf TypeVariable = "System.Lng" Then
            If RetrouveConfig(Nom) <> "" Then
                Variable = CLng(RetrouveConfig(Nom))
            Else
                ModifConfig(Nom, Variable.ToString)
            End If
        End If
        Return Variable
    End Function

    Public Sub SaveConfig(ByVal Variable As Object, ByVal Nom As String)
        ' Only updates or adds the row in memory; SauveConfig must run to write it.
        ModifConfig(Nom, Variable.ToString)
    End Sub

End Module
