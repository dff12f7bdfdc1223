''' <summary>
''' Converts a GPX file into the track point array GPSTous. The file is read into a DataSet, and
''' each row of its trkpt table is merged into GPSPoint with the extensions row at the same index.
''' Conversion runs the steps in order: ChargerGPXData, then ResetCalcul, then the rows, then
''' DefinitionNom. The user is asked whether to drop points that lie far from the first point. Kept
''' points also feed LigneCoordonnes, the start and end points, the progress bar values and the
''' optional CSV export.
''' </summary>
Module ModGPXDATA
    Private LesDataGPX As DataSet
    Private DataChargee As Boolean
    ''' <summary>
    ''' Replaces the previous DataSet on every call. A missing file leaves an empty DataSet, and a
    ''' read error goes to the caller, which reports the file.
    ''' </summary>
    Private Sub ChargerGPXData(ByVal wFichier As String)
        ' DataChargee is set before the file check, so it is true even when the file is missing.
        DataChargee = True

        If Not LesDataGPX Is Nothing Then LesDataGPX.Dispose()
        LesDataGPX = New DataSet("GPX")

        If System.IO.File.Exists(wFichier) Then
            LesDataGPX.ReadXml(wFichier)
        End If

    End Sub
    
    Public Sub Conversion()
        Dim i As Int32

        Dim NbInvalide As Integer = 0

        ChargerGPXData(FileInput)

        ResetCalcul()

        Dim LesTables As DataTableCollection = LesDataGPX.Tables


        Dim TableTrkPts As DataTable = LesTables("trkpt")
        Dim TableExtension As DataTable = LesTables("extensions")

        ' Both collections are indexed by the same i, so the i-th extensions row is taken as
        ' belonging to the i-th track point.
        Dim LesTrackPoints As DataRowCollection = TableTrkPts.Rows
        Dim LesExtension As DataRowCollection = TableExtension.Rows


        ReDim GPSTous(LesTrackPoints.Count - 1)


        Dim uneDistance As Double
        Dim Invalide As Boolean = False
        BarMax = GPSTous.GetUpperBound(0)

        ' The For bound is evaluated once, so shrinking GPSTous inside the loop does not shorten
        ' it: with 10 rows and 2 rejected, i still runs from 0 to 9 while the array ends with
        ' upper bound 7.
        For i = 0 To GPSTous.GetUpperBound(0)
            BarValue = i

            If i <> 0 Then
                ' Distance is measured from the first row's point, not the previous point, and the
                ' first row itself is never checked.
                uneDistance = CalcDistance(GPSPointDebut.lat, GPSPointDebut.lon, Val(LesTrackPoints(i).Item("lat")), Val(LesTrackPoints(i).Item("lon")), 1)
                If uneDistance > DistanceMaxErreur Then
                    Dim Msg As String
                    Dim Reponse As MsgBoxResult

                    Msg = Trad("Erreur Point GPS !") & RetourLigne & _
                          Trad("Point GPS à") & " " & Format(uneDistance, "0") & " Km" & RetourLigne & _
                          Trad("du point de départ") & RetourLigne & _
                          RetourLigne & _
                          Trad("Voulez vous le supprimer ?")

                    Reponse = MsgBox(Msg, MsgBoxStyle.Question Or MsgBoxStyle.YesNo)

                    If Reponse = MsgBoxResult.Yes Then
                        ReDim Preserve GPSTous(GPSTous.GetUpperBound(0) - 1)
                        NbInvalide = NbInvalide + 1
                        Invalide = True
                    End If
                End If
            End If
            ' Answering No keeps the distant point.
            If Not Invalide Then
                GPSPoint.ele = Val(LesTrackPoints(i).Item("ele"))
                GPSPoint.time = LesTrackPoints(i).Item("time")
                GPSPoint.sat = Val(LesTrackPoints(i).Item("sat"))
                GPSPoint.lat = Val(LesTrackPoints(i).Item("lat"))
                GPSPoint.lon = Val(LesTrackPoints(i).Item("lon"))

                GPSPoint.Course = Val(LesExtension(i).Item("Course"))
                GPSPoint.GroundSpeed = Val(LesExtension(i).Item("GroundSpeed")) / 27.777777
                GPSPoint.FlightTime = Val(LesExtension(i).Item("FlightTime"))
                GPSPoint.Voltage = Val(LesExtension(i).Item("Voltage"))
                GPSPoint.RCQuality = Val(LesExtension(i).Item("RCQuality"))
                GPSPoint.Compass = Val(LesExtension(i).Item("Compass"))
                GPSPoint.NickAngle = Val(LesExtension(i).Item("NickAngle"))
                GPSPoint.RollAngle = Val(LesExtension(i).Item("RollAngle"))
                GPSPoint.NCFlag = Val(LesExtension(i).Item("NCFlag"))
                GPSPoint.TargetBearing = Val(LesExtension(i).Item("TargetBearing"))
                GPSPoint.TargetDistance = Val(LesExtension(i).Item("TargetDistance")) / 10
                GPSPoint.RCSticks = LesExtension(i).Item("RCSticks")
                GPSPoint.GPSSticks = LesExtension(i).Item("GPSSticks")

                TraitePointGPS(GPSPoint)
                ' Subtracting NbInvalide packs kept points together: if row 3 is rejected, row 4
                ' lands in slot 3 but is named "5", so names keep the original row numbers.
                GPSTous(i - NbInvalide) = GPSPoint
                GPSTous(i - NbInvalide).Name = (i + 1).ToString
                LigneCoordonnes = LigneCoordonnes & VirguleToPoint(Format(GPSPoint.lon, "0.000000")) & "," & VirguleToPoint(Format(GPSPoint.lat, "0.000000")) & "," & VirguleToPoint(Format(GPSPoint.ele, "0.00")) & RetourLigne

                Dim TypePoint As Integer = 1

                ' TypePoint is 0 for the first row, 2 for the last row and 1 otherwise; if the
                ' last row is rejected, no point is exported with type 2.
                If i = 0 Then
                    GPSPointDebut = GPSPoint
                    DureeDebut = GPSPoint.FlightTime
                    TypePoint = 0
                ElseIf i = LesTrackPoints.Count - 1 Then
                    TypePoint = 2
                End If
                ' Each kept point becomes the end, so the last kept point is the end even when the
                ' last row is rejected.
                GPSPointFin = GPSPoint
                DureeFin = GPSPoint.FlightTime

                If AffExportCSV Then
                    ExportCSV(GPSPoint, TypePoint)
                End If
            End If

            Invalide = False
        Next

        DefinitionNom()
    End Sub


End Module
