''' <summary>
''' Writes GPS points to a semicolon-separated file, one row per point. ExportCSV with EtatCSV 0
''' creates a file holding a header row and the first data row; later calls append rows to that
''' file. GenereLigneIndex and GenereLigne test the same display flags in the same order, so each
''' label lines up with its value column.
''' </summary>
Module ModExportCSV
    ''' <summary>
    ''' Fichier and CompteurLigne persist between calls; an append call relies on an earlier start
    ''' call having set them.
    ''' </summary>
    Dim Fichier As String
    Dim Ligne As String
    Dim CompteurLigne As Integer


    Sub ExportCSV(ByVal GPS As StrucPointGPS, ByVal EtatCSV As Integer)

        If EtatCSV = 0 Then
            ' The name is the point's time with colons removed, so 12:30:05 gives 123005.csv under
            ' PathSave.
            Fichier = PathSave + "\" + GPS.time.Replace(":", "") + ".csv"
            Ligne = "Index" + GenereLigneIndex(GPS)
            CompteurLigne = 1
            Ligne += RetourLigne + Format(CompteurLigne, "") + GenereLigne(GPS)
            SauveFichierTexte(Fichier, Ligne)
        Else
            ' Each row is prefixed with RetourLigne, so the separator before a row is written
            ' together with that row, and rows are numbered from 1.
            CompteurLigne += 1
            Ligne = RetourLigne + Format(CompteurLigne, "") + GenereLigne(GPS)
            AddFichierTexte(Fichier, Ligne)
        End If


    End Sub

    Private Function GenereLigne(ByVal GPS As StrucPointGPS) As String
        Dim ligne As String = ""

        ' Speed and altitude are scaled and rounded to whole numbers, matching the header units:
        ' 12.34 km/h becomes 123 and 1.5 m becomes 150 cm.
        If AffSpeed = True Then
            ligne += ";" + Format(GPS.GroundSpeed * 10, "0")
        End If
        If AffAltitude = True Then
            ligne += ";" + Format(GPS.ele * 100, "0")
        End If
        If AffSat = True Then
            ligne += ";" + GPS.sat.ToString
        End If
        If AffCourse = True Then
            ligne += ";" + GPS.Course.ToString
        End If
        If AffCompass = True Then
            ligne += ";" + GPS.Compass.ToString
        End If
        If AffVoltage = True Then
            ' Voltage is scaled by 10 but not rounded, so its text may carry decimals.
            ligne += ";" + (GPS.Voltage * 10).ToString
        End If
        If AffRCQuality = True Then
            ligne += ";" + GPS.RCQuality.ToString
        End If
        If AffNickAngle = True Then
            ligne += ";" + GPS.NickAngle.ToString
        End If
        If AffRollAngle = True Then
            ligne += ";" + GPS.RollAngle.ToString
        End If
        If AffTargetBearing = True Then
            ligne += ";" + GPS.TargetBearing.ToString
        End If
        If AffTargetDistance = True Then
            ligne += ";" + GPS.TargetDistance.ToString
        End If

        Dim chaine() As String

        ' Stick strings must hold at least three comma-separated values, or chaine(1) or chaine(2)
        ' is out of range. Val reads the leading number and gives 0 for text that does not start
        ' with one.
        If AffRCSticks = True Then
            chaine = GetWords(GPS.RCSticks)
            ligne += ";" + (Format(Val(chaine(0)), ""))
            ligne += ";" + (Format(Val(chaine(1)), ""))
            ligne += ";" + (Format(Val(chaine(2)), ""))
        End If
        If AffGPSSticks Then
            chaine = GetWords(GPS.GPSSticks)
            ligne += ";" + (Format(Val(chaine(0)), ""))
            ligne += ";" + (Format(Val(chaine(1)), ""))
            ligne += ";" + (Format(Val(chaine(2)), ""))
        End If

        Return ligne
    End Function

    ''' <summary>
    ''' Adding a column means changing both this function and GenereLigne in the same position.
    ''' </summary>
    Private Function GenereLigneIndex(ByVal GPS As StrucPointGPS) As String
        Dim ligne As String = ""

        If AffSpeed = True Then
            ligne += ";" + Trad("Vitesse") + " " + "/10 = Km/h "
        End If
        If AffAltitude = True Then
            ligne += ";" + Trad("Altitude") + " " + "cm"
        End If
        If AffSat = True Then
            ligne += ";" + Trad("Sats")
        End If
        If AffCourse = True Then
            ligne += ";" + Trad("Direction GPS")
        End If
        If AffCompass = True Then
            ligne += ";" + Trad("Boussole")
        End If
        If AffVoltage = True Then
            ligne += ";" + Trad("Voltage") + " " + "/10 = Volts"
        End If
        If AffRCQuality = True Then
            ligne += ";" + Trad("RC")
        End If
        If AffNickAngle = True Then
            ligne += ";" + Trad("Angle Tangage")
        End If
        If AffRollAngle = True Then
            ligne += ";" + Trad("Angle Roulis")
        End If
        If AffTargetBearing = True Then
            ligne += ";" + Trad("Axe Cible")
        End If
        If AffTargetDistance = True Then
            ligne += ";" + Trad("Distance Cible")
        End If
        If AffRCSticks = True Then
            ligne += ";" + Trad("Position Manettes") + " " + "Nick"
            ligne += ";" + Trad("Position Manettes") + " " + "Roll"
            ligne += ";" + Trad("Position Manettes") + " " + "Yaw"
        End If
        If AffGPSSticks Then
            ligne += ";" + Trad("Correction GPS") + " " + "Nick"
            ligne += ";" + Trad("Correction GPS") + " " + "Roll"
            ligne += ";" + Trad("Correction GPS") + " " + "Yaw"
        End If

        Return ligne
    End Function

    ''' <summary>
    ''' Split keeps empty fields, so "5,,7" gives three items with an empty middle one.
    ''' </summary>
    Private Function GetWords(ByVal sentence As String) As String()
        Return sentence.Split(New Char() {","c})
    End Function

End Module
