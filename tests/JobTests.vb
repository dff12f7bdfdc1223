Imports System.Reflection
Imports System.Text.RegularExpressions

''' <summary>
''' One test for each job of shared/JOBS.md, through FrmMain as the program runs it.
''' </summary>
Public Class JobTests
    Implements IDisposable

    ''' <summary>
    ''' Forms opened by this test, disposed with the test instance. xUnit makes a new instance for
    ''' each test.
    ''' </summary>
    Private Fenetres As New List(Of Form)

    ''' <summary>
    ''' Each test starts from fresh defaults in its own temporary folder.
    ''' </summary>
    Public Sub New()
        Reset()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each f As Form In Fenetres
            f.Dispose()
        Next
    End Sub

    Private Function Ouvre() As FrmMain
        Dim f As FrmMain = OpenForm()
        Fenetres.Add(f)
        Return f
    End Function

    ''' <summary>
    ''' The default name is the first point's time 14:22:00 with the colons removed.
    ''' </summary>
    Private Function Kml(ByVal dir As String, Optional ByVal nom As String = "2010-05-20T142200Z.KML") As String
        Return File.ReadAllText(Path.Combine(dir, nom))
    End Function

    <Fact>
    Public Sub Start_ShowsTheSplashThenLoadsFrmMainFromTheSettings()
        ' The non-public OnCreateSplashScreen and OnCreateMainForm are invoked through reflection,
        ' in that order, to build the splash and main form as the application framework does,
        ' without starting the application.
        Dim app As Global.MKGPXtoMKL.My.MyApplication = Global.MKGPXtoMKL.My.MyProject.Application
        For Each etape As String In {"OnCreateSplashScreen", "OnCreateMainForm"}
            GetType(Global.MKGPXtoMKL.My.MyApplication).GetMethod(etape, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(app, Nothing)
        Next
        Dim splash As SplashScreen1 = Assert.IsType(Of SplashScreen1)(app.SplashScreen)
        splash.Show()
        Assert.Equal("MK GPXtoKML", splash.ApplicationTitle.Text)
        splash.Close()
        ' MainForm is read with both Public and NonPublic flags, so the lookup finds it whatever
        ' its access.
        Dim f As FrmMain = Assert.IsType(Of FrmMain)(GetType(Global.MKGPXtoMKL.My.MyApplication).GetProperty("MainForm", BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.Public).GetValue(app))
        Fenetres.Add(f)
        f.Show()
        Assert.Equal("Convertion", f.ButtonConvertion.Text)
        Assert.Equal("Infomations incluses dans Points de la Trace", f.GroupBoxOptions.Text)
        Assert.Equal({"English", "Français"}, f.ComboBoxLangue.Items.Cast(Of String)())
        Assert.Equal("Français", f.ComboBoxLangue.Text)
        Assert.Equal("<<", f.ButtonOuvert.Text)
        ' After the form loads, the destination defaults to PathMesDocs and ConfigsS.XML has been
        ' written in AppPath.
        Assert.Equal(PathMesDocs, f.TextPathDestination.Text)
        Assert.True(File.Exists(Path.Combine(AppPath, "ConfigsS.XML")))
    End Sub

    <Fact>
    Public Sub ConvertOneFile_WritesTheKmlAndShowsTheStatistics()
        ' French culture makes labels and KML use decimal commas ("30,5 m").
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("fr-FR")
        Dim sortie As String = NewDir("out")
        Dim f As FrmMain = Convert(Vol(NewDir("in")), sortie, Ouvre())
        ' The statistics come from Vol: 4 points, 30.5 m highest, speed 1000 shown as 36,0 Km/h, 6
        ' sats fewest, target 125 shown as 12,5 m.
        Assert.Equal("Nombres de mesure: 4", f.LabelNbMesures.Text)
        Assert.Equal("Max: 30,5 m", f.LabelHautMax.Text)
        Assert.Equal("Max: 36,0 Km/h", f.LabelSpeedMax.Text)
        Assert.Equal("Min: 6", f.LabelSatMin.Text)
        Assert.Equal("Max: 12,5 m", f.LabelTargetMax.Text)
        Dim doc As String = Kml(sortie)
        Assert.Equal(4, Regex.Matches(doc, "<name>\d+</name>").Count)
        Assert.Contains("<name>Points de la Trace</name>", doc)
        Assert.Contains("<name>Altitude Max:30,50 m</name>", doc)
        Assert.Contains("5.201000,45.101000,30.50", doc)
        Assert.Contains("Durée du Vol: 4 s", doc)
        ' Flags 1, 4, 0, 1 give two free points and one home point. The point with flag 0 falls in
        ' none of the four counts.
        Assert.Contains("Libre: 2 / Aide: 0 / Home: 1 / Cherche: 0", doc)
        Assert.Contains("<name>Vol: vol.gpx</name>", doc)
        Using boites As New MsgBoxes()
            ' This point has no extensions and a time without seconds. The test expects exactly
            ' one box, the GPX error naming the file.
            Convert(Gpx(NewDir("c"), "c.gpx", "<trkpt lat=""46"" lon=""6""><ele>1</ele><time>2010</time></trkpt>"), sortie, f)
            Assert.StartsWith("Erreur dans le fichier GPX:c.gpx", boites.Texts.Single())
        End Using
        ' After the error the form must be idle again: button enabled, no wait cursor, bar timer
        ' stopped.
        Assert.True(f.ButtonConvertion.Enabled)
        Assert.False(f.UseWaitCursor Or f.TimerBar.Enabled)
    End Sub

    <Fact>
    Public Sub ConvertFolder_ConvertsEachGpxAndReportsTheFileThatFails()
        Dim source As String = NewDir("in")
        Dim sortie As String = NewDir("out")
        Vol(source, "a.gpx")
        ' b.gpx starts at point 5, so its KML is named 142205.
        Gpx(source, "b.gpx", Pt(5, "+46.000000", "+6.000000", "8"), Pt(6, "+46.001000", "+6.001000", "9"))
        Gpx(source, "c.gpx", "<trkpt lat=""46"" lon=""6""><ele>1</ele><time>2010</time></trkpt>")
        Using boites As New MsgBoxes()
            Dim f As FrmMain = Convert(source, sortie, Ouvre())
            ' Two KML files come out of three GPX files. The error box for c.gpx comes first, then
            ' a summary that counts all 3, the failed file included.
            Assert.Equal(2, Directory.GetFiles(sortie, "*.KML").Length)
            Assert.Contains("Trace 2 points", Kml(sortie, "2010-05-20T142205Z.KML"))
            Assert.Equal(2, boites.Texts.Count)
            Assert.StartsWith("Erreur dans le fichier GPX:c.gpx", boites.Texts(0))
            Assert.Equal("3 Fichiers GPX Traités", boites.Texts(1))
            ' Still inside the Using block, so the empty-folder message is answered and recorded
            ' as the third text.
            Convert(NewDir("vide"), sortie, f)
            Assert.Equal("Pas de Fichier GPX dans ce dossier!", boites.Texts(2))
        End Using
    End Sub

    <Fact>
    Public Sub ExportCsv_WritesAHeaderAndARowAPointForTheCheckedBoxes()
        Dim f As FrmMain = Ouvre()
        f.CheckBoxExportCSV.Checked = True
        f.CheckBoxVoltage.Checked = False
        Dim sortie As String = NewDir("out")
        Convert(Vol(NewDir("in")), sortie, f)
        ' Header plus one row per point. The Voltage column is missing because its box was
        ' unchecked.
        Dim lignes() As String = File.ReadAllLines(Path.Combine(sortie, "2010-05-20T142200Z.csv"))
        Assert.Equal(5, lignes.Length)
        Assert.Equal("Index;Vitesse /10 = Km/h ;Altitude cm;Sats;Direction GPS;Boussole;RC;Angle Tangage;Angle Roulis;Axe Cible;Distance Cible;" &
                     "Position Manettes Nick;Position Manettes Roll;Position Manettes Yaw;Correction GPS Nick;Correction GPS Roll;Correction GPS Yaw", lignes(0))
        ' Row 2 is Vol's point 1. It gives speed 500 → 180, ele 30.5 → 3050 cm, sats 7, course 10,
        ' compass 20, RC 190, angles -3 and 4, bearing 45, target 125 → 12.5, then sticks 1,2,3
        ' and 5,6,7.
        Assert.Equal("2;180;3050;7;10;20;190;-3;4;45;12.5;1;2;3;5;6;7", lignes(2))
        ' A single point gives a header and one row, in a file named from its time 14:22:07.
        Convert(Gpx(NewDir("un"), "un.gpx", Pt(7, "45.1", "5.2", "10")), sortie, f)
        Assert.Equal(2, File.ReadAllLines(Path.Combine(sortie, "2010-05-20T142207Z.csv")).Length)
    End Sub

    <Fact>
    Public Sub WrongGpsPoint_YesDropsItFromTheTrackNoKeepsIt()
        ' Points 1 and 3 lie about 2.4 degrees of latitude from the others; points 0 and 2 stay
        ' near 45.1 N 5.2 E.
        Dim source As String = Gpx(NewDir("in"), "v.gpx", Pt(0, "45.1", "5.2", "10"), Pt(1, "47.5", "5.2", "10"), Pt(2, "45.101", "5.201", "12"), Pt(3, "47.6", "5.2", "10"))
        For Each reponse As String In {"Yes", "No"}
            Using boites As New MsgBoxes(reponse)
                ' Each answer gets its own output folder, because both runs write a KML with the
                ' same name.
                Dim sortie As String = NewDir(reponse)
                Convert(source, sortie, Ouvre())
                ' Two boxes are expected per run, the second being the delete question. With Yes
                ' the track keeps points 0 and 2 and ends at 14:22:02; with No all four points
                ' stay.
                Assert.Equal(2, boites.Texts.Count)
                Assert.Contains("Voulez vous le supprimer ?", boites.Texts(1))
                Dim doc As String = Kml(sortie)
                If reponse = "Yes" Then
                    Assert.Contains("<name>Trace 2 points</name>", doc)
                    Assert.DoesNotContain("47.500000", doc)
                    Assert.Contains("Durée du Vol: 3 s", doc)
                    Assert.Contains("à 2010-05-20T14:22:02Z</description>", doc)
                Else
                    Assert.Contains("<name>Trace 4 points</name>", doc)
                    Assert.Contains("5.200000,47.500000,10.00", doc)
                End If
            End Using
        Next
    End Sub

    <Fact>
    Public Sub OptionBoxes_AnUncheckedBoxDropsItsLineFromTheTracePoints()
        Dim f As FrmMain = Ouvre()
        f.CheckBoxVoltage.Checked = False
        f.CheckBoxNCFlag.Checked = False
        Dim sortie As String = NewDir("out")
        Convert(Vol(NewDir("in")), sortie, f)
        Dim doc As String = Kml(sortie)
        ' FlightTime 11 and Compass 20 come from Vol's point 1. Their lines stay while the
        ' unchecked Voltage and NC lines disappear.
        Assert.Contains("Temps de Vol: 11 s", doc)
        Assert.Contains("Boussole: 20 °", doc)
        Assert.DoesNotContain("Voltage:", doc)
        Assert.DoesNotContain("Etats NC", doc)
    End Sub

    <Fact>
    Public Sub OptionsPanel_ButtonOuvertClosesAndOpensIt()
        Dim f As FrmMain = Ouvre()
        ' With the panel open, the options box and language list fit inside the client area. After
        ' one click only the button stays visible and the box starts at or past the right edge.
        Assert.InRange(f.GroupBoxOptions.Right, 0, f.ClientSize.Width)
        Assert.InRange(f.ComboBoxLangue.Right, 0, f.ClientSize.Width)
        f.ButtonOuvert.PerformClick()
        Assert.Equal(">>", f.ButtonOuvert.Text)
        Assert.InRange(f.ButtonOuvert.Right, 0, f.ClientSize.Width)
        Assert.True(f.GroupBoxOptions.Left >= f.ClientSize.Width)
        f.ButtonOuvert.PerformClick()
        Assert.Equal("<<", f.ButtonOuvert.Text)
        Assert.InRange(f.GroupBoxOptions.Right, 0, f.ClientSize.Width)
    End Sub

    <Fact>
    Public Sub Language_EnglishRelabelsTheWindowAndAMissingWordIsAdded()
        Dim fichier As String = Path.Combine(AppPath, "English.lang.xml")
        ' Counts the entries before the form loads. Switching to English must not add any (checked
        ' after the relabel).
        Dim mots As Integer = Regex.Matches(File.ReadAllText(fichier), "<Mot>").Count
        Dim f As FrmMain = Ouvre()
        f.ComboBoxLangue.SelectedItem = "English"
        Assert.Equal("Convert", f.ButtonConvertion.Text)
        Assert.Equal("Browse...", f.BountonParcourrirSource.Text)
        Assert.Equal("Information included in Track Points", f.GroupBoxOptions.Text)
        Assert.Equal(mots, Regex.Matches(File.ReadAllText(fichier), "<Mot>").Count)
        ' An unknown word is returned unchanged and added to the language file, with its
        ' apostrophe written as a backtick.
        Assert.Equal("Mot d'essai", Trad("Mot d'essai"))
        Dim doc As String = File.ReadAllText(fichier)
        Assert.Equal(mots + 1, Regex.Matches(doc, "<Mot>").Count)
        Assert.Contains("<Mot>Mot d`essai</Mot>", doc)
    End Sub

    <Fact>
    Public Sub Settings_SavedOnCloseAndRestoredAtTheNextStart()
        Dim sortie As String = NewDir("out")
        Dim f As FrmMain = Ouvre()
        f.CheckBoxExportCSV.Checked = True
        f.CheckBoxGoogleAuto.Checked = True
        f.CheckBoxSats.Checked = False
        f.ComboBoxLangue.SelectedItem = "English"
        f.TextPathDestination.Text = sortie
        ' The panel is closed before Close so that its state is saved too, then Redemarre clears
        ' memory as at a new start.
        f.ButtonOuvert.PerformClick()
        f.Close()
        Redemarre()
        f = Ouvre()
        Assert.True(f.CheckBoxExportCSV.Checked)
        Assert.True(f.CheckBoxGoogleAuto.Checked)
        Assert.False(f.CheckBoxSats.Checked)
        Assert.True(f.CheckBoxSpeed.Checked)
        Assert.Equal("English", f.ComboBoxLangue.Text)
        Assert.Equal("Convert", f.ButtonConvertion.Text)
        Assert.Equal(sortie, f.TextPathDestination.Text)
        Assert.Equal(">>", f.ButtonOuvert.Text)
        Dim schema As String = Path.Combine(AppPath, "ConfigsS.XML")
        ' First ConfigsS.XML is replaced by a folder, then that folder by unreadable text. After
        ' each restart the saved choices must still show, so the form must not need this file to
        ' be readable.
        For Each dossier As Boolean In {True, False}
            f.Close()
            If dossier Then File.Delete(schema) : Directory.CreateDirectory(schema) Else Directory.Delete(schema) : File.WriteAllText(schema, "abîmé")
            Redemarre()
            f = Ouvre()
            Assert.False(f.CheckBoxSats.Checked)
            Assert.Equal(sortie, f.TextPathDestination.Text)
        Next
    End Sub

    <Fact>
    Public Sub Destination_ConvertionIsEnabledOnlyWhenSourceAndDestinationExist()
        Dim f As FrmMain = Ouvre()
        ' The button stays disabled until both the source and the destination exist.
        Assert.False(f.ButtonConvertion.Enabled)
        Dim sortie As String = NewDir("out")
        f.TextPathDestination.Text = sortie
        Assert.False(f.ButtonConvertion.Enabled)
        f.TextPathSource.Text = Vol(NewDir("in"))
        Assert.True(f.ButtonConvertion.Enabled)
        ' A destination that does not exist leaves PathSave at the last existing folder.
        f.TextPathDestination.Text = Path.Combine(Dossier, "nulle part")
        Assert.Equal(sortie, PathSave)
    End Sub

    <Fact>
    Public Sub GoogleEarthAuto_HandsEachWrittenKmlToTheShell()
        Dim bin As String = NewDir("bin")
        Dim journal As String = Path.Combine(Dossier, "ouverts.txt")
        ' A shell script named xdg-open, put first on PATH, appends its first argument to a log.
        ' chmod makes it executable, so this test needs a Unix shell.
        File.WriteAllText(Path.Combine(bin, "xdg-open"), "#!/bin/sh" & vbLf & "echo ""$1"" >> '" & journal & "'" & vbLf)
        Process.Start("chmod", "+x " & Path.Combine(bin, "xdg-open")).WaitForExit()
        Dim chemin As String = Environment.GetEnvironmentVariable("PATH")
        Environment.SetEnvironmentVariable("PATH", bin & ":" & chemin)
        Try
            Dim f As FrmMain = Ouvre()
            f.CheckBoxGoogleAuto.Checked = True
            Dim sortie As String = NewDir("out")
            Convert(Vol(NewDir("in")), sortie, f)
            ' The shell is started without waiting, so the log is polled for up to ten seconds
            ' before the check.
            Dim fin As Date = Now.AddSeconds(10)
            While Not File.Exists(journal) AndAlso Now < fin
                Threading.Thread.Sleep(100)
            End While
            Assert.Equal(Path.Combine(sortie, "2010-05-20T142200Z.KML"), File.ReadAllText(journal).Trim())
        Finally
            ' PATH is restored even when an assertion fails, so later tests do not run the fake
            ' opener.
            Environment.SetEnvironmentVariable("PATH", chemin)
        End Try
    End Sub
End Class
