''' <summary>
''' Builds the points of a helical tool path and returns them through pfadArray, one row per 0.1
''' length unit along the helix axis, with columns 0 to 2 as coordinates. The sub reads the shared
''' fraeserRadius, winds a helix of the given radius and pitch, and turns its start a quarter or
''' three-quarter turn for axis columns 0 and 1. Over the final fraeserRadius of axial length it
''' then widens the radius along a circular arc of radius breite and shifts the points back along
''' the axis. richtungsArray assigns the axis, sine and cosine roles to the columns, and richtung
''' sets the travel sign along the axis. fraeserRadius must be set before the call, and of the ByRef
''' arguments only pfadArray is written.
''' </summary>
Module INV
	''' <summary>
	''' Read but not written by the sub below; it sets the length of the infeed section, the arc
	''' scaling with breite and, through fraeserRadius - breite, the total axial shift.
	''' </summary>
	Public fraeserRadius As Double

	''' <summary>schraegungsrichtung = True --> Gegenläufig</summary>
	Public Sub SpiralberechnungAnfangKopf(ByRef radius As Double, ByRef helPitch As Double, ByRef breite As Double, ByRef schraegungsrichtung As Boolean, ByRef pfadArray(,) As Double, ByRef auslauf As Double, ByRef richtung As Double, ByRef richtungsArray() As Integer)
		' Row index where the run-out ends and the infeed begins; it is only assigned in the
		' run-out branch and otherwise keeps its default 0.
		Dim auslaufPunkte As Double
		Dim restPunkte As Double
		Dim pfadLaenge As Integer
		' A Short, so row indices above 32767 cannot be reached and the path length must stay
		' below about 3276 units.
		Dim datenZaehler As Short
		Dim zustellung As Double
		Dim hubab As Boolean
		Dim winkelGrad As Double
		Dim schritte As Double
		Dim extTeilung As Double
		Dim sprung As Double
		Dim laufY As Double
		Dim delta As Double
		Dim laufZ As Double
		' Running axial shift, increased by zustellung only after each infeed row is written, so
		' the first infeed row is not moved.
		Dim versatz As Double
		
		' hubab decides the sign of the sine term and so the winding sense of the helix. It
		' equals schraegungsrichtung for richtung = 1 and is inverted for any other richtung.
		If richtung = 1 Then
			hubab = schraegungsrichtung
		Else
			hubab = Not schraegungsrichtung
		End If
		
		' breite > 0 with auslauf > 0 builds run-out plus infeed, breite > 0 alone builds only the
		' infeed over fraeserRadius, and breite <= 0 builds a plain helix over auslauf with no
		' infeed.
		If breite > 0 Then
			If auslauf > 0 Then
				' helPitch must be non-zero, since sprung, the degree factor 360 / (helPitch * 10)
				' in the infeed and hence delta all divide by it.
				sprung = (fraeserRadius + auslauf) / helPitch
				winkelGrad = 0
				schritte = 2 * sprung
				' delta always works out to helPitch / 2, whatever the radius and run-out. So winkelGrad =
				' n / (5 * helPitch), each point advances 0.1 along the axis, and winkelGrad * PI completes
				' one revolution per pitch. Example: helPitch 10, n = 50 gives axial 5.0 and angle
				' PI.
				delta = (fraeserRadius + auslauf) / schritte
				
				' One row per 0.1 unit plus one for the start point; assigning the Double to an
				' Integer rounds to the nearest whole number before Floor runs. Example:
				' fraeserRadius 3, auslauf 2 gives 50 + 1 = 51 rows, indices 0 to 50.
				pfadLaenge = (fraeserRadius + auslauf) * 10
				pfadLaenge = Math.Floor(pfadLaenge) + 1
				' ReDim without Preserve replaces whatever array the caller passed. Columns are
				' addressed only through richtungsArray, so it has to hold 0, 1 and 2 in some
				' order; with a repeated entry one column would be written twice and another left
				' at 0.
				ReDim pfadArray(pfadLaenge - 1, 2)
				
				' Example: auslauf 2 gives 20, so rows 0 to 19 lie on the 0.1 grid inside the
				' run-out and row 20 marks its end.
				auslaufPunkte = CInt(Math.Floor(auslauf * 10))
				
				' hubab True keeps the sine column positive; the Else branch repeats the same
				' sequence with the sine negated, the mirrored winding.
				If hubab = True Then
					For datenZaehler = 0 To auslaufPunkte - 1 Step 1
						winkelGrad = (1 / delta * datenZaehler) / 10
						pfadArray(datenZaehler, richtungsArray(0)) = delta * winkelGrad * richtung
						pfadArray(datenZaehler, richtungsArray(1)) = radius * Math.Sin(winkelGrad * Math.PI)
						pfadArray(datenZaehler, richtungsArray(2)) = radius * Math.Cos(winkelGrad * Math.PI)
					Next 
					' Row auslaufPunkte sits at exactly auslauf instead of auslaufPunkte / 10, so
					' the run-out end is exact even when auslauf is not a multiple of 0.1.
					winkelGrad = (1 / delta) * auslauf
					pfadArray(auslaufPunkte, richtungsArray(0)) = delta * winkelGrad * richtung
					pfadArray(auslaufPunkte, richtungsArray(1)) = radius * Math.Sin(winkelGrad * Math.PI)
					pfadArray(auslaufPunkte, richtungsArray(2)) = radius * Math.Cos(winkelGrad * Math.PI)
					For datenZaehler = auslaufPunkte + 1 To pfadLaenge - 2 Step 1
						winkelGrad = (1 / delta * datenZaehler) / 10
						pfadArray(datenZaehler, richtungsArray(0)) = delta * winkelGrad * richtung
						pfadArray(datenZaehler, richtungsArray(1)) = radius * Math.Sin(winkelGrad * Math.PI)
						pfadArray(datenZaehler, richtungsArray(2)) = radius * Math.Cos(winkelGrad * Math.PI)
					Next 
					' The last row sits at exactly auslauf + fraeserRadius; the loop above stops
					' one row short to leave it to this assignment.
					winkelGrad = (1 / delta * (auslauf + fraeserRadius))
					pfadArray(pfadLaenge - 1, richtungsArray(0)) = delta * winkelGrad * richtung
					pfadArray(pfadLaenge - 1, richtungsArray(1)) = radius * Math.Sin(winkelGrad * Math.PI)
					pfadArray(pfadLaenge - 1, richtungsArray(2)) = radius * Math.Cos(winkelGrad * Math.PI)
				Else
					For datenZaehler = 0 To auslaufPunkte - 1 Step 1
						winkelGrad = (1 / delta * datenZaehler) / 10
						pfadArray(datenZaehler, richtungsArray(0)) = delta * winkelGrad * richtung
						pfadArray(datenZaehler, richtungsArray(1)) = radius * Math.Sin(winkelGrad * Math.PI) * (-1)
						pfadArray(datenZaehler, richtungsArray(2)) = radius * Math.Cos(winkelGrad * Math.PI)
					Next 
					winkelGrad = (1 / delta) * auslauf
					pfadArray(auslaufPunkte, richtungsArray(0)) = delta * winkelGrad * richtung
					pfadArray(auslaufPunkte, richtungsArray(1)) = radius * Math.Sin(winkelGrad * Math.PI) * (-1)
					pfadArray(auslaufPunkte, richtungsArray(2)) = radius * Math.Cos(winkelGrad * Math.PI)
					For datenZaehler = auslaufPunkte + 1 To pfadLaenge - 2 Step 1
						winkelGrad = (1 / delta * datenZaehler) / 10
						pfadArray(datenZaehler, richtungsArray(0)) = delta * winkelGrad * richtung
						pfadArray(datenZaehler, richtungsArray(1)) = radius * Math.Sin(winkelGrad * Math.PI) * (-1)
						pfadArray(datenZaehler, richtungsArray(2)) = radius * Math.Cos(winkelGrad * Math.PI)
					Next 
					winkelGrad = (1 / delta * (auslauf + fraeserRadius))
					pfadArray(pfadLaenge - 1, richtungsArray(0)) = delta * winkelGrad * richtung
					pfadArray(pfadLaenge - 1, richtungsArray(1)) = radius * Math.Sin(winkelGrad * Math.PI) * (-1)
					pfadArray(pfadLaenge - 1, richtungsArray(2)) = radius * Math.Cos(winkelGrad * Math.PI)
				End If
				
				' Turns the (sine, cosine) pair of every row so the helix starts in the other
				' column: for axis column 0, (s, c) becomes (c, -s), up to rounding because
				' Math.Cos(PI / 2) is not exactly 0. Example: the start point (0, radius) becomes
				' (radius, 0). Axis column 2 is not turned.
				If richtungsArray(0) = 0 Then
					For datenZaehler = 0 To pfadLaenge - 1 Step 1
						laufY = pfadArray(datenZaehler, richtungsArray(1))
						laufZ = pfadArray(datenZaehler, richtungsArray(2))
						pfadArray(datenZaehler, richtungsArray(1)) = (laufY * Math.Cos(Math.PI / 2) + (laufZ * Math.Sin(Math.PI / 2)))
						pfadArray(datenZaehler, richtungsArray(2)) = (laufZ * Math.Cos(Math.PI / 2) - (laufY * Math.Sin(Math.PI / 2)))
					Next 
				ElseIf richtungsArray(0) = 1 Then 
					For datenZaehler = 0 To pfadLaenge - 1 Step 1
						laufY = pfadArray(datenZaehler, richtungsArray(1))
						laufZ = pfadArray(datenZaehler, richtungsArray(2))
						' For axis column 1 the turn depends on richtung: -1 uses the same quarter
						' turn as axis 0, any other value the three-quarter turn, which maps (s,
						' c) to (-c, s).
						If richtung = -1 Then
							pfadArray(datenZaehler, richtungsArray(1)) = (laufY * Math.Cos(Math.PI / 2) + (laufZ * Math.Sin(Math.PI / 2)))
							pfadArray(datenZaehler, richtungsArray(2)) = (laufZ * Math.Cos(Math.PI / 2) - (laufY * Math.Sin(Math.PI / 2)))
						Else
							pfadArray(datenZaehler, richtungsArray(1)) = (laufY * Math.Cos(Math.PI * 1.5) + (laufZ * Math.Sin(Math.PI * 1.5)))
							pfadArray(datenZaehler, richtungsArray(2)) = (laufZ * Math.Cos(Math.PI * 1.5) - (laufY * Math.Sin(Math.PI * 1.5)))
						End If
					Next 
				End If
				
				' breite is positive here, so extTeilung is finite. fraeserRadius must be positive, or
				' laufY becomes infinite or NaN.
				extTeilung = fraeserRadius / breite
				' The rows from auslaufPunkte to the end form the infeed, and zustellung spreads
				' fraeserRadius - breite over them. Example: fraeserRadius 3, breite 1, 51 rows,
				' auslaufPunkte 20 give restPunkte 31 and zustellung 2 / 31, about 0.0645.
				restPunkte = pfadLaenge - auslaufPunkte
				zustellung = ((fraeserRadius - breite) * 10) / restPunkte / 10
				
				' Because versatz grows only after use, row auslaufPunkte moves by 0 and the last
				' row by (restPunkte - 1) * zustellung; in the example 30 * 0.0645, about 1.94, so
				' the end lands near axial 5.0 - 1.94 = 3.06.
				versatz = 0
				' Only rows from auslaufPunkte on are changed; the run-out rows keep the plain
				' helix.
				For datenZaehler = auslaufPunkte To pfadLaenge - 1 Step 1
					' laufY runs from 0 to breite over fraeserRadius of infeed length, scaled by
					' breite / fraeserRadius; example row 50 gives 3.0 / 3 = 1.0. The clamp keeps
					' the square root's argument from going negative when the last rows lie past
					' fraeserRadius.
					laufY = (datenZaehler - auslaufPunkte) / 10
					laufY = laufY / extTeilung
					If laufY > breite Then
						laufY = breite
					End If
					' breite - sqrt(breite² - laufY²) traces a quarter circle of radius breite,
					' from 0 at the infeed start to breite at its end. Example: breite 1, laufY
					' 0.5 gives 1 - 0.866 = 0.134.
					laufZ = Math.Sqrt(breite * breite - (laufY * laufY))
					laufZ = breite - laufZ
					' Each variant adds laufZ along the row's own radial direction at datenZaehler
					' * 36 / helPitch degrees, the same angle as the helix term winkelGrad * PI on
					' grid rows, with signs matched to the turn and winding, so the radius grows
					' from radius to radius + breite. The axial shift is subtracted when hubab
					' equals schraegungsrichtung, that is when richtung is 1, and added otherwise,
					' so for richtung 1 or -1 it works against the travel direction.
					If richtungsArray(0) = 0 Then 'x
						If hubab = True Then 'gleichlaeufig
							If schraegungsrichtung = True Then
								pfadArray(datenZaehler, richtungsArray(0)) = pfadArray(datenZaehler, richtungsArray(0)) - versatz
							Else
								pfadArray(datenZaehler, richtungsArray(0)) = pfadArray(datenZaehler, richtungsArray(0)) + versatz
							End If
							versatz = versatz + zustellung
							pfadArray(datenZaehler, richtungsArray(1)) = pfadArray(datenZaehler, richtungsArray(1)) + laufZ * Math.Cos(((360 / (helPitch * 10)) * datenZaehler) * Math.PI / 180)
							pfadArray(datenZaehler, richtungsArray(2)) = pfadArray(datenZaehler, richtungsArray(2)) - laufZ * Math.Sin(((360 / (helPitch * 10)) * datenZaehler) * Math.PI / 180)
						Else
							If schraegungsrichtung = True Then
								pfadArray(datenZaehler, richtungsArray(0)) = pfadArray(datenZaehler, richtungsArray(0)) + versatz
							Else
								pfadArray(datenZaehler, richtungsArray(0)) = pfadArray(datenZaehler, richtungsArray(0)) - versatz
							End If
							versatz = versatz + zustellung
							pfadArray(datenZaehler, richtungsArray(1)) = pfadArray(datenZaehler, richtungsArray(1)) + laufZ * Math.Cos((-1 * ((360 / (helPitch * 10)) * datenZaehler)) * Math.PI / 180)
							pfadArray(datenZaehler, richtungsArray(2)) = pfadArray(datenZaehler, richtungsArray(2)) - laufZ * Math.Sin((-1 * ((360 / (helPitch * 10)) * datenZaehler)) * Math.PI / 180)
						End If
					ElseIf richtungsArray(0) = 1 Then    'y
						If schraegungsrichtung = True Then
							If hubab = True Then 'gleichlaeufig
								pfadArray(datenZaehler, richtungsArray(0)) = pfadArray(datenZaehler, richtungsArray(0)) - versatz
								versatz = versatz + zustellung
								pfadArray(datenZaehler, richtungsArray(1)) = pfadArray(datenZaehler, richtungsArray(1)) - laufZ * Math.Cos(((360 / (helPitch * 10)) * datenZaehler) * Math.PI / 180)
								pfadArray(datenZaehler, richtungsArray(2)) = pfadArray(datenZaehler, richtungsArray(2)) + laufZ * Math.Sin(((360 / (helPitch * 10)) * datenZaehler) * Math.PI / 180)
							Else
								pfadArray(datenZaehler, richtungsArray(0)) = pfadArray(datenZaehler, richtungsArray(0)) + versatz
								versatz = versatz + zustellung
								pfadArray(datenZaehler, richtungsArray(1)) = pfadArray(datenZaehler, richtungsArray(1)) + laufZ * Math.Cos((-1 * ((360 / (helPitch * 10)) * datenZaehler)) * Math.PI / 180)
								pfadArray(datenZaehler, richtungsArray(2)) = pfadArray(datenZaehler, richtungsArray(2)) - laufZ * Math.Sin((-1 * ((360 / (helPitch * 10)) * datenZaehler)) * Math.PI / 180)
							End If
						Else
							If hubab = True Then
								pfadArray(datenZaehler, richtungsArray(0)) = pfadArray(datenZaehler, richtungsArray(0)) + versatz
								versatz = versatz + zustellung
								pfadArray(datenZaehler, richtungsArray(1)) = pfadArray(datenZaehler, richtungsArray(1)) + laufZ * Math.Cos(((360 / (helPitch * 10)) * datenZaehler) * Math.PI / 180)
								pfadArray(datenZaehler, richtungsArray(2)) = pfadArray(datenZaehler, richtungsArray(2)) - laufZ * Math.Sin(((360 / (helPitch * 10)) * datenZaehler) * Math.PI / 180)
							Else
								pfadArray(datenZaehler, richtungsArray(0)) = pfadArray(datenZaehler, richtungsArray(0)) - versatz
								versatz = versatz + zustellung
								pfadArray(datenZaehler, richtungsArray(1)) = pfadArray(datenZaehler, richtungsArray(1)) - laufZ * Math.Cos((-1 * ((360 / (helPitch * 10)) * datenZaehler)) * Math.PI / 180)
								pfadArray(datenZaehler, richtungsArray(2)) = pfadArray(datenZaehler, richtungsArray(2)) + laufZ * Math.Sin((-1 * ((360 / (helPitch * 10)) * datenZaehler)) * Math.PI / 180)
							End If
						End If
					ElseIf richtungsArray(0) = 2 Then
						If hubab = True Then 'gleichlaeufig
							If schraegungsrichtung = True Then
								pfadArray(datenZaehler, richtungsArray(0)) = pfadArray(datenZaehler, richtungsArray(0)) - versatz
							Else
								pfadArray(datenZaehler, richtungsArray(0)) = pfadArray(datenZaehler, richtungsArray(0)) + versatz
							End If
							versatz = versatz + zustellung
							pfadArray(datenZaehler, richtungsArray(1)) = pfadArray(datenZaehler, richtungsArray(1)) + laufZ * Math.Sin(((360 / (helPitch * 10)) * datenZaehler) * Math.PI / 180)
							pfadArray(datenZaehler, richtungsArray(2)) = pfadArray(datenZaehler, richtungsArray(2)) + laufZ * Math.Cos(((360 / (helPitch * 10)) * datenZaehler) * Math.PI / 180)
						Else
							If schraegungsrichtung = True Then
								pfadArray(datenZaehler, richtungsArray(0)) = pfadArray(datenZaehler, richtungsArray(0)) + versatz
							Else
								pfadArray(datenZaehler, richtungsArray(0)) = pfadArray(datenZaehler, richtungsArray(0)) - versatz
							End If
							versatz = versatz + zustellung
							pfadArray(datenZaehler, richtungsArray(1)) = pfadArray(datenZaehler, richtungsArray(1)) + laufZ * Math.Sin((-1 * ((360 / (helPitch * 10)) * datenZaehler * Math.PI / 180)))
							pfadArray(datenZaehler, richtungsArray(2)) = pfadArray(datenZaehler, richtungsArray(2)) + laufZ * Math.Cos((-1 * ((360 / (helPitch * 10)) * datenZaehler * Math.PI / 180)))
						End If
					End If
				Next 
			Else
				' Without run-out the helix spans only fraeserRadius; delta again equals helPitch
				' / 2 and the row count is floored here. Example: fraeserRadius 3 gives 31 rows.
				sprung = fraeserRadius / helPitch
				winkelGrad = 0
				schritte = 2 * sprung
				delta = (fraeserRadius) / schritte
				
				pfadLaenge = Math.Floor(fraeserRadius * 10) + 1
				ReDim pfadArray(pfadLaenge - 1, 2)
				
				If hubab = True Then
					' Rows up to pfadLaenge - 2 lie on the 0.1 grid; the last row is then placed
					' at exactly fraeserRadius.
					For datenZaehler = 0 To pfadLaenge - 2 Step 1
						winkelGrad = (1 / delta * datenZaehler) / 10
						pfadArray(datenZaehler, richtungsArray(0)) = delta * winkelGrad * richtung
						pfadArray(datenZaehler, richtungsArray(1)) = radius * Math.Sin(winkelGrad * Math.PI)
						pfadArray(datenZaehler, richtungsArray(2)) = radius * Math.Cos(winkelGrad * Math.PI)
					Next 
					winkelGrad = (1 / delta) * fraeserRadius
					pfadArray(pfadLaenge - 1, richtungsArray(0)) = delta * winkelGrad * richtung
					pfadArray(pfadLaenge - 1, richtungsArray(1)) = radius * Math.Sin(winkelGrad * Math.PI)
					pfadArray(pfadLaenge - 1, richtungsArray(2)) = radius * Math.Cos(winkelGrad * Math.PI)
				Else
					For datenZaehler = 0 To pfadLaenge - 2 Step 1
						winkelGrad = (1 / delta * datenZaehler) / 10
						pfadArray(datenZaehler, richtungsArray(0)) = delta * winkelGrad * richtung
						pfadArray(datenZaehler, richtungsArray(1)) = radius * Math.Sin(winkelGrad * Math.PI) * (-1)
						pfadArray(datenZaehler, richtungsArray(2)) = radius * Math.Cos(winkelGrad * Math.PI)
					Next 
					winkelGrad = (1 / delta) * fraeserRadius
					pfadArray(pfadLaenge - 1, richtungsArray(0)) = delta * winkelGrad * richtung
					pfadArray(pfadLaenge - 1, richtungsArray(1)) = radius * Math.Sin(winkelGrad * Math.PI) * (-1)
					pfadArray(pfadLaenge - 1, richtungsArray(2)) = radius * Math.Cos(winkelGrad * Math.PI)
				End If
				
				If richtungsArray(0) = 0 Then
					For datenZaehler = 0 To pfadLaenge - 1 Step 1
						laufY = pfadArray(datenZaehler, richtungsArray(1))
						laufZ = pfadArray(datenZaehler, richtungsArray(2))
						pfadArray(datenZaehler, richtungsArray(1)) = (laufY * Math.Cos(Math.PI / 2) + (laufZ * Math.Sin(Math.PI / 2)))
						pfadArray(datenZaehler, richtungsArray(2)) = (laufZ * Math.Cos(Math.PI / 2) - (laufY * Math.Sin(Math.PI / 2)))
					Next 
				ElseIf richtungsArray(0) = 1 Then 
					For datenZaehler = 0 To pfadLaenge - 1 Step 1
						laufY = pfadArray(datenZaehler, richtungsArray(1))
						laufZ = pfadArray(datenZaehler, richtungsArray(2))
						If richtung = -1 Then
							pfadArray(datenZaehler, richtungsArray(1)) = (laufY * Math.Cos(Math.PI / 2) + (laufZ * Math.Sin(Math.PI / 2)))
							pfadArray(datenZaehler, richtungsArray(2)) = (laufZ * Math.Cos(Math.PI / 2) - (laufY * Math.Sin(Math.PI / 2)))
						Else
							pfadArray(datenZaehler, richtungsArray(1)) = (laufY * Math.Cos(Math.PI * 1.5) + (laufZ * Math.Sin(Math.PI * 1.5)))
							pfadArray(datenZaehler, richtungsArray(2)) = (laufZ * Math.Cos(Math.PI * 1.5) - (laufY * Math.Sin(Math.PI * 1.5)))
						End If
					Next 
				End If
				
				extTeilung = fraeserRadius / breite
				' auslaufPunkte was not assigned on this path and is still 0, so restPunkte equals
				' pfadLaenge and the infeed covers every row from row 0. A negative auslauf also
				' lands here. Example: fraeserRadius 3, breite 1, 31 rows give zustellung 2 / 31.
				restPunkte = pfadLaenge - auslaufPunkte
				zustellung = ((fraeserRadius - breite) * 10) / restPunkte / 10
				
				versatz = 0
				For datenZaehler = 0 To pfadLaenge - 1 Step 1
					' laufY counts from row 0 here; the arc, shift and sign rules are those of the
					' run-out branch.
					laufY = datenZaehler / 10
					laufY = laufY / extTeilung
					If laufY > breite Then
						laufY = breite
					End If
					laufZ = Math.Sqrt(breite * breite - (laufY * laufY))
					laufZ = breite - laufZ
					If richtungsArray(0) = 0 Then 'x
						If hubab = True Then 'gleichlaeufig
							If schraegungsrichtung = True Then
								pfadArray(datenZaehler, richtungsArray(0)) = pfadArray(datenZaehler, richtungsArray(0)) - versatz
							Else
								pfadArray(datenZaehler, richtungsArray(0)) = pfadArray(datenZaehler, richtungsArray(0)) + versatz
							End If
							versatz = versatz + zustellung
							pfadArray(datenZaehler, richtungsArray(1)) = pfadArray(datenZaehler, richtungsArray(1)) + laufZ * Math.Cos(((360 / (helPitch * 10)) * datenZaehler) * Math.PI / 180)
							pfadArray(datenZaehler, richtungsArray(2)) = pfadArray(datenZaehler, richtungsArray(2)) - laufZ * Math.Sin(((360 / (helPitch * 10)) * datenZaehler) * Math.PI / 180)
						Else
							If schraegungsrichtung = True Then
								pfadArray(datenZaehler, richtungsArray(0)) = pfadArray(datenZaehler, richtungsArray(0)) + versatz
							Else
								pfadArray(datenZaehler, richtungsArray(0)) = pfadArray(datenZaehler, richtungsArray(0)) - versatz
							End If
							versatz = versatz + zustellung
							pfadArray(datenZaehler, richtungsArray(1)) = pfadArray(datenZaehler, richtungsArray(1)) + laufZ * Math.Cos((-1 * ((360 / (helPitch * 10)) * datenZaehler)) * Math.PI / 180)
							pfadArray(datenZaehler, richtungsArray(2)) = pfadArray(datenZaehler, richtungsArray(2)) - laufZ * Math.Sin((-1 * ((360 / (helPitch * 10)) * datenZaehler)) * Math.PI / 180)
						End If
					ElseIf richtungsArray(0) = 1 Then    'y
						If schraegungsrichtung = True Then
							If hubab = True Then 'gleichlaeufig
								pfadArray(datenZaehler, richtungsArray(0)) = pfadArray(datenZaehler, richtungsArray(0)) - versatz
								versatz = versatz + zustellung
								pfadArray(datenZaehler, richtungsArray(1)) = pfadArray(datenZaehler, richtungsArray(1)) - laufZ * Math.Cos(((360 / (helPitch * 10)) * datenZaehler) * Math.PI / 180)
								pfadArray(datenZaehler, richtungsArray(2)) = pfadArray(datenZaehler, richtungsArray(2)) + laufZ * Math.Sin(((360 / (helPitch * 10)) * datenZaehler) * Math.PI / 180)
							Else
								pfadArray(datenZaehler, richtungsArray(0)) = pfadArray(datenZaehler, richtungsArray(0)) + versatz
								versatz = versatz + zustellung
								pfadArray(datenZaehler, richtungsArray(1)) = pfadArray(datenZaehler, richtungsArray(1)) + laufZ * Math.Cos((-1 * ((360 / (helPitch * 10)) * datenZaehler)) * Math.PI / 180)
								pfadArray(datenZaehler, richtungsArray(2)) = pfadArray(datenZaehler, richtungsArray(2)) - laufZ * Math.Sin((-1 * ((360 / (helPitch * 10)) * datenZaehler)) * Math.PI / 180)
							End If
						Else
							If hubab = True Then
								pfadArray(datenZaehler, richtungsArray(0)) = pfadArray(datenZaehler, richtungsArray(0)) + versatz
								versatz = versatz + zustellung
								pfadArray(datenZaehler, richtungsArray(1)) = pfadArray(datenZaehler, richtungsArray(1)) + laufZ * Math.Cos(((360 / (helPitch * 10)) * datenZaehler) * Math.PI / 180)
								pfadArray(datenZaehler, richtungsArray(2)) = pfadArray(datenZaehler, richtungsArray(2)) - laufZ * Math.Sin(((360 / (helPitch * 10)) * datenZaehler) * Math.PI / 180)
							Else
								pfadArray(datenZaehler, richtungsArray(0)) = pfadArray(datenZaehler, richtungsArray(0)) - versatz
								versatz = versatz + zustellung
								pfadArray(datenZaehler, richtungsArray(1)) = pfadArray(datenZaehler, richtungsArray(1)) - laufZ * Math.Cos((-1 * ((360 / (helPitch * 10)) * datenZaehler)) * Math.PI / 180)
								pfadArray(datenZaehler, richtungsArray(2)) = pfadArray(datenZaehler, richtungsArray(2)) + laufZ * Math.Sin((-1 * ((360 / (helPitch * 10)) * datenZaehler)) * Math.PI / 180)
							End If
						End If
					ElseIf richtungsArray(0) = 2 Then
						If hubab = True Then 'gleichlaeufig
							If schraegungsrichtung = True Then
								pfadArray(datenZaehler, richtungsArray(0)) = pfadArray(datenZaehler, richtungsArray(0)) - versatz
							Else
								pfadArray(datenZaehler, richtungsArray(0)) = pfadArray(datenZaehler, richtungsArray(0)) + versatz
							End If
							versatz = versatz + zustellung
							pfadArray(datenZaehler, richtungsArray(1)) = pfadArray(datenZaehler, richtungsArray(1)) + laufZ * Math.Sin(((360 / (helPitch * 10)) * datenZaehler) * Math.PI / 180)
							pfadArray(datenZaehler, richtungsArray(2)) = pfadArray(datenZaehler, richtungsArray(2)) + laufZ * Math.Cos(((360 / (helPitch * 10)) * datenZaehler) * Math.PI / 180)
						Else
							If schraegungsrichtung = True Then
								pfadArray(datenZaehler, richtungsArray(0)) = pfadArray(datenZaehler, richtungsArray(0)) + versatz
							Else
								pfadArray(datenZaehler, richtungsArray(0)) = pfadArray(datenZaehler, richtungsArray(0)) - versatz
							End If
							versatz = versatz + zustellung
							pfadArray(datenZaehler, richtungsArray(1)) = pfadArray(datenZaehler, richtungsArray(1)) + laufZ * Math.Sin((-1 * ((360 / (helPitch * 10)) * datenZaehler * Math.PI / 180)))
							pfadArray(datenZaehler, richtungsArray(2)) = pfadArray(datenZaehler, richtungsArray(2)) + laufZ * Math.Cos((-1 * ((360 / (helPitch * 10)) * datenZaehler * Math.PI / 180)))
						End If
					End If
				Next 
			End If
		Else
			' With breite <= 0 no infeed is added and the path is a plain helix over auslauf.
			' auslauf must be positive: at 0, sprung and schritte are 0 and delta is 0 / 0, which
			' is NaN in Double arithmetic, so every coordinate becomes NaN.
			sprung = auslauf / helPitch
			winkelGrad = 0
			schritte = 2 * sprung
			delta = (auslauf) / schritte
			
			pfadLaenge = Math.Floor(auslauf * 10) + 1
			ReDim pfadArray(pfadLaenge - 1, 2)
			
			If hubab = True Then
				For datenZaehler = 0 To pfadLaenge - 2 Step 1
					winkelGrad = (1 / delta * datenZaehler) / 10
					pfadArray(datenZaehler, richtungsArray(0)) = delta * winkelGrad * richtung
					pfadArray(datenZaehler, richtungsArray(1)) = radius * Math.Sin(winkelGrad * Math.PI)
					pfadArray(datenZaehler, richtungsArray(2)) = radius * Math.Cos(winkelGrad * Math.PI)
				Next 
				winkelGrad = (1 / delta) * auslauf
				pfadArray(pfadLaenge - 1, richtungsArray(0)) = delta * winkelGrad * richtung
				pfadArray(pfadLaenge - 1, richtungsArray(1)) = radius * Math.Sin(winkelGrad * Math.PI)
				pfadArray(pfadLaenge - 1, richtungsArray(2)) = radius * Math.Cos(winkelGrad * Math.PI)
			Else
				' This loop also fills the last row, which the exact-value assignment below then
				' replaces.
				For datenZaehler = 0 To pfadLaenge - 1 Step 1
					winkelGrad = (1 / delta * datenZaehler) / 10
					pfadArray(datenZaehler, richtungsArray(0)) = delta * winkelGrad * richtung
					pfadArray(datenZaehler, richtungsArray(1)) = radius * Math.Sin(winkelGrad * Math.PI) * (-1)
					pfadArray(datenZaehler, richtungsArray(2)) = radius * Math.Cos(winkelGrad * Math.PI)
				Next 
				winkelGrad = (1 / delta) * auslauf
				pfadArray(pfadLaenge - 1, richtungsArray(0)) = delta * winkelGrad * richtung
				pfadArray(pfadLaenge - 1, richtungsArray(1)) = radius * Math.Sin(winkelGrad * Math.PI) * (-1)
				pfadArray(pfadLaenge - 1, richtungsArray(2)) = radius * Math.Cos(winkelGrad * Math.PI)
			End If
			
			' Same turns as in the other branches; since no infeed follows, the rows are final
			' after this step.
			If richtungsArray(0) = 0 Then
				For datenZaehler = 0 To pfadLaenge - 1 Step 1
					laufY = pfadArray(datenZaehler, richtungsArray(1))
					laufZ = pfadArray(datenZaehler, richtungsArray(2))
					pfadArray(datenZaehler, richtungsArray(1)) = (laufY * Math.Cos(Math.PI / 2) + (laufZ * Math.Sin(Math.PI / 2)))
					pfadArray(datenZaehler, richtungsArray(2)) = (laufZ * Math.Cos(Math.PI / 2) - (laufY * Math.Sin(Math.PI / 2)))
				Next 
			ElseIf richtungsArray(0) = 1 Then 
				For datenZaehler = 0 To pfadLaenge - 1 Step 1
					laufY = pfadArray(datenZaehler, richtungsArray(1))
					laufZ = pfadArray(datenZaehler, richtungsArray(2))
					If richtung = -1 Then
						pfadArray(datenZaehler, richtungsArray(1)) = (laufY * Math.Cos(Math.PI / 2) + (laufZ * Math.Sin(Math.PI / 2)))
						pfadArray(datenZaehler, richtungsArray(2)) = (laufZ * Math.Cos(Math.PI / 2) - (laufY * Math.Sin(Math.PI / 2)))
					Else
						pfadArray(datenZaehler, richtungsArray(1)) = (laufY * Math.Cos(Math.PI * 1.5) + (laufZ * Math.Sin(Math.PI * 1.5)))
						pfadArray(datenZaehler, richtungsArray(2)) = (laufZ * Math.Cos(Math.PI * 1.5) - (laufY * Math.Sin(Math.PI * 1.5)))
					End If
				Next 
			End If
		End If
	End Sub
End Module
