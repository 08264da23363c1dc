' Fits the observed isotope cluster of one selected fragment ion as a mix of three computed
' patterns whose compositions differ by zero, one and two in comp(2), then draws the fitted
' pattern on the spectrum bitmap. Locate_Fragment_012 builds the composition, calls dist three
' times to fill cpatt0, cpatt1 and cpatt2, and searches the weights c1 and c2 with fp as the cost.
' fp mixes the patterns, scores them against m1 and int1, and leaves its mix in cpatt, mpatt and
' int1mmax for the drawing code. fp relies on the form-level p, q, p0 to q2 and pattern arrays set
' before the search.
Imports System.IO
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D


Partial Public Class Form1
    Inherits System.Windows.Forms.Form





    Public Sub Locate_Fragment_012()


        Dim upper1 As Double
        Dim upper2 As Double
        Dim probe1 As Double
        Dim probe2 As Double
        Dim fit1 As Double
        Dim fit2 As Double

        ' mt is the absolute window for matching pattern peaks to spectrum points in fp; the
        ' cutoff is entered as a percent, so 5 becomes 0.05 of the normalized pattern maximum.
        mt = Val(ComboBox6.Text)
        intcutoff = (Val(ComboBox10.Text) / 100)

        line = ""
        line = ListBox4.SelectedItem

        If line = "" Then
            MsgBox("Select fragment ion to locate.")
            Exit Sub
        End If
        ' Fields are type, fragment number, charge and mass; only the first letter of the type
        ' picks the branch below.
        sl = Split(line, " ")
        it = sl(0)
        Dim ft As String = Mid(it, 1, 1)
        fr = Val(sl(1))
        ch = Val(sl(2))
        ' a, b and c fragments cover residues from the start of the sequence, x, y and z the fr
        ' residues ending at position nf.
        If ft = "a" Or ft = "b" Or ft = "c" Then TextBox1.Select(0, fr)
        If ft = "x" Or ft = "y" Or ft = "z" Then TextBox1.Select(nf - fr, fr)
        ListBox1.SelectedItems.Clear()

        ' ReDim clears comp, so each branch sets only its fixed terms plus the charge in comp(2)
        ' before adding per-residue counts looked up by position in aars, minus one for the
        ' zero-based rc to rs arrays.
        ReDim comp(natom)
        NumericUpDown3.Value = 0
        If ft = "a" Then
            NumericUpDown1.Value = tepc1(fr) + ch - 1 - 3
            NumericUpDown2.Value = tepc1(fr) + ch - 1 - 3
            tepmax = tepc1(fr) + ch - 1 - 3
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
            Next i
        End If
        If ft = "b" Then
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
            Next i
        End If
        If ft = "c" Then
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
            Next i
        End If
        If ft = "x" Then
            NumericUpDown1.Value = tepz1(fr) + ch - 1
            NumericUpDown2.Value = tepz1(fr) + ch - 1
            tepmax = tepz1(fr) + ch - 1
            comp(1) = 1
            comp(2) = ch
            comp(3) = 0
            comp(4) = 2
            ' Walks backward from the last residue; for nf = 10 and fr = 3 it reads positions 10,
            ' 9 and 8.
            For i = nf To nf - fr + 1 Step -1
                aar = Mid(prs, i, 1)
                comp(1) = comp(1) + rc(InStr(aars, aar) - 1)
                comp(2) = comp(2) + rh(InStr(aars, aar) - 1)
                comp(3) = comp(3) + rn(InStr(aars, aar) - 1)
                comp(4) = comp(4) + ro(InStr(aars, aar) - 1)
                comp(5) = comp(5) + rs(InStr(aars, aar) - 1)
            Next i
        End If
        If ft = "y" Then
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
            Next i
        End If
        If ft = "z" Then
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
            Next i
        End If
        If it = "p" Then
            MsgBox("This ion type is not eligible for -2-1-0 composition determination.")
            Exit Sub
        End If

        ' comp(2) is raised by 2, then lowered by 1 before each later dist call, giving patterns
        ' for +2, +1 and +0 and leaving comp as it was.
        comp(2) = comp(2) + 2
        dist()
        ' dist leaves its pattern in cpatt over p to q; each result is copied out because the next
        ' call overwrites them.
        pmin = p
        qmax = q

        p2 = p

        q2 = q

        If p < pmin Then
            pmin = p
            If q > qmax Then
                qmax = q
            End If
        End If

        ReDim cpatt2(0 To q)
        For k = p To q
            cpatt2(k) = cpatt(k)
        Next k

        comp(2) = comp(2) - 1
        dist()
        p1 = p
        q1 = q

        If p < pmin Then
            pmin = p
            If q > qmax Then
                qmax = q
            End If
        End If

        ReDim cpatt1(0 To q)
        For k = p To q
            cpatt1(k) = cpatt(k)
        Next k

        comp(2) = comp(2) - 1
        dist()

        p0 = p
        q0 = q

        ReDim cpatt0(0 To q)
        For k = p To q
            cpatt0(k) = cpatt(k)
        Next k

        ' The mixed range reaches qmax + 2 so the two-position shift of cpatt2 in fp stays inside
        ' cpatt012.
        p = pmin
        q = qmax + 2
        ReDim cpatt012(0 To q)

        c2 = 0
        c1 = 0
        c0 = 1 - c1 - c2

        ' Alternating golden-section search: up to four rounds, each minimizing fp over c1 in [0,
        ' 1 - c2] with c2 fixed, then over c2 in [0, 1 - c1] with c1 fixed, so c1 + c2 stays at or
        ' below 1.
        Dim tol As Double = 0.001
        Dim golden As Double = 1.618
        For j As Integer = 1 To 4

            upper1 = 1 - c2
            a1 = 0
            ' From a bracket of [0, 1] the probes sit near 0.382 and 0.618; each pass keeps 0.618
            ' of the width, so about 15 passes bring it under tol.
            probe1 = a1 + (upper1 - a1) / (golden * golden)
            probe2 = a1 + (upper1 - a1) / golden
            fit1 = fp(probe1, c2)
            fit2 = fp(probe2, c2)
            Do While Math.Abs(upper1 - a1) > tol
                c += 1
                ' If the left probe fits no better, the minimum lies right of probe1, so the lower
                ' bound moves up and the old right probe becomes the left one; otherwise the upper
                ' bound drops to probe2.
                If fit1 >= fit2 Then
                    a1 = probe1
                    probe1 = probe2
                    fit1 = fp(probe2, c2)
                    probe2 = a1 + (upper1 - a1) / golden
                    fit2 = fp(probe2, c2)
                Else
                    upper1 = probe2
                    probe2 = probe1
                    fit2 = fit1
                    probe1 = a1 + (upper1 - a1) / (golden * golden)
                    fit1 = fp(probe1, c2)
                End If
                ' The lower end of the final bracket is taken, which is within tol of the minimum.
                c1 = a1
            Loop

            upper2 = 1 - c1
            a2 = 0
            probe1 = a2 + (upper2 - a2) / (golden * golden)
            probe2 = a2 + (upper2 - a2) / golden
            fit1 = fp(c1, probe1)
            fit2 = fp(c1, probe2)
            Do While Math.Abs(upper2 - a2) > tol
                c += 1
                If fit1 >= fit2 Then
                    a2 = probe1
                    probe1 = probe2
                    fit1 = fp(c1, probe2)
                    probe2 = a2 + (upper2 - a2) / golden
                    fit2 = fp(c1, probe2)
                Else
                    upper2 = probe2
                    probe2 = probe1
                    fit2 = fit1
                    probe1 = a2 + (upper2 - a2) / (golden * golden)
                    fit1 = fp(c1, probe1)
                End If
                c2 = a2
            Loop

            ' fp returns 1 - r2, so this stops once r2 exceeds 0.99; as the last fp call, it also
            ' leaves cpatt, mpatt and int1mmax holding the fit for the final c1 and c2.
            If fp(c1, c2) < 0.01 Then Exit For
        Next j

        ' The normalized fit is scaled to the highest matched spectrum intensity so it overlays
        ' the observed peaks.
        For k = p To q
            intpatt(k) = cpatt(k) * int1mmax
        Next k

        For k = p To q
            ' Masses map to pixels linearly from mmin across maxw over mr; heights rise from the
            ' baseline lty + maxh relative to maxint1z.
            x1 = ltx + Math.Round((mpatt(k) - mmin) * maxw / mr)
            x2 = x1
            y1 = lty + maxh
            y2 = lty + maxh - (intpatt(k) * maxh / maxint1z)
            g.DrawLine(Pens.Red, x1, y1, x2, y2)
        Next k

        x2 = ltx + Math.Round((Val(sl(3)) - mmin) * maxw / mr)
        y2 = lty + maxh - (int1mmax * maxh / maxint1z)

        drs = Trim(sl(3))
        ' Keeps two decimals: in "612.3456" the point is at 4, so Mid to 6 gives "612.34".
        pp = InStr(drs, ".")
        If pp > 0 Then drs = Mid(drs, 1, pp + 2)
        g.DrawString(drs, df, Brushes.Red, x2, y2 - 24)
        drs = Trim(sl(0) & sl(1) & " " & sl(2))
        g.DrawString(drs, df, Brushes.Red, x2, y2 - 36)

        pb.Image = bm

        ' The previous stream is replaced so ms holds the PNG of the image just drawn.
        ms.Dispose()
        ms = New System.IO.MemoryStream
        bm.Save(ms, ImageFormat.Png)

        ListBox7.Items.Clear()
        ListBox8.Items.Clear()

    End Sub

    ''' <summary>
    ''' Cost for the search: mixes the patterns with weights xc1, xc2 and 1 - xc1 - xc2, returns 1 -
    ''' r2 so lower is better, and overwrites cpatt, mpatt, int1mmax, c0, TextBox2 and the ListBox1
    ''' selection on each call.
    ''' </summary>
    Function fp(ByVal xc1 As Double, ByVal xc2 As Double) As Double

        Dim sumInt As Double
        Dim sumRes As Double

        Dim avInt As Double
        Dim sumTot As Double

        Dim nMatch As Integer

        c0 = 1 - xc1 - xc2
        ReDim cpatt012(0 To q)

        ' ReDim has zeroed cpatt012, so these sums start fresh; the +2 pattern shifts two index
        ' positions and the +1 pattern one.
        For k = p2 To q2
            cpatt012(k + 2) += (xc2 * cpatt2(k))
        Next k

        For k = p1 To q1
            cpatt012(k + 1) += (xc1 * cpatt1(k))
        Next k

        For k = p0 To q0
            cpatt012(k) += (c0 * cpatt0(k))
        Next k

        ' Normalizes the mix to a largest peak of 1, the scale intcutoff and the residuals assume.
        max = 0
        For k = p To q
            If cpatt012(k) > max Then max = cpatt012(k)
        Next k

        For k = p To q
            cpatt012(k) /= max
        Next k

        cpatt = Nothing
        ReDim cpatt(0 To q)
        For k = p To q
            cpatt(k) = cpatt012(k)
        Next k


        ReDim mpatt(0 To q)
        ReDim intpatt(0 To q)
        ReDim mmpatt(0 To q)
        For k = p To q
            ' With mimass 1000, ch 2 and k 3 this gives 1002.0126 / 2 = 501.0063.
            mpatt(k) = ((mimass + (k - 1) * 1.0063)) / (ch)
        Next k

        ' istart is one point before the first spectrum mass at or above mimass / ch, istop one
        ' past the first mass beyond the last pattern peak; without a hit each stays at nm1.
        istart = nm1
        For i = 1 To nm1
            If m1(i) >= mimass / ch Then
                istart = i - 1 ' start at the previous point
                Exit For
            End If
        Next i
        istop = nm1
        For i = istart To nm1 - 1
            If mpatt(q) < m1(i) Then
                istop = i + 1
                Exit For
            End If
        Next i

        int1mmax = 0
        For k = p To q
            For i = istart To istop
                ' A match is any spectrum point within mt of a pattern peak whose height exceeds
                ' intcutoff; ListBox1 is zero-based, hence i - 1.
                If Math.Abs(mpatt(k) - m1(i)) < mt Then
                    If cpatt(k) > intcutoff Then
                        If int1(i) > int1mmax Then int1mmax = int1(i)
                        sumInt += int1(i)
                        nMatch += 1
                        ListBox1.SetSelected(i - 1, True)
                    End If
                End If
            Next i
        Next k
        ' avInt is the mean matched intensity, scaled to the largest matched intensity.
        avInt = sumInt / nMatch / int1mmax


        ' Residuals compare spectrum intensities scaled to int1mmax with pattern heights, totals
        ' compare them with their mean, for r2 = 1 - sumRes / sumTot.
        For k = p To q
            For i = istart To istop
                If Math.Abs(mpatt(k) - m1(i)) < mt Then
                    If cpatt(k) > intcutoff Then
                        sumRes += (((int1(i) / int1mmax) - cpatt(k)) ^ 2)
                        sumTot += (((int1(i) / int1mmax) - avInt) ^ 2)
                    End If
                End If
            Next i
        Next k

        Dim r2 As Double
        r2 = 1 - (sumRes / sumTot)
        TextBox2.Text = Format(r2, "0.0000")
        fp = 1 - r2

    End Function

End Class
