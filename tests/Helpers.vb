Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Puts the program's module state back to its defaults, with its folders in a new temporary
''' folder, and writes MK GPX logs.
''' </summary>
Module Helpers
    ''' <summary>
    ''' Root temporary folder for the current test. Reset gives it a new GUID each time, so no test
    ''' sees files left by another, and AppPath, PathConfig and every NewDir folder sit under it.
    ''' </summary>
    Public Dossier As String

    ''' <summary>
    ''' Sets the paths before Redemarre clears the in-memory state. AppPath must exist before the
    ''' copy, because File.Copy throws when the target folder is missing. PathConfig is only named
    ''' here and is not created.
    ''' </summary>
    Public Sub Reset()
        Dossier = Path.Combine(Path.GetTempPath(), "mkgpx-" & Guid.NewGuid.ToString("N"))
        AppPath = Path.Combine(Dossier, "app")
        PathConfig = Path.Combine(Dossier, "config")
        Directory.CreateDirectory(AppPath)
        ' Copies the language file from the test output folder into AppPath, where the language
        ' test reads and counts it. File.Copy throws if English.lang.xml was not copied next to
        ' the test assembly.
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "English.lang.xml"), Path.Combine(AppPath, "English.lang.xml"))
        Redemarre()
    End Sub

    ''' <summary>
    ''' As at a new start of the program: defaults in memory, nothing read yet.
    ''' </summary>
    Public Sub Redemarre()
        ' Invariant culture makes numbers format with a dot, as in the CSV row "12.5". A test that
        ' wants French commas sets fr-FR after this.
        Threading.Thread.CurrentThread.CurrentCulture = Globalization.CultureInfo.InvariantCulture
        Dim prog As Assembly = GetType(FrmMain).Assembly
        ' Reflection reaches the non-public static fields ConfigChargee and FichierLangCharger and
        ' puts them back to False and "". The settings test relies on this after closing the form.
        ' If a field is renamed, GetField returns Nothing and SetValue throws.
        prog.GetType("MKGPXtoMKL.ModDataConfig").GetField("ConfigChargee", BindingFlags.NonPublic Or BindingFlags.Static).SetValue(Nothing, False)
        prog.GetType("MKGPXtoMKL.ModTrad").GetField("FichierLangCharger", BindingFlags.NonPublic Or BindingFlags.Static).SetValue(Nothing, "")
        ' Start-of-program defaults: French, options panel open ("<<" in the start test), no
        ' paths, and every trace-point line shown.
        LangueTrad = "Français"
        PathSave = "" : PathLoad = "" : FileInput = ""
        OpenAuto = False : OptionsOuvert = True : AffExportCSV = False
        AffSpeed = True : AffAltitude = True : AffSat = True : AffCourse = True : AffFlightTime = True
        AffVoltage = True : AffRCQuality = True : AffCompass = True : AffNickAngle = True : AffRollAngle = True
        AffNCFlag = True : AffTargetBearing = True : AffTargetDistance = True : AffRCSticks = True : AffGPSSticks = True
    End Sub

    ''' <summary>
    ''' CreateDirectory does nothing when the folder already exists, so two calls with the same name
    ''' return the same folder.
    ''' </summary>
    Public Function NewDir(ByVal name As String) As String
        Dim d As String = Path.Combine(Dossier, name)
        Directory.CreateDirectory(d)
        Return d
    End Function

    ''' <summary>
    ''' One track point of an MK log: point i is one second after 14:22:00, i satellites plus six.
    ''' </summary>
    Public Function Pt(ByVal i As Integer, ByVal lat As String, ByVal lon As String, ByVal ele As String, Optional ByVal nc As Integer = 1, Optional ByVal speed As Integer = 0, Optional ByVal target As Integer = 0) As String
        ' {3:00} pads i to two digits, so the time is only valid for i from 0 to 59. For Pt(1, …,
        ' 4, 500, 125): sat 7, Course 10, FlightTime 11, Compass 20, NCFlag 4, GroundSpeed 500,
        ' TargetDistance 125.
        Return String.Format("<trkpt lat=""{0}"" lon=""{1}""><ele>{2}</ele><time>2010-05-20T14:22:{3:00}Z</time><sat>{4}</sat><extensions>" &
            "<Course>{5}</Course><GroundSpeed>{6}</GroundSpeed><FlightTime>{7}</FlightTime><Voltage>11.5</Voltage><RCQuality>190</RCQuality>" &
            "<Compass>{8}</Compass><NickAngle>-3</NickAngle><RollAngle>4</RollAngle><NCFlag>{9}</NCFlag><TargetBearing>45</TargetBearing>" &
            "<TargetDistance>{10}</TargetDistance><RCSticks>1,2,3,0</RCSticks><GPSSticks>5,6,7,0</GPSSticks></extensions></trkpt>",
            lat, lon, ele, i, i + 6, i * 10, speed, 10 + i, i * 20, nc, target)
    End Function

    ''' <summary>
    ''' Writes a complete GPX file from the given trkpt strings joined by line feeds, overwriting
    ''' any file with the same name, and returns its full path.
    ''' </summary>
    Public Function Gpx(ByVal dir As String, ByVal name As String, ByVal ParamArray points() As String) As String
        Dim f As String = Path.Combine(dir, name)
        File.WriteAllText(f, "<?xml version=""1.0"" encoding=""UTF-8""?>" & vbLf & "<gpx creator=""NC"" version=""1.0""><trk><name>MK GPX-Log</name><trkseg>" & vbLf &
                          String.Join(vbLf, points) & vbLf & "</trkseg></trk></gpx>")
        Return f
    End Function

    ''' <summary>
    ''' A flight of four points near 45.1 N 5.2 E.
    ''' </summary>
    Public Function Vol(ByVal dir As String, Optional ByVal name As String = "vol.gpx") As String
        ' Worked values the job tests check: highest ele is 30.5 (point 1), highest GroundSpeed
        ' 1000, fewest sats 6, largest TargetDistance 125. The NC flags are 1, 4, 0, 1, and the
        ' first time, 14:22:00, gives the KML name 2010-05-20T142200Z.KML.
        Return Gpx(dir, name, Pt(0, "+45.100000", "+5.200000", "10.5"), Pt(1, "+45.101000", "+5.201000", "30.5", 4, 500, 125),
                   Pt(2, "+45.102000", "+5.202000", "20.0", 0, 1000), Pt(3, "+45.103000", "+5.203000", "0", 1, 0, 40))
    End Function

    ''' <summary>
    ''' DoEvents lets Load and other queued messages run, so callers can assert on the form straight
    ''' away.
    ''' </summary>
    Public Function OpenForm() As FrmMain
        Dim f As New FrmMain
        f.Show()
        Application.DoEvents()
        Return f
    End Function

    ''' <summary>
    ''' Destination is set before source, the order in which the destination test sees the button
    ''' become enabled. PerformClick raises Click only when the button can be selected, so with a
    ''' disabled button nothing is converted.
    ''' </summary>
    Public Function Convert(ByVal source As String, ByVal destination As String, ByVal f As FrmMain) As FrmMain
        f.TextPathDestination.Text = destination
        f.TextPathSource.Text = source
        f.ButtonConvertion.PerformClick()
        Return f
    End Function
End Module

''' <summary>
''' Answers each message box the program shows with the button named Answer, or OK, and keeps
''' its text. Made on the thread that shows the boxes.
''' </summary>
Friend Class MsgBoxes
    Implements IDisposable
    ''' <summary>
    ''' Message texts in the order the boxes were seen.
    ''' </summary>
    Public ReadOnly Texts As New List(Of String)
    Public Answer As String
    ''' <summary>
    ''' HashSet.Add returns False for a form already handled, so a box still visible on a later tick
    ''' is neither recorded nor clicked twice.
    ''' </summary>
    Private ReadOnly Faites As New HashSet(Of Form)
    ''' <summary>
    ''' A WinForms Timer ticks through the message loop of the thread that made it. A modal box runs
    ''' that loop, so the ticks still come while the program waits on the box.
    ''' </summary>
    Private WithEvents Minuteur As New Timer With {.Interval = 50}

    Public Sub New(Optional ByVal answer As String = "OK")
        Me.Answer = answer
        Minuteur.Start()
    End Sub

    Private Sub Minuteur_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Minuteur.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            ' Message boxes are recognised by their non-public msgbox_text field. FrmMain, the
            ' splash and other forms lack it and are skipped.
            Dim texte As FieldInfo = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
            If texte Is Nothing OrElse Not f.Visible OrElse Not Faites.Add(f) Then Continue For
            Texts.Add(CStr(texte.GetValue(f)))
            For Each b As Button In f.Controls.OfType(Of Button)()
                ' Ampersands are removed because they mark mnemonics in button text. If no button
                ' matches Answer, OK is clicked, and Exit For stops after one click.
                If b.Text.Replace("&", "") = Answer OrElse b.Text = "OK" Then b.PerformClick() : Exit For
            Next
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Once disposed, boxes are no longer answered, so any box shown later stays open.
        Minuteur.Dispose()
    End Sub
End Class
