' Fits the isotope pattern of a selected peptide fragment ion as a mix of three species: the
' fragment itself, and the forms with one and two fewer hydrogens. It then draws the fitted
' pattern over the experimental spectrum. Locate_Fragment_210 builds the elemental composition
' from residue tables, calls dist once per species, and runs alternating golden-section searches
' over the two minor fractions, scoring each trial with fm. fm merges the three stored patterns,
' matches them against the experimental peaks m1/int1, and leaves cpatt, mpatt and int1mmax set
' for drawing. The shared p/q bounds and cpatt0 to cpatt2 must be filled before fm is called.
Imports System.Drawing.Imaging

Partial Public Class Form1
    Inherits System.Windows.Forms.Form



    '****************************************************************************************************************************************************************************************************************************************
    Public Sub Locate_Fragment_210()
        mt = Val(ComboBox6.Text)

        ' The percent cutoff becomes a fraction because fm compares it with pattern intensities
        ' normalized to a maximum of 1; for example 5 becomes 0.05.
        intcutoff = Val(ComboBox10.Text) / 100
        line = ""
        line = ListBox4.SelectedItem
        If line = "" Then MsgBox("Select fragment ion to locate.") : Exit Sub

        ' The list line splits on spaces into ion type (first letter a-c or x-z), fragment length,
        ' charge and, at index 3, the observed m/z used for the label.
        sl = Split(line)
        it = sl(0)
        it1 = Mid(it, 1, 1)
        fr = Val(sl(1))
        ch = Val(sl(2))
        ' N-terminal ions highlight the first fr residues; C-terminal ones highlight the last fr,
        ' starting at nf - fr.
        If it1 = "a" Or it1 = "b" Or it1 = "c" Then TextBox1.Select(0, fr)
        If it1 = "x" Or it1 = "y" Or it1 = "z" Then TextBox1.Select(nf - fr, fr)
        ListBox1.SelectedItems.Clear()
        ' ReDim without Preserve zeroes every element, so each branch starts from an empty formula
        ' and sets only its terminal offsets; hydrogen starts at ch, one per charge.
        ReDim comp(natom) 'index: 1-->C, 2-->H, 3-->N, 4-->O, 5-->S
        NumericUpDown3.Value = 0
        ' The a-ion start of C-1 and O-1 is the b composition below less one C and one O.
        If it1 = "a" Then
            NumericUpDown1.Value = tepc1(fr) + ch - 1 - 3
            NumericUpDown2.Value = tepc1(fr) + ch - 1 - 3
            tepmax = tepc1(fr) + ch - 1 - 3
            comp(1) = -1
            comp(2) = ch
            comp(4) = -1
            For i = 1 To fr
                aar = Mid(prs, i, 1)
                ' Each residue letter is found by its 1-based position in aars, so the element
                ' tables are indexed at that position minus one.
                comp(1) = comp(1) + rc(InStr(aars, aar) - 1)
                comp(2) = comp(2) + rh(InStr(aars, aar) - 1)
                comp(3) = comp(3) + rn(InStr(aars, aar) - 1)
                comp(4) = comp(4) + ro(InStr(aars, aar) - 1)
                comp(5) = comp(5) + rs(InStr(aars, aar) - 1)
            Next
        End If
        If it1 = "b" Then
            NumericUpDown1.Value = tepc1(fr) + ch - 1 - 3
            NumericUpDown2.Value = tepc1(fr) + ch - 1 - 3
            tepmax = tepc1(fr) + ch - 1 - 3
            comp(2) = ch
            For i = 1 To fr
                aar = Mid(prs, i, 1)
                comp(1) = comp(1) + rc(InStr(aars, aar) - 1)
                comp(2) = comp(2) + rh(InStr(aars, aar) - 1)
                comp(3) = comp(3) + rn(InStr(aars, aar) - 1)
                comp(4) = comp(4) + ro(InStr(aars, aar) - 1)
                comp(5) = comp(5) + rs(InStr(aars, aar) - 1)
            Next
        End If
        ' The c branch adds three H and one N over the b composition, and its displayed values
        ' drop the -3 used for a and b.
        If it1 = "c" Then
            NumericUpDown1.Value = tepc1(fr) + ch - 1
            NumericUpDown2.Value = tepc1(fr) + ch - 1
            tepmax = tepc1(fr) + ch - 1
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
        End If
        If it1 = "x" Then
            NumericUpDown1.Value = tepz1(fr) + ch - 1
            NumericUpDown2.Value = tepz1(fr) + ch - 1
            tepmax = tepz1(fr) + ch - 1
            comp(1) = 1
            comp(2) = ch
            comp(3) = 0
            comp(4) = 2
            ' C-terminal ions sum residues backwards from the end, so fr = 3 with nf = 10 covers
            ' positions 10, 9 and 8.
            For i = nf To nf - fr + 1 Step -1
                aar = Mid(prs, i, 1)
                comp(1) = comp(1) + rc(InStr(aars, aar) - 1)
                comp(2) = comp(2) + rh(InStr(aars, aar) - 1)
                comp(3) = comp(3) + rn(InStr(aars, aar) - 1)
                comp(4) = comp(4) + ro(InStr(aars, aar) - 1)
                comp(5) = comp(5) + rs(InStr(aars, aar) - 1)
            Next
        End If
        If it1 = "y" Then
            NumericUpDown1.Value = tepz1(fr) + ch - 1 + 2
            NumericUpDown2.Value = tepz1(fr) + ch - 1 + 2
            tepmax = tepz1(fr) + ch - 1 + 2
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
        End If
        If it1 = "z" Then
            NumericUpDown1.Value = tepz1(fr) + ch - 1
            NumericUpDown2.Value = tepz1(fr) + ch - 1
            tepmax = tepz1(fr) + ch - 1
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
        End If
        ' The composition is already built at this point; p ions stop here before any pattern is
        ' computed or drawn.
        If it = "p" Then MsgBox("This ion type is not eligible for -2-1-0 composition determination.") : Exit Sub
        ' dist fills cpatt and sets p and q to its bounds; each result is copied out because the
        ' next dist call overwrites cpatt.
        dist()
        pmin = p
        qmax = q
        p0 = p
        q0 = q

        ReDim cpatt0(q)
        For k = p To q
            cpatt0(k) = cpatt(k)
        Next

        'decrease H by one: (m+1-2)
        comp(2) = comp(2) - 1
        dist()
        p1 = p
        q1 = q
        ' pmin and qmax track the index range over the three patterns so the combined array can
        ' hold them.
        If p < pmin Then
            pmin = p
            If q > qmax Then qmax = q
        End If

        ReDim cpatt1(q)
        For k = p To q
            cpatt1(k) = cpatt(k)
        Next

        'decrease H by one more: (m+2-2)
        comp(2) = comp(2) - 1
        dist()
        p2 = p
        q2 = q
        If p < pmin Then
            pmin = p
            If q > qmax Then qmax = q
        End If

        ReDim cpatt2(q)
        For k = p To q
            cpatt2(k) = cpatt(k)
        Next


        '-------------------------------------------------------------------
        p = pmin
        ' Two extra slots cover the shifts fm applies: the unreduced pattern goes two positions up
        ' and the one-H-less pattern one position up, aligning both with the doubly reduced one.
        q = qmax + 2
        ReDim cpatt210(q)

        Dim fit1, fit2 As Double
        c2 = 0
        c1 = 0
        c0 = 1 - c1 - c2
        Dim tol As Double = 0.001
        Dim golden As Double = 1.618
        Dim upper2, upper1, probe1, probe2 As Double
        ' Coordinate descent: each round minimizes over c1 with c2 fixed, then over c2 with c1
        ' fixed, for at most four rounds; each upper bound keeps c0 = 1 - c1 - c2 non-negative.
        For j = 1 To 4
            'optimize c1
            '3 point interval
            upper1 = 1 - c2
            a1 = 0
            ' Probes sit at about 0.382 and 0.618 of the bracket; each step cuts the bracket by
            ' about 0.618, so a width of 1 needs about 15 steps to fall below tol.
            probe1 = a1 + (upper1 - a1) / (golden * golden)
            probe2 = a1 + (upper1 - a1) / golden
            fit1 = fm(probe1, c2) : fit2 = fm(probe2, c2)

            Do While Math.Abs(upper1 - a1) > tol
                c += 1
                ' If the left probe fits no better, the minimum lies right of it and the lower
                ' bound moves up; otherwise the upper bound moves down to the right probe. c1
                ' takes the lower bound.
                If fit1 >= fit2 Then
                    a1 = probe1
                    probe1 = probe2
                    fit1 = fm(probe2, c2)
                    probe2 = a1 + (upper1 - a1) / golden
                    fit2 = fm(probe2, c2)
                Else
                    upper1 = probe2
                    probe2 = probe1
                    fit2 = fit1
                    probe1 = a1 + (upper1 - a1) / (golden * golden)
                    fit1 = fm(probe1, c2)
                End If
                c1 = a1
            Loop
            upper2 = 1 - c1
            'optimize c2
            '3 point interval
            a2 = 0
            probe1 = a2 + (upper2 - a2) / (golden * golden)
            probe2 = a2 + (upper2 - a2) / golden
            fit1 = fm(c1, probe1) : fit2 = fm(c1, probe2)

            Do While Math.Abs(upper2 - a2) > tol
                c += 1
                If fit1 >= fit2 Then
                    a2 = probe1
                    probe1 = probe2
                    fit1 = fm(c1, probe2)
                    probe2 = a2 + (upper2 - a2) / golden
                    fit2 = fm(c1, probe2)
                Else
                    upper2 = probe2
                    probe2 = probe1
                    fit2 = fit1
                    probe1 = a2 + (upper2 - a2) / (golden * golden)
                    fit1 = fm(c1, probe1)
                End If
                c2 = a2
            Loop
            ' fm returns sumRes/sumTot, so a round ends once the fit explains over 99% of the
            ' variance. This call also leaves cpatt, mpatt, int1mmax and TextBox2 set for the final
            ' c1 and c2, which the overlay below draws.
            If fm(c1, c2) < 0.01 Then Exit For 'if squared deviation is less than 1%, then stop the loop
        Next
        'overlay red pattern on experimental spectrum
        For k = p To q
            ' Pattern heights are scaled to the tallest matched experimental peak, so 0.5 becomes
            ' half of int1mmax.
            intpatt(k) = cpatt(k) * int1mmax
        Next
        For k = p To q
            ' m/z maps linearly into the plot width from mmin over the range mr; line heights rise
            ' from the baseline lty + maxh as a fraction of maxint1z.
            x1 = ltx + Math.Round(((mpatt(k) - mmin) * maxw) / mr)
            x2 = x1
            y1 = lty + maxh
            y2 = lty + maxh - (intpatt(k) * maxh) / maxint1z
            g.DrawLine(Pens.Red, x1, y1, x2, y2)
        Next
        ' label ion type for matched peak
        x2 = ltx + Math.Round(((Val(sl(3)) - mmin) * maxw) / mr)
        y2 = lty + maxh - (int1mmax * maxh) / maxint1z
        drs = Trim(sl(3))
        ' Keeps two digits after the decimal point, so 1234.5678 becomes 1234.56; a value without
        ' a point is left whole.
        pp = InStr(drs, ".") : If pp > 0 Then drs = Mid(drs, 1, pp + 2)
        g.DrawString(drs, df, Brushes.Red, x2, y2 - 24)
        drs = Trim(sl(0) + sl(1) + " " + sl(2))
        g.DrawString(drs, df, Brushes.Red, x2, y2 - 36)
        pb.Image = bm
        ' The old stream is disposed and replaced so the PNG copy of the bitmap includes the new
        ' overlay.
        ms.Dispose()
        ms = New System.IO.MemoryStream
        bm.Save(ms, ImageFormat.Png)

        ListBox7.Items.Clear()
        ListBox8.Items.Clear()
    End Sub
    '**********************************************************************************************************************************************************************
    Function fm(ByVal xc1 As Double, ByVal xc2 As Double) As Double
        'Return squared deviation between experimental and computed relative intensities
        Dim sumRes, sumTot, sumInt As Double
        Dim nMatch As Integer
        Dim avInt, r2 As Double
        ' c0 is the shared field, so the last call leaves it at 1 - xc1 - xc2 of that call.
        c0 = 1 - xc1 - xc2
        ' The combined array is rebuilt from zero on each call because the loops below add into
        ' it.
        ReDim cpatt210(q)
        For k = p2 To q2
            cpatt210(k) = cpatt210(k) + xc2 * cpatt2(k) 'add contribution from A+2-2
        Next
        For k = p1 To q1
            cpatt210(k + 1) = cpatt210(k + 1) + xc1 * cpatt1(k)   'add contribution from A+1-2
        Next
        For k = p0 To q0
            cpatt210(k + 2) = cpatt210(k + 2) + c0 * cpatt0(k) 'add contribution from A
        Next
        'combined pattern "cpatt210" must be rescaled for the 
        'normalization of relative intensities computed for matched ions only
        max = 0
        ' Scaling the tallest peak to 1 puts the pattern on the same scale as experimental
        ' intensities divided by int1mmax.
        For k = p To q
            If cpatt210(k) > max Then max = cpatt210(k)
        Next
        For k = p To q
            cpatt210(k) = cpatt210(k) / max
        Next
        'copy cpatt210(k) to cpatt(k) for the display of the 210 pattern
        cpatt = Nothing
        ReDim cpatt(q)
        For k = p To q
            cpatt(k) = cpatt210(k)
        Next
        ReDim mpatt(q) : ReDim intpatt(q) : ReDim mmpatt(q)
        For k = p To q
            ' Each index step adds 1.0063 to the first isotope mass before dividing by charge;
            ' with ch = 2, index 3 lies 1.0063 above index 1 in m/z.
            mpatt(k) = (mimass + (k - 1) * 1.0063) / ch
        Next
        ' istart is one before the first peak at or above the lowest pattern m/z, and istop is one
        ' after the first peak beyond mpatt(q), so matching scans only that window of m1.
        istart = nm1
        For i = 1 To nm1
            If m1(i) >= (mimass / ch) Then
                istart = i - 1
                Exit For
            End If
        Next
        istop = nm1
        For i = istart To nm1 - 1
            If mpatt(q) < m1(i) Then
                istop = i + 1
                Exit For
            End If
        Next
        int1mmax = 0
        ' A peak counts once for each pattern index within mt of it, and only if the computed
        ' intensity passes the cutoff; matched peaks are selected in ListBox1, whose 0-based rows
        ' map to the 1-based m1.
        For k = p To q
            For i = istart To istop
                If Math.Abs(mpatt(k) - m1(i)) < mt Then
                    If cpatt(k) > intcutoff Then
                        If int1(i) > int1mmax Then int1mmax = int1(i)
                        sumInt += int1(i)
                        nMatch += 1
                        ListBox1.SetSelected(i - 1, True)
                    End If
                End If
            Next
        Next
        ' With no matches these Double divisions are 0/0 and give NaN rather than raising an
        ' error.
        avInt = sumInt / nMatch / int1mmax 'the same weighting factors for all peaks
        For k = p To q
            For i = istart To istop
                If Math.Abs(mpatt(k) - m1(i)) < mt Then
                    If cpatt(k) > intcutoff Then
                        sumRes += (int1(i) / int1mmax - cpatt(k)) ^ 2
                        sumTot += (int1(i) / int1mmax - avInt) ^ 2
                    End If
                End If
            Next
        Next
        ' r2 is the coefficient of determination over matched peaks: 1 minus the residual squared
        ' deviation divided by the squared deviation from their mean.
        r2 = 1 - sumRes / sumTot
        TextBox2.Text = Format(r2, "0.0000")
        ' A perfect match returns 0, and the searches minimize this value.
        Return 1 - r2
    End Function

End Class
