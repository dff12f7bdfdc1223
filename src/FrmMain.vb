' Converts GPX logs into KML files, either one chosen file or every .gpx file in a folder, and
' shows summary statistics of the last file converted. Paths, language and per-point display
' options live in shared variables. Load prepares them through ChargesToutesVariables and
' FormClosing hands them to SauveToutesVariables, while the handlers keep those variables and the
' controls in step. The Charge flag stays False until Load has filled the controls, so change
' events raised during filling do not overwrite the loaded values. For each file a run calls
' Conversion, AfficheResultats, CreationFichierKML and optionally OpenKML. Meanwhile TimerBar
' polls the shared BarValue, BarMax and BarVisible to draw the second progress bar.
Imports System.IO
Public Class FrmMain
    ''' <summary>
    ''' Set to True only as Load's last step; ChangeValeursCasesOptions and the language combo
    ''' handler do nothing while it is False.
    ''' </summary>
    Dim Charge As Boolean
    ''' <summary>
    ''' Order matters here: the shared settings are prepared before the labels, form width, language
    ''' list and check boxes are filled from them, and Charge is raised only at the end.
    ''' </summary>
    Private Sub FrmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        InitProg()
        ChargesToutesVariables()
        AfficheTrad()
        OuvreOptions()
        RempliComboBoxLangue()
        RempliCasesOptions()
        ' FileInput and PathLoad are kept exclusive, so the source box is filled only when exactly
        ' one of them is set and still exists on disk. Assigning the text fires
        ' TextPathSource_TextChanged, which re-sets the pair and re-evaluates the convert button.
        If FileInput = "" And PathLoad <> "" Then
            If Directory.Exists(PathLoad) Then TextPathSource.Text = PathLoad
        End If
        If FileInput <> "" And PathLoad = "" Then
            If File.Exists(FileInput) Then TextPathSource.Text = FileInput
        End If
        ' A saved destination that no longer exists falls back to PathMesDocs; assigning the text
        ' fires TextPathDestination_TextChanged, which stores it in PathSave if that folder
        ' exists.
        If Directory.Exists(PathSave) Then
            TextPathDestination.Text = PathSave
        Else
            TextPathDestination.Text = PathMesDocs
        End If
        ' If this changes the box, its handler writes the same value back to OpenAuto.
        CheckBoxGoogleAuto.Checked = OpenAuto
        Charge = True

    End Sub
    Private Sub FrmMain_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Persists the shared settings, including paths and options the handlers changed during
        ' the session.
        SauveToutesVariables()
    End Sub
    Private Sub BountonParcourrirSource_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BountonParcourrirSource.Click
        ' A name that no longer points to a file is cleared so the dialog does not open on it.
        ' After a cancel, FileName keeps its earlier value and the Exists test decides whether
        ' anything is applied.
        If Not File.Exists(OpenFileDialog1.FileName) Then OpenFileDialog1.FileName = ""
        OpenFileDialog1.ShowDialog()
        If File.Exists(OpenFileDialog1.FileName) Then
            TextPathSource.Text = OpenFileDialog1.FileName
            ' Choosing a file clears PathLoad so ButtonConvertion_Click takes the single-file
            ' branch.
            FileInput = TextPathSource.Text
            PathLoad = ""
        End If
    End Sub
    Private Sub BountonParcourrirSourceDossier_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BountonParcourrirSourceDossier.Click
        ' Choosing a folder clears FileInput so the next conversion runs in folder mode.
        FolderBrowserDialog1.SelectedPath = PathLoad
        FolderBrowserDialog1.ShowDialog()
        If Directory.Exists(FolderBrowserDialog1.SelectedPath) Then
            TextPathSource.Text = FolderBrowserDialog1.SelectedPath
            FileInput = ""
            PathLoad = TextPathSource.Text
        End If
    End Sub
    Private Sub TextPathDestination_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextPathDestination.TextChanged
        ' Text that is not yet an existing folder, such as a path being typed, is ignored, so
        ' PathSave keeps its last valid value and the button state is not re-evaluated.
        If Directory.Exists(TextPathDestination.Text) Then
            PathSave = TextPathDestination.Text
            ButtonConvertion.Enabled = TestConvertionPossible()
        End If
    End Sub
    Private Sub TextPathSource_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextPathSource.TextChanged
        ' Both tests run on every text change; a path that is neither an existing file nor an
        ' existing folder leaves FileInput, PathLoad and the button unchanged.
        If File.Exists(TextPathSource.Text) Then
            FileInput = TextPathSource.Text
            PathLoad = ""
            ButtonConvertion.Enabled = TestConvertionPossible()
        End If
        If Directory.Exists(TextPathSource.Text) Then
            FileInput = ""
            PathLoad = TextPathSource.Text
            ButtonConvertion.Enabled = TestConvertionPossible()
        End If
    End Sub
    Private Sub BountonParcourrirDestination_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BountonParcourrirDestination.Click
        FolderBrowserDialog1.SelectedPath = PathSave
        FolderBrowserDialog1.ShowDialog()
        If Directory.Exists(FolderBrowserDialog1.SelectedPath) Then
            TextPathDestination.Text = FolderBrowserDialog1.SelectedPath
        End If
    End Sub
    Private Sub ButtonConvertion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonConvertion.Click
        Dim j As Integer
        Dim s As String
        Dim n As Integer
        ' The button is disabled before any DoEvents call, so a click handled while the run pumps
        ' messages cannot start a second run.
        ButtonConvertion.Enabled = False
        Me.UseWaitCursor = True
        DoEvents()
        ' Reset so the timer-driven bar starts from zero for this run.
        BarValue = 0

        If PathLoad <> "" Then
            'Dossier
            BarVisible = True
            TimerBar.Enabled = True
            ProgressBar1.Value = 0
            ProgressBar1.Visible = True
            n = 0
            ' Dir keeps a single enumeration state, so the files are counted in a complete first
            ' pass and then listed again from a fresh Dir(pattern) call below.
            s = Dir(PathLoad & "\*.gpx")
            While s <> ""
                n = n + 1
                s = Dir()
            End While
            If n = 0 Then
                MsgBox(Trad("Pas de Fichier GPX dans ce dossier!"), MsgBoxStyle.Information)
            Else
                ' Two steps per file, conversion then KML creation: with 3 files the maximum is 6
                ' and the bar reaches 2 after the first file. With no file the maximum is left as
                ' it was and the loop below does not run.
                ProgressBar1.Maximum = n * 2
            End If
            DoEvents()
            s = Dir(PathLoad & "\*.gpx")
            While s <> ""
                ' Each file goes through FileInput, the same variable single-file mode uses, and
                ' is cleared again once the file is done.
                FileInput = PathLoad & "\" & s
                Try
                    Conversion()
                    ' j starts at 0, the default for an Integer local, and advances only for steps
                    ' that completed.
                    j = j + 1
                    ProgressBar1.Value = j
                    Refresh()
                    DoEvents()
                    AfficheResultats()
                    DoEvents()
                    Call CreationFichierKML()
                    j = j + 1
                    ProgressBar1.Value = j
                    Refresh()
                    If OpenAuto Then OpenKML()
                Catch ex As Exception
                    ' A failing file is reported by name and the loop carries on with the next
                    ' one.
                    AfficheErreurFichier(s)
                End Try
                ProgressBar1.Value = j
                Refresh()
                DoEvents()
                FileInput = ""
                s = Dir()
            End While
            ' Folder mode hides its bars here; the shared reset after End If repeats part of this.
            ProgressBar2.Visible = False
            BarVisible = False
            TimerBar.Enabled = False
            ProgressBar1.Visible = False
            Me.UseWaitCursor = False
            DoEvents()
            ' n counts every .gpx file found, including any reported as failed.
            If (n > 0) Then MsgBox(n.ToString & " " & Trad("Fichiers GPX Traités"), MsgBoxStyle.Information)
        Else
            'Fichier GPX
            BarVisible = True
            TimerBar.Enabled = True
            ' A file that throws is reported as in a folder, and the lines below still reset the form.
            Try
                Conversion()
                AfficheResultats()
                Call CreationFichierKML()
                If OpenAuto Then OpenKML()
            Catch ex As Exception
                AfficheErreurFichier(Path.GetFileName(FileInput))
            End Try
        End If
        ' Shared end of both branches; the button comes back only if TestConvertionPossible still
        ' allows it.
        ProgressBar2.Visible = False
        BarVisible = False
        TimerBar.Enabled = False
        ButtonConvertion.Enabled = TestConvertionPossible()
        Me.UseWaitCursor = False
        DoEvents()
    End Sub
    ''' <summary>
    ''' Reports, by its name, a GPX file that could not be converted, in single-file and folder runs alike.
    ''' </summary>
    Private Sub AfficheErreurFichier(ByVal NomFichier As String)
        MsgBox(Trad("Erreur dans le fichier GPX") & ":" & NomFichier & RetourLigne & Trad("Probablement vide") & RetourLigne & Trad("ou ne venant pas d'un log de MK !!!"), MsgBoxStyle.Critical)
    End Sub
    Private Sub AfficheResultats()
        ' Reads the aggregates left by the last Conversion. Maximum labels show the field of the
        ' GPS record held for that maximum, while averages come from Moy with fixed decimals, e.g.
        ' an average altitude of 12.3 shows as "12.30 m". Units are not translated.
        LabelNbMesures.Text = Trad("Nombres de mesure") & ": " & NbMesures.ToString
        LabelHautMax.Text = Trad("Max") & ": " & GPSHaut.GPS.ele.ToString & " m"
        LabelHautMoy.Text = Trad("Moy") & ": " & Format(GPSHaut.Moy, "0.00") & " m"
        LabelSpeedMax.Text = Trad("Max") & ": " & Format(GPSSpeed.GPS.GroundSpeed, "0.0") & " " & "Km/h"
        LabelSpeedMoy.Text = Trad("Moy") & ": " & Format(GPSSpeed.Moy, "0.0") & " " & "Km/h"
        LabelSatMax.Text = Trad("Max") & ": " & GPSSat.GPS.sat.ToString
        LabelSatMoy.Text = Trad("Moy") & ": " & Format(GPSSat.Moy, "0.0")
        LabelSatMin.Text = Trad("Min") & ": " & GPSSatMin.GPS.sat.ToString
        LabelTargetMax.Text = Trad("Max") & ": " & GPSTarget.GPS.TargetDistance.ToString & " m"
        LabelTargetMoy.Text = Trad("Moy") & ": " & Format(GPSTarget.Moy, "0.00") & " m"
    End Sub

    Private Sub CheckBoxGoogleAuto_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxGoogleAuto.CheckedChanged
        OpenAuto = CheckBoxGoogleAuto.Checked
    End Sub
    Private Sub RempliComboBoxLangue()
        Dim Temp() As String
        Dim i As Integer
        ' Adds every language name TradLangDispo returns, then selects LangueTrad. Charge is still
        ' False during Load, so the resulting SelectedIndexChanged does not write it back; a
        ' second call would add the names twice.
        Temp = TradLangDispo()
        For i = 0 To Temp.GetUpperBound(0)
            ComboBoxLangue.Items.Add(Temp(i))
        Next
        ComboBoxLangue.Text = LangueTrad
    End Sub
    Private Sub RempliCasesOptions()
        ' Setting Checked raises each box's CheckedChanged, and because Charge is False here,
        ' ChangeValeursCasesOptions ignores those events.
        CheckBoxCourse.Checked = AffCourse
        CheckBoxTempsVol.Checked = AffFlightTime
        CheckBoxVoltage.Checked = AffVoltage
        CheckBoxRCQualite.Checked = AffRCQuality
        CheckBoxCompas.Checked = AffCompass
        CheckBoxNickAngle.Checked = AffNickAngle
        CheckBoxRollAngle.Checked = AffRollAngle
        CheckBoxNCFlag.Checked = AffNCFlag
        CheckBoxTargetBearing.Checked = AffTargetBearing
        CheckBoxTargetDistance.Checked = AffTargetDistance
        CheckBoxRCSticks.Checked = AffRCSticks
        CheckBoxGPSSticks.Checked = AffGPSSticks
        CheckBoxSpeed.Checked = AffSpeed
        CheckBoxAltitude.Checked = AffAltitude
        CheckBoxSats.Checked = AffSat
        CheckBoxExportCSV.Checked = AffExportCSV
    End Sub
    Private Sub ChangeValeursCasesOptions()
        ' All 16 options are copied whichever box changed. Without this guard, the first box set
        ' by RempliCasesOptions would copy the still-unfilled boxes over their loaded values.
        If Charge Then
            AffCourse = CheckBoxCourse.Checked
            AffFlightTime = CheckBoxTempsVol.Checked
            AffVoltage = CheckBoxVoltage.Checked
            AffRCQuality = CheckBoxRCQualite.Checked
            AffCompass = CheckBoxCompas.Checked
            AffNickAngle = CheckBoxNickAngle.Checked
            AffRollAngle = CheckBoxRollAngle.Checked
            AffNCFlag = CheckBoxNCFlag.Checked
            AffTargetBearing = CheckBoxTargetBearing.Checked
            AffTargetDistance = CheckBoxTargetDistance.Checked
            AffRCSticks = CheckBoxRCSticks.Checked
            AffGPSSticks = CheckBoxGPSSticks.Checked
            AffExportCSV = CheckBoxExportCSV.Checked
            AffSpeed = CheckBoxSpeed.Checked
            AffAltitude = CheckBoxAltitude.Checked
            AffSat = CheckBoxSats.Checked
        End If
    End Sub
    Private Sub AfficheTrad()
        ' Called at Load and after each language change, so every text here is redone from Trad
        ' with the current LangueTrad.
        CheckBoxGoogleAuto.Text = Trad("Lance Google Earth Auto")
        BountonParcourrirSource.Text = Trad("Parcourir") & "..."
        BountonParcourrirSourceDossier.Text = Trad("Dossier") & "..."
        BountonParcourrirDestination.Text = Trad("Parcourir") & "..."
        ButtonConvertion.Text = Trad("Convertion")
        Label1.Text = Trad("Source") & ":"
        Label2.Text = Trad("Destination") & ":"
        LabelHaut.Text = Trad("Altitude")
        LabelSpeed.Text = Trad("Vitesse")
        LabelSat.Text = Trad("Sats")
        LabelTarget.Text = Trad("Distance Cible")
        GroupBoxOptions.Text = Trad("Infomations incluses dans Points de la Trace")
        CheckBoxSpeed.Text = Trad("Vitesse")
        CheckBoxAltitude.Text = Trad("Altitude")
        CheckBoxSats.Text = Trad("Sats")
        CheckBoxCourse.Text = Trad("Direction GPS")
        CheckBoxTempsVol.Text = Trad("Temps de Vol")
        CheckBoxVoltage.Text = Trad("Voltage")
        CheckBoxRCQualite.Text = Trad("Qualité RC")
        CheckBoxCompas.Text = Trad("Boussole")
        CheckBoxNickAngle.Text = Trad("Angle Tangage")
        CheckBoxRollAngle.Text = Trad("Angle Roulis")
        CheckBoxNCFlag.Text = Trad("Etats NC")
        CheckBoxTargetBearing.Text = Trad("Axe Cible")
        CheckBoxTargetDistance.Text = Trad("Distance Cible")
        CheckBoxRCSticks.Text = Trad("Position Manettes")
        CheckBoxGPSSticks.Text = Trad("Correction GPS")

    End Sub
    Private Sub OuvreOptions()
        ' Width 445 is the closed layout and 770 the open one; the arrow points the way the next
        ' click moves the edge.
        Select Case OptionsOuvert
            Case False
                Me.Width = 445
                ButtonOuvert.Text = ">>"
            Case True
                Me.Width = 770
                ButtonOuvert.Text = "<<"
        End Select
    End Sub


    Private Sub ButtonOuvert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOuvert.Click
        ' The flag is flipped first so OuvreOptions applies the new state.
        OptionsOuvert = Not OptionsOuvert
        OuvreOptions()
    End Sub

    Private Sub ComboBoxLangue_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxLangue.SelectedIndexChanged
        ' Ignored during Load, where setting ComboBoxLangue.Text raises this event with the value
        ' just loaded.
        If Charge Then
            LangueTrad = ComboBoxLangue.Text
            AfficheTrad()
        End If
    End Sub

    ''' <summary>
    ''' Each option box handler below calls the same copy. A new option needs a line in
    ''' RempliCasesOptions, a line in ChangeValeursCasesOptions and a handler like these.
    ''' </summary>
    Private Sub CheckBoxCourse_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxCourse.CheckedChanged
        ChangeValeursCasesOptions()
    End Sub

    Private Sub CheckBoxTempsVol_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxTempsVol.CheckedChanged
        ChangeValeursCasesOptions()
    End Sub

    Private Sub CheckBoxVoltage_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxVoltage.CheckedChanged
        ChangeValeursCasesOptions()
    End Sub

    Private Sub CheckBoxRCQualite_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxRCQualite.CheckedChanged
        ChangeValeursCasesOptions()
    End Sub

    Private Sub CheckBoxCompas_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxCompas.CheckedChanged
        ChangeValeursCasesOptions()
    End Sub

    Private Sub CheckBoxNickAngle_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxNickAngle.CheckedChanged
        ChangeValeursCasesOptions()
    End Sub

    Private Sub CheckBoxRollAngle_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxRollAngle.CheckedChanged
        ChangeValeursCasesOptions()
    End Sub

    Private Sub CheckBoxNCFlag_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxNCFlag.CheckedChanged
        ChangeValeursCasesOptions()
    End Sub

    Private Sub CheckBoxTargetBearing_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxTargetBearing.CheckedChanged
        ChangeValeursCasesOptions()
    End Sub

    Private Sub CheckBoxTargetDistance_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxTargetDistance.CheckedChanged
        ChangeValeursCasesOptions()
    End Sub

    Private Sub CheckBoxRCSticks_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxRCSticks.CheckedChanged
        ChangeValeursCasesOptions()
    End Sub

    Private Sub CheckBoxGPSSticks_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxGPSSticks.CheckedChanged
        ChangeValeursCasesOptions()
    End Sub

    Private Sub CheckBoxExportCSV_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxExportCSV.CheckedChanged
        ChangeValeursCasesOptions()
    End Sub

    Private Sub CheckBoxSats_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxSats.CheckedChanged
        ChangeValeursCasesOptions()
    End Sub

    Private Sub CheckBoxAltitude_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxAltitude.CheckedChanged
        ChangeValeursCasesOptions()
    End Sub

    Private Sub CheckBoxSpeed_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxSpeed.CheckedChanged
        ChangeValeursCasesOptions()
    End Sub

    Private Sub TimerBar_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerBar.Tick
        ' BarMax is raised to BarValue first because a ProgressBar throws if Value exceeds
        ' Maximum: with BarMax 100 and BarValue 120, both become 120.
        If BarMax < BarValue Then BarMax = BarValue

        ProgressBar2.Maximum = BarMax
        ProgressBar2.Value = BarValue
        ProgressBar2.Visible = BarVisible
        ' This timer runs on the UI thread, so its ticks are delivered only while messages are
        ' pumped, such as during the DoEvents calls of the conversion run.
        Refresh()
        DoEvents()
    End Sub
End Class
