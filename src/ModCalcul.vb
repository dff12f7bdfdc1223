''' <summary>
''' Collects flight statistics from a stream of GPS points held in shared module state. ResetCalcul
''' must run first to seed the search values; TraitePointGPS is then called once per point to keep
''' the extreme points, running averages, coordinate bounds and per-mode point counts; DefinitionNom
''' runs last to turn the kept extremes into labelled names. The NC_FLAG values are bit masks tested
''' against each point's NCFlag.
''' </summary>
Module ModCalcul

    Public GPSPoint As StrucPointGPS
    Public GPSPointDebut As StrucPointGPS
    Public GPSPointFin As StrucPointGPS
    Public DureeDebut As Integer
    Public DureeFin As Integer
    Public GPSTous() As StrucPointGPS
    Public GPSHaut As GPSStats
    Public GPSSpeed As GPSStats
    Public GPSSat As GPSStats
    Public GPSSatMin As GPSStats
    Public GPSTarget As GPSStats
    Public NbMesures As Integer
    Public DureeModeLibre As Integer = 0
    Public DureeModeAide As Integer = 0
    Public DureeModeHome As Integer = 0
    Public DureeModeChercheCible As Integer = 0

    Public NC_FLAG_FREE As Integer = &H1
    Public NC_FLAG_PH As Integer = &H2
    Public NC_FLAG_CH As Integer = &H4
    Public NC_FLAG_RANGE_LIMIT As Integer = &H8
    Public NC_FLAG_NOSERIALLINK As Integer = &H10
    Public NC_FLAG_TARGET_REACHED As Integer = &H20
    Public NC_FLAG_MANUAL_CONTROL As Integer = &H40
    Public NC_FLAG_8 As Integer = &H80

    ''' <summary>
    ''' Pairs the point holding an extreme value with a running average of that value and the unit
    ''' text used in its label.
    ''' </summary>
    Structure GPSStats
        Dim GPS As StrucPointGPS
        Dim Moy As Double
        Dim Unites As String

    End Structure

    Structure StrucPointGPS
        Dim Name As String
        Dim lat As Double
        Dim lon As Double
        Dim ele As Double
        Dim time As String
        Dim sat As Double
        Dim Course As Integer
        Dim GroundSpeed As Double
        Dim FlightTime As Integer
        Dim Voltage As Double
        Dim RCQuality As Integer
        Dim Compass As Integer
        Dim NickAngle As Integer
        Dim RollAngle As Integer
        Dim NCFlag As Integer
        Dim TargetBearing As Integer
        Dim TargetDistance As Double
        Dim RCSticks As String
        Dim GPSSticks As String
    End Structure

    ''' <summary>
    ''' Seeds the search values so real data replaces them: maxima start at 0, the satellite minimum
    ''' at 99, and the coordinate bounds start inverted (min 180, max -180) so the first point sets
    ''' both ends.
    ''' </summary>
    Sub ResetCalcul()

        GPSHaut.GPS.ele = 0
        GPSHaut.Moy = 0
        GPSSpeed.GPS.GroundSpeed = 0
        GPSSpeed.Moy = 0
        GPSSat.GPS.sat = 0
        GPSSat.Moy = 0
        GPSSatMin.GPS.sat = 99
        GPSSatMin.Moy = 0
        GPSTarget.GPS.TargetDistance = 0
        GPSTarget.GPS.lat = 0
        GPSTarget.GPS.lon = 0
        GPSTarget.Moy = 0
        LatMin = 180
        LatMax = -180
        LonMin = 180
        LonMax = -180
        DureeDebut = 0
        DureeFin = 0
        DureeModeLibre = 0
        DureeModeAide = 0
        DureeModeHome = 0
        DureeModeChercheCible = 0
        NbMesures = 0
        LigneCoordonnes = ""
    End Sub
    Sub TraitePointGPS(ByVal GPS As StrucPointGPS)

        ' Comparisons are strict, so on a tie the earlier point is kept; if no elevation exceeds
        ' 0, GPSHaut.GPS keeps only its reset values.
        If GPS.ele > GPSHaut.GPS.ele Then
            GPSHaut.GPS = GPS
        End If
        If GPS.ele > 0 Then
            ' Moy is a running midpoint, not an arithmetic mean: each value is averaged with the
            ' previous result, so recent points weigh more. From 0, elevations 100 then 100 give
            ' 50 then 75. Values of 0 or less are left out.
            GPSHaut.Moy = (GPSHaut.Moy + GPS.ele) / 2
        End If
        If GPS.GroundSpeed > GPSSpeed.GPS.GroundSpeed Then
            GPSSpeed.GPS = GPS
        End If
        If GPS.GroundSpeed > 0 Then
            GPSSpeed.Moy = (GPSSpeed.Moy + GPS.GroundSpeed) / 2
        End If
        If GPS.sat > GPSSat.GPS.sat Then
            GPSSat.GPS = GPS
        End If
        ' Satellite counts are averaged with no zero filter, unlike elevation, speed and target
        ' distance.
        GPSSat.Moy = (GPSSat.Moy + GPS.sat) / 2
        If GPS.sat < GPSSatMin.GPS.sat Then
            GPSSatMin.GPS = GPS
        End If
        GPSSatMin.Moy = (GPSSatMin.Moy + GPS.sat) / 2

        If GPS.TargetDistance > GPSTarget.GPS.TargetDistance Then
            GPSTarget.GPS = GPS
        End If
        If GPS.TargetDistance > 0 Then
            GPSTarget.Moy = (GPSTarget.Moy + GPS.TargetDistance) / 2
        End If

        If GPS.lat > LatMax Then
            LatMax = GPS.lat
        End If
        If GPS.lat < LatMin Then
            LatMin = GPS.lat
        End If
        If GPS.lon > LonMax Then
            LonMax = GPS.lon
        End If
        If GPS.lon < LonMin Then
            LonMin = GPS.lon
        End If

        ' (NCFlag Or mask) = NCFlag holds only when every bit of the mask is already set. Free
        ' mode excludes the others; otherwise home, position hold and target reached are tested
        ' independently, so NCFlag &H6 counts for both DureeModeHome and DureeModeAide. Each
        ' counter rises by one per point.
        If (GPS.NCFlag Or NC_FLAG_FREE) = GPS.NCFlag Then
            DureeModeLibre += 1
        Else
            If (GPS.NCFlag Or NC_FLAG_CH) = GPS.NCFlag Then
                DureeModeHome += 1
            End If
            If (GPS.NCFlag Or NC_FLAG_PH) = GPS.NCFlag Then
                DureeModeAide += 1
            End If
            If (GPS.NCFlag Or NC_FLAG_TARGET_REACHED) = GPS.NCFlag Then
                DureeModeChercheCible += 1
            End If
        End If

        NbMesures += 1
    End Sub

    ''' <summary>
    ''' Formats the kept extremes, so it belongs after the last TraitePointGPS call; earlier the
    ''' figures would be partial.
    ''' </summary>
    Sub DefinitionNom()

        GPSHaut.Unites = " m"
        GPSHaut.GPS.Name = Trad("Altitude Max:") + Format(GPSHaut.GPS.ele, "0.00") + GPSHaut.Unites
        GPSSpeed.Unites = " Km/h"
        GPSSpeed.GPS.Name = Trad("Vitesse Max:") + Format(GPSSpeed.GPS.GroundSpeed, "0.0") + GPSSpeed.Unites
        GPSSat.Unites = " " + Trad("Sats")
        GPSSat.GPS.Name = Trad("Sat Max:") + Format(GPSSat.GPS.sat, "0") + GPSSat.Unites
        GPSSatMin.Unites = " " + Trad("Sats")
        GPSSatMin.GPS.Name = Trad("Sat Min:") + Format(GPSSatMin.GPS.sat, "0") + GPSSatMin.Unites
        GPSTarget.Unites = " m"
        GPSTarget.GPS.Name = Trad("Distance Cible Max:") + Format(GPSTarget.GPS.TargetDistance, "0.00") + GPSTarget.Unites

        GPSPointDebut.Name = Trad("Debut Trace")
        GPSPointFin.Name = Trad("Fin Trace")

    End Sub

End Module
