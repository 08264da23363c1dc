' Fits a three-part isotope model for one selected fragment ion to the loaded peak list and draws
' it. The selected ListBox4 entry gives a type letter, a residue count and a charge. The type sets
' the starting composition and whether residues are summed from the start of prs, its end or all
' of it. dist() is run at comp(2) offsets of +2, +1 and 0, and the three results are shifted,
' weighted by c2, c1 and c0, summed and scaled to a peak of 1. Matching m2 peaks are selected in
' ListBox2, scored as r² in ListBox7, and the model is drawn in red over a bitmap reloaded from
' ms.
Imports System.IO
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Public Sub Locate_Fragment_HDX_012()

        mt2 = Val(ComboBox7.Text)
        ' Entered as a percent and compared with the normalised pattern, so 5 becomes 0.05.
        intcutoff = Val(ComboBox10.Text) / 100

        D2Ocont = Val(ComboBox8.Text)
        ' Row 6 takes the entered percentage and its complement, so 90 gives 90 and 10.
        abund(6, 2) = D2Ocont
        abund(6, 1) = 100 - abund(6, 2)

        line = ""
        line = ListBox4.SelectedItem
        ' With nothing selected, line is empty and the routine stops before parsing.
        If line = "" Then
            MsgBox("Select fragment ion to locate.")

            Exit Sub
        End If

        ' Entries are split on single spaces: for "y 5 2", it1 is "y", fr is 5 and ch is 2.
        sl = Split(line, " ")
        it = sl(0)
        it1 = Mid(it, 1, 1)
        fr = Val(sl(1))
        ch = Val(sl(2))

        ListBox2.SelectedItems.Clear()

        ' ReDim zeroes comp, so each branch below starts from zero apart from the slots it sets.
        ReDim comp(natom)
        pexp = 0
        ' comp(7) gets a count only when NumericUpDown3 is above 0. D2Ocont 90 and a value of 0.5
        ' give abund(7,2) = 45 and abund(7,1) = 55.
        If NumericUpDown3.Value > 0 Then

            pexp = 1
            abund(7, 2) = D2Ocont * NumericUpDown3.Value
            abund(7, 1) = 100 - abund(7, 2)

        End If

        ' Types a, b and c sum the first fr letters of prs. InStr gives a letter's 1-based
        ' position in aars, so subtracting 1 makes the first letter of aars index 0 in rc, rh, rn,
        ' ro and rs.
        If it1 = "a" Then

            tep = NumericUpDown1.Value
            comp(1) = -1
            comp(2) = ch
            comp(4) = -1
            For i = 1 To fr
                aar = Mid(prs, i, 1)
                comp(1) = comp(1) + rc(InStr(aars, aar) - 1)
                comp(2) = comp(2) + rh(InStr(aars, aar) - 1)
                comp(3) = comp(3) + rn(InStr(aars, aar) - 1)
                comp(4) = comp(4) + ro(InStr(aars, aar) - 1)
                comp(5) = comp(5) + rs(InStr(aars, aar) - 1)
            Next
            ' Moves tep + pexp counts out of comp(2) into comp(6) and comp(7), so the total over
            ' the three slots is unchanged.
            comp(2) = comp(2) - tep - pexp
            comp(6) = tep
            comp(7) = pexp

        End If


        If it1 = "b" Then

            tep = NumericUpDown1.Value
            comp(2) = ch
            For i = 1 To fr
                aar = Mid(prs, i, 1)
                comp(1) = comp(1) + rc(InStr(aars, aar) - 1)
                comp(2) = comp(2) + rh(InStr(aars, aar) - 1)
                comp(3) = comp(3) + rn(InStr(aars, aar) - 1)
                comp(4) = comp(4) + ro(InStr(aars, aar) - 1)
                comp(5) = comp(5) + rs(InStr(aars, aar) - 1)
            Next
            comp(2) = comp(2) - tep - pexp
            comp(6) = tep
            comp(7) = pexp

        End If

        If it1 = "c" Then

            tep = NumericUpDown1.Value
            comp(2) = 3 + ch
            comp(3) = 1
            For i = 1 To fr
                aar = Mid(prs, i, 1)
                comp(1) = comp(1) + rc(InStr(aars, aar) - 1)
                comp(2) = comp(2) + rh(InStr(aars, aar) - 1)
                comp(3) = comp(3) + rn(InStr(aars, aar) - 1)
                comp(4) = comp(4) + ro(InStr(aars, aar) - 1)
                comp(5) = comp(5) + rs(InStr(aars, aar) - 1)
            Next
            comp(2) = comp(2) - tep - pexp
            comp(6) = tep
            comp(7) = pexp

        End If

        ' Types x, y and z sum the last fr letters instead: with nf = 10 and fr = 3, the loop
        ' reads positions 10, 9 and 8.
        If it1 = "x" Then

            tep = NumericUpDown1.Value
            comp(1) = 1
            comp(2) = ch
            comp(3) = 0
            comp(4) = 2

            For i = nf To nf - fr + 1 Step -1
                aar = Mid(prs, i, 1)
                comp(1) = comp(1) + rc(InStr(aars, aar) - 1)
                comp(2) = comp(2) + rh(InStr(aars, aar) - 1)
                comp(3) = comp(3) + rn(InStr(aars, aar) - 1)
                comp(4) = comp(4) + ro(InStr(aars, aar) - 1)
                comp(5) = comp(5) + rs(InStr(aars, aar) - 1)
            Next
            comp(2) = comp(2) - tep - pexp
            comp(6) = tep
            comp(7) = pexp

        End If

        If it1 = "y" Then

            tep = NumericUpDown1.Value
            comp(2) = 2 + ch
            comp(3) = 0
            comp(4) = 1

            For i = nf To nf - fr + 1 Step -1
                aar = Mid(prs, i, 1)
                comp(1) = comp(1) + rc(InStr(aars, aar) - 1)
                comp(2) = comp(2) + rh(InStr(aars, aar) - 1)
                comp(3) = comp(3) + rn(InStr(aars, aar) - 1)
                comp(4) = comp(4) + ro(InStr(aars, aar) - 1)
                comp(5) = comp(5) + rs(InStr(aars, aar) - 1)
            Next
            comp(2) = comp(2) - tep - pexp
            comp(6) = tep
            comp(7) = pexp

        End If

        If it1 = "z" Then

            tep = NumericUpDown1.Value
            comp(2) = ch
            comp(3) = -1
            comp(4) = 1

            For i = nf To nf - fr + 1 Step -1
                aar = Mid(prs, i, 1)
                comp(1) = comp(1) + rc(InStr(aars, aar) - 1)
                comp(2) = comp(2) + rh(InStr(aars, aar) - 1)
                comp(3) = comp(3) + rn(InStr(aars, aar) - 1)
                comp(4) = comp(4) + ro(InStr(aars, aar) - 1)
                comp(5) = comp(5) + rs(InStr(aars, aar) - 1)
            Next
            comp(2) = comp(2) - tep - pexp
            comp(6) = tep
            comp(7) = pexp

        End If

        ' Type p sums all nf letters and ignores fr.
        If it1 = "p" Then
            tep = NumericUpDown1.Value
            comp(2) = 2 + ch
            comp(4) = 1

            For i = 1 To nf
                aar = Mid(prs, i, 1)
                comp(1) = comp(1) + rc(InStr(aars, aar) - 1)
                comp(2) = comp(2) + rh(InStr(aars, aar) - 1)
                comp(3) = comp(3) + rn(InStr(aars, aar) - 1)
                comp(4) = comp(4) + ro(InStr(aars, aar) - 1)
                comp(5) = comp(5) + rs(InStr(aars, aar) - 1)
            Next
            comp(2) = comp(2) - tep - pexp
            comp(6) = tep
            comp(7) = pexp

        End If

        ' comp(2) is raised by 2 here and lowered by 1 before each later dist() call. This gives
        ' three patterns, so a base of 20 is run as 22, 21 and 20.
        comp(2) = comp(2) + 2


        dist()
        ' After each dist() call, cpatt from p to q is copied into its own array, which keeps the
        ' three results apart.
        pmin = p
        qmax = q
        p2 = p
        q2 = q
        If p < pmin Then
            pmin = p
            If q > qmax Then qmax = q
        End If
        ReDim cpattd2(q)
        For k = p To q
            cpattd2(k) = cpatt(k)
        Next

        comp(2) = comp(2) - 1

        dist()
        p1 = p
        q1 = q
        If p < pmin Then
            pmin = p
            If q > qmax Then qmax = q
        End If
        ReDim cpattd1(q)
        For k = p To q
            cpattd1(k) = cpatt(k)
        Next

        comp(2) = comp(2) - 1

        dist()
        p0 = p
        q0 = q
        ReDim cpattd0(q)
        For k = p To q
            cpattd0(k) = cpatt(k)
        Next

        ' The combined range runs two past qmax to hold the +2 shift of cpattd2.
        p = pmin
        q = qmax + 2
        ReDim cpattd012(q)

        ' Each pattern is added at an offset equal to its comp(2) step. cpattd012 is zero after
        ' ReDim, so the three weighted sums build up in it.
        For k = p2 To q2
            cpattd012(k + 2) = cpattd012(k + 2) + c2 * cpattd2(k)
        Next

        For k = p1 To q1
            cpattd012(k + 1) = cpattd012(k + 1) + c1 * cpattd1(k)
        Next

        For k = p0 To q0
            cpattd012(k) = cpattd012(k) + c0 * cpattd0(k)
        Next

        ' Dividing by the tallest entry makes the peak 1, so intcutoff and the fit work on a 0 to
        ' 1 scale.
        max = 0
        For k = p To q
            If cpattd012(k) > max Then max = cpattd012(k)
        Next
        For k = p To q
            cpattd012(k) = cpattd012(k) / max
        Next

        ' cpatt is replaced by the combined pattern, which the matching, scoring and drawing below
        ' read.
        cpatt = Nothing
        ReDim cpatt(q)
        For k = p To q
            cpatt(k) = cpattd012(k)
        Next

        ReDim mpatt(q)
        ReDim intpatt(q)
        ReDim mmpatt(q)

        For k = p To q

            ' Positions step by 1.0063 per index and are divided by charge. With mimass 1000, ch 2
            ' and k = 3, this is 1002.0126 / 2 = 501.0063.
            mpatt(k) = (mimass + (k - 1) * 1.0063) / ch

        Next

        istart = nm2
        For i = 1 To nm2
            If m2(i) >= mimass / ch Then

                ' One peak below the first pattern m/z is kept. If no peak reaches it, istart
                ' stays at the list's last peak.
                istart = i - 1

                Exit For

            End If
        Next
        ' istop is one past the first peak beyond the last pattern m/z, or nm2 if there is none.
        istop = nm2
        For i = istart To nm2 - 1

            If mpatt(q) < m2(i) Then
                istop = i + 1

                Exit For

            End If
        Next

        Dim maxInt, sumPatt, sumInt, avInt As Double
        Dim nMatch As Integer
        Dim sumRes, sumTot As Double
        ' maxInt, sumInt and nMatch start at 0 as new locals. ListBox2 rows are 0-based while m2
        ' is indexed from 1, hence i - 1.
        For k = p To q

            For i = istart To istop
                If Math.Abs(mpatt(k) - m2(i)) < mt2 Then

                    If cpatt(k) > intcutoff Then

                        If int2(i) > maxInt Then maxInt = int2(i)
                        sumInt = sumInt + int2(i)
                        nMatch = nMatch + 1


                        ListBox2.SetSelected(i - 1, True)

                    End If

                End If
            Next
        Next

        ' avInt is the mean matched intensity relative to the strongest match. For 50, 100 and 30
        ' this is 180 / 3 / 100 = 0.6. With no match, nMatch and maxInt are 0 and the Double
        ' divisions give NaN.
        avInt = sumInt / nMatch / maxInt
        ' A second pass is needed because each residual uses maxInt and avInt from the first pass.
        For k = p To q
            For i = istart To istop
                If Math.Abs(mpatt(k) - m2(i)) < mt2 Then
                    If cpatt(k) > intcutoff Then

                        sumRes = sumRes + ((int2(i) / maxInt) - cpatt(k)) ^ 2
                        sumTot = sumTot + ((int2(i) / maxInt) - avInt) ^ 2

                    End If
                End If
            Next
        Next

        ' This is 1 when every matched peak, scaled to maxInt, equals the normalised model. A peak
        ' within tolerance of two pattern positions counts twice.
        r22 = 1 - sumRes / sumTot

        ' Each run appends one row of r² and the sum of the two NumericUpDown values, and TopIndex
        ' scrolls to that row.
        ListBox7.Items.Add(Format(r22, "0.0000") + " " + Str(NumericUpDown1.Value + NumericUpDown3.Value))
        ListBox7.TopIndex = ListBox7.Items.Count - 1

        ' intpatt scales the model to the strongest matched peak. mpattav is the pattern-weighted
        ' mean m/z: 500 and 500.5 with weights 1 and 0.5 give 750.25 / 1.5 = 500.1667.
        Dim sumMass As Double
        For k = p To q
            intpatt(k) = cpatt(k) * maxInt
            sumMass = sumMass + mpatt(k) * cpatt(k)
            sumPatt = sumPatt + cpatt(k)
        Next
        mpattav = sumMass / sumPatt

        ' After clearing, the old Graphics is disposed and a new one is made on the bitmap
        ' reloaded from ms, so the lines are drawn on a new image.
        g.Clear(BackColor)
        bm = Image.FromStream(ms)
        g.Dispose()
        g = Graphics.FromImage(bm)

        For k = p To q

            ' The span mmin to mmin + mr maps onto maxw pixels from ltx, so with mmin 400, mr 200
            ' and maxw 800, an m/z of 500 lands 400 pixels in. Each line rises from the baseline
            ' lty2 + maxh by intpatt over maxint2z.
            x1 = ltx + Math.Round((mpatt(k) - mmin) * maxw / mr)
            x2 = x1
            y1 = lty2 + maxh
            y2 = lty2 + maxh - intpatt(k) * maxh / maxint2z
            g.DrawLine(Pens.Red, x1, y1, x2, y2)
        Next

        ' The previous image is disposed before bm replaces it.
        pb.Image.Dispose() : pb.Image = bm

    End Sub

End Class
