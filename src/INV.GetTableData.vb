' Turns a string key into the display text for one table cell, reading the shared objects gear and
' bevelgear and the shared setting nodecimalplaces instead of taking them as arguments, so those
' must already hold the values to report when it is called. Keys starting with "gear_" read gear
' and keys starting with "bevelgear_" read bevelgear. Numbers are rounded with Math.Round and
' become text through Visual Basic's implicit conversion to the String return type. Text fields
' pass through as stored, direction words come from lang.getText, "---" marks a value that is not
' shown, and unknown keys give an empty string.
Imports DALLETOR.Allgemeines
Imports System.Reflection

Partial Module INV


    ''' <summary>
    ''' The key is only compared, never assigned, so passing it ByRef leaves the caller's variable
    ''' as it was. The result is set by assigning to the function name in each branch. Numeric
    ''' values become text using the current culture, so the decimal separator follows the thread
    ''' culture.
    ''' </summary>
    Public Function GetTableData(ByRef value As String) As String

        ' Select Case tests the labels from top to bottom and runs only the first one that
        ' matches, with no fall-through. A key must equal one of these labels to get a value; any
        ' other key reaches Case Else.
        Select Case value

            ' Each numeric field is rounded to nodecimalplaces digits. With nodecimalplaces 2,
            ' 3.14159 gives 3.14. Math.Round's default midpoint rule rounds to even, so 0.125
            ' gives 0.12. A digit count outside the range Math.Round accepts raises
            ' ArgumentOutOfRangeException.
            Case "gear_d_Fa"
                GetTableData = Math.Round(gear.d_Fa, nodecimalplaces)

            Case "gear_d_Na"
                GetTableData = Math.Round(gear.d_Na, nodecimalplaces)

            Case "gear_d_Ff"
                GetTableData = Math.Round(gear.d_Ff, nodecimalplaces)

            Case "gear_d_Ffmax"
                GetTableData = Math.Round(gear.d_Ffmax, nodecimalplaces)

            Case "gear_d_amin"
                GetTableData = Math.Round(gear.d_amin, nodecimalplaces)

            Case "gear_d_amax"
                GetTableData = Math.Round(gear.d_amax, nodecimalplaces)

            Case "gear_alpha_nk"
                GetTableData = Math.Round(gear.alpha_nk, nodecimalplaces)

            Case "gear_h_ko"
                GetTableData = Math.Round(gear.h_ko, nodecimalplaces)

            Case "gear_F_i_ss"
                GetTableData = Math.Round(gear.F_i_ss, nodecimalplaces)

            Case "gear_pName"
                ' Text fields such as pName are returned as stored, with no rounding and no
                ' Nothing check.
                GetTableData = gear.pName

            Case "gear_d_Bezug"
                GetTableData = Math.Round(gear.d_Bezug, nodecimalplaces)

            Case "gear_material_type"
                GetTableData = gear.material_type

            ' The eight keys ending in "_mG" always yield "---", whatever gear holds. Keys with
            ' the same stem and no suffix, or with "_mB", read real fields further down.
            Case "gear_A_sne_mG"
                GetTableData = "---"

            Case "gear_A_sni_mG"
                GetTableData = "---"

            Case "gear_WK_min_mG"
                GetTableData = "---"

            Case "gear_WK_max_mG"
                GetTableData = "---"

            Case "gear_MdR_min_mG"
                GetTableData = "---"

            Case "gear_MdR_max_mG"
                GetTableData = "---"

            Case "gear_Mdk_min_mG"
                GetTableData = "---"

            Case "gear_Mdk_max_mG"
                GetTableData = "---"

            Case "gear_messungsart"
                GetTableData = gear.messungsart

            Case "gear_f_p_einzel"
                ' For a gear whose type equals "Zahnwelle", f_p_einzel is shown only when
                ' toleranznormID is 0, and any other ID gives "---". Every other type shows the
                ' rounded value with no check on toleranznormID.
                If gear.type.Equals("Zahnwelle") Then
                    If gear.toleranznormID = 0 Then
                        GetTableData = Math.Round(gear.f_p_einzel, nodecimalplaces)
                    Else
                        GetTableData = "---"
                    End If
                Else
                    GetTableData = Math.Round(gear.f_p_einzel, nodecimalplaces)
                End If

            Case "gear_F_p_gesamt"
                GetTableData = Math.Round(gear.F_p_gesamt, nodecimalplaces)

            Case "gear_F_r"
                ' Uses the same "Zahnwelle" and toleranznormID rule as gear_f_p_einzel, applied
                ' here to F_r.
                If gear.type.Equals("Zahnwelle") Then
                    If gear.toleranznormID = 0 Then
                        GetTableData = Math.Round(gear.F_r, nodecimalplaces)
                    Else
                        GetTableData = "---"
                    End If
                Else
                    GetTableData = Math.Round(gear.F_r, nodecimalplaces)
                End If

            Case "gear_F_alpha"
                GetTableData = Math.Round(gear.F_alpha, nodecimalplaces)

            Case "gear_z"
                ' z is returned without Math.Round and converted straight to text.
                GetTableData = gear.z

            Case "gear_b"
                GetTableData = Math.Round(gear.b, nodecimalplaces)

            Case "gear_mn"
                ' The key and field names differ here: "gear_mn" reads gear.m.
                GetTableData = Math.Round(gear.m, nodecimalplaces)

            Case "gear_beta"
                GetTableData = Math.Round(gear.beta, nodecimalplaces)

            Case "gear_direction"
                ' When beta is exactly zero there is no direction to report, so the cell shows
                ' "---". Otherwise schraegungsrichtung True picks the left text and False picks
                ' the right text. Both are looked up through lang.getText, so the word follows the
                ' active language.
                If gear.beta = 0 Then
                    GetTableData = "---"
                Else
                    If gear.schraegungsrichtung = True Then
                        GetTableData = lang.getText("gear_direction_left")
                    Else
                        GetTableData = lang.getText("gear_direction_right")
                    End If
                End If

            Case "gear_alpha_n"
                GetTableData = Math.Round(gear.alpha_n, nodecimalplaces)

            Case "gear_p_name"
                GetTableData = gear.p_name

            Case "gear_h_fp"
                GetTableData = Math.Round(gear.h_fp, nodecimalplaces)

            Case "gear_rho_ao"
                GetTableData = Math.Round(gear.rho_ao, nodecimalplaces)

            Case "gear_h_ap"
                GetTableData = Math.Round(gear.h_ap, nodecimalplaces)

            Case "gear_p_rpo"
                GetTableData = Math.Round(gear.p_rpo, nodecimalplaces)

            Case "gear_alpha_p"
                GetTableData = Math.Round(gear.alpha_p, nodecimalplaces)
            Case "gear_quality"
                ' quality is passed through without rounding.
                GetTableData = gear.quality

            Case "gear_x"
                GetTableData = Math.Round(gear.x, nodecimalplaces)

            Case "gear_d"
                GetTableData = Math.Round(gear.d, nodecimalplaces)

            Case "gear_d_a"
                GetTableData = Math.Round(gear.d_a, nodecimalplaces)

            Case "gear_d_f"
                GetTableData = Math.Round(gear.d_f, nodecimalplaces)

            Case "gear_h"
                ' A zahnhoehe_h of exactly 0 gives an empty string rather than "0" or "---", which
                ' leaves the cell blank.
                If gear.zahnhoehe_h <> 0 Then
                    GetTableData = Math.Round(gear.zahnhoehe_h, nodecimalplaces)
                Else
                    GetTableData = ""
                End If
            Case "gear_modification_tip_dia"
                ' The key "gear_modification_tip_dia" reads the field kopfhoehenaenderung.
                GetTableData = Math.Round(gear.kopfhoehenaenderung, nodecimalplaces)

            Case "gear_zd_name"
                GetTableData = gear.zd_name

            Case "gear_A_sne"
                GetTableData = Math.Round(gear.A_sne, nodecimalplaces)

            Case "gear_A_sni"
                GetTableData = Math.Round(gear.A_sni, nodecimalplaces)

            Case "gear_k"
                GetTableData = Math.Round(gear.k, nodecimalplaces)

            Case "gear_WK"
                ' The WK, MdR and Mdk groups below follow one pattern. The plain, _max and _min
                ' keys read the fields with the same suffix, and their "_mB" variants read the
                ' "_mB" fields.
                GetTableData = Math.Round(gear.WK, nodecimalplaces)
            Case "gear_WK_max"
                GetTableData = Math.Round(gear.WK_max, nodecimalplaces)
            Case "gear_WK_min"
                GetTableData = Math.Round(gear.WK_min, nodecimalplaces)
            Case "gear_WK_mB"
                GetTableData = Math.Round(gear.WK_mB, nodecimalplaces)
            Case "gear_WK_max_mB"
                GetTableData = Math.Round(gear.WK_max_mB, nodecimalplaces)
            Case "gear_WK_min_mB"
                GetTableData = Math.Round(gear.WK_min_mB, nodecimalplaces)

            Case "gear_dm"
                GetTableData = Math.Round(gear.dm, nodecimalplaces)

            Case "gear_dm1"
                GetTableData = Math.Round(gear.dm1, nodecimalplaces)

            Case "gear_MdR"
                GetTableData = Math.Round(gear.MdR, nodecimalplaces)
            Case "gear_MdR_max"
                GetTableData = Math.Round(gear.MdR_max, nodecimalplaces)
            Case "gear_MdR_min"
                GetTableData = Math.Round(gear.MdR_min, nodecimalplaces)
            Case "gear_MdR_mB"
                GetTableData = Math.Round(gear.MdR_mB, nodecimalplaces)
            Case "gear_MdR_max_mB"
                GetTableData = Math.Round(gear.MdR_max_mB, nodecimalplaces)
            Case "gear_MdR_min_mB"
                GetTableData = Math.Round(gear.MdR_min_mB, nodecimalplaces)

            Case "gear_Mdk"
                GetTableData = Math.Round(gear.Mdk, nodecimalplaces)
            Case "gear_Mdk_max"
                GetTableData = Math.Round(gear.Mdk_max, nodecimalplaces)
            Case "gear_Mdk_min"
                GetTableData = Math.Round(gear.Mdk_min, nodecimalplaces)
            Case "gear_Mdk_mB"
                GetTableData = Math.Round(gear.Mdk_mB, nodecimalplaces)
            Case "gear_Mdk_max_mB"
                GetTableData = Math.Round(gear.Mdk_max_mB, nodecimalplaces)
            Case "gear_Mdk_min_mB"
                GetTableData = Math.Round(gear.Mdk_min_mB, nodecimalplaces)

            Case "gear_s_vq_nom"
                GetTableData = Math.Round(gear.s_vq_nom, nodecimalplaces)

            Case "gear_s_vq_max"
                GetTableData = Math.Round(gear.s_vq_max, nodecimalplaces)

            Case "gear_s_vq_min"
                GetTableData = Math.Round(gear.s_vq_min, nodecimalplaces)

            Case "gear_h_vq"
                GetTableData = Math.Round(gear.h_vq, nodecimalplaces)

            Case "gear_d_Nf"
                GetTableData = Math.Round(gear.d_Nf, nodecimalplaces)

            Case "gear_d_Ffmax"
                GetTableData = Math.Round(gear.d_Ffmax, nodecimalplaces)

            Case "gear_LNf"
                GetTableData = Math.Round(gear.LNf, nodecimalplaces)

            Case "gear_LFf"
                GetTableData = Math.Round(gear.LFf, nodecimalplaces)

            Case "gear_diagramlength"
                ' The key "gear_diagramlength" reads the field diagrammlaenge.
                GetTableData = Math.Round(gear.diagrammlaenge, nodecimalplaces)

            Case "gear_a"
                GetTableData = Math.Round(gear.a, nodecimalplaces)

            Case "gear_aAe"
                ' "gear_aAe" and "gear_aAi" read A_ae and A_ai.
                GetTableData = Math.Round(gear.A_ae, nodecimalplaces)

            Case "gear_aAi"
                GetTableData = Math.Round(gear.A_ai, nodecimalplaces)

            Case "gear_z2"
                ' "gear_z2" reads z_GegenRad, converted to text without rounding.
                GetTableData = gear.z_GegenRad

            Case "gear_material"
                ' Only Nothing is replaced by "---"; an empty material_name is returned as the
                ' empty string.
                If gear.material_name Is Nothing Then
                    GetTableData = "---"
                Else
                    GetTableData = gear.material_name
                End If

            Case "gear_treatment_type"
                ' As with material_name, only Nothing is replaced by "---".
                If gear.DINTreatmentType Is Nothing Then
                    GetTableData = "---"
                Else
                    GetTableData = gear.DINTreatmentType
                End If
            Case "gear_hardness"
                ' Only Hardness_Unit is tested; the numeric Hardness is not. When a unit is
                ' present, the text is the rounded hardness, a space, then the unit. For example,
                ' Hardness 58.46 with nodecimalplaces 1 and unit "HRC" gives "58.5 HRC", with the
                ' separator set by culture.
                If gear.Hardness_Unit Is Nothing Then
                    GetTableData = "---"
                Else
                    GetTableData = Math.Round(gear.Hardness, nodecimalplaces) & " " & gear.Hardness_Unit
                End If
            Case "gear_hardening_depth"
                ' When hasEHT is False the cell shows "---", whatever EHT_H holds.
                If gear.hasEHT Then
                    GetTableData = Math.Round(gear.EHT_H, nodecimalplaces)
                Else
                    GetTableData = "---"
                End If

            Case "gear_m_t"
                GetTableData = Math.Round(gear.m_t, nodecimalplaces)
            Case "gear_d_b"
                GetTableData = Math.Round(gear.d_b, nodecimalplaces)
            Case "gear_d_w"
                GetTableData = Math.Round(gear.d_w, nodecimalplaces)
            Case "gear_c"
                GetTableData = Math.Round(gear.c, nodecimalplaces)
            Case "gear_rho_F"
                GetTableData = Math.Round(gear.rho_F, nodecimalplaces)
            Case "gear_F_beta"
                GetTableData = Math.Round(gear.F_beta, nodecimalplaces)
            Case "gear_j_ti"
                GetTableData = Math.Round(gear.j_ti, nodecimalplaces)
            Case "gear_j_te"
                GetTableData = Math.Round(gear.j_te, nodecimalplaces)
            Case "gear_Kopfkantenbruch"
                GetTableData = Math.Round(gear.Kopfkantenbruch, nodecimalplaces)
            Case "gear_fase"
                GetTableData = Math.Round(gear.fase, nodecimalplaces)
            Case "gear_rauhtiefeFlanke"
                GetTableData = Math.Round(gear.rauhtiefeFlanke, nodecimalplaces)
            Case "gear_rauhtiefeFuss"
                GetTableData = Math.Round(gear.rauhtiefeFuss, nodecimalplaces)
            Case "gear_werkzeugKommentar"
                ' werkzeugKommentar is free text and is returned as stored.
                GetTableData = gear.werkzeugKommentar
            Case "gear_sn_q_nom"
                GetTableData = Math.Round(gear.sn_q_nom, nodecimalplaces)
            Case "gear_sn_q_max"
                GetTableData = Math.Round(gear.sn_q_max, nodecimalplaces)
            Case "gear_sn_q_min"
                GetTableData = Math.Round(gear.sn_q_min, nodecimalplaces)
            Case "gear_h_aq"
                GetTableData = Math.Round(gear.h_aq, nodecimalplaces)
            Case "gear_j_ne"
                GetTableData = Math.Round(gear.j_ne, nodecimalplaces)
            Case "gear_j_ni"
                GetTableData = Math.Round(gear.j_ni, nodecimalplaces)

            ' Nominal, min and max values come with "_mB" variants. Each key reads the field of
            ' the same name after the "gear_" prefix.
            Case "gear_radialesEinkugelMass_nom"
                GetTableData = Math.Round(gear.radialesEinkugelMass_nom, nodecimalplaces)
            Case "gear_radialesEinkugelMass_min"
                GetTableData = Math.Round(gear.radialesEinkugelMass_min, nodecimalplaces)
            Case "gear_radialesEinkugelMass_max"
                GetTableData = Math.Round(gear.radialesEinkugelMass_max, nodecimalplaces)
            Case "gear_radialesEinkugelMass_nom_mB"
                GetTableData = Math.Round(gear.radialesEinkugelMass_nom_mB, nodecimalplaces)
            Case "gear_radialesEinkugelMass_min_mB"
                GetTableData = Math.Round(gear.radialesEinkugelMass_min_mB, nodecimalplaces)
            Case "gear_radialesEinkugelMass_max_mB"
                GetTableData = Math.Round(gear.radialesEinkugelMass_max_mB, nodecimalplaces)
            Case "gear_tangentialesZweiRollenmassIMO_nom"
                GetTableData = Math.Round(gear.tangentialesZweiRollenmassIMO_nom, nodecimalplaces)
            Case "gear_tangentialesZweiRollenmassIMO_min"
                GetTableData = Math.Round(gear.tangentialesZweiRollenmassIMO_min, nodecimalplaces)
            Case "gear_tangentialesZweiRollenmassIMO_max"
                GetTableData = Math.Round(gear.tangentialesZweiRollenmassIMO_max, nodecimalplaces)
            Case "gear_tangentialesZweiRollenmassIMO_nom_mB"
                GetTableData = Math.Round(gear.tangentialesZweiRollenmassIMO_nom_mB, nodecimalplaces)
            Case "gear_tangentialesZweiRollenmassIMO_min_mB"
                GetTableData = Math.Round(gear.tangentialesZweiRollenmassIMO_min_mB, nodecimalplaces)
            Case "gear_tangentialesZweiRollenmassIMO_max_mB"
                GetTableData = Math.Round(gear.tangentialesZweiRollenmassIMO_max_mB, nodecimalplaces)
            Case "gear_zustellmassIMO_min"
                GetTableData = Math.Round(gear.zustellmassIMO_min, nodecimalplaces)
            Case "gear_zustellmassIMO_max"
                GetTableData = Math.Round(gear.zustellmassIMO_max, nodecimalplaces)
            Case "gear_zustellmassIMO_min_mB"
                GetTableData = Math.Round(gear.zustellmassIMO_min_mB, nodecimalplaces)
            Case "gear_zustellmassIMO_max_mB"
                GetTableData = Math.Round(gear.zustellmassIMO_max_mB, nodecimalplaces)

            Case "gear_kopfhoehenAenderungsfaktor"
                GetTableData = Math.Round(gear.kopfhoehenAenderungsfaktor, nodecimalplaces)

            Case "gear_d_v"
                GetTableData = Math.Round(gear.d_v, nodecimalplaces)
            Case "gear_kopfradius"
                GetTableData = Math.Round(gear.kopfradius, nodecimalplaces)

            Case "bevelgear_shaftAngle"
                ' From here on, keys read the bevelgear object rather than gear, with the same
                ' rounding to nodecimalplaces.
                GetTableData = Math.Round(bevelgear.shaftAngle, nodecimalplaces)
            Case "bevelgear_hypoidOffset"
                GetTableData = Math.Round(bevelgear.hypoidOffset, nodecimalplaces)
            Case "bevelgear_meanNormalModule"
                GetTableData = Math.Round(bevelgear.meanNormalModule, nodecimalplaces)
            Case "bevelgear_outerTransverseModule"
                GetTableData = Math.Round(bevelgear.outerTransverseModule, nodecimalplaces)
            Case "bevelgear_teethCount_ritzel"
                ' The count is converted to Decimal first, so the Decimal overload of Math.Round
                ' is used. A value that belongs to the member not selected by isRitzel is wrapped
                ' in parentheses. With isRitzel True, teethCount_ritzel 13 and teethCount_rad 41
                ' show as "13" and "(41)"; with isRitzel False they show as "(13)" and "41". Every
                ' "_ritzel"/"_rad" pair below follows this rule.
                GetTableData = Math.Round(CDec(bevelgear.teethCount_ritzel), nodecimalplaces)
                If bevelgear.isRitzel = False Then GetTableData = "(" & GetTableData & ")"
            Case "bevelgear_teethCount_rad"
                GetTableData = Math.Round(CDec(bevelgear.teethCount_rad), nodecimalplaces)
                If bevelgear.isRitzel = True Then GetTableData = "(" & GetTableData & ")"
            Case "bevelgear_pitchDiameter_outer_ritzel"
                GetTableData = Math.Round(bevelgear.pitchDiameter_outer_ritzel, nodecimalplaces)
                If bevelgear.isRitzel = False Then GetTableData = "(" & GetTableData & ")"
            Case "bevelgear_pitchDiameter_outer_rad"
                GetTableData = Math.Round(bevelgear.pitchDiameter_outer_rad, nodecimalplaces)
                If bevelgear.isRitzel = True Then GetTableData = "(" & GetTableData & ")"
            Case "bevelgear_pitchDiameter_mean_ritzel"
                GetTableData = Math.Round(bevelgear.pitchDiameter_mean_ritzel, nodecimalplaces)
                If bevelgear.isRitzel = False Then GetTableData = "(" & GetTableData & ")"
            Case "bevelgear_pitchDiameter_mean_rad"
                GetTableData = Math.Round(bevelgear.pitchDiameter_mean_rad, nodecimalplaces)
                If bevelgear.isRitzel = True Then GetTableData = "(" & GetTableData & ")"
            Case "bevelgear_faceWidth"
                GetTableData = Math.Round(bevelgear.faceWidth, nodecimalplaces)
            Case "bevelgear_helixAngle"
                GetTableData = Math.Round(bevelgear.helixAngle, nodecimalplaces)
            Case "bevelgear_helixAngleDirection_ritzel"
                ' A zero helixAngle gives "---" with no parentheses, because the wrapping happens
                ' only in the Else branch. Otherwise helixAngleDirection_ritzel True picks the
                ' left text. The text is bracketed when isRitzel is False.
                If bevelgear.helixAngle = 0 Then
                    GetTableData = "---"
                Else
                    If bevelgear.helixAngleDirection_ritzel = True Then
                        GetTableData = lang.getText("gear_direction_left")
                    Else
                        GetTableData = lang.getText("gear_direction_right")
                    End If
                    If bevelgear.isRitzel = False Then GetTableData = "(" & GetTableData & ")"
                End If
            Case "bevelgear_helixAngleDirection_rad"
                ' Works like the "_ritzel" case but reads helixAngleDirection_rad and brackets
                ' when isRitzel is True. Both cases test the same helixAngle, so both show "---"
                ' together.
                If bevelgear.helixAngle = 0 Then
                    GetTableData = "---"
                Else
                    If bevelgear.helixAngleDirection_rad = True Then
                        GetTableData = lang.getText("gear_direction_left")
                    Else
                        GetTableData = lang.getText("gear_direction_right")
                    End If
                    If bevelgear.isRitzel = True Then GetTableData = "(" & GetTableData & ")"
                End If
            Case "bevelgear_thicknessModificationCoefficient"
                GetTableData = Math.Round(bevelgear.thicknessModificationCoefficient, nodecimalplaces)
            Case "bevelgear_profileShift"
                GetTableData = Math.Round(bevelgear.profileShift, nodecimalplaces)
            Case "bevelgear_pressureAngle"
                GetTableData = Math.Round(bevelgear.pressureAngle, nodecimalplaces)
            Case "bevelgear_accuracy_grade"
                ' accuracy_grade goes through CDec before rounding, the same way as the tooth
                ' counts.
                GetTableData = Math.Round(CDec(bevelgear.accuracy_grade), nodecimalplaces)
            Case "bevelgear_backlash_j_et_minmax"
                ' Each bound is rounded on its own, turned into text with ToString, and the two
                ' are joined with " - ". For example, 0.083 and 0.154 with two places give "0.08 -
                ' 0.15".
                GetTableData = Math.Round(bevelgear.backlash_j_et_min, nodecimalplaces).ToString & " - " & Math.Round(bevelgear.backlash_j_et_max, nodecimalplaces).ToString
            Case "bevelgear_numberOfBladeGroups_ritzel"
                ' Blade group counts use the CDec conversion and the isRitzel bracketing rule
                ' described for the tooth counts.
                GetTableData = Math.Round(CDec(bevelgear.numberOfBladeGroups_ritzel), nodecimalplaces)
                If bevelgear.isRitzel = False Then GetTableData = "(" & GetTableData & ")"
            Case "bevelgear_numberOfBladeGroups_rad"
                GetTableData = Math.Round(CDec(bevelgear.numberOfBladeGroups_rad), nodecimalplaces)
                If bevelgear.isRitzel = True Then GetTableData = "(" & GetTableData & ")"
            Case "bevelgear_cutterRadius"
                GetTableData = Math.Round(bevelgear.cutterRadius, nodecimalplaces)
            Case "bevelgear_toothTraceName"
                ' toothTraceName is text and passes through unrounded, with no isRitzel
                ' bracketing.
                GetTableData = bevelgear.toothTraceName
            Case "bevelgear_kopfrundungsradius_rho_ao_ritzel"
                ' The tip radius, addendum and dedendum pairs below bracket the value of the
                ' member not selected by isRitzel.
                GetTableData = Math.Round(bevelgear.kopfrundungsradius_rho_ao_ritzel, nodecimalplaces)
                If bevelgear.isRitzel = False Then GetTableData = "(" & GetTableData & ")"
            Case "bevelgear_kopfrundungsradius_rho_ao_rad"
                GetTableData = Math.Round(bevelgear.kopfrundungsradius_rho_ao_rad, nodecimalplaces)
                If bevelgear.isRitzel = True Then GetTableData = "(" & GetTableData & ")"
            Case "bevelgear_kopfhoehe_h_aP_ritzel"
                GetTableData = Math.Round(bevelgear.kopfhoehe_h_aP_ritzel, nodecimalplaces)
                If bevelgear.isRitzel = False Then GetTableData = "(" & GetTableData & ")"
            Case "bevelgear_kopfhoehe_h_aP_rad"
                GetTableData = Math.Round(bevelgear.kopfhoehe_h_aP_rad, nodecimalplaces)
                If bevelgear.isRitzel = True Then GetTableData = "(" & GetTableData & ")"
            Case "bevelgear_fusshoehe_h_fP_ritzel"
                GetTableData = Math.Round(bevelgear.fusshoehe_h_fP_ritzel, nodecimalplaces)
                If bevelgear.isRitzel = False Then GetTableData = "(" & GetTableData & ")"
            Case "bevelgear_fusshoehe_h_fP_rad"
                GetTableData = Math.Round(bevelgear.fusshoehe_h_fP_rad, nodecimalplaces)
                If bevelgear.isRitzel = True Then GetTableData = "(" & GetTableData & ")"
            ' Any key not listed above gives an empty string. A zero zahnhoehe_h for "gear_h"
            ' gives the same result, so callers see a blank cell in both cases.
            Case Else
                Return ""

        End Select


    End Function


End Module
