Imports System.Math

Partial Module INV

#Region "Spiralverzahnung"

    ''' <summary>
    ''' Fills pfadArray with one point per 0.1 of axial travel on a helix of pitch helPitch.
    ''' richtungsArray(0) is the axial column and picks the axis case. With breite &gt; 0 the path
    ''' continues fraeserRadius past the tooth with a run-out arc of depth breite. pfadArray is
    ''' replaced, so it must be ByRef.
    ''' </summary>
    Public Sub SpiralberechnungEndeKopf(ByRef radius As Double, _
                                  ByRef helPitch As Double, _
                                  ByRef breite As Double, _
                                  ByRef schraegungsrichtung As Boolean, _
                                  ByRef pfadArray(,) As Double, _
                                  ByRef ZahnBreite As Double, _
                                  ByRef richtung As Double, _
                                  ByRef richtungsArray() As Integer)
        'Bei Spiralverzahnung
        Dim Pfadpunkte As Integer
        'Zähler
        Dim x As Short
        ' richtung = 1 inverts schraegungsrichtung; any other value keeps it. Example: richtung 1
        ' with schraegungsrichtung True gives False.
        Dim leftright As Boolean
        Dim x2 As Integer

        If richtung = 1 Then
            leftright = Not schraegungsrichtung
        Else
            leftright = schraegungsrichtung
        End If

        'Wenn Ende-Kopf dann Abfragen vorhergehen, anderenfalls sofort
        If breite > 0 Then
            'Winkeldifferenz zwischen zwei Punkten definieren
            Dim teilung As Double
            Dim pfadverlaengerung As Double

            ' pfadverlaengerung below reduces to helPitch / 2 whatever the width. helPitch must be
            ' nonzero, and fraeserRadius + ZahnBreite must not be zero, or every point becomes
            ' infinite or NaN.
            teilung = (fraeserRadius + ZahnBreite) / helPitch

            'Punkte erzeugen:
            Dim bdiff As Double
            bdiff = 0
            'Endpunkte berechnen
            pfadverlaengerung = (fraeserRadius + ZahnBreite) / (teilung * 2)

            'Anzahl der Pfadpunkte
            Pfadpunkte = (fraeserRadius + ZahnBreite) * 10

            ' Pfadpunkte is an Integer, so the assignment above already rounded the product and
            ' Floor changes nothing. Example: fraeserRadius 5, ZahnBreite 20.04 gives 250.4, then
            ' 250, then 251 points with indices 0 to 250.
            Pfadpunkte = Floor(Pfadpunkte) + 1

            ' The counter x is a Short, so Pfadpunkte - 1 must stay below 32767.
            ReDim pfadArray(Pfadpunkte - 1, 2)

            ' Floor, not rounding: ZahnBreite 20.04 gives 200. The point at x2 is then set to the
            ' exact ZahnBreite below.
            x2 = Floor(ZahnBreite * 10)

            'Parabel erzeugen
            If leftright Then
                'Bei linksgeneigten Zähnen die Richtung umkehren

                'Punkte bis ins Zentrum sollen weiterhin basierend auf den Radius gefunden werden,
                'der Wegfrästeil lässt sich besser anhand des Radiusses finden.
                For x = 0 To x2 - 1
                    ' Because pfadverlaengerung equals helPitch / 2, the axial coordinate is x /
                    ' 10 * richtung and the angle bdiff * PI is (x / 10) * 2π / helPitch. That is
                    ' one full turn per helPitch of travel. Example: helPitch 20, x = 50 gives
                    ' axial 5 and a quarter turn. The -1 on the Sin term reverses the turning
                    ' sense for leftright.
                    bdiff = (1 / pfadverlaengerung) * x / 10
                    pfadArray(x, richtungsArray(0)) = (pfadverlaengerung * bdiff) * richtung
                    pfadArray(x, richtungsArray(1)) = radius * Sin(bdiff * PI) * -1
                    pfadArray(x, richtungsArray(2)) = radius * Cos(bdiff * PI)

                Next x

                ' Uses ZahnBreite itself rather than x2 / 10, so this point lies exactly at the
                ' tooth end even when ZahnBreite * 10 is not whole.
                bdiff = (1 / pfadverlaengerung) * ZahnBreite
                pfadArray(x2, richtungsArray(0)) = (pfadverlaengerung * bdiff) * richtung
                pfadArray(x2, richtungsArray(1)) = radius * Sin(bdiff * PI) * -1
                pfadArray(x2, richtungsArray(2)) = radius * Cos(bdiff * PI)

                For x = x2 + 1 To Pfadpunkte - 2
                    bdiff = (1 / pfadverlaengerung) * x / 10
                    pfadArray(x, richtungsArray(0)) = (pfadverlaengerung * bdiff) * richtung
                    pfadArray(x, richtungsArray(1)) = radius * Sin(bdiff * PI) * -1
                    pfadArray(x, richtungsArray(2)) = radius * Cos(bdiff * PI)
                Next x

                ' Bahn zum Zuführen
                bdiff = (1 / pfadverlaengerung) * (ZahnBreite + fraeserRadius)
                ' The last point sits exactly at ZahnBreite + fraeserRadius rather than on the 0.1
                ' grid.
                pfadArray(Pfadpunkte - 1, richtungsArray(0)) = (pfadverlaengerung * bdiff) * richtung
                pfadArray(Pfadpunkte - 1, richtungsArray(1)) = radius * Sin(bdiff * PI) * -1
                pfadArray(Pfadpunkte - 1, richtungsArray(2)) = radius * Cos(bdiff * PI)

            Else
                'Bei rechtsgeneigten Zähnen wird die normale Richtung verwendet

                'Punkte bis ins Zentrum sollen weiterhin basierend auf den Radius gefunden werden,
                'der Wegfrästeil lässt sich besser anhand des Radiusses finden.
                For x = 0 To x2 - 1
                    bdiff = (1 / pfadverlaengerung) * x / 10
                    pfadArray(x, richtungsArray(0)) = (pfadverlaengerung * bdiff) * richtung

                    pfadArray(x, richtungsArray(1)) = radius * Sin(bdiff * PI)
                    pfadArray(x, richtungsArray(2)) = radius * Cos(bdiff * PI)

                Next x

                'Mittelpunkt(x-Koordinaten) des Fräskopfes auf dieser Parabel berechnen

                bdiff = (1 / pfadverlaengerung) * ZahnBreite
                pfadArray(x2, richtungsArray(0)) = (pfadverlaengerung * bdiff) * richtung

                pfadArray(x2, richtungsArray(1)) = radius * Sin(bdiff * PI)
                pfadArray(x2, richtungsArray(2)) = radius * Cos(bdiff * PI)

                ' This loop also writes the last index; the feed point below overwrites it.
                For x = x2 + 1 To Pfadpunkte - 1
                    bdiff = (1 / pfadverlaengerung) * x / 10
                    pfadArray(x, richtungsArray(0)) = (pfadverlaengerung * bdiff) * richtung

                    pfadArray(x, richtungsArray(1)) = radius * Sin(bdiff * PI)
                    pfadArray(x, richtungsArray(2)) = radius * Cos(bdiff * PI)
                Next x

                ' Bahn zum Zustellen
                bdiff = (1 / pfadverlaengerung) * (ZahnBreite + fraeserRadius)
                pfadArray(Pfadpunkte - 1, richtungsArray(0)) = (pfadverlaengerung * bdiff) * richtung
                pfadArray(Pfadpunkte - 1, richtungsArray(1)) = radius * Sin(bdiff * PI)
                pfadArray(Pfadpunkte - 1, richtungsArray(2)) = radius * Cos(bdiff * PI)

            End If

            'Gestauchte hälfte noch in das waagrechte legen (Klammern wurden noch keine gesetzt)
            If richtungsArray(0) = 0 Then
                For x = 0 To Pfadpunkte - 1
                    Dim storeX2 As Double
                    Dim StoreY2 As Double
                    storeX2 = pfadArray(x, richtungsArray(1))
                    StoreY2 = pfadArray(x, richtungsArray(2))

                    ' With π/2 the pair (a, b) becomes (b, -a), a quarter turn of the two radial
                    ' coordinates. Cos(PI / 2) leaves only a residue near 1e-16.
                    pfadArray(x, richtungsArray(1)) = (storeX2 * (Cos(PI / 2)) + StoreY2 * (Sin(PI / 2)))
                    pfadArray(x, richtungsArray(2)) = (StoreY2 * (Cos(PI / 2)) - storeX2 * (Sin(PI / 2)))

                Next
            ElseIf richtungsArray(0) = 1 Then
                For x = 0 To Pfadpunkte - 1
                    Dim storeX2 As Double
                    Dim StoreY2 As Double
                    storeX2 = pfadArray(x, richtungsArray(1))
                    StoreY2 = pfadArray(x, richtungsArray(2))
                    ' richtung = 1 gives (b, -a); any other value gives (-b, a).
                    If richtung = 1 Then
                        'Weil bei "rechts gedrehten Zahnrädern" die Pfeilrichtung oben war>somit richtung* immer drehen - als +
                        pfadArray(x, richtungsArray(1)) = (storeX2 * (Cos(PI / 2)) + StoreY2 * (Sin(PI / 2)))
                        pfadArray(x, richtungsArray(2)) = (StoreY2 * (Cos(PI / 2)) - storeX2 * (Sin(PI / 2)))
                    Else
                        pfadArray(x, richtungsArray(1)) = (storeX2 * (Cos(3 * PI / 2)) + StoreY2 * (Sin(3 * PI / 2)))
                        pfadArray(x, richtungsArray(2)) = (StoreY2 * (Cos(3 * PI / 2)) - storeX2 * (Sin(3 * PI / 2)))
                    End If
                Next
            End If

            Dim extTeilung As Double
            ' breite > 0 here, but fraeserRadius must be nonzero or y2 becomes infinite or NaN.
            ' This maps the run-out travel 0 to fraeserRadius onto arc heights 0 to breite.
            ' Example: fraeserRadius 5, breite 4 gives 1.25.
            extTeilung = fraeserRadius / breite

            'Zahnbreite des Bogens berechnen
            'TeilNr  Punktbreite/Breite = Differenz/MomPunktbreite
            'TeilNr / Differenz = MomPunktbreite / (Punktbreite/Breite)
            'MomPunktbreite = Teilnr / (Differenz * Breite / Punktbreite)
            Dim BOGENbreite As Double
            Dim Differenz As Double

            ' Counts the points from the tooth end to the last point, both included. Example: 251
            ' - 200 = 51.
            BOGENbreite = Pfadpunkte - x2             'Anzahl der Punkte von der Gesamtzahl der Punkte abziehen
            ' Differenz works out to (fraeserRadius - breite) / BOGENbreite, the axial shift per
            ' run-out point. It is negative when breite exceeds fraeserRadius. Example: (5 - 4) /
            ' 51 ≈ 0.0196.
            Differenz = (fraeserRadius - breite) * 10
            Differenz /= BOGENbreite
            Differenz /= 10

            'Bogenfahrt erzeugen
            Dim ydiff As Double
            Dim y2 As Double
            Dim sdiff As Double
            ' sdiff is applied before it grows, so the tooth-end point keeps its position. The
            ' last point is shifted by (BOGENbreite - 1) * Differenz, which is 50/51 of
            ' fraeserRadius - breite in the example.
            sdiff = 0

            ' y2 is the distance past the tooth end, scaled to the arc height and capped at
            ' breite. The cap keeps the square root real when rounding Pfadpunkte adds a point
            ' beyond fraeserRadius. ydiff = breite - Sqrt(breite² - y2²) rises from 0 at the tooth
            ' end to breite at the last point. Example: breite 4, extTeilung 1.25, 2.5 past the
            ' tooth end gives y2 = 2 and ydiff ≈ 0.536. Values of richtungsArray(0) other than 0,
            ' 1 and 2 get no run-out offsets.
            For x = x2 To Pfadpunkte - 1

                'L auf y_diff berechnen
                'Erzeugung der Koordinaten bei linksgeneigten Zähnen
                y2 = ((x - x2) / 10)

                'Durch den Extendfaktor Teilen
                y2 /= extTeilung

                'Wenn y2 der reinen Punkte zwischen den Pfadpunkten größer als die Kopfbreite, so ist y2 genau die Kopfbreite
                If y2 > breite Then y2 = breite

                'Nun ist Mittelpunktverlaufhöhe unabhängig. Man kann mit dieser Höhe X2 errechnen X2^2 = breite^2 - y2^2
                ydiff = Sqrt(breite * breite - y2 * y2)

                'Nun ist aber das Ergebnis des Parabelbogen kleiner als die
                ydiff = (breite - ydiff)

                'Abschließend die Koordinatendaten aufrufen

                'Koordinaten rechts!
                If richtungsArray(0) = 0 Then

                    'Diese Koordinaten beginnen vom Mittelpunkt und verlaufen nach links
                    'In us kann man das der richtungsvariable anpassen.

                    If leftright = True Then
                        If schraegungsrichtung = True Then
                            pfadArray(x, richtungsArray(0)) += sdiff       'X-Koordinate ist immer der Verlauf der Zahnbreite
                        Else
                            pfadArray(x, richtungsArray(0)) -= sdiff       'X-Koordinate ist immer der Verlauf der Zahnbreite
                        End If
                        sdiff += Differenz
                        ' 360 / (helPitch * 10) * x degrees equals bdiff * PI of the same point,
                        ' so ydiff is laid along that point's own helix angle. The -1 matches the
                        ' reversed sense for leftright.
                        pfadArray(x, richtungsArray(1)) += (ydiff * Cos((-1 * (360 / (helPitch * 10) * x)) * PI / 180))
                        pfadArray(x, richtungsArray(2)) -= (ydiff * Sin((-1 * (360 / (helPitch * 10) * x)) * PI / 180))
                    Else
                        If schraegungsrichtung = True Then
                            pfadArray(x, richtungsArray(0)) -= sdiff       'X-Koordinate ist immer der Verlauf der Zahnbreite
                        Else
                            pfadArray(x, richtungsArray(0)) += sdiff       'X-Koordinate ist immer der Verlauf der Zahnbreite
                        End If
                        sdiff += Differenz

                        pfadArray(x, richtungsArray(1)) += (ydiff * Cos(((360 / (helPitch * 10) * x)) * PI / 180))
                        pfadArray(x, richtungsArray(2)) -= (ydiff * Sin(((360 / (helPitch * 10) * x)) * PI / 180))
                    End If
                ElseIf richtungsArray(0) = 1 Then
                    If schraegungsrichtung = True Then
                        If leftright = True Then
                            pfadArray(x, richtungsArray(0)) += sdiff       'X-Koordinate ist immer der Verlauf der Zahnbreite
                            sdiff += Differenz
                            pfadArray(x, richtungsArray(1)) -= (ydiff * Cos((-1 * (360 / (helPitch * 10) * x)) * PI / 180))
                            pfadArray(x, richtungsArray(2)) += (ydiff * Sin((-1 * (360 / (helPitch * 10) * x)) * PI / 180))
                        Else
                            pfadArray(x, richtungsArray(0)) -= sdiff       'X-Koordinate ist immer der Verlauf der Zahnbreite
                            sdiff += Differenz
                            pfadArray(x, richtungsArray(1)) += (ydiff * Cos(((360 / (helPitch * 10) * x)) * PI / 180))
                            pfadArray(x, richtungsArray(2)) -= (ydiff * Sin(((360 / (helPitch * 10) * x)) * PI / 180))

                        End If
                    Else
                        If leftright = True Then
                            pfadArray(x, richtungsArray(0)) -= sdiff       'X-Koordinate ist immer der Verlauf der Zahnbreite
                            sdiff += Differenz
                            pfadArray(x, richtungsArray(1)) += (ydiff * Cos((-1 * (360 / (helPitch * 10) * x)) * PI / 180))
                            pfadArray(x, richtungsArray(2)) -= (ydiff * Sin((-1 * (360 / (helPitch * 10) * x)) * PI / 180))
                        Else
                            pfadArray(x, richtungsArray(0)) += sdiff       'X-Koordinate ist immer der Verlauf der Zahnbreite
                            sdiff += Differenz
                            pfadArray(x, richtungsArray(1)) -= (ydiff * Cos(((360 / (helPitch * 10) * x)) * PI / 180))
                            pfadArray(x, richtungsArray(2)) += (ydiff * Sin(((360 / (helPitch * 10) * x)) * PI / 180))

                        End If
                    End If

                ElseIf richtungsArray(0) = 2 Then

                    If leftright = True Then
                        If schraegungsrichtung = True Then
                            pfadArray(x, richtungsArray(0)) += sdiff       'X-Koordinate ist immer der Verlauf der Zahnbreite
                        Else
                            pfadArray(x, richtungsArray(0)) -= sdiff       'X-Koordinate ist immer der Verlauf der Zahnbreite
                        End If
                        sdiff += Differenz


                        ' In axis case 2 the radial pair was not turned, so Sin and Cos trade
                        ' places compared with cases 0 and 1.
                        pfadArray(x, richtungsArray(1)) += (ydiff * Sin((-1 * (360 / (helPitch * 10) * x)) * PI / 180))
                        pfadArray(x, richtungsArray(2)) += (ydiff * Cos((-1 * (360 / (helPitch * 10) * x)) * PI / 180))
                    Else
                        If schraegungsrichtung = True Then
                            pfadArray(x, richtungsArray(0)) -= sdiff       'X-Koordinate ist immer der Verlauf der Zahnbreite
                        Else
                            pfadArray(x, richtungsArray(0)) += sdiff       'X-Koordinate ist immer der Verlauf der Zahnbreite
                        End If
                        sdiff += Differenz

                        pfadArray(x, richtungsArray(1)) += (ydiff * Sin(((360 / (helPitch * 10) * x)) * PI / 180))
                        pfadArray(x, richtungsArray(2)) += (ydiff * Cos(((360 / (helPitch * 10) * x)) * PI / 180))
                    End If
                End If
            Next
        Else

            'Wenn Ende-Kopf dann Abfragen vorhergehen, anderenfalls sofort
            'Winkeldifferenz zwischen zwei Punkten definieren
            Dim teilung As Double
            Dim pfadverlaengerung As Double

            ' Reached for any breite ≤ 0; fraeserRadius is not read. ZahnBreite must be nonzero,
            ' or pfadverlaengerung becomes 0 / 0 and the single point is NaN.
            teilung = ZahnBreite / helPitch

            'Punkte erzeugen:
            Dim bdiff As Double
            bdiff = 0
            'Endpunkte berechnen
            pfadverlaengerung = ZahnBreite / (teilung * 2)

            'Anzahl der Pfadpunkte
            Pfadpunkte = Floor(ZahnBreite * 10) + 1

            ReDim pfadArray(Pfadpunkte - 1, 2)

            'Parabel erzeugen
            If leftright Then
                'Bei linksgeneigten Zähnen die Richtung umkehren


                For x = 0 To Pfadpunkte - 2
                    bdiff = (1 / pfadverlaengerung) * x / 10
                    pfadArray(x, richtungsArray(0)) = (pfadverlaengerung * bdiff) * richtung
                    pfadArray(x, richtungsArray(1)) = radius * Sin(bdiff * PI) * -1
                    pfadArray(x, richtungsArray(2)) = radius * Cos(bdiff * PI)
                Next x
                bdiff = (1 / pfadverlaengerung) * ZahnBreite
                pfadArray(Pfadpunkte - 1, richtungsArray(0)) = (pfadverlaengerung * bdiff) * richtung
                pfadArray(Pfadpunkte - 1, richtungsArray(1)) = radius * Sin(bdiff * PI) * -1
                pfadArray(Pfadpunkte - 1, richtungsArray(2)) = radius * Cos(bdiff * PI)
            Else
                'Bei rechtsgeneigten Zähnen wird die normale Richtung verwendet

                For x = 0 To Pfadpunkte - 2
                    bdiff = (1 / pfadverlaengerung) * x / 10
                    pfadArray(x, richtungsArray(0)) = (pfadverlaengerung * bdiff) * richtung
                    pfadArray(x, richtungsArray(1)) = radius * Sin(bdiff * PI)
                    pfadArray(x, richtungsArray(2)) = radius * Cos(bdiff * PI)
                Next x
                bdiff = (1 / pfadverlaengerung) * ZahnBreite
                pfadArray(Pfadpunkte - 1, richtungsArray(0)) = (pfadverlaengerung * bdiff) * richtung
                pfadArray(Pfadpunkte - 1, richtungsArray(1)) = radius * Sin(bdiff * PI)
                pfadArray(Pfadpunkte - 1, richtungsArray(2)) = radius * Cos(bdiff * PI)
            End If

            'Gestauchte hälfte noch in das waagrechte legen (Klammern wurden noch keine gesetzt)
            If richtungsArray(0) = 0 Then
                For x = 0 To Pfadpunkte - 1
                    Dim storeX2 As Double
                    Dim StoreY2 As Double
                    storeX2 = pfadArray(x, richtungsArray(1))
                    StoreY2 = pfadArray(x, richtungsArray(2))

                    pfadArray(x, richtungsArray(1)) = (storeX2 * (Cos(PI / 2)) + StoreY2 * (Sin(PI / 2)))
                    pfadArray(x, richtungsArray(2)) = (StoreY2 * (Cos(PI / 2)) - storeX2 * (Sin(PI / 2)))

                Next
            ElseIf richtungsArray(0) = 1 Then
                For x = 0 To Pfadpunkte - 1
                    Dim storeX2 As Double
                    Dim StoreY2 As Double
                    storeX2 = pfadArray(x, richtungsArray(1))
                    StoreY2 = pfadArray(x, richtungsArray(2))
                    ' richtung = 1 gives (b, -a); any other value gives (-b, a).
                    If richtung = 1 Then
                        'Weil bei "rechts gedrehten Zahnrädern" die Pfeilrichtung oben war>somit richtung* immer drehen - als +
                        pfadArray(x, richtungsArray(1)) = (storeX2 * (Cos(PI / 2)) + StoreY2 * (Sin(PI / 2)))
                        pfadArray(x, richtungsArray(2)) = (StoreY2 * (Cos(PI / 2)) - storeX2 * (Sin(PI / 2)))
                    Else
                        pfadArray(x, richtungsArray(1)) = (storeX2 * (Cos(3 * PI / 2)) + StoreY2 * (Sin(3 * PI / 2)))
                        pfadArray(x, richtungsArray(2)) = (StoreY2 * (Cos(3 * PI / 2)) - storeX2 * (Sin(3 * PI / 2)))
                    End If
                Next
            End If
        End If
    End Sub

#End Region

#Region "Geneigte Zähne-Außen-Zwischen"


    ''' <summary>
    ''' AddByAngle takes the angle in radians. anfang = True cuts in the positive extent direction,
    ''' otherwise negative. feature receives the new revolve feature.
    ''' </summary>
    Public Sub geradeAuslaufRotation(ByRef objCompDef As Inventor.PartComponentDefinition, _
                                     ByRef profil As Inventor.Profile, _
                                     ByRef achse As Inventor.SketchLine, _
                                     ByRef anfang As Boolean, _
                                     ByRef feature As Object)

        If anfang = True Then
            feature = objCompDef.Features.RevolveFeatures.AddByAngle(profil, _
                               achse, _
                               Allgemeines.Pi(), _
                               Inventor.PartFeatureExtentDirectionEnum.kPositiveExtentDirection, _
                               Inventor.PartFeatureOperationEnum.kCutOperation)
        Else
            feature = objCompDef.Features.RevolveFeatures.AddByAngle(profil, _
                              achse, _
                              Allgemeines.Pi(), _
                              Inventor.PartFeatureExtentDirectionEnum.kNegativeExtentDirection, _
                              Inventor.PartFeatureOperationEnum.kCutOperation)
        End If
    End Sub

#End Region
End Module
