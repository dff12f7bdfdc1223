''' <summary>
''' The rules the jobs rest on: paths, distances, headings, statistics and the trace styles.
''' </summary>
Public Class RuleTests

    ''' <summary>
    ''' Each test starts from fresh defaults in its own temporary folder.
    ''' </summary>
    Public Sub New()
        Reset()
    End Sub

    <Fact>
    Public Sub InitProg_StripsTheUriPrefixOfWindowsAndOfMono()
        ' Both the Windows "file:\" prefix and the "file:" prefix before a Unix path are removed.
        AppPath = "file:\C:\Prog"
        InitProg()
        Assert.Equal("C:\Prog", AppPath)
        AppPath = "file:/opt/prog"
        InitProg()
        Assert.Equal("/opt/prog", AppPath)
    End Sub

    <Fact>
    Public Sub CalcDistance_UsesTheEarthRadiusOfTheUnitAndKilometresOtherwise()
        ' One degree of latitude in units 0, 1 and 2 gives three lengths. Unit 7 gives the same
        ' 111.195 as unit 1, the kilometre case.
        Assert.Equal(69.093, CalcDistance(0, 0, 1, 0, 0), 3)
        Assert.Equal(111.195, CalcDistance(0, 0, 1, 0, 1), 3)
        Assert.Equal(60.002, CalcDistance(0, 0, 1, 0, 2), 3)
        Assert.Equal(111.195, CalcDistance(0, 0, 1, 0, 7), 3)
        Assert.Equal(78.63, CalcDistance(45, 5, 45, 6, 1), 2)
        ' Two identical points give exactly 0.
        Assert.Equal(0, CalcDistance(44.9, 5, 44.9, 5, 1))
    End Sub

    <Theory>
    <InlineData(45.1, 5.1, 35.2, 35.3)>
    <InlineData(44.9, 5.1, 144.7, 144.8)>
    <InlineData(44.9, 4.9, 215.2, 215.3)>
    <InlineData(45.1, 4.9, 324.7, 324.8)>
    <InlineData(45.0, 5.1, 90, 90)>
    <InlineData(45.0, 4.9, 270, 270)>
    <InlineData(45.1, 5.0, 0, 0)>
    <InlineData(44.9, 5.0, 180, 180)>
    <InlineData(45.0, 5.0, 0, 0)>
    Public Sub Heading_PlacesTheBearingInItsQuadrant(ByVal lat2 As Double, ByVal lon2 As Double, ByVal bas As Double, ByVal haut As Double)
        ' Every bearing is measured from 45 N 5 E; due north and a point on itself both give 0,
        ' due east 90.
        Assert.InRange(Heading(45, 5, lat2, lon2), bas, haut)
    End Sub

    ''' <summary>
    ''' Builds a point with a fixed time and name, setting only the fields the rule tests read.
    ''' </summary>
    Private Function Point(ByVal ele As Double, ByVal vitesse As Double, ByVal sat As Double, ByVal cible As Double, ByVal lat As Double, ByVal lon As Double, ByVal nc As Integer) As StrucPointGPS
        Dim p As New StrucPointGPS
        p.ele = ele : p.GroundSpeed = vitesse : p.sat = sat : p.TargetDistance = cible
        p.lat = lat : p.lon = lon : p.NCFlag = nc : p.time = "2010-05-20T14:22:00Z" : p.Name = "1"
        p.RCSticks = "1,2,3" : p.GPSSticks = "4,5,6"
        Return p
    End Function

    <Fact>
    Public Sub TraitePointGPS_KeepsExtremesRunningAveragesBoundsAndModeCounts()
        ResetCalcul()
        TraitePointGPS(Point(100, 10, 8, 5, 45.0, 5.0, NC_FLAG_FREE))
        TraitePointGPS(Point(200, 0, 5, 0, 45.2, 4.9, NC_FLAG_PH Or NC_FLAG_CH Or NC_FLAG_TARGET_REACHED))
        TraitePointGPS(Point(0, 30, 10, 15, 44.9, 5.3, NC_FLAG_FREE Or NC_FLAG_PH))
        ' The expected averages fit (average + value) / 2, starting from 0 and skipping zero
        ' values. Speed 10, 0, 30 gives 5 then 17.5; ele 100, 200, 0 gives 50 then 125; sats 8, 5,
        ' 10 give 4, 4.5 and 7.25.
        Assert.Equal(200, GPSHaut.GPS.ele)
        Assert.Equal(125, GPSHaut.Moy)
        Assert.Equal(30, GPSSpeed.GPS.GroundSpeed)
        Assert.Equal(17.5, GPSSpeed.Moy)
        Assert.Equal(10, GPSSat.GPS.sat)
        Assert.Equal(5, GPSSatMin.GPS.sat)
        Assert.Equal(7.25, GPSSat.Moy)
        Assert.Equal(15, GPSTarget.GPS.TargetDistance)
        Assert.Equal(8.75, GPSTarget.Moy)
        Assert.Equal({44.9, 45.2, 4.9, 5.3}, {LatMin, LatMax, LonMin, LonMax})
        ' Mode counts for the three flag mixes: two free, one each for home, help and search, and
        ' three points in all.
        Assert.Equal({2, 1, 1, 1, 3}, {DureeModeLibre, DureeModeHome, DureeModeAide, DureeModeChercheCible, NbMesures})
    End Sub

    <Theory>
    <InlineData(&H1, "#msn_shaded_dot", 0, "- GPS: Vol Libre")>
    <InlineData(&H24, "#msn_shaded_dot_cible_home", 1, "- GPS: Mode Waypoint ou Home")>
    <InlineData(&H22, "#msn_shaded_dot_cible_aide", 1, "- GPS: Mode Aide")>
    <InlineData(&H20, "#msn_shaded_dot_cible", 1, "- GPS: Cherche Cible")>
    <InlineData(&H4, "#msn_shaded_dot_home", 1, "- GPS: Mode Waypoint ou Home")>
    <InlineData(&H2, "#msn_shaded_dot_aide", 1, "- GPS: Mode Aide")>
    <InlineData(&H0, "", 1, "Etats NC: 0")>
    Public Sub TracePlacemark_StyleVisibilityAndModeLineFollowTheNcFlag(ByVal nc As Integer, ByVal style As String, ByVal visible As Integer, ByVal ligne As String)
        ResetCalcul()
        ' A single point makes the whole track. PathSave and FileInput are set so the KML has a
        ' folder and a source name.
        GPSTous = {Point(50, 10, 8, 5, 45.1, 5.2, nc)}
        TraitePointGPS(GPSTous(0))
        PathSave = NewDir("out")
        FileInput = "vol.gpx"
        CreationFichierKML()
        Dim doc As String = File.ReadAllText(FichierKML)
        ' Assertions are limited to the Points de la Trace folder, so styles used elsewhere in the
        ' file cannot match.
        Dim trace As String = doc.Substring(doc.IndexOf("<name>Points de la Trace</name>"))
        trace = trace.Substring(0, trace.IndexOf("</Folder>"))
        Assert.Contains("<visibility>" & visible & "</visibility>", trace)
        Assert.Contains(ligne, trace)
        ' Flag 0 gets no style and an "Etats NC: 0" line. Only the free-flight case is hidden
        ' (visibility 0).
        If style = "" Then
            Assert.DoesNotContain("<styleUrl>", trace)
        Else
            Assert.Contains("<styleUrl>" & style & "</styleUrl>", trace)
        End If
    End Sub

    <Fact>
    Public Sub VirguleToPoint_TurnsDecimalCommasIntoDots()
        ' A decimal comma becomes a dot; a string that already has a dot comes back unchanged.
        Assert.Equal("45.100000", VirguleToPoint("45,100000"))
        Assert.Equal("-3.5", VirguleToPoint("-3.5"))
    End Sub
End Class
