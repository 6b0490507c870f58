' Builds a helical tool path in pfadArray, one row per 0.1 length units along the axis.
' richtungsArray chooses the columns: entry 0 gets the axial position, and entries 1 and 2 get the
' two radial coordinates on a circle of the given radius. The helix turns once per helPitch, and
' leftright sets its sense. Each radial pair is then rotated by a quarter or three-quarter turn.
' When breite is positive, the rows past ZahnBreite are pushed outward along a quarter-circle
' profile. The routine only rebuilds pfadArray and only reads the other ByRef arguments.
Partial Module INV

    Sub SpiralberechnungEndeFuss(ByRef radius As Double, ByRef helPitch As Double, ByRef breite As Double, ByRef schraegungsrichtung As Boolean, ByRef pfadArray(,) As Double, ByRef ZahnBreite As Double, ByRef richtung As Double, ByRef richtungsArray() As Integer)

        '//////////////////////////////////////////////////////////
        'Declaration/initialization
        '//////////////////////////////////////////////////////////
        Dim leftright As Boolean
        ' Number of rows in pfadArray. Wherever this falls on the 0.1 grid, the final row always
        ' holds the exact end of the path.
        Dim arrayLength As Integer
        Dim inkrement As Double
        ' Helix angle in units of PI, so 1 means half a turn. For a row at axial position z it
        ' equals 2 * z / helPitch.
        Dim winkelGrad As Double
        Dim sKorrektur As Double
        Dim umdrehungen As Double
        ' Radial push of the second stage. It is 0 at the ZahnBreite boundary and rises to breite
        ' along a quarter circle.
        Dim breiteKorrektur As Double
        ' memory1 and memory2 hold a row's two radial values during the in-place rotation, because
        ' each new value needs both old ones.
        Dim memory1 As Double
        Dim memory2 As Double
        ' Distance past the ZahnBreite boundary during the second stage, capped at breite.
        Dim x As Double
        ' leftright is true when exactly one of "richtung = 1" and schraegungsrichtung holds. Any
        ' richtung other than 1 counts as the reverse direction.
        If (richtung = 1) Then
            If (schraegungsrichtung = True) Then
                leftright = False
            Else
                leftright = True
            End If
        Else
            leftright = schraegungsrichtung
        End If

        '//////////////////////////////////////////////////////////

        If breite > 0 Then
            'Zustellung with waagreicht Vorlauf und StufenUab Umkehrung (1. stufe)
            '//////////////////////////////////////////////////////////
            'Calculation correction
            '//////////////////////////////////////////////////////////
            umdrehungen = ((breite + ZahnBreite) / helPitch)
            winkelGrad = 0
            inkrement = 2 * umdrehungen
            ' sKorrektur always reduces to helPitch / 2, so winkelGrad * PI = 2 * PI * z / helPitch, one
            ' full turn per pitch. With helPitch 20 and z = 5: winkelGrad = 0.5, which is 90 degrees.
            ' helPitch and the total length must both be nonzero, or sKorrektur is not a finite
            ' number.
            sKorrektur = (breite + ZahnBreite) / inkrement

            '//////////////////////////////////////////////////////////
            'Array declaration
            '//////////////////////////////////////////////////////////
            arrayLength = (breite + ZahnBreite) * 10
            ' The Double product is stored in an Integer first, which rounds to nearest with ties
            ' to even, so Floor acts on a whole number. A total of 2.36 gives 24 and thus 25 rows,
            ' while 2.34 gives 23 and thus 24 rows.
            arrayLength = Math.Floor(arrayLength) + 1
            ' ReDim without Preserve replaces whatever array the caller passed in. Every
            ' richtungsArray entry must lie in 0 to 2 to address one of the three columns.
            ReDim pfadArray(arrayLength - 1, 2)
            ' Row where the ZahnBreite section ends and the second stage begins, taken as the
            ' floor of ZahnBreite times 10. For example, ZahnBreite 3.27 gives row 32.
            Dim Zahnbreiteint As Integer
            ' p is a Short, so a loop limit above 32767 raises an overflow. This caps the path at
            ' 32768 rows.
            Dim p As Short
            '//////////////////////////////////////////////////////////
            'Array population
            '//////////////////////////////////////////////////////////
            Zahnbreiteint = Math.Floor(ZahnBreite * 10)
            ' When leftright is true the sine is negated, which reverses the sense of rotation of the
            ' spiral.
            If leftright = True Then
                'Tool path in left section 
                For p = 0 To Zahnbreiteint - 1
                    ' Row p sits at axial position p/10, so the axial column gets back p/10 scaled
                    ' by richtung. For example, row 25 with richtung -1 lands at -2.5.
                    winkelGrad = 1 / sKorrektur * p / 10
                    pfadArray(p, richtungsArray(0)) = sKorrektur * winkelGrad * richtung
                    ' Negating only the sine mirrors the circle, so the helix winds the other way.
                    ' Both senses start at (0, radius) on row 0.
                    pfadArray(p, richtungsArray(1)) = radius * Math.Sin(winkelGrad * Math.PI) * -1
                    pfadArray(p, richtungsArray(2)) = radius * Math.Cos(winkelGrad * Math.PI)
                Next
                ' The boundary row is computed from the exact ZahnBreite rather than its index, so
                ' the section edge lies exactly at ZahnBreite even when ZahnBreite times 10 is not
                ' whole.
                winkelGrad = 1 / sKorrektur * ZahnBreite
                pfadArray(Zahnbreiteint, richtungsArray(0)) = sKorrektur * winkelGrad * richtung
                pfadArray(Zahnbreiteint, richtungsArray(1)) = radius * Math.Sin(winkelGrad * Math.PI) * -1
                pfadArray(Zahnbreiteint, richtungsArray(2)) = radius * Math.Cos(winkelGrad * Math.PI)
                'Tool path in middle section
                For p = Zahnbreiteint + 1 To arrayLength - 2
                    ' With a short breite this loop may run zero times. When Zahnbreiteint equals
                    ' arrayLength - 1, the last-section row below overwrites the boundary row.
                    winkelGrad = 1 / sKorrektur * p / 10
                    pfadArray(p, richtungsArray(0)) = sKorrektur * winkelGrad * richtung
                    pfadArray(p, richtungsArray(1)) = radius * Math.Sin(winkelGrad * Math.PI) * -1
                    pfadArray(p, richtungsArray(2)) = radius * Math.Cos(winkelGrad * Math.PI)
                Next

                'Tool path in last section
                winkelGrad = 1 / sKorrektur * (ZahnBreite + breite)
                ' The final row uses the exact total length, so the path ends at ZahnBreite plus
                ' breite however arrayLength was rounded.
                pfadArray(arrayLength - 1, richtungsArray(0)) = sKorrektur * winkelGrad * richtung
                pfadArray(arrayLength - 1, richtungsArray(1)) = radius * Math.Sin(winkelGrad * Math.PI) * -1
                pfadArray(arrayLength - 1, richtungsArray(2)) = radius * Math.Cos(winkelGrad * Math.PI)
            Else
                'Tool path in left section 
                For p = 0 To Zahnbreiteint - 1
                    ' Same sampling as the leftright branch, but with the sine kept positive.
                    winkelGrad = 1 / sKorrektur * p / 10
                    pfadArray(p, richtungsArray(0)) = sKorrektur * winkelGrad * richtung
                    pfadArray(p, richtungsArray(1)) = radius * Math.Sin(winkelGrad * Math.PI)
                    pfadArray(p, richtungsArray(2)) = radius * Math.Cos(winkelGrad * Math.PI)
                Next
                winkelGrad = 1 / sKorrektur * ZahnBreite
                pfadArray(Zahnbreiteint, richtungsArray(0)) = sKorrektur * winkelGrad * richtung
                pfadArray(Zahnbreiteint, richtungsArray(1)) = radius * Math.Sin(winkelGrad * Math.PI)
                pfadArray(Zahnbreiteint, richtungsArray(2)) = radius * Math.Cos(winkelGrad * Math.PI)
                'Tool path in middle section
                For p = Zahnbreiteint + 1 To arrayLength - 2
                    winkelGrad = 1 / sKorrektur * p / 10
                    pfadArray(p, richtungsArray(0)) = sKorrektur * winkelGrad * richtung
                    pfadArray(p, richtungsArray(1)) = radius * Math.Sin(winkelGrad * Math.PI)
                    pfadArray(p, richtungsArray(2)) = radius * Math.Cos(winkelGrad * Math.PI)
                Next

                'Tool path in last section
                winkelGrad = 1 / sKorrektur * (ZahnBreite + breite)
                pfadArray(arrayLength - 1, richtungsArray(0)) = sKorrektur * winkelGrad * richtung
                pfadArray(arrayLength - 1, richtungsArray(1)) = radius * Math.Sin(winkelGrad * Math.PI)
                pfadArray(arrayLength - 1, richtungsArray(2)) = radius * Math.Cos(winkelGrad * Math.PI)

            End If

            'Exchange x z array content for right feed direction
            If richtungsArray(0) = 0 Then
                ' For richtungsArray(0) = 0, each radial pair (a, b) becomes about (b, -a), a
                ' quarter turn. Math.Cos(PI / 2) is not exactly zero, so a tiny share of the old
                ' value remains. For richtungsArray(0) = 2 or any other value, the rows stay
                ' unrotated.
                For p = 0 To arrayLength - 1

                    ' Both old values are saved first because each new value uses both. Writing
                    ' column 1 before reading it would corrupt the result for column 2.
                    memory1 = pfadArray(p, richtungsArray(1))
                    memory2 = pfadArray(p, richtungsArray(2))
                    pfadArray(p, richtungsArray(1)) = memory1 * Math.Cos(Math.PI / 2) + memory2 * Math.Sin(Math.PI / 2)
                    pfadArray(p, richtungsArray(2)) = memory2 * Math.Cos(Math.PI / 2) - memory1 * Math.Sin(Math.PI / 2)
                Next
            ElseIf richtungsArray(0) = 1 Then
                ' For richtungsArray(0) = 1, richtung picks the turn. With richtung 1 the pair (a,
                ' b) becomes about (b, -a); otherwise it becomes about (-b, a), since the sine of
                ' 3 * PI / 2 is -1.
                For p = 0 To arrayLength - 1
                    memory1 = pfadArray(p, richtungsArray(1))
                    memory2 = pfadArray(p, richtungsArray(2))
                    If richtung = 1 Then
                        pfadArray(p, richtungsArray(1)) = memory1 * Math.Cos(Math.PI / 2) + memory2 * Math.Sin(Math.PI / 2)
                        pfadArray(p, richtungsArray(2)) = memory2 * Math.Cos(Math.PI / 2) - memory1 * Math.Sin(Math.PI / 2)
                    Else
                        pfadArray(p, richtungsArray(1)) = memory1 * Math.Cos(3 * Math.PI / 2) + memory2 * Math.Sin(3 * Math.PI / 2)
                        pfadArray(p, richtungsArray(2)) = memory2 * Math.Cos(3 * Math.PI / 2) - memory1 * Math.Sin(3 * Math.PI / 2)
                    End If
                Next
            End If

            'Zustellung with waagreicht Vorlauf und StufenOB Umkehrung(2. stufe)

            For p = Zahnbreiteint To arrayLength - 1

                ' x is the distance of row p past the boundary row on the 0.1 grid. Rows whose
                ' richtungsArray(0) is outside 0 to 2 get no push.
                x = (p - Zahnbreiteint) / 10
                ' The last row can lie beyond breite because arrayLength is rounded. Without the
                ' cap, the square root would get a negative argument and yield NaN.
                If x > breite Then x = breite
                ' breiteKorrektur = breite - sqrt(breite^2 - x^2). With breite 2 it is 0 at x 0,
                ' about 0.268 at x 1, and 2 at x 2.
                breiteKorrektur = Math.Sqrt((breite) * (breite) - (x) * (x))
                breiteKorrektur = breite - breiteKorrektur
                'Left z change according to feed angle
                If richtungsArray(0) = 0 Then
                    If leftright = True Then

                        ' The push angle is 360 / (helPitch * 10) * p degrees, which equals
                        ' winkelGrad * 180 on grid rows. With helPitch 20 and p 50 this is 90
                        ' degrees. Here, and in every branch below, the signs mirror the rotation
                        ' applied above, so on grid rows the push points straight away from the
                        ' axis and enlarges the radius by breiteKorrektur.
                        pfadArray(p, richtungsArray(1)) = pfadArray(p, richtungsArray(1)) + (breiteKorrektur * Math.Cos(-1 * (360 / (helPitch * 10) * p) * Math.PI / 180))
                        pfadArray(p, richtungsArray(2)) = pfadArray(p, richtungsArray(2)) - (breiteKorrektur * Math.Sin(-1 * (360 / (helPitch * 10) * p) * Math.PI / 180))
                    Else
                        pfadArray(p, richtungsArray(1)) = pfadArray(p, richtungsArray(1)) + (breiteKorrektur * Math.Cos((360 / (helPitch * 10) * p) * Math.PI / 180))
                        pfadArray(p, richtungsArray(2)) = pfadArray(p, richtungsArray(2)) - (breiteKorrektur * Math.Sin((360 / (helPitch * 10) * p) * Math.PI / 180))
                    End If
                ElseIf richtungsArray(0) = 1 Then
                    ' The rotation for richtungsArray(0) = 1 depended on richtung, and leftright
                    ' combined with schraegungsrichtung recovers whether richtung was 1. All four
                    ' cases therefore still push outward.
                    If schraegungsrichtung = True Then
                        If leftright = True Then
                            pfadArray(p, richtungsArray(1)) = pfadArray(p, richtungsArray(1)) - (breiteKorrektur * Math.Cos(-1 * (360 / (helPitch * 10) * p) * Math.PI / 180))
                            pfadArray(p, richtungsArray(2)) = pfadArray(p, richtungsArray(2)) + (breiteKorrektur * Math.Sin(-1 * (360 / (helPitch * 10) * p) * Math.PI / 180))
                        Else
                            pfadArray(p, richtungsArray(1)) = pfadArray(p, richtungsArray(1)) + (breiteKorrektur * Math.Cos((360 / (helPitch * 10) * p) * Math.PI / 180))
                            pfadArray(p, richtungsArray(2)) = pfadArray(p, richtungsArray(2)) - (breiteKorrektur * Math.Sin((360 / (helPitch * 10) * p) * Math.PI / 180))
                        End If
                    Else
                        If leftright = True Then
                            pfadArray(p, richtungsArray(1)) = pfadArray(p, richtungsArray(1)) + (breiteKorrektur * Math.Cos(-1 * (360 / (helPitch * 10) * p) * Math.PI / 180))
                            pfadArray(p, richtungsArray(2)) = pfadArray(p, richtungsArray(2)) - (breiteKorrektur * Math.Sin(-1 * (360 / (helPitch * 10) * p) * Math.PI / 180))
                        Else
                            pfadArray(p, richtungsArray(1)) = pfadArray(p, richtungsArray(1)) - (breiteKorrektur * Math.Cos((360 / (helPitch * 10) * p) * Math.PI / 180))
                            pfadArray(p, richtungsArray(2)) = pfadArray(p, richtungsArray(2)) + (breiteKorrektur * Math.Sin((360 / (helPitch * 10) * p) * Math.PI / 180))
                        End If
                    End If
                ElseIf richtungsArray(0) = 2 Then
                    If leftright = True Then
                        ' No rotation was applied for richtungsArray(0) = 2, so the push follows
                        ' the unrotated sine-then-cosine order of the radial columns.
                        pfadArray(p, richtungsArray(1)) = pfadArray(p, richtungsArray(1)) + (breiteKorrektur * Math.Sin(-1 * (360 / (helPitch * 10) * p) * Math.PI / 180))
                        pfadArray(p, richtungsArray(2)) = pfadArray(p, richtungsArray(2)) + (breiteKorrektur * Math.Cos(-1 * (360 / (helPitch * 10) * p) * Math.PI / 180))
                    Else
                        pfadArray(p, richtungsArray(1)) = pfadArray(p, richtungsArray(1)) + (breiteKorrektur * Math.Sin((360 / (helPitch * 10) * p) * Math.PI / 180))
                        pfadArray(p, richtungsArray(2)) = pfadArray(p, richtungsArray(2)) + (breiteKorrektur * Math.Cos((360 / (helPitch * 10) * p) * Math.PI / 180))
                    End If
                End If
            Next

        Else
            '//////////////////////////////////////////////////////////
            'Calculation of correction
            '//////////////////////////////////////////////////////////
            umdrehungen = (ZahnBreite / helPitch)
            ' With breite zero or negative, the path covers ZahnBreite alone and gets no second
            ' stage. The correction again reduces to helPitch / 2, and ZahnBreite must be nonzero
            ' for sKorrektur to be finite.
            winkelGrad = 0
            inkrement = 2 * umdrehungen
            sKorrektur = ZahnBreite / inkrement

            '//////////////////////////////////////////////////////////
            'Array declaration
            '//////////////////////////////////////////////////////////
            arrayLength = Math.Floor(ZahnBreite * 10) + 1
            ' Here arrayLength is floored straight from the Double. For example, ZahnBreite 2.36
            ' gives 24 rows: rows 0 to 22 on the 0.1 grid and row 23 at exactly 2.36.
            ReDim pfadArray(arrayLength - 1, 2)
            Dim p As Short

            '//////////////////////////////////////////////////////////
            'Array population
            '//////////////////////////////////////////////////////////

            If leftright = True Then
                'Tool path in left section 
                For p = 0 To arrayLength - 2
                    ' The loop stops one row short so the final row can be set from the exact
                    ' ZahnBreite.
                    winkelGrad = 1 / sKorrektur * p / 10
                    pfadArray(p, richtungsArray(0)) = sKorrektur * winkelGrad * richtung
                    pfadArray(p, richtungsArray(1)) = radius * Math.Sin(winkelGrad * Math.PI) * -1
                    pfadArray(p, richtungsArray(2)) = radius * Math.Cos(winkelGrad * Math.PI)
                Next
                winkelGrad = 1 / sKorrektur * ZahnBreite
                pfadArray(arrayLength - 1, richtungsArray(0)) = sKorrektur * winkelGrad * richtung
                pfadArray(arrayLength - 1, richtungsArray(1)) = radius * Math.Sin(winkelGrad * Math.PI) * -1
                pfadArray(arrayLength - 1, richtungsArray(2)) = radius * Math.Cos(winkelGrad * Math.PI)
            Else
                'Tool path in left section 
                For p = 0 To arrayLength - 2
                    winkelGrad = 1 / sKorrektur * p / 10
                    pfadArray(p, richtungsArray(0)) = sKorrektur * winkelGrad * richtung
                    pfadArray(p, richtungsArray(1)) = radius * Math.Sin(winkelGrad * Math.PI)
                    pfadArray(p, richtungsArray(2)) = radius * Math.Cos(winkelGrad * Math.PI)
                Next
                winkelGrad = 1 / sKorrektur * ZahnBreite
                pfadArray(arrayLength - 1, richtungsArray(0)) = sKorrektur * winkelGrad * richtung
                pfadArray(arrayLength - 1, richtungsArray(1)) = radius * Math.Sin(winkelGrad * Math.PI)
                pfadArray(arrayLength - 1, richtungsArray(2)) = radius * Math.Cos(winkelGrad * Math.PI)

            End If

            'Exchange x z array content for right feed direction
            If richtungsArray(0) = 0 Then
                ' Same quarter turn as in the first branch, applied to every row.
                For p = 0 To arrayLength - 1

                    memory1 = pfadArray(p, richtungsArray(1))
                    memory2 = pfadArray(p, richtungsArray(2))
                    pfadArray(p, richtungsArray(1)) = memory1 * Math.Cos(Math.PI / 2) + memory2 * Math.Sin(Math.PI / 2)
                    pfadArray(p, richtungsArray(2)) = memory2 * Math.Cos(Math.PI / 2) - memory1 * Math.Sin(Math.PI / 2)
                Next

            ElseIf richtungsArray(0) = 1 Then
                ' As in the first branch, richtung chooses between a quarter turn and a
                ' three-quarter turn of each radial pair.
                For p = 0 To arrayLength - 1
                    memory1 = pfadArray(p, richtungsArray(1))
                    memory2 = pfadArray(p, richtungsArray(2))
                    If richtung = 1 Then
                        pfadArray(p, richtungsArray(1)) = memory1 * Math.Cos(Math.PI / 2) + memory2 * Math.Sin(Math.PI / 2)
                        pfadArray(p, richtungsArray(2)) = memory2 * Math.Cos(Math.PI / 2) - memory1 * Math.Sin(Math.PI / 2)
                    Else
                        pfadArray(p, richtungsArray(1)) = memory1 * Math.Cos(3 * Math.PI / 2) + memory2 * Math.Sin(3 * Math.PI / 2)
                        pfadArray(p, richtungsArray(2)) = memory2 * Math.Cos(3 * Math.PI / 2) - memory1 * Math.Sin(3 * Math.PI / 2)
                    End If

                Next
            End If

        End If

    End Sub

End Module
