' Scores one listed fragment, or every listed fragment in turn, against the spectrum held in
' m1/int1 and draws the ones that pass onto the shared bitmap. A five-slot composition is built
' from the fragment type and the residues in prs, and dist() is then run on it. The resulting
' pattern is placed at m/z positions and matched to data points within the tolerance mt. The fit
' is scored as an r² value and written back into ListBox4. Locate_All_Fragments must set i1 and
' r2cutoff before each Locate_Fragment_Auto call, because that method reads both.
Imports System.Math
Imports System.IO
Imports System.Drawing.Drawing2D
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Sub Locate_Fragment_Auto()
        Dim maxInt, sumInt, avInt As Double
        Dim nMatch As Integer
        ' mt is the m/z matching tolerance; intcutoff turns the percentage in ComboBox10 into a
        ' fraction so it can be compared with cpatt values.
        mt = Val(ComboBox6.Text)
        intcutoff = Val(ComboBox10.Text) / 100
        line = ""
        line = ListBox4.SelectedItem
        If line = "" Then
            MsgBox("Select fragment ion to locate.")
            Exit Sub
        End If
        ' Items are space-separated as type, count, charge and an m/z value; sl(3) is read further
        ' down, so an item needs at least four fields.
        sl = Split(line, " ")
        it = sl(0)
        fr = Val(sl(1))
        ch = Val(sl(2))
        ' ReDim clears every slot to zero, so each type block only needs to set its nonzero
        ' starting offsets before adding per-residue counts.
        ReDim comp(natom)
        ' a, b and c types sum the first fr characters of prs. For "b 3 2", comp(2) starts at 2
        ' and the first three residues are added.
        If it = "a" Then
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
        If it = "a+1" Then
            comp(1) = -1
            comp(2) = ch + 1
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
        If it = "a+2" Then
            comp(1) = -1
            comp(2) = ch + 2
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
        If it = "b" Then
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
        If it = "c" Then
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
        ' x, y, y-1, y-2 and z types walk prs backwards from position nf, summing its last fr
        ' characters; fr = 0 adds nothing.
        If it = "x" Then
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
            Next i
        End If
        If it = "y" Then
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
        If it = "y-1" Then
            comp(2) = 1 + ch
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
        If it = "y-2" Then
            comp(2) = 0 + ch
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
        If it = "z" Then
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
        ' The p type sums every residue from 1 to nf and ignores fr.
        If it = "p" Then
            comp(2) = 2 + ch
            comp(4) = 1
            For i = 1 To nf
                aar = Mid(prs, i, 1)
                comp(1) = comp(1) + rc(InStr(aars, aar) - 1)
                comp(2) = comp(2) + rh(InStr(aars, aar) - 1)
                comp(3) = comp(3) + rn(InStr(aars, aar) - 1)
                comp(4) = comp(4) + ro(InStr(aars, aar) - 1)
                comp(5) = comp(5) + rs(InStr(aars, aar) - 1)
            Next i
        End If

        ' The following lines read mimass, p, q and cpatt, which this method never sets itself.
        dist()

        ReDim mpatt(q), intpatt(q), mmpatt(q)
        For k = p To q
            ' With mimass 1000 and ch 2, k = 1 gives 500 and k = 2 gives 500.50315.
            mpatt(k) = (mimass + (k - 1) * 1.0063) / ch
        Next
        ' Assumes m1 is ascending. istart is one point before the first point at or above the
        ' monoisotopic m/z, so it can be 0. If no point qualifies, istart is the list's last point;
        ' istop ends at the list's last point at most.
        istart = nm1
        For i = 1 To nm1
            If m1(i) >= mimass / ch Then
                istart = i - 1
                Exit For
            End If
        Next
        istop = nm1
        ' istop is the first point past the last pattern position mpatt(q), or nm1 if the data
        ' never goes that far.
        For i = istart To nm1
            If mpatt(q) < m1(i) Then
                istop = i
                Exit For
            End If
        Next
        ' Only pattern positions above intcutoff count. A data point lying within mt of two
        ' positions is counted once for each.
        For k = p To q
            For i = istart To istop
                If Abs(mpatt(k) - m1(i)) < mt Then
                    If cpatt(k) > intcutoff Then
                        If int1(i) > maxInt Then maxInt = int1(i)
                        sumInt += int1(i)
                        nMatch += 1
                    End If
                End If
            Next i
        Next k
        ' With no matched point nMatch is 0, so avInt and r2 become NaN and the fragment is neither
        ' scored above the cutoff nor drawn.
        avInt = sumInt / nMatch / maxInt
        ' sumRes measures the error of the normalised data against cpatt; sumTot measures its
        ' spread about avInt. These are the two parts of r².
        Dim sumRes, sumTot As Double
        For k = p To q
            For i = istart To istop
                If Abs(mpatt(k) - m1(i)) < mt Then
                    If cpatt(k) > intcutoff Then
                        sumRes += (int1(i) / maxInt - cpatt(k)) ^ 2
                        sumTot += (int1(i) / maxInt - avInt) ^ 2
                    End If
                End If
            Next i
        Next k
        Dim r2 As Double
        ' For example, sumRes 0.02 and sumTot 0.1 give r2 = 0.8.
        r2 = 1 - sumRes / sumTot
        TextBox2.Text = Format(r2, "0.0000")
        ' i1 comes from the caller's loop, so a direct call overwrites whichever row i1 last
        ' pointed to.
        If r2 > r2cutoff Then
            ' Only the first four fields are rebuilt, so a rerun replaces an earlier score instead
            ' of appending a second one.
            line = sl(0) & " " & sl(1) & " " & sl(2) & " " & sl(3)
            ListBox4.Items.Item(i1 - 1) = line & " " & Format(r2, "0.0000")
            For k = p To q
                ' Sticks are scaled by maxInt, so a cpatt of 1 reaches the height of the
                ' strongest matched point.
                intpatt(k) = cpatt(k) * maxInt
            Next
            For k = p To q
                ' The x axis maps mmin to ltx across width maxw over range mr. With mmin 400, mr
                ' 200 and maxw 800, m/z 500 lands at ltx + 400.
                x1 = ltx + Math.Round((mpatt(k) - mmin) * maxw / mr)
                x2 = x1
                y1 = lty + maxh
                y2 = lty + maxh - intpatt(k) * maxh / maxint1z
                g.DrawLine(Pens.Red, x1, y1, x2, y2)
            Next
            ' The label is anchored at the item's own m/z and at the height of the strongest
            ' matched point.
            x2 = ltx + Math.Round((Val(sl(3)) - mmin) * maxw / mr)
            y2 = lty + maxh - maxInt * maxh / maxint1z
            drs = Trim(sl(3))
            pp = InStr(drs, ".")
            ' Keeps two decimals: "523.4567" has its dot at position 4, so six characters are
            ' kept, giving "523.45".
            If pp > 0 Then drs = Mid(drs, 1, pp + 2)
            g.DrawString(drs, df, Brushes.Red, x2, y2 - 24)
            drs = Trim(sl(0) & sl(1) & " " & sl(2))
            g.DrawString(drs, df, Brushes.Red, x2, y2 - 36)
        End If
        ' ms is replaced with a fresh PNG of the bitmap after each fragment, so it always holds
        ' the latest drawing.
        pb.Image = bm
        ms.Dispose()
        ms = New MemoryStream
        bm.Save(ms, Imaging.ImageFormat.Png)
        ListBox7.Items.Clear()
        ListBox8.Items.Clear()
    End Sub

    Sub Locate_All_Fragments()
        TextBox1.Select(0, 0)
        mt = Val(ComboBox6.Text)
        r2cutoff = Val(ComboBox11.Text)
        intcutoff = Val(ComboBox10.Text) / 100
        line = ""
        npf = ListBox4.Items.Count
        ' i1 is shared with Locate_Fragment_Auto, which uses it to find the row it rewrites.
        For i1 = 1 To npf
            ListBox4.SetSelected(i1 - 1, True)
            line = ListBox4.SelectedItem
            If line = "" Then
                MsgBox("Select fragment ions to locate.")
                Exit Sub
            End If
            sl = Split(line, " ")
            ' sl(3) is converted from string to a number for the comparison; only values strictly
            ' between mmin and mmax are scored.
            If sl(3) > mmin And sl(3) < mmax Then
                Locate_Fragment_Auto()
            End If
        Next i1
    End Sub

    Private Sub Save_Fragments_noHDX()
        ' The output name drops the last four characters of filename1, so "run.raw" becomes
        ' "run_noHDXfragments.txt".
        FileOpen(1, Mid(filename1, 1, Len(filename1) - 4) & "_noHDXfragments.txt", OpenMode.Output)
        For i = 1 To ListBox4.Items.Count
            line = ListBox4.Items.Item(i - 1)
            ' Spaces become tabs so each field, including any r² score, lands in its own column.
            line = line.Replace(" ", vbTab)
            PrintLine(1, line)
        Next
        FileClose(1)
        MsgBox("noHDX fragments are written to file: " & Mid(filename1, 1, Len(filename1) - 4) & "_noHDXfragments.txt")
    End Sub


End Class
