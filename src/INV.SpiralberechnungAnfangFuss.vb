' Builds a helical path in pfadArray, sampled every 0.1 along the helix axis, for a run-out length
' followed by a width section, or for only one of them when the other is not positive. Points are
' first placed on a helix of the given radius that turns once per helPitch of axial travel. They
' are then turned about the axis by a quarter or three-quarter turn chosen from the axis column
' and richtung, with no turn when column 2 holds the axis. Last, in the width section only, each
' point is pushed outward by an amount that follows a quarter circle of radius breite.
' richtungsArray maps the axial, sine and cosine values to columns, and richtung with
' schraegungsrichtung sets the helix hand.
Partial Module INV
    ''' <summary>
    ''' Only pfadArray is written. ReDim replaces the caller's array with a new zero-filled one,
    ''' with one row per sample point and columns 0 to 2. richtungsArray must hold three distinct
    ''' column indexes from 0 to 2, or later writes overwrite earlier ones in the same row. richtung
    ''' acts as a sign of 1 or -1 on the axial coordinate. helPitch is a divisor throughout and must
    ''' be non-zero.
    ''' </summary>
    Public Sub SpiralberechnungAnfangFuss(ByRef radius As Double, ByRef helPitch As Double, ByRef breite As Double _
                                    , ByRef schraegungsrichtung As Boolean, ByRef pfadArray(,) As Double _
                                    , ByRef auslauf As Double, ByRef richtung As Double, ByRef richtungsArray() As Integer)
        Dim winkelGrad As Double
        Dim pfadgroesse As Integer
        Dim flankenlaenge As Double
        Dim einzelwinkel As Double
        Dim auslaufzaehler As Integer
        ' Because the loop counter is a Short, a path can only be built while its last row index
        ' fits a Short, which allows up to 32767 rows.
        Dim i As Short
        Dim sKorrektur, yKorrektur, zKorrektur As Double
        Dim laenge, breiteKorrektur As Double
        Dim hubab As Boolean
        ' The hand flips with the travel direction. With richtung 1, hubab equals
        ' schraegungsrichtung, and with any other value it is negated: schraegungsrichtung True
        ' with richtung -1 gives hubab False.
        If richtung = 1 Then
            hubab = schraegungsrichtung
        Else
            hubab = Not schraegungsrichtung
        End If
        ' There are three layouts. Both breite and auslauf positive gives a run-out followed by a
        ' widened width section. Only breite positive gives the width section alone. breite 0 or
        ' negative gives the run-out alone, without widening.
        If breite > 0 Then
            If auslauf > 0 Then
                ' The (breite + auslauf) term cancels across these four lines, so sKorrektur ends
                ' up as helPitch / 2. Example: breite 2, auslauf 0.5 and helPitch 10 give
                ' flankenlaenge 0.25, einzelwinkel 0.5 and sKorrektur 5.
                flankenlaenge = (breite + auslauf) / helPitch
                winkelGrad = 0
                einzelwinkel = 2 * flankenlaenge
                sKorrektur = (breite + auslauf) / einzelwinkel
                ' The row count is the total length in tenths plus one. Assigning the product to
                ' an Integer already rounds it to a whole number before Floor runs. Example:
                ' breite 2 and auslauf 0.5 give 25 + 1 = 26 rows, indexes 0 to 25.
                pfadgroesse = (breite + auslauf) * 10
                pfadgroesse = Math.Floor(pfadgroesse) + 1
                ReDim pfadArray(pfadgroesse - 1, 2) 'X-Achse Richtungs-Änderung +  Umdrehung 360 Grad - 
                ' This is the row where the run-out ends and the width section begins: auslauf 0.5
                ' gives row 5.
                auslaufzaehler = CInt(Math.Floor(auslauf * 10))
                ' Both branches produce the same points, except that hubab False negates the sine
                ' coordinate, which gives the opposite helix hand.
                If hubab Then
                    'x-Wert wird durch Richtung positiv negativ
                    'y-Wert wird durch Richtung positiv negativ
                    'z-wert wird durch sin-corr entpitch vorwärts berechnet
                    For i = 0 To auslaufzaehler - 1
                        ' winkelGrad counts half-turns, because 1 / sKorrektur equals 2 /
                        ' helPitch. The angle winkelGrad * PI is therefore 2 * PI * (i / 10) /
                        ' helPitch. Example: helPitch 10 and i 5 give winkelGrad 0.1.
                        winkelGrad = 1 / sKorrektur * i / 10
                        ' sKorrektur * winkelGrad cancels back to i / 10, so the axial coordinate
                        ' steps by 0.1 per row and takes its sign from richtung.
                        pfadArray(i, richtungsArray(0)) = sKorrektur * winkelGrad * richtung
                        ' Row 0 starts with sine 0 and cosine radius, so it lies at distance
                        ' radius along the cosine column.
                        pfadArray(i, richtungsArray(1)) = radius * Math.Sin(winkelGrad * Math.PI)
                        pfadArray(i, richtungsArray(2)) = radius * Math.Cos(winkelGrad * Math.PI)
                    Next
                    ' This row is pinned to the exact run-out length rather than auslaufzaehler /
                    ' 10, so a run-out of 0.55 ends at 0.55 and not at 0.5.
                    winkelGrad = 1 / sKorrektur * auslauf
                    pfadArray(auslaufzaehler, richtungsArray(0)) = sKorrektur * winkelGrad * richtung
                    pfadArray(auslaufzaehler, richtungsArray(1)) = radius * Math.Sin(winkelGrad * Math.PI)
                    pfadArray(auslaufzaehler, richtungsArray(2)) = radius * Math.Cos(winkelGrad * Math.PI)
                    ' The interior width rows return to the 0.1 grid. The last row is left for the
                    ' exact end point.
                    For i = (auslaufzaehler + 1) To pfadgroesse - 2
                        winkelGrad = 1 / sKorrektur * i / 10
                        pfadArray(i, richtungsArray(0)) = sKorrektur * winkelGrad * richtung
                        pfadArray(i, richtungsArray(1)) = radius * Math.Sin(winkelGrad * Math.PI)
                        pfadArray(i, richtungsArray(2)) = radius * Math.Cos(winkelGrad * Math.PI)
                    Next
                    ' The last row is pinned at the full length auslauf + breite, so the path ends
                    ' exactly there even when that length is not a multiple of 0.1.
                    winkelGrad = 1 / sKorrektur * (auslauf + breite)
                    pfadArray(pfadgroesse - 1, richtungsArray(0)) = sKorrektur * winkelGrad * richtung
                    pfadArray(pfadgroesse - 1, richtungsArray(1)) = radius * Math.Sin(winkelGrad * Math.PI)
                    pfadArray(pfadgroesse - 1, richtungsArray(2)) = radius * Math.Cos(winkelGrad * Math.PI)
                Else
                    For i = 0 To auslaufzaehler - 1
                        winkelGrad = 1 / sKorrektur * i / 10
                        pfadArray(i, richtungsArray(0)) = sKorrektur * winkelGrad * richtung
                        ' The negated sine mirrors the hubab branch, so the path winds the other
                        ' way round the axis.
                        pfadArray(i, richtungsArray(1)) = radius * Math.Sin(winkelGrad * Math.PI) * -1
                        pfadArray(i, richtungsArray(2)) = radius * Math.Cos(winkelGrad * Math.PI)
                    Next
                    winkelGrad = 1 / sKorrektur * auslauf
                    pfadArray(auslaufzaehler, richtungsArray(0)) = sKorrektur * winkelGrad * richtung
                    pfadArray(auslaufzaehler, richtungsArray(1)) = radius * Math.Sin(winkelGrad * Math.PI) * -1
                    pfadArray(auslaufzaehler, richtungsArray(2)) = radius * Math.Cos(winkelGrad * Math.PI)
                    For i = (auslaufzaehler + 1) To pfadgroesse - 2
                        winkelGrad = 1 / sKorrektur * i / 10
                        pfadArray(i, richtungsArray(0)) = sKorrektur * winkelGrad * richtung
                        pfadArray(i, richtungsArray(1)) = radius * Math.Sin(winkelGrad * Math.PI) * -1
                        pfadArray(i, richtungsArray(2)) = radius * Math.Cos(winkelGrad * Math.PI)
                    Next
                    winkelGrad = 1 / sKorrektur * (auslauf + breite)
                    pfadArray(pfadgroesse - 1, richtungsArray(0)) = sKorrektur * winkelGrad * richtung
                    pfadArray(pfadgroesse - 1, richtungsArray(1)) = radius * Math.Sin(winkelGrad * Math.PI) * -1
                    pfadArray(pfadgroesse - 1, richtungsArray(2)) = radius * Math.Cos(winkelGrad * Math.PI)
                End If
                ' The rotation is chosen by which column holds the axis, and column 2 gets none.
                ' Cos(PI / 2) is not exactly 0 in Double arithmetic, so rotated values carry tiny
                ' residues.
                If richtungsArray(0) = 0 Then
                    For i = 0 To pfadgroesse - 1
                        yKorrektur = pfadArray(i, richtungsArray(1))
                        zKorrektur = pfadArray(i, richtungsArray(2))
                        ' At the angle PI / 2, the new y becomes the old z and the new z becomes
                        ' minus the old y. Both old values are saved first because this line
                        ' overwrites y. Example: row 0 at (0, radius) becomes (radius, 0).
                        pfadArray(i, richtungsArray(1)) = yKorrektur * Math.Cos(Math.PI / 2) + zKorrektur * Math.Sin(Math.PI / 2)
                        pfadArray(i, richtungsArray(2)) = zKorrektur * Math.Cos(Math.PI / 2) - yKorrektur * Math.Sin(Math.PI / 2)
                    Next
                ElseIf richtungsArray(0) = 1 Then
                    For i = 0 To pfadgroesse - 1
                        yKorrektur = pfadArray(i, richtungsArray(1))
                        zKorrektur = pfadArray(i, richtungsArray(2))
                        ' When the axis is in column 1, richtung -1 gets the same quarter turn as
                        ' column 0. Any other richtung turns by three quarters, which maps (y, z)
                        ' to (-z, y).
                        If richtung = -1 Then
                            pfadArray(i, richtungsArray(1)) = yKorrektur * Math.Cos(Math.PI / 2) + zKorrektur * Math.Sin(Math.PI / 2)
                            pfadArray(i, richtungsArray(2)) = zKorrektur * Math.Cos(Math.PI / 2) - yKorrektur * Math.Sin(Math.PI / 2)
                        Else
                            pfadArray(i, richtungsArray(1)) = yKorrektur * Math.Cos(3 * (Math.PI / 2)) + zKorrektur * Math.Sin(3 * (Math.PI / 2))
                            pfadArray(i, richtungsArray(2)) = zKorrektur * Math.Cos(3 * (Math.PI / 2)) - yKorrektur * Math.Sin(3 * (Math.PI / 2))
                        End If
                    Next
                End If
                ' Only width rows are widened. For richtungsArray(0) of 0, 1 or 2, with richtung 1
                ' or -1, every sign combination below adds breiteKorrektur along the rotated
                ' radius, so the point's distance from the axis becomes radius + breiteKorrektur.
                ' Any other value of richtungsArray(0) gets no correction.
                For i = auslaufzaehler To pfadgroesse - 1
                    ' laenge is the distance into the width section, counted from the run-out end
                    ' on the 0.1 grid. The clamp keeps it at or below breite, so the square root
                    ' below never receives a negative argument.
                    laenge = (i - auslaufzaehler) / 10
                    If laenge > breite Then
                        laenge = breite
                    End If
                    ' The correction follows a quarter circle: breite - Sqrt(breite^2 - laenge^2)
                    ' is 0 at the width start and breite at laenge = breite. Example: breite 2 and
                    ' laenge 1 give 2 - 1.732 = 0.268.
                    breiteKorrektur = Math.Sqrt(breite * breite - laenge * laenge)
                    breiteKorrektur = breite - breiteKorrektur
                    If richtungsArray(0) = 0 Then
                        If hubab Then
                            ' The angle of 360 / (helPitch * 10) * i degrees, in radians, equals
                            ' the helix angle a of row i, including on the pinned rows. The
                            ' rotated point here is (radius cos a, -radius sin a), so adding (k
                            ' cos a, -k sin a) moves it out to radius + k.
                            pfadArray(i, richtungsArray(1)) = pfadArray(i, richtungsArray(1)) + breiteKorrektur * Math.Cos(360 / (helPitch * 10) * i * Math.PI / 180)
                            pfadArray(i, richtungsArray(2)) = pfadArray(i, richtungsArray(2)) - breiteKorrektur * Math.Sin(360 / (helPitch * 10) * i * Math.PI / 180)
                        Else
                            pfadArray(i, richtungsArray(1)) = pfadArray(i, richtungsArray(1)) + breiteKorrektur * Math.Cos(-1 * (360 / (helPitch * 10) * i) * Math.PI / 180)
                            pfadArray(i, richtungsArray(2)) = pfadArray(i, richtungsArray(2)) - breiteKorrektur * Math.Sin(-1 * (360 / (helPitch * 10) * i) * Math.PI / 180)
                        End If
                    ElseIf richtungsArray(0) = 1 Then
                        ' The signs must match both the rotation chosen by richtung and the hand.
                        ' Example: schraegungsrichtung and hubab both True imply richtung 1 and
                        ' the three-quarter turn. That puts the point at (-radius cos a, radius
                        ' sin a), so the cosine is subtracted and the sine added.
                        If schraegungsrichtung Then
                            If hubab Then
                                pfadArray(i, richtungsArray(1)) = pfadArray(i, richtungsArray(1)) - breiteKorrektur * Math.Cos(360 / (helPitch * 10) * i * Math.PI / 180)
                                pfadArray(i, richtungsArray(2)) = pfadArray(i, richtungsArray(2)) + breiteKorrektur * Math.Sin(360 / (helPitch * 10) * i * Math.PI / 180)
                            Else
                                pfadArray(i, richtungsArray(1)) = pfadArray(i, richtungsArray(1)) + breiteKorrektur * Math.Cos(-1 * (360 / (helPitch * 10) * i) * Math.PI / 180)
                                pfadArray(i, richtungsArray(2)) = pfadArray(i, richtungsArray(2)) - breiteKorrektur * Math.Sin(-1 * (360 / (helPitch * 10) * i) * Math.PI / 180)
                            End If
                        Else
                            If hubab Then
                                pfadArray(i, richtungsArray(1)) = pfadArray(i, richtungsArray(1)) + breiteKorrektur * Math.Cos(360 / (helPitch * 10) * i * Math.PI / 180)
                                pfadArray(i, richtungsArray(2)) = pfadArray(i, richtungsArray(2)) - breiteKorrektur * Math.Sin(360 / (helPitch * 10) * i * Math.PI / 180)
                            Else
                                pfadArray(i, richtungsArray(1)) = pfadArray(i, richtungsArray(1)) - breiteKorrektur * Math.Cos(-1 * (360 / (helPitch * 10) * i) * Math.PI / 180)
                                pfadArray(i, richtungsArray(2)) = pfadArray(i, richtungsArray(2)) + breiteKorrektur * Math.Sin(-1 * (360 / (helPitch * 10) * i) * Math.PI / 180)
                            End If
                        End If
                    ElseIf richtungsArray(0) = 2 Then
                        ' Nothing was rotated for an axis in column 2, so the offset follows the
                        ' original sine and cosine columns. hubab False uses the negative angle to
                        ' match the negated sine.
                        If hubab Then
                            pfadArray(i, richtungsArray(1)) = pfadArray(i, richtungsArray(1)) + breiteKorrektur * Math.Sin(360 / (helPitch * 10) * i * Math.PI / 180)
                            pfadArray(i, richtungsArray(2)) = pfadArray(i, richtungsArray(2)) + breiteKorrektur * Math.Cos(360 / (helPitch * 10) * i * Math.PI / 180)
                        Else
                            pfadArray(i, richtungsArray(1)) = pfadArray(i, richtungsArray(1)) + breiteKorrektur * Math.Sin(-1 * (360 / (helPitch * 10) * i * Math.PI / 180))
                            pfadArray(i, richtungsArray(2)) = pfadArray(i, richtungsArray(2)) + breiteKorrektur * Math.Cos(-1 * (360 / (helPitch * 10) * i * Math.PI / 180))
                        End If
                    End If
                Next
            Else
                ' This branch handles width without run-out. It builds the same helix from 0 to
                ' breite, and sKorrektur again equals helPitch / 2.
                flankenlaenge = breite / helPitch
                winkelGrad = 0
                einzelwinkel = 2 * flankenlaenge
                sKorrektur = breite / einzelwinkel
                ' Example: breite 2.35 gives Floor(23.5) + 1 = 24 rows. Rows 0 to 22 lie at 0 to
                ' 2.2, and row 23 is pinned at 2.35.
                pfadgroesse = CInt(Math.Floor(breite * 10) + 1)
                ReDim pfadArray(pfadgroesse - 1, 2)
                If hubab Then
                    For i = 0 To pfadgroesse - 2
                        winkelGrad = 1 / sKorrektur * i / 10
                        pfadArray(i, richtungsArray(0)) = sKorrektur * winkelGrad * richtung
                        pfadArray(i, richtungsArray(1)) = radius * Math.Sin(winkelGrad * Math.PI)
                        pfadArray(i, richtungsArray(2)) = radius * Math.Cos(winkelGrad * Math.PI)
                    Next
                    winkelGrad = 1 / sKorrektur * breite
                    pfadArray(pfadgroesse - 1, richtungsArray(0)) = sKorrektur * winkelGrad * richtung
                    pfadArray(pfadgroesse - 1, richtungsArray(1)) = radius * Math.Sin(winkelGrad * Math.PI)
                    pfadArray(pfadgroesse - 1, richtungsArray(2)) = radius * Math.Cos(winkelGrad * Math.PI)
                Else
                    For i = 0 To pfadgroesse - 2
                        winkelGrad = 1 / sKorrektur * i / 10
                        pfadArray(i, richtungsArray(0)) = sKorrektur * winkelGrad * richtung
                        pfadArray(i, richtungsArray(1)) = radius * Math.Sin(winkelGrad * Math.PI) * -1
                        pfadArray(i, richtungsArray(2)) = radius * Math.Cos(winkelGrad * Math.PI)
                    Next
                    winkelGrad = 1 / sKorrektur * breite
                    pfadArray(pfadgroesse - 1, richtungsArray(0)) = sKorrektur * winkelGrad * richtung
                    pfadArray(pfadgroesse - 1, richtungsArray(1)) = radius * Math.Sin(winkelGrad * Math.PI) * -1
                    pfadArray(pfadgroesse - 1, richtungsArray(2)) = radius * Math.Cos(winkelGrad * Math.PI)
                End If
                ' This is the same axis-dependent rotation as in the combined branch. It runs
                ' before the widening so the offsets can follow the rotated radius.
                If richtungsArray(0) = 0 Then
                    For i = 0 To pfadgroesse - 1
                        yKorrektur = pfadArray(i, richtungsArray(1))
                        zKorrektur = pfadArray(i, richtungsArray(2))
                        pfadArray(i, richtungsArray(1)) = yKorrektur * Math.Cos(Math.PI / 2) + zKorrektur * Math.Sin(Math.PI / 2)
                        pfadArray(i, richtungsArray(2)) = zKorrektur * Math.Cos(Math.PI / 2) - yKorrektur * Math.Sin(Math.PI / 2)
                    Next
                ElseIf richtungsArray(0) = 1 Then
                    For i = 0 To pfadgroesse - 1
                        yKorrektur = pfadArray(i, richtungsArray(1))
                        zKorrektur = pfadArray(i, richtungsArray(2))
                        If richtung = -1 Then
                            pfadArray(i, richtungsArray(1)) = yKorrektur * Math.Cos(Math.PI / 2) + zKorrektur * Math.Sin(Math.PI / 2)
                            pfadArray(i, richtungsArray(2)) = zKorrektur * Math.Cos(Math.PI / 2) - yKorrektur * Math.Sin(Math.PI / 2)
                        Else
                            pfadArray(i, richtungsArray(1)) = yKorrektur * Math.Cos(3 * (Math.PI / 2)) + zKorrektur * Math.Sin(3 * (Math.PI / 2))
                            pfadArray(i, richtungsArray(2)) = zKorrektur * Math.Cos(3 * (Math.PI / 2)) - yKorrektur * Math.Sin(3 * (Math.PI / 2))
                        End If
                    Next
                End If

                ' With no run-out, widening covers every row, and laenge starts at 0 on row 0.
                For i = 0 To pfadgroesse - 1
                    ' With breite 2.35, the last row 23 gets laenge 2.3. Its correction is 2.35 -
                    ' Sqrt(2.35^2 - 2.3^2), about 1.87.
                    laenge = i / 10
                    If laenge > breite Then
                        laenge = breite
                    End If
                    breiteKorrektur = Math.Sqrt(breite * breite - laenge * laenge)
                    breiteKorrektur = breite - breiteKorrektur
                    If richtungsArray(0) = 0 Then
                        If hubab Then
                            pfadArray(i, richtungsArray(1)) = pfadArray(i, richtungsArray(1)) + breiteKorrektur * Math.Cos(360 / (helPitch * 10) * i * Math.PI / 180)
                            pfadArray(i, richtungsArray(2)) = pfadArray(i, richtungsArray(2)) - breiteKorrektur * Math.Sin(360 / (helPitch * 10) * i * Math.PI / 180)
                        Else
                            pfadArray(i, richtungsArray(1)) = pfadArray(i, richtungsArray(1)) + breiteKorrektur * Math.Cos(-1 * (360 / (helPitch * 10) * i) * Math.PI / 180)
                            pfadArray(i, richtungsArray(2)) = pfadArray(i, richtungsArray(2)) - breiteKorrektur * Math.Sin(-1 * (360 / (helPitch * 10) * i) * Math.PI / 180)
                        End If
                    ElseIf richtungsArray(0) = 1 Then
                        If schraegungsrichtung Then
                            If hubab Then
                                pfadArray(i, richtungsArray(1)) = pfadArray(i, richtungsArray(1)) - breiteKorrektur * Math.Cos(360 / (helPitch * 10) * i * Math.PI / 180)
                                pfadArray(i, richtungsArray(2)) = pfadArray(i, richtungsArray(2)) + breiteKorrektur * Math.Sin(360 / (helPitch * 10) * i * Math.PI / 180)
                            Else
                                pfadArray(i, richtungsArray(1)) = pfadArray(i, richtungsArray(1)) + breiteKorrektur * Math.Cos(-1 * (360 / (helPitch * 10) * i) * Math.PI / 180)
                                pfadArray(i, richtungsArray(2)) = pfadArray(i, richtungsArray(2)) - breiteKorrektur * Math.Sin(-1 * (360 / (helPitch * 10) * i) * Math.PI / 180)
                            End If
                        Else
                            If hubab Then
                                pfadArray(i, richtungsArray(1)) = pfadArray(i, richtungsArray(1)) + breiteKorrektur * Math.Cos(360 / (helPitch * 10) * i * Math.PI / 180)
                                pfadArray(i, richtungsArray(2)) = pfadArray(i, richtungsArray(2)) - breiteKorrektur * Math.Sin(360 / (helPitch * 10) * i * Math.PI / 180)
                            Else
                                pfadArray(i, richtungsArray(1)) = pfadArray(i, richtungsArray(1)) - breiteKorrektur * Math.Cos(-1 * (360 / (helPitch * 10) * i) * Math.PI / 180)
                                pfadArray(i, richtungsArray(2)) = pfadArray(i, richtungsArray(2)) + breiteKorrektur * Math.Sin(-1 * (360 / (helPitch * 10) * i) * Math.PI / 180)
                            End If
                        End If
                    ElseIf richtungsArray(0) = 2 Then
                        ' The axis in column 2 was not rotated, so only hubab sets the sign of the
                        ' angle in both schraegungsrichtung branches.
                        If schraegungsrichtung Then
                            If hubab Then
                                pfadArray(i, richtungsArray(1)) = pfadArray(i, richtungsArray(1)) + breiteKorrektur * Math.Sin(360 / (helPitch * 10) * i * Math.PI / 180)
                                pfadArray(i, richtungsArray(2)) = pfadArray(i, richtungsArray(2)) + breiteKorrektur * Math.Cos(360 / (helPitch * 10) * i * Math.PI / 180)
                            Else
                                pfadArray(i, richtungsArray(1)) = pfadArray(i, richtungsArray(1)) + breiteKorrektur * Math.Sin(-1 * (360 / (helPitch * 10) * i * Math.PI / 180))
                                pfadArray(i, richtungsArray(2)) = pfadArray(i, richtungsArray(2)) + breiteKorrektur * Math.Cos(-1 * (360 / (helPitch * 10) * i * Math.PI / 180))
                            End If
                        Else
                            If hubab Then
                                pfadArray(i, richtungsArray(1)) = pfadArray(i, richtungsArray(1)) + breiteKorrektur * Math.Sin(360 / (helPitch * 10) * i * Math.PI / 180)
                                pfadArray(i, richtungsArray(2)) = pfadArray(i, richtungsArray(2)) + breiteKorrektur * Math.Cos(360 / (helPitch * 10) * i * Math.PI / 180)
                            Else
                                pfadArray(i, richtungsArray(1)) = pfadArray(i, richtungsArray(1)) + breiteKorrektur * Math.Sin(-1 * (360 / (helPitch * 10) * i * Math.PI / 180))
                                pfadArray(i, richtungsArray(2)) = pfadArray(i, richtungsArray(2)) + breiteKorrektur * Math.Cos(-1 * (360 / (helPitch * 10) * i * Math.PI / 180))
                            End If
                        End If
                    End If

                Next
            End If
        Else
            ' This branch handles run-out only, taken when breite is 0 or negative. It builds a
            ' helix from 0 to auslauf and applies no radial widening afterwards.
            flankenlaenge = auslauf / helPitch
            winkelGrad = 0
            einzelwinkel = 2 * flankenlaenge
            ' This equals helPitch / 2 only for non-zero auslauf. auslauf 0 gives 0 / 0, which is
            ' NaN in Double arithmetic, and the single row then holds NaN coordinates.
            sKorrektur = auslauf / einzelwinkel
            ' Example: auslauf 0.75 gives Floor(7.5) + 1 = 8 rows. Rows 0 to 6 lie at 0 to 0.6,
            ' and row 7 is pinned at 0.75.
            pfadgroesse = CInt(Math.Floor(auslauf * 10) + 1)
            ReDim pfadArray(pfadgroesse - 1, 2)
            If hubab Then
                For i = 0 To pfadgroesse - 2
                    winkelGrad = 1 / sKorrektur * i / 10
                    pfadArray(i, richtungsArray(0)) = sKorrektur * winkelGrad * richtung
                    pfadArray(i, richtungsArray(1)) = radius * Math.Sin(winkelGrad * Math.PI)
                    pfadArray(i, richtungsArray(2)) = radius * Math.Cos(winkelGrad * Math.PI)
                Next
                winkelGrad = 1 / sKorrektur * auslauf
                pfadArray(pfadgroesse - 1, richtungsArray(0)) = sKorrektur * winkelGrad * richtung
                pfadArray(pfadgroesse - 1, richtungsArray(1)) = radius * Math.Sin(winkelGrad * Math.PI)
                pfadArray(pfadgroesse - 1, richtungsArray(2)) = radius * Math.Cos(winkelGrad * Math.PI)
            Else
                For i = 0 To pfadgroesse - 2
                    winkelGrad = 1 / sKorrektur * i / 10
                    pfadArray(i, richtungsArray(0)) = sKorrektur * winkelGrad * richtung
                    pfadArray(i, richtungsArray(1)) = radius * Math.Sin(winkelGrad * Math.PI) * -1
                    pfadArray(i, richtungsArray(2)) = radius * Math.Cos(winkelGrad * Math.PI)
                Next
                winkelGrad = 1 / sKorrektur * auslauf
                pfadArray(pfadgroesse - 1, richtungsArray(0)) = sKorrektur * winkelGrad * richtung
                pfadArray(pfadgroesse - 1, richtungsArray(1)) = radius * Math.Sin(winkelGrad * Math.PI) * -1
                pfadArray(pfadgroesse - 1, richtungsArray(2)) = radius * Math.Cos(winkelGrad * Math.PI)
            End If
            ' The rotation matches the other branches. This path keeps its radius unchanged to the
            ' end.
            If richtungsArray(0) = 0 Then
                For i = 0 To pfadgroesse - 1
                    yKorrektur = pfadArray(i, richtungsArray(1))
                    zKorrektur = pfadArray(i, richtungsArray(2))
                    pfadArray(i, richtungsArray(1)) = yKorrektur * Math.Cos(Math.PI / 2) + zKorrektur * Math.Sin(Math.PI / 2)
                    pfadArray(i, richtungsArray(2)) = zKorrektur * Math.Cos(Math.PI / 2) - yKorrektur * Math.Sin(Math.PI / 2)
                Next
            ElseIf richtungsArray(0) = 1 Then
                For i = 0 To pfadgroesse - 1
                    yKorrektur = pfadArray(i, richtungsArray(1))
                    zKorrektur = pfadArray(i, richtungsArray(2))
                    ' richtung -1 turns a quarter, and any other value turns three quarters, the
                    ' same as in the width branches.
                    If richtung = -1 Then
                        pfadArray(i, richtungsArray(1)) = yKorrektur * Math.Cos(Math.PI / 2) + zKorrektur * Math.Sin(Math.PI / 2)
                        pfadArray(i, richtungsArray(2)) = zKorrektur * Math.Cos(Math.PI / 2) - yKorrektur * Math.Sin(Math.PI / 2)
                    Else
                        pfadArray(i, richtungsArray(1)) = yKorrektur * Math.Cos(3 * (Math.PI / 2)) + zKorrektur * Math.Sin(3 * (Math.PI / 2))
                        pfadArray(i, richtungsArray(2)) = zKorrektur * Math.Cos(3 * (Math.PI / 2)) - yKorrektur * Math.Sin(3 * (Math.PI / 2))
                    End If
                Next
            End If
        End If
    End Sub
End Module
