' Overlays a chosen fragment ion's theoretical isotope pattern on the loaded spectrum and scores
' how well it fits. The selected list entry supplies the ion type, cleavage site, charge and mass.
' The ion type sets start values for three shared fields and builds an elemental formula from the
' residue counts in prs. After dist() runs, its results mimass, p, q and cpatt place the pattern
' peaks, which are matched to observed peaks in m1 and int1 within tolerance mt. Matches are
' highlighted in ListBox1, an R² goes to TextBox2, and red sticks and labels are drawn on bm.
Imports System.IO

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Public Sub Locate_Fragment()

        ' mt is an absolute m/z tolerance. ComboBox10 holds a percentage, so 5 becomes a 0.05
        ' cutoff that is compared against cpatt values.
        mt = Val(ComboBox6.Text)
        intcutoff = Val(ComboBox10.Text) / 100

        line = ""
        ' Entries are read as space-separated fields: ion type, cleavage site, charge and mass,
        ' e.g. "y 12 2 700.35".
        line = ListBox4.SelectedItem
        If line = "" Then MsgBox("Select fragment ion to locate.") : Exit Sub

        ' Either checkbox overrides the entry's own type and hands the whole job to the matching
        ' routine before the entry is parsed.
        If CheckBox2.Checked Then Locate_Fragment_210() : Exit Sub

        If CheckBox3.Checked Then Locate_Fragment_012() : Exit Sub

        sl = Split(line, " ")
        it = sl(0) 'ion type
        fr = Val(sl(1)) 'cleavage site
        ch = Val(sl(2)) 'charge

        'locate c and z for sequence or manual mode (underline)
        If it = "a" Or it = "b" Or it = "c" Then TextBox1.Select(0, fr)
        ' Prefix ions underline the first fr residues. Suffix ions underline the last fr, starting
        ' at offset nf - fr.
        If it = "x" Or it = "y" Or it = "z" Then TextBox1.Select(nf - fr, fr)

        'locate ECD fragments
        If Mid(sl(0), 2, 5) = "+012" Then Locate_Fragment_012() : Exit Sub

        'locate ETD fragments
        If Mid(sl(0), 2, 5) = "-210" Then Locate_Fragment_210() : Exit Sub

        ' Old highlights are cleared so only this ion's matches stay selected. ReDim zeroes every
        ' element count before a branch adds to it.
        ListBox1.SelectedItems.Clear()
        ReDim comp(natom)

        NumericUpDown3.Value = 0

        ' At most one branch below runs, keyed by the exact type text. Each one sets
        ' NumericUpDown1, NumericUpDown2 and tepmax to the same value, seeds comp with the ion's
        ' end-group offsets (indexes 1 to 5 are C, H, N, O, S), then adds each residue's counts.
        ' An unrecognised type leaves comp all zero.
        If it = "a" Then 'ECD
            ' Example: with tepc1(fr) = 10 and ch = 2 this gives 10 + 2 - 1 - 3 = 8, while a+1 and
            ' a+2 subtract 2 and 1 instead. Setting a NumericUpDown Value outside its
            ' Minimum..Maximum throws.
            NumericUpDown1.Value = tepc1(fr) + ch - 1 - 3
            NumericUpDown2.Value = tepc1(fr) + ch - 1 - 3
            tepmax = tepc1(fr) + ch - 1 - 3
            comp(1) = -1 : comp(2) = ch : comp(4) = -1
            For i = 1 To fr
                aar = Mid(prs, i, 1)
                ' The residue tables are indexed by the letter's position in aars minus one, so
                ' every letter of prs must occur in aars. Otherwise InStr returns 0 and the index
                ' becomes -1.
                comp(1) += rc(InStr(aars, aar) - 1) 'c
                comp(2) += rh(InStr(aars, aar) - 1) 'h
                comp(3) += rn(InStr(aars, aar) - 1) 'n
                comp(4) += ro(InStr(aars, aar) - 1) 'o
                comp(5) += rs(InStr(aars, aar) - 1) 's
            Next
        End If

        If it = "a+1" Then 'ECD
            NumericUpDown1.Value = tepc1(fr) + ch - 1 - 2
            NumericUpDown2.Value = tepc1(fr) + ch - 1 - 2
            tepmax = tepc1(fr) + ch - 1 - 2
            comp(1) = -1 : comp(2) = ch + 1 : comp(4) = -1
            For i = 1 To fr
                aar = Mid(prs, i, 1)
                comp(1) += rc(InStr(aars, aar) - 1) 'c
                comp(2) += rh(InStr(aars, aar) - 1) 'h
                comp(3) += rn(InStr(aars, aar) - 1) 'n
                comp(4) += ro(InStr(aars, aar) - 1) 'o
                comp(5) += rs(InStr(aars, aar) - 1) 's
            Next
        End If

        If it = "a+2" Then 'ECD
            NumericUpDown1.Value = tepc1(fr) + ch - 1 - 1
            NumericUpDown2.Value = tepc1(fr) + ch - 1 - 1
            tepmax = tepc1(fr) + ch - 1 - 1
            comp(1) = -1 : comp(2) = ch + 2 : comp(4) = -1
            For i = 1 To fr
                aar = Mid(prs, i, 1)
                comp(1) += rc(InStr(aars, aar) - 1) 'c
                comp(2) += rh(InStr(aars, aar) - 1) 'h
                comp(3) += rn(InStr(aars, aar) - 1) 'n
                comp(4) += ro(InStr(aars, aar) - 1) 'o
                comp(5) += rs(InStr(aars, aar) - 1) 's
            Next
        End If

        If it = "b" Then 'CID
            NumericUpDown1.Value = tepc1(fr) + ch - 1 - 3
            NumericUpDown2.Value = tepc1(fr) + ch - 1 - 3
            tepmax = tepc1(fr) + ch - 1 - 3
            comp(2) = ch
            For i = 1 To fr
                aar = Mid(prs, i, 1)
                comp(1) += rc(InStr(aars, aar) - 1) 'c
                comp(2) += rh(InStr(aars, aar) - 1) 'h
                comp(3) += rn(InStr(aars, aar) - 1) 'n
                comp(4) += ro(InStr(aars, aar) - 1) 'o
                comp(5) += rs(InStr(aars, aar) - 1) 's
            Next
        End If

        If it = "c" Then 'ETD
            NumericUpDown1.Value = tepc1(fr) + ch - 1
            NumericUpDown2.Value = tepc1(fr) + ch - 1
            tepmax = tepc1(fr) + ch - 1
            comp(2) = 3 + ch : comp(3) = 1
            For i = 1 To fr
                aar = Mid(prs, i, 1)
                comp(1) += rc(InStr(aars, aar) - 1) 'c
                comp(2) += rh(InStr(aars, aar) - 1) 'h
                comp(3) += rn(InStr(aars, aar) - 1) 'n
                comp(4) += ro(InStr(aars, aar) - 1) 'o
                comp(5) += rs(InStr(aars, aar) - 1) 's
            Next
        End If

        If it = "x" Then 'ETD
            NumericUpDown1.Value = tepz1(fr) + ch - 1
            NumericUpDown2.Value = tepz1(fr) + ch - 1
            tepmax = tepz1(fr) + ch - 1
            comp(1) = 1 : comp(2) = ch : comp(3) = 0 : comp(4) = 2
            ' Suffix ions walk back from the last residue nf and cover residues nf - fr + 1 to nf.
            ' For example, nf = 20 and fr = 3 reads residues 20, 19 and 18.
            For i = nf To (nf - fr + 1) Step -1
                aar = Mid(prs, i, 1)
                comp(1) += rc(InStr(aars, aar) - 1) 'c
                comp(2) += rh(InStr(aars, aar) - 1) 'h
                comp(3) += rn(InStr(aars, aar) - 1) 'n
                comp(4) += ro(InStr(aars, aar) - 1) 'o
                comp(5) += rs(InStr(aars, aar) - 1) 's
            Next
        End If

        If it = "y" Then
            ' y-1 and y-2 use the same seed as y but add 1 and 0 instead of 2, and they start with
            ' one and two fewer hydrogens.
            NumericUpDown1.Value = tepz1(fr) + ch - 1 + 2
            NumericUpDown2.Value = tepz1(fr) + ch - 1 + 2
            tepmax = tepz1(fr) + ch - 1 + 2
            comp(2) = 2 + ch : comp(3) = 0 : comp(4) = 1
            For i = nf To (nf - fr + 1) Step -1
                aar = Mid(prs, i, 1)
                comp(1) += rc(InStr(aars, aar) - 1) 'c
                comp(2) += rh(InStr(aars, aar) - 1) 'h
                comp(3) += rn(InStr(aars, aar) - 1) 'n
                comp(4) += ro(InStr(aars, aar) - 1) 'o
                comp(5) += rs(InStr(aars, aar) - 1) 's
            Next
        End If

        If it = "y-1" Then
            NumericUpDown1.Value = tepz1(fr) + ch - 1 + 1
            NumericUpDown2.Value = tepz1(fr) + ch - 1 + 1
            tepmax = tepz1(fr) + ch - 1 + 1
            comp(2) = 1 + ch : comp(3) = 0 : comp(4) = 1
            For i = nf To (nf - fr + 1) Step -1
                aar = Mid(prs, i, 1)
                comp(1) += rc(InStr(aars, aar) - 1) 'c
                comp(2) += rh(InStr(aars, aar) - 1) 'h
                comp(3) += rn(InStr(aars, aar) - 1) 'n
                comp(4) += ro(InStr(aars, aar) - 1) 'o
                comp(5) += rs(InStr(aars, aar) - 1) 's
            Next
        End If

        If it = "y-2" Then
            NumericUpDown1.Value = tepz1(fr) + ch - 1 + 0
            NumericUpDown2.Value = tepz1(fr) + ch - 1 + 0
            tepmax = tepz1(fr) + ch - 1 + 0
            comp(2) = 0 + ch : comp(3) = 0 : comp(4) = 1
            For i = nf To (nf - fr + 1) Step -1
                aar = Mid(prs, i, 1)
                comp(1) += rc(InStr(aars, aar) - 1) 'c
                comp(2) += rh(InStr(aars, aar) - 1) 'h
                comp(3) += rn(InStr(aars, aar) - 1) 'n
                comp(4) += ro(InStr(aars, aar) - 1) 'o
                comp(5) += rs(InStr(aars, aar) - 1) 's
            Next
        End If

        If it = "z" Then
            NumericUpDown1.Value = tepz1(fr) + ch - 1
            NumericUpDown2.Value = tepz1(fr) + ch - 1
            tepmax = tepz1(fr) + ch - 1
            comp(2) = ch : comp(3) = -1 : comp(4) = 1
            For i = nf To (nf - fr + 1) Step -1
                aar = Mid(prs, i, 1)
                comp(1) += rc(InStr(aars, aar) - 1) 'c
                comp(2) += rh(InStr(aars, aar) - 1) 'h
                comp(3) += rn(InStr(aars, aar) - 1) 'n
                comp(4) += ro(InStr(aars, aar) - 1) 'o
                comp(5) += rs(InStr(aars, aar) - 1) 's
            Next
        End If

        ' The precursor branch ignores fr, sums all nf residues and starts from teppr1.
        If it = "p" Then
            NumericUpDown1.Value = teppr1 + ch - 1
            NumericUpDown2.Value = teppr1 + ch - 1
            tepmax = teppr1 + ch - 1
            comp(2) = 2 + ch : comp(4) = 1
            For i = 1 To nf
                aar = Mid(prs, i, 1)
                comp(1) += rc(InStr(aars, aar) - 1) 'c
                comp(2) += rh(InStr(aars, aar) - 1) 'h
                comp(3) += rn(InStr(aars, aar) - 1) 'n
                comp(4) += ro(InStr(aars, aar) - 1) 'o
                comp(5) += rs(InStr(aars, aar) - 1) 's
            Next
        End If

        ' The code below reads mimass, p, q and cpatt after this call, so the call must come after
        ' comp is filled.
        dist()

        ReDim mpatt(q), intpatt(q), mmpatt(q)
        For k = p To q
            ' Pattern peak k sits (k - 1) * 1.0063 above mimass, divided by the charge. With
            ' mimass = 1000 and ch = 2, k = 1 gives 500 and k = 2 gives 500.50315.
            mpatt(k) = (mimass + (k - 1) * 1.0063) / ch
        Next

        ' The window search assumes m1 is ascending. If nothing qualifies, istart and istop are the
        ' list's last peak.
        istart = nm1
        For i = 1 To nm1
            ' Stepping back one index keeps the peak just below the monoisotopic m/z inside the
            ' window. If the first peak already qualifies, istart becomes 0 and m1(0) is included.
            If m1(i) >= mimass / ch Then istart = i - 1 : Exit For
        Next
        istop = nm1
        For i = istart To nm1 - 1
            ' istop is one past the first peak above the highest pattern m/z, which leaves a
            ' one-peak margin on each side.
            If mpatt(q) < m1(i) Then istop = i + 1 : Exit For
        Next

        Dim sumInt As Double
        Dim nMatch As Integer
        int1mmax = 0

        For k = p To q
            For i = istart To istop
                ' A pattern peak counts only if an observed peak lies within mt and its
                ' theoretical relative intensity passes the cutoff. One observed peak can match
                ' several k, and it is then counted and summed each time.
                If Math.Abs(mpatt(k) - m1(i)) < mt Then
                    If cpatt(k) > intcutoff Then
                        If int1(i) > int1mmax Then int1mmax = int1(i)
                        sumInt += int1(i)
                        nMatch += 1
                        ' ListBox1 is zero-based while m1 starts at 1, hence i - 1.
                        ListBox1.SetSelected(i - 1, True)
                    End If
                End If
            Next
        Next

        Dim avInt, sumTot, r2, sumRes As Double
        ' Mean matched intensity relative to the tallest match, e.g. 80, 100 and 40 give 220/3/100
        ' = 0.733. With no match this is 0/0 = NaN, and r2 becomes NaN too.
        avInt = sumInt / nMatch / int1mmax

        For k = p To q
            For i = istart To istop
                If Math.Abs(mpatt(k) - m1(i)) < mt Then
                    If cpatt(k) > intcutoff Then
                        ' Observed intensities are scaled to the tallest match so they compare
                        ' directly with cpatt. The same filters as the first pass keep both sums
                        ' over the same pairs.
                        sumRes += (int1(i) / int1mmax - cpatt(k)) ^ 2
                        sumTot += (int1(i) / int1mmax - avInt) ^ 2
                    End If
                End If
            Next
        Next
        ' With a single match sumTot is 0, so r2 comes out as -Infinity, or as NaN when sumRes is
        ' also 0.
        r2 = 1 - sumRes / sumTot
        TextBox2.Text = Format(r2, "0.0000")

        For k = p To q
            ' Scaling the theoretical pattern by the tallest matched intensity lines its sticks up
            ' with the observed peaks in the plot.
            intpatt(k) = cpatt(k) * int1mmax
        Next

        'plot theoretical pattern
        For k = p To q
            ' Maps m/z to pixels across maxw over range mr from mmin. With ltx = 50, mmin = 400,
            ' mr = 200 and maxw = 800, an m/z of 500.5 lands at 50 + 402 = 452.
            x1 = ltx + Math.Round((mpatt(k) - mmin) * maxw / mr)
            x2 = x1 : y1 = lty + maxh
            ' Sticks rise from the baseline lty + maxh in proportion to intensity over maxint1z.
            y2 = lty + maxh - intpatt(k) * maxh / maxint1z
            g.DrawLine(Pens.Red, x1, y1, x2, y2)
        Next

        'plot theoretical mass
        x2 = ltx + Math.Round((Val(sl(3)) - mmin) * maxw / mr) : y2 = lty + maxh - int1mmax * maxh / maxint1z
        drs = Trim(sl(3))
        ' The mass text is cut to two decimals, not rounded, so "700.3567" becomes "700.35".
        pp = InStr(drs, ".") : If pp > 0 Then drs = Mid(drs, 1, pp + 2)
        g.DrawString(drs, df, Brushes.Red, x2, y2 - 24)

        ' The ion label joins type and site, then adds the charge after a space, e.g. "y12 2", and
        ' is drawn 12 pixels above the mass text.
        drs = Trim(sl(0) & sl(1) & " " & sl(2))
        g.DrawString(drs, df, Brushes.Red, x2, y2 - 36)

        ' The drawing is shown, then bm is re-encoded as PNG into a fresh MemoryStream that
        ' replaces the disposed one.
        pb.Image = bm : ms.Dispose() : ms = New IO.MemoryStream()
        bm.Save(ms, System.Drawing.Imaging.ImageFormat.Png)

        ListBox7.Items.Clear() : ListBox8.Items.Clear()

    End Sub

End Class
