Module ModCalculGPS
    Private DEG2RAD As Double = 0.017453292519943295
    Private RAD2DEG As Double = 57.29577951308232

    ''' <summary>
    ''' Great-circle distance by the spherical law of cosines. units picks the Earth radius from u:
    ''' 0 for miles, 1 for kilometres, 2 for nautical miles. Any other value falls back to
    ''' kilometres.
    ''' </summary>
    Public Function CalcDistance(ByVal lat1 As Double, ByVal lon1 As Double, ByVal lat2 As Double, ByVal lon2 As Double, ByVal units As Integer) As Double
        Dim ulat1, ulat2, useglat, dlon As Double
        Dim u(3) As Double

        u(0) = 3958.754
        u(1) = 6370.997
        u(2) = 3437.865



        If units < 0 Or units > 2 Then units = 1

        ' Latitudes above 90 are moved down by 180 before conversion.
        If (lat1) > 90 Then
            lat1 = lat1 - 180
        End If
        If (lat2) > 90 Then
            lat2 = lat2 - 180
        End If

        ulat1 = ((lat1) * DEG2RAD)
        ulat2 = ((lat2) * DEG2RAD)


        ' difference between the two longitudes
        dlon = Math.Abs(lon1 - lon2) * DEG2RAD

        ' calculate angle between the two points
        useglat = Math.Sin(ulat1) * Math.Sin(ulat2) + Math.Cos(ulat1) * Math.Cos(ulat2) * Math.Cos(dlon)
        ' Identical points give a cosine of 1, an angle of 0 and a distance of 0. Rounding can put
        ' that cosine just above 1, where Acos gives NaN.
        If useglat > 1 Then useglat = 1
        useglat = Math.Acos(useglat) * RAD2DEG

        ' Calculate distance from point 1 to point 2 in specified units.
        CalcDistance = useglat * (Math.PI) * u(units) / 180

    End Function

    ''' <summary>
    ''' Returns a bearing in degrees, clockwise from north, from point 1 to point 2.
    ''' </summary>
    Public Function Heading(ByVal lat1 As Double, ByVal lon1 As Double, ByVal lat2 As Double, ByVal lon2 As Double) As Double


        Dim direction, x, dx, dy, avlat As Double

        ' Change the value of lat if it is over 90.
        If (lat1) > 90 Then
            lat1 = lat1 - 180
        End If
        If (lat2) > 90 Then
            lat2 = lat2 - 180
        End If

        dx = Math.Abs(lon1 - lon2) * DEG2RAD
        dy = Math.Abs(lat1 - lat2) * DEG2RAD
        avlat = 0.5 * (Math.Abs(lat1 + lat2)) * DEG2RAD

        ' Longitude difference scaled by the cosine of the mean latitude. Both differences are
        ' absolute, so direction stays between 0 and 90. The checks below place it in its
        ' quadrant.
        x = dx * Math.Cos(avlat)

        ' Zero latitude difference would divide by zero. The equal-latitude branches below set 90
        ' or 270 instead.
        If dy = 0 Then
            direction = Math.Atan(0) * RAD2DEG
        Else
            direction = Math.Atan(x / dy) * RAD2DEG
        End If

        ' now direction is the bearing from lat1/ lon 1 to lat2/lon2
        If lon1 - lon2 < 0 Then
            If lat1 - lat2 < 0 Then
                Heading = direction
            End If

            If lat1 - lat2 > 0 Then
                Heading = 180 - direction
            End If

            If lat1 - lat2 = 0 Then
                Heading = 90
            End If
        End If

        If lon1 - lon2 > 0 Then
            If lat1 - lat2 < 0 Then
                Heading = 360 - direction
            End If

            If lat1 - lat2 > 0 Then
                Heading = 180 + direction
            End If

            If lat1 - lat2 = 0 Then
                Heading = 270
            End If
        End If

        If lon1 - lon2 = 0 Then
            If lat1 - lat2 < 0 Then
                Heading = 0
            End If

            If lat1 - lat2 > 0 Then
                Heading = 180
            End If

            ' Identical points give a heading of 0.
            If lat1 - lat2 = 0 Then
                Heading = 0
            End If
        End If

    End Function


End Module
