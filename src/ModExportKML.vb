''' <summary>
''' Builds a KML document for one recorded flight as a single string and writes it to a file named
''' after the first point's time. CreationFichierKML drives everything. KMLEntete resets the private
''' buffer Ligne, writes the header and the six icon styles, and opens the track Placemark.
''' KMLCoordinates closes that Placemark, KMLPointsTrace adds one styled placemark per recorded
''' point, a statistics folder follows, and KMLPied closes the document. Every helper appends to
''' Ligne, so the calls only produce well-formed XML in the order CreationFichierKML uses, and
''' numbers pass through VirguleToPoint so decimals use a period.
''' </summary>
Module ModExportKML

    ''' <summary>
    ''' Set True by KMLEntete when a new document starts and False only after the file has been
    ''' saved, so it stays True if any step in between throws.
    ''' </summary>
    Public KMLOuvert As Boolean
    ''' <summary>
    ''' Full path of the last KML file built, set at the start of CreationFichierKML and passed to
    ''' SauveFichierTexte at the end.
    ''' </summary>
    Public FichierKML As String = ""
    ''' <summary>
    ''' Buffer that holds the whole KML text while it is being built; KMLEntete clears it and every
    ''' other helper only appends, so it is only meaningful after KMLEntete has run.
    ''' </summary>
    Private Ligne As String = ""
    ''' <summary>
    ''' Prebuilt coordinate list for the track line, inserted verbatim by KMLCoordinates; it must
    ''' already be in KML "lon,lat,alt" form with period decimals, since it gets no conversion here.
    ''' </summary>
    Public LigneCoordonnes As String = ""

    '-------------------------------------------------------------------------------
    Public Function VirguleToPoint(ByVal LaString As String) As String

        ' Variables
        Dim NumCar As Integer
        Dim Res As String

        ' Rebuilds the string one character at a time, copying each character and writing "."
        ' wherever a "," appears, so "45,123456" becomes "45.123456" and a string without commas
        ' comes back unchanged.
        Res = ""
        If InStr(LaString, ",", CompareMethod.Text) > -1 Then
            For NumCar = 1 To Len(LaString)
                If Mid(LaString, NumCar, 1) <> "," Then
                    Res = Res & Mid(LaString, NumCar, 1)
                Else
                    Res = Res & "."
                End If
            Next NumCar
            Return Res
        Else
            Return LaString
        End If
    End Function

    '-------------------------------------------------------------------------------
    Public Sub CreationFichierKML()
        ' Entry point of the export. The file name joins PathSave, a backslash, the time of
        ' GPSTous(0) with its colons removed, and ".KML", so a time of "12:34:56" gives
        ' "123456.KML"; colons are not allowed in Windows file names. GPSTous must hold at least
        ' one point, or the index fails.
        FichierKML = PathSave & "\" & GPSTous(0).time.Replace(":", "") & ".KML"

        ' Order matters: KMLEntete clears Ligne and leaves the track Placemark and its LineString
        ' open, and KMLCoordinates is the step that closes them, so nothing may be appended
        ' between the two.
        KMLEntete()
        KMLCoordinates()
        KMLPointsTrace()

        ' Opens a second folder holding the summary markers; it is closed after the seven
        ' KMLAddPlaceMark calls below.
        Ligne = Ligne & RetourLigne & "<Folder>"
        Ligne = Ligne & RetourLigne & "<name>" & Trad("Statistics") & "</name>"

        ' Flight duration counts both end seconds, so DureeDebut 100 and DureeFin 159 give 60 s.
        ' The per-mode durations follow on a second line, separated by " / ".
        Ligne = Ligne & RetourLigne & "<description>" & Trad("Durée du Vol") & ": " & (DureeFin - DureeDebut + 1).ToString & " s" & _
        RetourLigne & Trad("Libre") & ": " & DureeModeLibre.ToString & " / " & Trad("Aide") & ": " & DureeModeAide.ToString & _
        " / " & Trad("Home") & ": " & DureeModeHome.ToString & " / " & Trad("Cherche") & ": " & DureeModeChercheCible.ToString & _
        "</description>"

        ' Each of these calls uses the GPSStats overload with Extrude True, so every summary
        ' marker gets a line down to the ground. A marker whose latitude or longitude is exactly
        ' zero is left out, so the folder can hold fewer than seven placemarks.
        KMLAddPlaceMark(GPSPointDebut, True)
        KMLAddPlaceMark(GPSHaut, True)
        KMLAddPlaceMark(GPSSpeed, True)
        KMLAddPlaceMark(GPSSat, True)
        KMLAddPlaceMark(GPSSatMin, True)
        KMLAddPlaceMark(GPSTarget, True)
        KMLAddPlaceMark(GPSPointFin, True)

        Ligne = Ligne & RetourLigne & "</Folder>"

        ' Appends the document-level description, name and open flag, then closes the Document and
        ' kml elements. It has to come last.
        KMLPied()

        ' The whole document is written in one call, from the complete Ligne string.
        SauveFichierTexte(FichierKML, Ligne)

        ' Cleared only once the file has been saved, marking the build as finished.
        KMLOuvert = False

    End Sub

    '-------------------------------------------------------------------------------
    Private Sub KMLEntete()

        ' Starts a new document: marks the export as in progress, empties the buffer, writes the
        ' XML declaration, the kml root and Document, defines the icon styles, and opens the track
        ' Placemark.
        KMLOuvert = True
        Ligne = ""
        Ligne = "<?xml version=" & Chr(34) & "1.0" & Chr(34) & " encoding=" & Chr(34) & "UTF-8" & Chr(34) & "?>"
        ' KML 2.0 namespace on the root element. Viewers use it to read the elements that follow.
        Ligne = Ligne & RetourLigne & "<kml xmlns=" & Chr(34) & "http://earth.google.com/kml/2.0" & Chr(34) & ">"
        Ligne = Ligne & RetourLigne & "<Document>"
        ' These six calls define the style ids that KMLAddPlaceMark refers to through styleUrl, so
        ' renaming an id in an Icon sub also means changing the matching styleUrl string there.
        IconNormal()
        IconHome()
        IconAide()
        IconCible()
        IconCibleHome()
        IconCibleAide()
        ' This Placemark and the LineString opened below are left open on purpose. KMLCoordinates
        ' adds the coordinates and closes both.
        Ligne = Ligne & RetourLigne & "<Placemark>"
        ' The track name shows NbMesures, the point count, between translated words.
        Ligne = Ligne & RetourLigne & "<name>" & Trad("Trace") & " " & NbMesures.ToString & " " & Trad("points") & "</name>"
        Ligne = Ligne & RetourLigne & "<visibility>1</visibility>"
        Ligne = Ligne & RetourLigne & "<Style>"
        Ligne = Ligne & RetourLigne & "<LineStyle>"
        ' KML colours are written alpha, blue, green, red. ff00ffff is an opaque line with full
        ' green and red, which is yellow.
        Ligne = Ligne & RetourLigne & "<color>ff00ffff</color>"
        Ligne = Ligne & RetourLigne & "</LineStyle>"
        Ligne = Ligne & RetourLigne & "<PolyStyle>"
        ' 7f00ff00 has alpha 7f, roughly half transparent, and full green only, giving a
        ' semi-transparent green fill.
        Ligne = Ligne & RetourLigne & "<color>7f00ff00</color>"
        Ligne = Ligne & RetourLigne & "</PolyStyle>"
        Ligne = Ligne & RetourLigne & "</Style>"
        Ligne = Ligne & RetourLigne & "<LineString>"
        Ligne = Ligne & RetourLigne & "<tessellate>1</tessellate>"
        ' relativeToGround makes the altitudes in LigneCoordonnes heights above the terrain, not
        ' above sea level.
        Ligne = Ligne & RetourLigne & "<altitudeMode>relativeToGround</altitudeMode>"

    End Sub

    '-------------------------------------------------------------------------------
    Private Sub IconNormal()
        ' Defines the style map msn_shaded_dot used for free-flight points. Its normal state
        ' points to sn_shaded_dot and its highlight state to sh_shaded_dot, both defined just
        ' below.
        Ligne = Ligne & RetourLigne & "<StyleMap id=" & Chr(34) & "msn_shaded_dot" & Chr(34) & ">"
        Ligne = Ligne & RetourLigne & Chr(9) & "<Pair>"
        Ligne = Ligne & RetourLigne & Chr(9) & Chr(9) & "<key>normal</key>"
        Ligne = Ligne & RetourLigne & Chr(9) & Chr(9) & "<styleUrl>#sn_shaded_dot</styleUrl>"
        Ligne = Ligne & RetourLigne & "</Pair>"
        Ligne = Ligne & RetourLigne & "<Pair>"
        Ligne = Ligne & RetourLigne & Chr(9) & "    <key>highlight</key>"
        Ligne = Ligne & RetourLigne & Chr(9) & "    <styleUrl>#sh_shaded_dot</styleUrl>"
        Ligne = Ligne & RetourLigne & "</Pair>"
        Ligne = Ligne & RetourLigne & "</StyleMap>"
        Ligne = Ligne & RetourLigne & "<Style id=" & Chr(34) & "sn_shaded_dot" & Chr(34) & ">"
        Ligne = Ligne & RetourLigne & Chr(9) & "<IconStyle>"
        ' The normal icon of this style is drawn at 0.4, smaller than the 0.6 used by the other
        ' five styles, while its highlight state scales icon and label to 1.0.
        Ligne = Ligne & RetourLigne & Chr(9) & Chr(9) & "<scale>0.4</scale>"
        Ligne = Ligne & RetourLigne & Chr(9) & Chr(9) & "<Icon>"
        Ligne = Ligne & RetourLigne & Chr(9) & Chr(9) & Chr(9) & "<href>http://maps.google.com/mapfiles/kml/shapes/shaded_dot.png</href>"
        Ligne = Ligne & RetourLigne & Chr(9) & Chr(9) & "</Icon>"
        Ligne = Ligne & RetourLigne & Chr(9) & "</IconStyle>"
        Ligne = Ligne & RetourLigne & Chr(9) & "<LabelStyle>"
        Ligne = Ligne & RetourLigne & Chr(9) & Chr(9) & "<scale>0.4</scale>"
        Ligne = Ligne & RetourLigne & Chr(9) & "</LabelStyle>"
        Ligne = Ligne & RetourLigne & Chr(9) & "<ListStyle>"
        Ligne = Ligne & RetourLigne & Chr(9) & "</ListStyle>"
        Ligne = Ligne & RetourLigne & "</Style>"
        Ligne = Ligne & RetourLigne & Chr(9) & "<Style id=" & Chr(34) & "sh_shaded_dot" & Chr(34) & ">"
        Ligne = Ligne & RetourLigne & "<IconStyle>"
        Ligne = Ligne & RetourLigne & Chr(9) & "<scale>1.0</scale>"
        Ligne = Ligne & RetourLigne & Chr(9) & "<Icon>"
        Ligne = Ligne & RetourLigne & Chr(9) & Chr(9) & "<href>http://maps.google.com/mapfiles/kml/shapes/shaded_dot.png</href>"
        Ligne = Ligne & RetourLigne & Chr(9) & "</Icon>"
        Ligne = Ligne & RetourLigne & "</IconStyle>"
        Ligne = Ligne & RetourLigne & "<LabelStyle>"
        Ligne = Ligne & RetourLigne & Chr(9) & "<scale>1.0</scale>"
        Ligne = Ligne & RetourLigne & "</LabelStyle>"
        Ligne = Ligne & RetourLigne & "<ListStyle>"
        Ligne = Ligne & RetourLigne & "</ListStyle>"
        Ligne = Ligne & RetourLigne & "</Style>"

    End Sub

    '-------------------------------------------------------------------------------
    Private Sub IconAide()
        ' Same layout as IconNormal, but with the "_aide" ids and icon image. KMLAddPlaceMark uses
        ' it for points whose PH bit is set without CH or the target bit.
        Ligne = Ligne & RetourLigne & "<StyleMap id=" & Chr(34) & "msn_shaded_dot_aide" & Chr(34) & ">"
        Ligne = Ligne & RetourLigne & Chr(9) & "<Pair>"
        Ligne = Ligne & RetourLigne & Chr(9) & Chr(9) & "<key>normal</key>"
        Ligne = Ligne & RetourLigne & Chr(9) & Chr(9) & "<styleUrl>#sn_shaded_dot_aide</styleUrl>"
        Ligne = Ligne & RetourLigne & "</Pair>"
        Ligne = Ligne & RetourLigne & "<Pair>"
        Ligne = Ligne & RetourLigne & Chr(9) & "    <key>highlight</key>"
        Ligne = Ligne & RetourLigne & Chr(9) & "    <styleUrl>#sh_shaded_dot_aide</styleUrl>"
        Ligne = Ligne & RetourLigne & "</Pair>"
        Ligne = Ligne & RetourLigne & "</StyleMap>"
        Ligne = Ligne & RetourLigne & "<Style id=" & Chr(34) & "sn_shaded_dot_aide" & Chr(34) & ">"
        Ligne = Ligne & RetourLigne & Chr(9) & "<IconStyle>"
        Ligne = Ligne & RetourLigne & Chr(9) & Chr(9) & "<scale>0.6</scale>"
        Ligne = Ligne & RetourLigne & Chr(9) & Chr(9) & "<Icon>"
        Ligne = Ligne & RetourLigne & Chr(9) & Chr(9) & Chr(9) & "<href>http://www.icons.example/googleimages/shaded_dot_aide.png</href>"
        Ligne = Ligne & RetourLigne & Chr(9) & Chr(9) & "</Icon>"
        Ligne = Ligne & RetourLigne & Chr(9) & "</IconStyle>"
        Ligne = Ligne & RetourLigne & Chr(9) & "<LabelStyle>"
        Ligne = Ligne & RetourLigne & Chr(9) & Chr(9) & "<scale>0.4</scale>"
        Ligne = Ligne & RetourLigne & Chr(9) & "</LabelStyle>"
        Ligne = Ligne & RetourLigne & Chr(9) & "<ListStyle>"
        Ligne = Ligne & RetourLigne & Chr(9) & "</ListStyle>"
        Ligne = Ligne & RetourLigne & "</Style>"
        Ligne = Ligne & RetourLigne & Chr(9) & "<Style id=" & Chr(34) & "sh_shaded_dot_aide" & Chr(34) & ">"
        Ligne = Ligne & RetourLigne & "<IconStyle>"
        Ligne = Ligne & RetourLigne & Chr(9) & "<scale>1.0</scale>"
        Ligne = Ligne & RetourLigne & Chr(9) & "<Icon>"
        Ligne = Ligne & RetourLigne & Chr(9) & Chr(9) & "<href>http://www.icons.example/googleimages/shaded_dot_aide.png</href>"
        Ligne = Ligne & RetourLigne & Chr(9) & "</Icon>"
        Ligne = Ligne & RetourLigne & "</IconStyle>"
        Ligne = Ligne & RetourLigne & "<LabelStyle>"
        Ligne = Ligne & RetourLigne & Chr(9) & "<scale>1.0</scale>"
        Ligne = Ligne & RetourLigne & "</LabelStyle>"
        Ligne = Ligne & RetourLigne & "<ListStyle>"
        Ligne = Ligne & RetourLigne & "</ListStyle>"
        Ligne = Ligne & RetourLigne & "</Style>"

    End Sub

    '-------------------------------------------------------------------------------
    Private Sub IconHome()
        ' Same layout with the "_home" ids. It is chosen for points with the CH bit set and the
        ' target bit clear.
        Ligne = Ligne & RetourLigne & "<StyleMap id=" & Chr(34) & "msn_shaded_dot_home" & Chr(34) & ">"
        Ligne = Ligne & RetourLigne & Chr(9) & "<Pair>"
        Ligne = Ligne & RetourLigne & Chr(9) & Chr(9) & "<key>normal</key>"
        Ligne = Ligne & RetourLigne & Chr(9) & Chr(9) & "<styleUrl>#sn_shaded_dot_home</styleUrl>"
        Ligne = Ligne & RetourLigne & "</Pair>"
        Ligne = Ligne & RetourLigne & "<Pair>"
        Ligne = Ligne & RetourLigne & Chr(9) & "    <key>highlight</key>"
        Ligne = Ligne & RetourLigne & Chr(9) & "    <styleUrl>#sh_shaded_dot_home</styleUrl>"
        Ligne = Ligne & RetourLigne & "</Pair>"
        Ligne = Ligne & RetourLigne & "</StyleMap>"
        Ligne = Ligne & RetourLigne & "<Style id=" & Chr(34) & "sn_shaded_dot_home" & Chr(34) & ">"
        Ligne = Ligne & RetourLigne & Chr(9) & "<IconStyle>"
        Ligne = Ligne & RetourLigne & Chr(9) & Chr(9) & "<scale>0.6</scale>"
        Ligne = Ligne & RetourLigne & Chr(9) & Chr(9) & "<Icon>"
        Ligne = Ligne & RetourLigne & Chr(9) & Chr(9) & Chr(9) & "<href>http://www.icons.example/googleimages/shaded_dot_home.png</href>"
        Ligne = Ligne & RetourLigne & Chr(9) & Chr(9) & "</Icon>"
        Ligne = Ligne & RetourLigne & Chr(9) & "</IconStyle>"
        Ligne = Ligne & RetourLigne & Chr(9) & "<LabelStyle>"
        Ligne = Ligne & RetourLigne & Chr(9) & Chr(9) & "<scale>0.4</scale>"
        Ligne = Ligne & RetourLigne & Chr(9) & "</LabelStyle>"
        Ligne = Ligne & RetourLigne & Chr(9) & "<ListStyle>"
        Ligne = Ligne & RetourLigne & Chr(9) & "</ListStyle>"
        Ligne = Ligne & RetourLigne & "</Style>"
        Ligne = Ligne & RetourLigne & Chr(9) & "<Style id=" & Chr(34) & "sh_shaded_dot_home" & Chr(34) & ">"
        Ligne = Ligne & RetourLigne & "<IconStyle>"
        Ligne = Ligne & RetourLigne & Chr(9) & "<scale>1.0</scale>"
        Ligne = Ligne & RetourLigne & Chr(9) & "<Icon>"
        Ligne = Ligne & RetourLigne & Chr(9) & Chr(9) & "<href>http://www.icons.example/googleimages/shaded_dot_home.png</href>"
        Ligne = Ligne & RetourLigne & Chr(9) & "</Icon>"
        Ligne = Ligne & RetourLigne & "</IconStyle>"
        Ligne = Ligne & RetourLigne & "<LabelStyle>"
        Ligne = Ligne & RetourLigne & Chr(9) & "<scale>1.0</scale>"
        Ligne = Ligne & RetourLigne & "</LabelStyle>"
        Ligne = Ligne & RetourLigne & "<ListStyle>"
        Ligne = Ligne & RetourLigne & "</ListStyle>"
        Ligne = Ligne & RetourLigne & "</Style>"
    End Sub

    '-------------------------------------------------------------------------------
    Private Sub IconCible()
        ' Same layout with the "_cible" ids. It is used when the target bit is set but neither CH
        ' nor PH is.
        Ligne = Ligne & RetourLigne & "<StyleMap id=" & Chr(34) & "msn_shaded_dot_cible" & Chr(34) & ">"
        Ligne = Ligne & RetourLigne & Chr(9) & "<Pair>"
        Ligne = Ligne & RetourLigne & Chr(9) & Chr(9) & "<key>normal</key>"
        Ligne = Ligne & RetourLigne & Chr(9) & Chr(9) & "<styleUrl>#sn_shaded_dot_cible</styleUrl>"
        Ligne = Ligne & RetourLigne & "</Pair>"
        Ligne = Ligne & RetourLigne & "<Pair>"
        Ligne = Ligne & RetourLigne & Chr(9) & "    <key>highlight</key>"
        Ligne = Ligne & RetourLigne & Chr(9) & "    <styleUrl>#sh_shaded_dot_cible</styleUrl>"
        Ligne = Ligne & RetourLigne & "</Pair>"
        Ligne = Ligne & RetourLigne & "</StyleMap>"
        Ligne = Ligne & RetourLigne & "<Style id=" & Chr(34) & "sn_shaded_dot_cible" & Chr(34) & ">"
        Ligne = Ligne & RetourLigne & Chr(9) & "<IconStyle>"
        Ligne = Ligne & RetourLigne & Chr(9) & Chr(9) & "<scale>0.6</scale>"
        Ligne = Ligne & RetourLigne & Chr(9) & Chr(9) & "<Icon>"
        Ligne = Ligne & RetourLigne & Chr(9) & Chr(9) & Chr(9) & "<href>http://www.icons.example/googleimages/shaded_dot_cible.png</href>"
        Ligne = Ligne & RetourLigne & Chr(9) & Chr(9) & "</Icon>"
        Ligne = Ligne & RetourLigne & Chr(9) & "</IconStyle>"
        Ligne = Ligne & RetourLigne & Chr(9) & "<LabelStyle>"
        Ligne = Ligne & RetourLigne & Chr(9) & Chr(9) & "<scale>0.4</scale>"
        Ligne = Ligne & RetourLigne & Chr(9) & "</LabelStyle>"
        Ligne = Ligne & RetourLigne & Chr(9) & "<ListStyle>"
        Ligne = Ligne & RetourLigne & Chr(9) & "</ListStyle>"
        Ligne = Ligne & RetourLigne & "</Style>"
        Ligne = Ligne & RetourLigne & Chr(9) & "<Style id=" & Chr(34) & "sh_shaded_dot_cible" & Chr(34) & ">"
        Ligne = Ligne & RetourLigne & "<IconStyle>"
        Ligne = Ligne & RetourLigne & Chr(9) & "<scale>1.0</scale>"
        Ligne = Ligne & RetourLigne & Chr(9) & "<Icon>"
        Ligne = Ligne & RetourLigne & Chr(9) & Chr(9) & "<href>http://www.icons.example/googleimages/shaded_dot_cible.png</href>"
        Ligne = Ligne & RetourLigne & Chr(9) & "</Icon>"
        Ligne = Ligne & RetourLigne & "</IconStyle>"
        Ligne = Ligne & RetourLigne & "<LabelStyle>"
        Ligne = Ligne & RetourLigne & Chr(9) & "<scale>1.0</scale>"
        Ligne = Ligne & RetourLigne & "</LabelStyle>"
        Ligne = Ligne & RetourLigne & "<ListStyle>"
        Ligne = Ligne & RetourLigne & "</ListStyle>"
        Ligne = Ligne & RetourLigne & "</Style>"
    End Sub

    '-------------------------------------------------------------------------------
    Private Sub IconCibleHome()
        ' Same layout with the "_cible_home" ids. It is used when both the target bit and CH are
        ' set.
        Ligne = Ligne & RetourLigne & "<StyleMap id=" & Chr(34) & "msn_shaded_dot_cible_home" & Chr(34) & ">"
        Ligne = Ligne & RetourLigne & Chr(9) & "<Pair>"
        Ligne = Ligne & RetourLigne & Chr(9) & Chr(9) & "<key>normal</key>"
        Ligne = Ligne & RetourLigne & Chr(9) & Chr(9) & "<styleUrl>#sn_shaded_dot_cible_home</styleUrl>"
        Ligne = Ligne & RetourLigne & "</Pair>"
        Ligne = Ligne & RetourLigne & "<Pair>"
        Ligne = Ligne & RetourLigne & Chr(9) & "    <key>highlight</key>"
        Ligne = Ligne & RetourLigne & Chr(9) & "    <styleUrl>#sh_shaded_dot_cible_home</styleUrl>"
        Ligne = Ligne & RetourLigne & "</Pair>"
        Ligne = Ligne & RetourLigne & "</StyleMap>"
        Ligne = Ligne & RetourLigne & "<Style id=" & Chr(34) & "sn_shaded_dot_cible_home" & Chr(34) & ">"
        Ligne = Ligne & RetourLigne & Chr(9) & "<IconStyle>"
        Ligne = Ligne & RetourLigne & Chr(9) & Chr(9) & "<scale>0.6</scale>"
        Ligne = Ligne & RetourLigne & Chr(9) & Chr(9) & "<Icon>"
        Ligne = Ligne & RetourLigne & Chr(9) & Chr(9) & Chr(9) & "<href>http://www.icons.example/googleimages/shaded_dot_cible_home.png</href>"
        Ligne = Ligne & RetourLigne & Chr(9) & Chr(9) & "</Icon>"
        Ligne = Ligne & RetourLigne & Chr(9) & "</IconStyle>"
        Ligne = Ligne & RetourLigne & Chr(9) & "<LabelStyle>"
        Ligne = Ligne & RetourLigne & Chr(9) & Chr(9) & "<scale>0.4</scale>"
        Ligne = Ligne & RetourLigne & Chr(9) & "</LabelStyle>"
        Ligne = Ligne & RetourLigne & Chr(9) & "<ListStyle>"
        Ligne = Ligne & RetourLigne & Chr(9) & "</ListStyle>"
        Ligne = Ligne & RetourLigne & "</Style>"
        Ligne = Ligne & RetourLigne & Chr(9) & "<Style id=" & Chr(34) & "sh_shaded_dot_cible_home" & Chr(34) & ">"
        Ligne = Ligne & RetourLigne & "<IconStyle>"
        Ligne = Ligne & RetourLigne & Chr(9) & "<scale>1.0</scale>"
        Ligne = Ligne & RetourLigne & Chr(9) & "<Icon>"
        Ligne = Ligne & RetourLigne & Chr(9) & Chr(9) & "<href>http://www.icons.example/googleimages/shaded_dot_cible_home.png</href>"
        Ligne = Ligne & RetourLigne & Chr(9) & "</Icon>"
        Ligne = Ligne & RetourLigne & "</IconStyle>"
        Ligne = Ligne & RetourLigne & "<LabelStyle>"
        Ligne = Ligne & RetourLigne & Chr(9) & "<scale>1.0</scale>"
        Ligne = Ligne & RetourLigne & "</LabelStyle>"
        Ligne = Ligne & RetourLigne & "<ListStyle>"
        Ligne = Ligne & RetourLigne & "</ListStyle>"
        Ligne = Ligne & RetourLigne & "</Style>"
    End Sub

    '-------------------------------------------------------------------------------
    Private Sub IconCibleAide()
        ' Same layout with the "_cible_aide" ids. It is used when the target bit and PH are set
        ' and CH is not.
        Ligne = Ligne & RetourLigne & "<StyleMap id=" & Chr(34) & "msn_shaded_dot_cible_aide" & Chr(34) & ">"
        Ligne = Ligne & RetourLigne & Chr(9) & "<Pair>"
        Ligne = Ligne & RetourLigne & Chr(9) & Chr(9) & "<key>normal</key>"
        Ligne = Ligne & RetourLigne & Chr(9) & Chr(9) & "<styleUrl>#sn_shaded_dot_cible_aide</styleUrl>"
        Ligne = Ligne & RetourLigne & "</Pair>"
        Ligne = Ligne & RetourLigne & "<Pair>"
        Ligne = Ligne & RetourLigne & Chr(9) & "    <key>highlight</key>"
        Ligne = Ligne & RetourLigne & Chr(9) & "    <styleUrl>#sh_shaded_dot_cible_aide</styleUrl>"
        Ligne = Ligne & RetourLigne & "</Pair>"
        Ligne = Ligne & RetourLigne & "</StyleMap>"
        Ligne = Ligne & RetourLigne & "<Style id=" & Chr(34) & "sn_shaded_dot_cible_aide" & Chr(34) & ">"
        Ligne = Ligne & RetourLigne & Chr(9) & "<IconStyle>"
        Ligne = Ligne & RetourLigne & Chr(9) & Chr(9) & "<scale>0.6</scale>"
        Ligne = Ligne & RetourLigne & Chr(9) & Chr(9) & "<Icon>"
        Ligne = Ligne & RetourLigne & Chr(9) & Chr(9) & Chr(9) & "<href>http://www.icons.example/googleimages/shaded_dot_cible_aide.png</href>"
        Ligne = Ligne & RetourLigne & Chr(9) & Chr(9) & "</Icon>"
        Ligne = Ligne & RetourLigne & Chr(9) & "</IconStyle>"
        Ligne = Ligne & RetourLigne & Chr(9) & "<LabelStyle>"
        Ligne = Ligne & RetourLigne & Chr(9) & Chr(9) & "<scale>0.4</scale>"
        Ligne = Ligne & RetourLigne & Chr(9) & "</LabelStyle>"
        Ligne = Ligne & RetourLigne & Chr(9) & "<ListStyle>"
        Ligne = Ligne & RetourLigne & Chr(9) & "</ListStyle>"
        Ligne = Ligne & RetourLigne & "</Style>"
        Ligne = Ligne & RetourLigne & Chr(9) & "<Style id=" & Chr(34) & "sh_shaded_dot_cible_aide" & Chr(34) & ">"
        Ligne = Ligne & RetourLigne & "<IconStyle>"
        Ligne = Ligne & RetourLigne & Chr(9) & "<scale>1.0</scale>"
        Ligne = Ligne & RetourLigne & Chr(9) & "<Icon>"
        Ligne = Ligne & RetourLigne & Chr(9) & Chr(9) & "<href>http://www.icons.example/googleimages/shaded_dot_cible_aide.png</href>"
        Ligne = Ligne & RetourLigne & Chr(9) & "</Icon>"
        Ligne = Ligne & RetourLigne & "</IconStyle>"
        Ligne = Ligne & RetourLigne & "<LabelStyle>"
        Ligne = Ligne & RetourLigne & Chr(9) & "<scale>1.0</scale>"
        Ligne = Ligne & RetourLigne & "</LabelStyle>"
        Ligne = Ligne & RetourLigne & "<ListStyle>"
        Ligne = Ligne & RetourLigne & "</ListStyle>"
        Ligne = Ligne & RetourLigne & "</Style>"

    End Sub

    '-------------------------------------------------------------------------------
    Private Sub KMLCoordinates()

        ' Inserts LigneCoordonnes unchanged between coordinate tags; an empty string gives an
        ' empty coordinates element and a track with no line.
        Ligne = Ligne & RetourLigne & "<coordinates>"
        Ligne = Ligne & RetourLigne & LigneCoordonnes
        Ligne = Ligne & RetourLigne & "</coordinates>"
        Ligne = Ligne & RetourLigne & "</LineString>"
        ' Closes the Placemark that KMLEntete opened, ending the track element before the point
        ' folders begin.
        Ligne = Ligne & RetourLigne & "</Placemark>"

    End Sub

    '-------------------------------------------------------------------------------
    Private Sub KMLLookAt(ByVal GPS As StrucPointGPS, Optional ByVal IsTrace As Boolean = False)

        ' The centre of the bounding box is the midpoint of the global min and max: LatMin 45.0
        ' and LatMax 45.2 give 45.1. The result is stored in the shared LatCenter and LonCenter,
        ' not in locals.
        LatCenter = LatMin + ((LatMax - LatMin) / 2)
        LonCenter = LonMin + ((LonMax - LonMin) / 2)

        Ligne = Ligne & RetourLigne & "<LookAt>"
        ' ToString follows the current culture, which can write 6,5 instead of 6.5; VirguleToPoint
        ' converts that to the period KML expects.
        Ligne = Ligne & RetourLigne & "<longitude>" & VirguleToPoint(GPS.lon.ToString) & "</longitude>"
        Ligne = Ligne & RetourLigne & "<latitude>" & VirguleToPoint(GPS.lat.ToString) & "</latitude>"
        Ligne = Ligne & RetourLigne & "<altitude>" & VirguleToPoint(GPS.ele.ToString) & "</altitude>"
        If IsTrace Then
            ' Camera range is the point's elevation plus 10 for trace points, or plus 16
            ' otherwise, rounded to a whole number: ele 123.4 gives "133" here and "139" in the
            ' other branch.
            Ligne = Ligne & RetourLigne & "<range>" & VirguleToPoint(Format(GPS.ele + 10, "0")) & "</range>"
        Else
            Ligne = Ligne & RetourLigne & "<range>" & VirguleToPoint(Format(GPS.ele + 16, "0")) & "</range>"
        End If
        Ligne = Ligne & RetourLigne & "<tilt>45.000000</tilt>"
        ' The heading is computed by Heading from the point and the box centre, so the view angle
        ' depends on where the point lies in the flight area.
        Ligne = Ligne & RetourLigne & "<heading>" & VirguleToPoint(Heading(GPS.lat, GPS.lon, LatCenter, LonCenter).ToString) & "</heading>"
        Ligne = Ligne & RetourLigne & "</LookAt>"

    End Sub

    '-------------------------------------------------------------------------------
    Private Sub KMLPied()
        ' FileInfo is only used to get the input file's name without its folder for the document
        ' title.
        Dim fic As New System.IO.FileInfo(FileInput)

        ' The document description gives the time span, from GPSPointDebut.time to
        ' GPSPointFin.time.
        Ligne = Ligne & RetourLigne & "<description>" & Trad("De") & " " & GPSPointDebut.time & " " & Trad("à") & " " & GPSPointFin.time & "</description>"
        ' The file name is passed through SecurityElement.Escape so characters such as & or < in
        ' it do not break the XML.
        Ligne = Ligne & RetourLigne & "<name>" & Trad("Vol") & ": " & System.Security.SecurityElement.Escape(fic.Name) & "</name>"
        Ligne = Ligne & RetourLigne & "<open>1</open>"
        Ligne = Ligne & RetourLigne & "</Document>"
        Ligne = Ligne & RetourLigne & "</kml>"

    End Sub

    '-------------------------------------------------------------------------------
    Private Sub KMLAddPlaceMark(ByVal GPS As GPSStats, Optional ByVal Extrude As Boolean = False)

        ' Summary marker. A point is skipped when its latitude or longitude is exactly zero, which
        ' keeps unset statistics out of the file; both tests run because And does not
        ' short-circuit.
        If GPS.GPS.lat <> 0 And GPS.GPS.lon <> 0 Then
            Ligne = Ligne & RetourLigne & "<Placemark>"
            Ligne = Ligne & RetourLigne & "<name>" & GPS.GPS.Name & "</name>"
            Ligne = Ligne & RetourLigne & "<open>1</open>"
            ' The description lists speed with one decimal, elevation with two, satellite count,
            ' then the statistic's average in GPS.Unites and its time. The element is closed on
            ' the next line.
            Ligne = Ligne & RetourLigne & "<description>" & Format(GPS.GPS.GroundSpeed, "0.0") & " Km/h / " & Format(GPS.GPS.ele, "0.00") & " m / " & GPS.GPS.sat.ToString & " " & Trad("Sats") & RetourLigne & Trad("Moy") & ": " & Format(GPS.Moy, "0.0") & GPS.Unites & "  " & Trad("à") & ": " & GPS.GPS.time & RetourLigne
            Ligne = Ligne & RetourLigne & "</description>"
            ' No IsTrace argument is passed, so the camera range uses the elevation plus 16.
            KMLLookAt(GPS.GPS)
            Ligne = Ligne & RetourLigne & "<styleUrl>root://styles#default+icon=0x307</styleUrl>"
            Ligne = Ligne & RetourLigne & "<Point>"
            ' Extrude draws a vertical line from the marker down to the ground. CreationFichierKML
            ' always passes True.
            If Extrude Then
                Ligne = Ligne & RetourLigne & "<extrude>1</extrude>"
            End If
            Ligne = Ligne & RetourLigne & "<altitudeMode>relativeToGround</altitudeMode>"
            ' KML wants longitude, latitude, altitude in that order, separated by commas. Each
            ' number is converted on its own before joining, since running VirguleToPoint over the
            ' joined string would turn the separators into periods too.
            Ligne = Ligne & RetourLigne & "<coordinates>" & VirguleToPoint(Format(GPS.GPS.lon, "0.000000")) & "," & VirguleToPoint(Format(GPS.GPS.lat, "0.000000")) & "," & VirguleToPoint(Format(GPS.GPS.ele, "0.00")) & "</coordinates>"
            Ligne = Ligne & RetourLigne & "</Point>"
            Ligne = Ligne & RetourLigne & "</Placemark>"
        End If
    End Sub

    ''' <summary>
    ''' Writes one placemark for a raw point. With IsTrace True it starts collapsed, adds the
    ''' optional telemetry lines chosen by the Aff flags, and picks its icon and visibility from
    ''' NCFlag bits; with IsTrace False it stays open and uses the default icon.
    ''' </summary>
    Private Sub KMLAddPlaceMark(ByVal GPS As StrucPointGPS, Optional ByVal IsTrace As Boolean = False)

        ' As in the GPSStats overload, points with an exactly zero latitude or longitude produce
        ' nothing.
        If GPS.lat <> 0 And GPS.lon <> 0 Then
            Ligne = Ligne & RetourLigne & "<Placemark>"
            Ligne = Ligne & RetourLigne & "<name>" & GPS.Name & "</name>"
            ' Trace points start collapsed, so the hundreds of entries in the point folder do not
            ' all expand.
            If IsTrace Then
                Ligne = Ligne & RetourLigne & "<open>0</open>"
            Else
                Ligne = Ligne & RetourLigne & "<open>1</open>"
            End If
            ' Unlike the GPSStats overload, "Sats" here is literal text and not passed through
            ' Trad.
            Ligne = Ligne & RetourLigne & "<description>" & Format(GPS.GroundSpeed, "0.0") & " Km/h / " & Format(GPS.ele, "0.00") & " m / " & GPS.sat.ToString & " Sats" & RetourLigne & Trad("à") & ": " & GPS.time & RetourLigne
            ' Each extra line is written only when its Aff switch is on, so the description's
            ' length depends on those settings.
            If IsTrace Then
                If AffFlightTime Then Ligne = Ligne & RetourLigne & Trad("Temps de Vol") & ": " & GPS.FlightTime.ToString & " s"
                If AffCourse Then Ligne = Ligne & RetourLigne & Trad("Direction GPS") & ": " & GPS.Course.ToString & " °"
                If AffCompass Then Ligne = Ligne & RetourLigne & Trad("Boussole") & ": " & GPS.Compass.ToString & " °"
                If AffVoltage Then Ligne = Ligne & RetourLigne & Trad("Voltage") & ": " & GPS.Voltage.ToString & " Volts"
                If AffRCQuality Then Ligne = Ligne & RetourLigne & Trad("Qualité RC") & ": " & GPS.RCQuality.ToString
                If AffNickAngle Then Ligne = Ligne & RetourLigne & Trad("Angle Tangage") & ": " & GPS.NickAngle.ToString & " °"
                If AffRollAngle Then Ligne = Ligne & RetourLigne & Trad("Angle Roulis") & ": " & GPS.RollAngle.ToString & " °"
                If AffNCFlag Then
                    Ligne = Ligne & RetourLigne & Trad("Etats NC") & ": " & GPS.NCFlag.ToString
                    ' A bit test: (NCFlag Or F) = NCFlag holds only when every bit of F is already
                    ' set. With NCFlag 5 and F 1, 5 Or 1 = 5, so the bit is set; with F 2, 5 Or 2
                    ' = 7, so it is not. When the free bit is set, the mode lines in the Else
                    ' branch are skipped.
                    If (GPS.NCFlag Or NC_FLAG_FREE) = GPS.NCFlag Then
                        Ligne = Ligne & RetourLigne & Trad("- GPS: Vol Libre")
                    Else
                        ' CH is checked before PH, so when both bits are set only the
                        ' waypoint/home line is written.
                        If (GPS.NCFlag Or NC_FLAG_CH) = GPS.NCFlag Then
                            Ligne = Ligne & RetourLigne & Trad("- GPS: Mode Waypoint ou Home")
                        ElseIf (GPS.NCFlag Or NC_FLAG_PH) = GPS.NCFlag Then
                            Ligne = Ligne & RetourLigne & Trad("- GPS: Mode Aide")
                        End If
                        If (GPS.NCFlag Or NC_FLAG_TARGET_REACHED) = GPS.NCFlag Then
                            Ligne = Ligne & RetourLigne & Trad("- GPS: Cherche Cible")
                        End If
                        If (GPS.NCFlag Or NC_FLAG_MANUAL_CONTROL) = GPS.NCFlag Then
                            Ligne = Ligne & RetourLigne & Trad("- Control Manuel")
                        End If
                        If (GPS.NCFlag Or NC_FLAG_RANGE_LIMIT) = GPS.NCFlag Then
                            Ligne = Ligne & RetourLigne & Trad("- Dans le Rayon")
                        End If
                    End If
                    ' These two bits are checked whatever the free bit holds, so they can appear
                    ' after "Vol Libre" as well.
                    If (GPS.NCFlag Or NC_FLAG_NOSERIALLINK) = GPS.NCFlag Then
                        Ligne = Ligne & RetourLigne & Trad("- Pas de Liaison Série")
                    End If
                    If (GPS.NCFlag Or NC_FLAG_8) = GPS.NCFlag Then
                        Ligne = Ligne & RetourLigne & Trad("- Non Défini")
                    End If
                    ' Adds an empty line after the NC state block to separate it from the target
                    ' lines that follow.
                    Ligne = Ligne & RetourLigne
                End If
                If AffTargetBearing Then Ligne = Ligne & RetourLigne & Trad("Axe Cible") & ": " & GPS.TargetBearing.ToString & " °"
                If AffTargetDistance Then Ligne = Ligne & RetourLigne & Trad("Distance Cible") & ": " & GPS.TargetDistance.ToString & " m"
                If AffRCSticks Then Ligne = Ligne & RetourLigne & Trad("Position Manettes") & ": " & GPS.RCSticks
                If AffGPSSticks Then Ligne = Ligne & RetourLigne & Trad("Correction GPS") & ": " & GPS.GPSSticks
            End If
            Ligne = Ligne & RetourLigne & "</description>"
            ' Passes IsTrace through, so trace points get the closer camera range of elevation
            ' plus 10.
            KMLLookAt(GPS, IsTrace)

            If IsTrace Then
                ' A trace point is only shown by default when AffNCFlag is on and the free bit is
                ' clear. All other trace points are written hidden and can still be switched on in
                ' the viewer.
                If AffNCFlag And ((GPS.NCFlag Or NC_FLAG_FREE) <> GPS.NCFlag) Then
                    Ligne = Ligne & RetourLigne & "<visibility>1</visibility>"
                Else
                    Ligne = Ligne & RetourLigne & "<visibility>0</visibility>"
                End If
                ' Style precedence is free flight first, then target with CH, target with PH,
                ' target alone, CH, then PH. When none of these bits is set, no styleUrl is
                ' written and the point gets the viewer's default style.
                If (GPS.NCFlag Or NC_FLAG_FREE) = GPS.NCFlag Then
                    Ligne = Ligne & RetourLigne & "<styleUrl>#msn_shaded_dot</styleUrl>"
                ElseIf ((GPS.NCFlag Or NC_FLAG_TARGET_REACHED) = GPS.NCFlag) And ((GPS.NCFlag Or NC_FLAG_CH) = GPS.NCFlag) Then
                    Ligne = Ligne & RetourLigne & "<styleUrl>#msn_shaded_dot_cible_home</styleUrl>"
                ElseIf ((GPS.NCFlag Or NC_FLAG_TARGET_REACHED) = GPS.NCFlag) And ((GPS.NCFlag Or NC_FLAG_PH) = GPS.NCFlag) Then
                    Ligne = Ligne & RetourLigne & "<styleUrl>#msn_shaded_dot_cible_aide</styleUrl>"
                ElseIf (GPS.NCFlag Or NC_FLAG_TARGET_REACHED) = GPS.NCFlag Then
                    Ligne = Ligne & RetourLigne & "<styleUrl>#msn_shaded_dot_cible</styleUrl>"
                ElseIf (GPS.NCFlag Or NC_FLAG_CH) = GPS.NCFlag Then
                    Ligne = Ligne & RetourLigne & "<styleUrl>#msn_shaded_dot_home</styleUrl>"
                ElseIf (GPS.NCFlag Or NC_FLAG_PH) = GPS.NCFlag Then
                    Ligne = Ligne & RetourLigne & "<styleUrl>#msn_shaded_dot_aide</styleUrl>"
                End If
            Else
                ' Non-trace points use the same default icon reference as the summary markers.
                Ligne = Ligne & RetourLigne & "<styleUrl>root://styles#default+icon=0x307</styleUrl>"
            End If
            Ligne = Ligne & RetourLigne & "<Point>"
            Ligne = Ligne & RetourLigne & "<altitudeMode>relativeToGround</altitudeMode>"
            ' Same lon, lat, ele order and per-number period conversion as in the GPSStats
            ' overload.
            Ligne = Ligne & RetourLigne & "<coordinates>" & VirguleToPoint(Format(GPS.lon, "0.000000")) & "," & VirguleToPoint(Format(GPS.lat, "0.000000")) & "," & VirguleToPoint(Format(GPS.ele, "0.00")) & "</coordinates>"
            Ligne = Ligne & RetourLigne & "</Point>"
            Ligne = Ligne & RetourLigne & "</Placemark>"
        End If
    End Sub

    ''' <summary>
    ''' Writes the collapsed "Points de la Trace" folder with one placemark for every element of
    ''' GPSTous, in array order, all as trace points.
    ''' </summary>
    Private Sub KMLPointsTrace()
        Dim i As Integer

        Ligne = Ligne & RetourLigne & "<Folder>"
        Ligne = Ligne & RetourLigne & "<name>" & Trad("Points de la Trace") & "</name>"
        Ligne = Ligne & RetourLigne & "<open>0</open>"

        ' The progress values follow the array index, so 500 points give BarMax 499 and a last
        ' BarValue of 499.
        BarMax = GPSTous.GetUpperBound(0)
        For i = 0 To GPSTous.GetUpperBound(0)
            BarValue = i
            ' IsTrace True selects the NCFlag styling, hidden-by-default visibility and optional
            ' telemetry lines for every point.
            KMLAddPlaceMark(GPSTous(i), True)
            ' Called after each point so the loop gives way between placemarks, which matters for
            ' long tracks where this loop does most of the work.
            DoEvents()
        Next
        Ligne = Ligne & RetourLigne & "</Folder>"
    End Sub

End Module
