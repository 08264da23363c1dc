' Models the isotope pattern of one selected fragment ion as a weighted blend of three
' distributions, then scores it against the observed peak list. The selected ListBox4 entry
' supplies the ion type, length and charge, and the residue tables turn the prs sequence into the
' comp count array. dist() runs three times, with comp(6) lowered by one before each later run,
' and the shifted, weighted results are merged in cpattd210. The merged pattern is converted to
' m/z, matched to m2/int2 within a tolerance, scored as r22, logged in ListBox7 and drawn in red
' over the stored spectrum image.
Imports System.Drawing.Drawing2D

Partial Public Class Form1
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Reads every setting from the form controls on each call, so a changed ComboBox or
    ''' NumericUpDown takes effect on the next run.
    ''' </summary>
    Sub Locate_Fragment_HDX_210()
        mt2 = Val(ComboBox7.Text)
        ' ComboBox10 holds a percentage, and dividing by 100 puts it on the 0–1 scale of the
        ' normalized pattern, so 5 becomes 0.05.
        intcutoff = Val(ComboBox10.Text) / 100
        D2Ocont = Val(ComboBox8.Text)
        abund(6, 2) = D2Ocont
        ' Keeps the two abundances of row 6 summing to 100, so 90 in ComboBox8 gives 90 and 10.
        abund(6, 1) = 100 - abund(6, 2)
        line = ""
        line = ListBox4.SelectedItem
        ' An empty selection ends the method before comp, the patterns or the displays are
        ' touched.
        If line = "" Then
            MsgBox("Select fragment ion to locate.")
            Exit Sub
        End If
        ' The entry is split on single spaces: the first letter of its first token picks the ion
        ' type, the second token is the fragment length fr and the third is the charge ch.
        sl = Split(line, " ")
        it = sl(0)
        it1 = Mid(it, 1, 1)
        fr = Val(sl(1))
        ch = Val(sl(2))
        ListBox2.SelectedItems.Clear()
        ' ReDim zeroes comp, so each ion branch starts from its own fixed offsets and not from the
        ' previous run's counts.
        ReDim comp(natom)
        pexp = 0
        ' pexp is 0 or 1 and becomes comp(7), and abund row 7 is rewritten only when
        ' NumericUpDown3 is above zero.
        If NumericUpDown3.Value > 0 Then
            pexp = 1
            abund(7, 2) = D2Ocont * NumericUpDown3.Value
            abund(7, 1) = 100 - abund(7, 2)
        End If

        ' Branches a, b and c sum the residue tables over the first fr letters of prs, indexing
        ' each table by the letter's position in aars minus one.
        If it1 = "a" Then
            tep = NumericUpDown1.Value
            comp(1) = -1
            comp(2) = ch
            comp(4) = -1
            For i = 1 To fr
                aar = Mid(prs, i, 1)
                comp(1) += rc(InStr(aars, aar) - 1)
                comp(2) += rh(InStr(aars, aar) - 1)
                comp(3) += rn(InStr(aars, aar) - 1)
                comp(4) += ro(InStr(aars, aar) - 1)
                comp(5) += rs(InStr(aars, aar) - 1)
            Next
            ' Moves tep plus pexp counts out of comp(2) into comp(6) and comp(7), and the same
            ' three steps close every branch.
            comp(2) = comp(2) - tep - pexp
            comp(6) = tep
            comp(7) = pexp
        End If

        If it1 = "b" Then
            tep = NumericUpDown1.Value
            comp(2) = ch
            For i = 1 To fr
                aar = Mid(prs, i, 1)
                comp(1) += rc(InStr(aars, aar) - 1)
                comp(2) += rh(InStr(aars, aar) - 1)
                comp(3) += rn(InStr(aars, aar) - 1)
                comp(4) += ro(InStr(aars, aar) - 1)
                comp(5) += rs(InStr(aars, aar) - 1)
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
                comp(1) += rc(InStr(aars, aar) - 1)
                comp(2) += rh(InStr(aars, aar) - 1)
                comp(3) += rn(InStr(aars, aar) - 1)
                comp(4) += ro(InStr(aars, aar) - 1)
                comp(5) += rs(InStr(aars, aar) - 1)
            Next
            comp(2) = comp(2) - tep - pexp
            comp(6) = tep
            comp(7) = pexp
        End If

        ' Branches x, y and z walk prs backwards from position nf, so an fr of 3 with an nf of 10
        ' reads residues 10, 9 and 8.
        If it1 = "x" Then
            tep = NumericUpDown1.Value
            comp(1) = 1
            comp(2) = ch
            comp(3) = 0
            comp(4) = 2
            For i = nf To nf - fr + 1 Step -1
                aar = Mid(prs, i, 1)
                comp(1) += rc(InStr(aars, aar) - 1)
                comp(2) += rh(InStr(aars, aar) - 1)
                comp(3) += rn(InStr(aars, aar) - 1)
                comp(4) += ro(InStr(aars, aar) - 1)
                comp(5) += rs(InStr(aars, aar) - 1)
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
                comp(1) += rc(InStr(aars, aar) - 1)
                comp(2) += rh(InStr(aars, aar) - 1)
                comp(3) += rn(InStr(aars, aar) - 1)
                comp(4) += ro(InStr(aars, aar) - 1)
                comp(5) += rs(InStr(aars, aar) - 1)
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
                comp(1) += rc(InStr(aars, aar) - 1)
                comp(2) += rh(InStr(aars, aar) - 1)
                comp(3) += rn(InStr(aars, aar) - 1)
                comp(4) += ro(InStr(aars, aar) - 1)
                comp(5) += rs(InStr(aars, aar) - 1)
            Next
            comp(2) = comp(2) - tep - pexp
            comp(6) = tep
            comp(7) = pexp
        End If


        ' Type p sums all nf residues and ignores fr.
        If it1 = "p" Then
            tep = NumericUpDown1.Value
            comp(2) = 2 + ch
            comp(4) = 1
            For i = 1 To nf
                aar = Mid(prs, i, 1)
                comp(1) += rc(InStr(aars, aar) - 1)
                comp(2) += rh(InStr(aars, aar) - 1)
                comp(3) += rn(InStr(aars, aar) - 1)
                comp(4) += ro(InStr(aars, aar) - 1)
                comp(5) += rs(InStr(aars, aar) - 1)
            Next
            comp(2) = comp(2) - tep - pexp
            comp(6) = tep
            comp(7) = pexp
        End If

        ' Each dist() result is read back through p, q and cpatt, so it is copied out before
        ' comp(6) is lowered and dist() runs again.
        dist()
        pmin = p : qmax = q
        p0 = p : q0 = q
        ReDim cpattd0(q)
        For k = p To q
            cpattd0(k) = cpatt(k)
        Next
        comp(6) = comp(6) - 1
        dist()
        p1 = p : q1 = q
        If p < pmin Then pmin = p : If q > qmax Then qmax = q
        ReDim cpattd1(q)
        For k = p To q
            cpattd1(k) = cpatt(k)
        Next
        comp(6) = comp(6) - 1
        dist()
        p2 = p : q2 = q
        If p < pmin Then pmin = p : If q > qmax Then qmax = q
        ReDim cpattd2(q)
        For k = p To q
            cpattd2(k) = cpatt(k)
        Next
        ' Two extra slots are added because the first pattern is shifted up two indices and the
        ' second up one.
        p = pmin
        q = qmax + 2
        ReDim cpattd210(q)

        ' Weights c2, c1 and c0 go to the patterns for comp(6) lowered by two, by one, and
        ' unchanged, so index 5 of cpattd0 lands on index 7, aligned with index 5 of cpattd2.
        For k = p2 To q2
            cpattd210(k) = cpattd210(k) + c2 * cpattd2(k)
        Next
        For k = p1 To q1
            cpattd210(k + 1) = cpattd210(k + 1) + c1 * cpattd1(k)
        Next
        For k = p0 To q0
            cpattd210(k + 2) = cpattd210(k + 2) + c0 * cpattd0(k)
        Next

        ' Scales the blend so its tallest peak is 1, the scale that intcutoff uses.
        max = 0
        For k = p To q
            If cpattd210(k) > max Then max = cpattd210(k)
        Next
        For k = p To q
            cpattd210(k) = cpattd210(k) / max
        Next

        Erase cpatt
        ReDim cpatt(q)
        For k = p To q
            cpatt(k) = cpattd210(k)
        Next

        ReDim mpatt(q)
        ReDim intpatt(q)
        ReDim mmpatt(q)
        For k = p To q
            ' Index k maps to m/z by adding k−1 steps of 1.0063 to mimass and dividing by ch, so
            ' mimass 1000, ch 2 and k 3 give 501.0063.
            mpatt(k) = (mimass + (k - 1) * 1.0063) / ch
        Next

        ' istart is one before the first observed peak at or above mimass/ch, and stays nm2 if
        ' there is no such peak.
        istart = nm2
        For i = 1 To nm2
            If m2(i) >= mimass / ch Then
                istart = i - 1
                Exit For
            End If
        Next

        ' istop is one past the first peak, from istart on, that lies above the last pattern m/z,
        ' which bounds the search window.
        istop = nm2
        For i = istart To nm2 - 1
            If mpatt(q) < m2(i) Then
                istop = i + 1
                Exit For
            End If
        Next

        Dim nMatch As Integer, maxInt, sumInt As Double
        ' A pattern peak counts only if it is above intcutoff and an observed peak lies within
        ' mt2; one observed peak can match several pattern peaks and is counted each time, and
        ' ListBox2 is zero-based, hence i−1.
        For k = p To q
            For i = istart To istop
                If Math.Abs(mpatt(k) - m2(i)) < mt2 Then  '   best match based on mass tolerance
                    If cpatt(k) > intcutoff Then
                        If int2(i) > maxInt Then maxInt = int2(i)
                        sumInt = sumInt + int2(i)
                        nMatch = nMatch + 1
                        ListBox2.SetSelected(i - 1, True)
                    End If
                End If

            Next
        Next
        Dim sumRes, sumTot, avInt, sumPatt, sumMass As Double
        avInt = sumInt / nMatch / maxInt
        ' r22 is one minus the residual over the total sum of squares between the
        ' maxInt-normalized observed intensities and the pattern, using the same matches as the
        ' first pass.
        For k = p To q
            For i = istart To istop
                If Math.Abs(mpatt(k) - m2(i)) < mt2 Then
                    If cpatt(k) > intcutoff Then
                        sumRes = sumRes + (int2(i) / maxInt - cpatt(k)) ^ 2
                        sumTot = sumTot + (int2(i) / maxInt - avInt) ^ 2
                    End If
                End If
            Next
        Next
        r22 = 1 - sumRes / sumTot
        ' Logs the score to four decimals beside the sum of the two NumericUpDown values, then
        ' scrolls to the newest entry.
        ListBox7.Items.Add(Format(r22, "0.0000") + " " + Str(NumericUpDown1.Value + NumericUpDown3.Value))
        ListBox7.TopIndex = ListBox7.Items.Count - 1

        ' intpatt rescales the pattern to the tallest matched observed peak, and mpattav is the
        ' pattern-weighted mean m/z.
        For k = p To q
            intpatt(k) = cpatt(k) * maxInt
            sumMass = sumMass + mpatt(k) * cpatt(k)
            sumPatt = sumPatt + cpatt(k)
        Next
        mpattav = sumMass / sumPatt

        ' Reloading the image from ms removes earlier red overlays, and g is rebound to the new
        ' bitmap.
        g.Clear(Me.BackColor)
        bm = Image.FromStream(ms)
        g.Dispose()
        g = Graphics.FromImage(bm)
        ' Each peak is a vertical line up from baseline lty2+maxh, with x scaled from mmin by
        ' maxw/mr and height by maxh/maxint2z.
        For k = p To q
            x1 = ltx + Math.Round((mpatt(k) - mmin) * maxw / mr)
            x2 = x1
            y1 = lty2 + maxh
            y2 = lty2 + maxh - intpatt(k) * maxh / maxint2z
            g.DrawLine(Pens.Red, x1, y1, x2, y2)
        Next
        pb.Image.Dispose() : pb.Image = bm

    End Sub

End Class
