' Turns a one-letter residue string into lists of predicted fragment m/z values and builds a
' normalized peak pattern by repeated convolution, with both routines working through fields the
' class shares. Predict_Fragments reads the sequence and its limits from the form's controls. It
' looks up each letter by its zero-based position in aars and indexes aaravm and aarscp with that
' position. It keeps running sums from either end of the chain and adds a line to ListBox4 for
' each fragment and charge that passes the filters. dist needs natom, comp, mim, npeak and abund
' filled beforehand and leaves its result in cpatt between indices p and q.
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Val gives 0 for text that does not start with a number, so an empty limit box becomes a
    ''' bound of 0; every letter of TextBox1 must occur in aars, otherwise InStr returns 0 and the
    ''' lookup at index -1 fails.
    ''' </summary>
    Public Sub Predict_Fragments()
        prs = TextBox1.Text
        nf = TextBox1.TextLength
        it = ComboBox1.Text
        minch = Val(ComboBox2.Text)
        maxch = Val(ComboBox3.Text)
        minfrm = Val(ComboBox4.Text)
        maxfrm = Val(ComboBox5.Text)
        minfrl = Val(ComboBox12.Text)
        maxfrl = Val(ComboBox13.Text)
        ListBox4.Items.Clear()
        ' ReDim makes arrays 0..nf, and only indices 1..nf are filled below.
        h2Oav = 18.038 : h3av = 3.0001 : h = 1.00728 : ReDim tepc1(nf) : ReDim tepz1(nf)
        tepc = 4
        ' Running count from the first residue: it starts at 4 and each residue adds 1 plus its
        ' aarscp entry, one less for P, so tepc1(i) holds the value for the first i residues.
        For i = 1 To nf
            aar = Mid$(prs, i, 1)
            tepc = tepc + 1 + aarscp(InStr(aars, aar) - 1)
            If aar = "P" Then tepc = tepc - 1
            tepc1(i) = tepc
        Next i : teppr1 = tepc1(nf) - 1
        tepz = 1
        ' Same count taken from the last residue, starting at 1, so tepz1(k) covers the last k
        ' residues; for nf = 5 the pass at i = 5 fills tepz1(1).
        For i = nf To 1 Step -1
            aar = Mid$(prs, i, 1)
            tepz = tepz + 1 + aarscp(InStr(aars, aar) - 1)
            If aar = "P" Then tepz = tepz - 1
            tepz1(nf - i + 1) = tepz
        Next i
        ' Loops over all individual fragment types and charge states
        For ch = minch To maxch
            ' a fragments
            If it = "a" Or it = "a,x" Or it = "a,b,c" Or it = "a,b,c,x,y,z" Then
                ' Each prefix sum is turned into m/z as (sum + h*(ch-1))/ch; for ch = 1 that is
                ' the sum itself, and for ch = 2 it is (sum + 1.00728)/2.
                a = h - 28.0105 : tc = -1 : th = 1 + ch : tn = 0 : tox = -1 : ts = 0
                For i = 1 To nf
                    aar = Mid$(prs, i, 1)
                    a = a + aaravm(InStr(aars, aar) - 1)
                    afrm = (a + h * (ch - 1)) / ch
                    ' Mass limits are exclusive, while the length limits below are inclusive, so a
                    ' value equal to minfrm is dropped but length minfrl is kept.
                    If afrm > minfrm And afrm < maxfrm Then
                        If i >= minfrl And i <= maxfrl Then
                            ' Str puts a leading space before positive numbers, giving lines such
                            ' as "a 3 2+ 512.3456", with the m/z shown to four decimals.
                            line = "a" & Str(i) & Str(ch) & "+ " & Format(afrm, "####.0000")
                            ListBox4.Items.Add(line)
                        End If
                    End If
                Next i
            End If
            ' a+1 ions
            If it = "a+1" Then
                ' Starts one h above the plain a series and runs only when the selection is
                ' exactly "a+1"; the grouped selections do not include it.
                a1 = h - 28.0105 + h : tc = -1 : th = 2 + ch : tn = 0 : tox = -1 : ts = 0
                For i = 1 To nf
                    aar = Mid$(prs, i, 1)
                    a1 = a1 + aaravm(InStr(aars, aar) - 1)
                    a1frm = (a1 + h * (ch - 1)) / ch
                    If a1frm > minfrm And a1frm < maxfrm Then
                        If i >= minfrl And i <= maxfrl Then
                            line = "a+1" & Str(i) & Str(ch) & "+ " & Format(a1frm, "####.0000")
                            ListBox4.Items.Add(line)
                        End If
                    End If
                Next i
            End If
            ' a+2 ions
            If it = "a+2" Then
                ' Two h above the plain a series, again only for the exact "a+2" selection.
                a2 = h - 28.0105 + h + h : tc = -1 : th = 3 + ch : tn = 0 : tox = -1 : ts = 0
                For i = 1 To nf
                    aar = Mid$(prs, i, 1)
                    a2 = a2 + aaravm(InStr(aars, aar) - 1)
                    a2frm = (a2 + h * (ch - 1)) / ch
                    If a2frm > minfrm And a2frm < maxfrm Then
                        If i >= minfrl And i <= maxfrl Then
                            line = "a+2" & Str(i) & Str(ch) & "+ " & Format(a2frm, "####.0000")
                            ListBox4.Items.Add(line)
                        End If
                    End If
                Next i
            End If
            ' b fragments
            If it = "b" Or it = "b,y" Or it = "a,b,c" Or it = "a,b,c,x,y,z" Then
                ' The b series begins at h alone and grows by each residue's aaravm value.
                b = h : tc = 0 : th = 1 + ch : tn = 0 : tox = 0 : ts = 0
                For i = 1 To nf
                    aar = Mid$(prs, i, 1)
                    b = b + aaravm(InStr(aars, aar) - 1)
                    bfrm = (b + h * (ch - 1)) / ch
                    If bfrm > minfrm And bfrm < maxfrm Then
                        If i >= minfrl And i <= maxfrl Then
                            line = "b" & Str(i) & Str(ch) & "+ " & Format(bfrm, "####.0000")
                            ListBox4.Items.Add(line)
                        End If
                    End If
                Next i
            End If
            ' c fragments
            If it = "c" Or it = "c,z" Or it = "a,b,c" Or it = "a,b,c,x,y,z" Then
                ' The c series begins at h2Oav, 18.038, and grows residue by residue like a and b.
                c = h2Oav : tc = 0 : th = 3 + ch : tn = 1 : tox = 0 : ts = 0
                For i = 1 To nf
                    aar = Mid$(prs, i, 1)
                    c = c + aaravm(InStr(aars, aar) - 1)
                    cfrm = (c + h * (ch - 1)) / ch
                    ' The N-Ca bond of a proline does not break, so a c ion whose next residue
                    ' is P is not listed; the running sum goes on.
                    If Mid$(prs, i + 1, 1) <> "P" Then
                        If cfrm > minfrm And cfrm < maxfrm Then
                            If i >= minfrl And i <= maxfrl Then
                                line = "c" & Str(i) & Str(ch) & "+ " & Format(cfrm, "####.0000")
                                ListBox4.Items.Add(line)
                            End If
                        End If
                    End If
                Next i
            End If
            ' x fragments
            If it = "x" Or it = "a,x" Or it = "x,y,z" Or it = "a,b,c,x,y,z" Then
                ' Suffix series run from the last residue backwards, and nf-i+1 is the fragment
                ' length; for nf = 10, i = 8 gives x3.
                x = 45.01792 : tc = 1 : th = 1 + ch : tn = 0 : tox = 2 : ts = 0
                For i = nf To 1 Step -1
                    aar = Mid$(prs, i, 1)
                    x = x + aaravm(InStr(aars, aar) - 1)
                    xfrm = (x + h * (ch - 1)) / ch
                    If xfrm > minfrm And xfrm < maxfrm Then
                        If nf - i + 1 >= minfrl And nf - i + 1 <= maxfrl Then
                            line = "x" & Str(nf - i + 1) & Str(ch) & "+ " & Format(xfrm, "####.0000")
                            ListBox4.Items.Add(line)
                        End If
                    End If
                Next i
            End If
            ' y fragments
            If it = "y" Or it = "b,y" Or it = "x,y,z" Or it = "a,b,c,x,y,z" Then
                ' The y series starts from 19.0233 and follows the same backward sum as x.
                y = 19.0233 : tc = 0 : th = 3 + ch : tn = 0 : tox = 1 : ts = 0
                For i = nf To 1 Step -1
                    aar = Mid$(prs, i, 1)
                    y = y + aaravm(InStr(aars, aar) - 1)
                    yfrm = (y + h * (ch - 1)) / ch
                    If yfrm > minfrm And yfrm < maxfrm Then
                        If nf - i + 1 >= minfrl And nf - i + 1 <= maxfrl Then
                            line = "y" & Str(nf - i + 1) & Str(ch) & "+ " & Format(yfrm, "####.0000")
                            ListBox4.Items.Add(line)
                        End If
                    End If
                Next i
            End If
            ' y-1 ions
            If it = "y-1" Then
                ' y-1 and y-2 start one and two h below the y value and run only for those exact
                ' selections.
                ym1 = 19.0233 - h
                For i = nf To 1 Step -1
                    aar = Mid$(prs, i, 1)
                    ym1 = ym1 + aaravm(InStr(aars, aar) - 1)
                    ym1frm = (ym1 + h * (ch - 1)) / ch
                    If ym1frm > minfrm And ym1frm < maxfrm Then
                        If nf - i + 1 >= minfrl And nf - i + 1 <= maxfrl Then
                            line = "y-1" & Str(nf - i + 1) & Str(ch) & "+ " & Format(ym1frm, "####.0000")
                            ListBox4.Items.Add(line)
                        End If
                    End If
                Next i
            End If
            ' y-2 ions
            If it = "y-2" Then
                ym2 = 19.0233 - h - h
                For i = nf To 1 Step -1
                    aar = Mid$(prs, i, 1)
                    ym2 = ym2 + aaravm(InStr(aars, aar) - 1)
                    ym2frm = (ym2 + h * (ch - 1)) / ch
                    If ym2frm > minfrm And ym2frm < maxfrm Then
                        If nf - i + 1 >= minfrl And nf - i + 1 <= maxfrl Then
                            line = "y-2" & Str(nf - i + 1) & Str(ch) & "+ " & Format(ym2frm, "####.0000")
                            ListBox4.Items.Add(line)
                        End If
                    End If
                Next i
            End If
            ' z fragments
            If it = "z" Or it = "c,z" Or it = "x,y,z" Or it = "a,b,c,x,y,z" Then
                ' A z ion is skipped when the residue just added, its first residue, is P, but the
                ' sum still includes that residue for the longer ions.
                z = h3av : tc = 0 : th = ch : tn = -1 : tox = 1 : ts = 0
                For i = nf To 1 Step -1
                    aar = Mid$(prs, i, 1)
                    z = z + aaravm(InStr(aars, aar) - 1)
                    zfrm = (z + h * (ch - 1)) / ch
                    If aar <> "P" Then
                        If zfrm > minfrm And zfrm < maxfrm Then
                            If nf - i + 1 >= minfrl And nf - i + 1 <= maxfrl Then
                                line = "z" & Str(nf - i + 1) & Str(ch) & "+ " & Format(zfrm, "####.0000")
                                ListBox4.Items.Add(line)
                            End If
                        End If
                    End If
                Next i
            End If
            ' Protein ions
            If it = "protein" Then
                ' The whole chain is summed first, and only the final m/z is tested once per
                ' charge; no length filter applies, and the label carries nf as its length.
                pr = 19.0233 : tc = 0 : th = 2 + ch : tn = 0 : tox = 1 : ts = 0
                For i = 1 To nf
                    aar = Mid$(prs, i, 1)
                    pr = pr + aaravm(InStr(aars, aar) - 1)
                    prm = (pr + h * (ch - 1)) / ch
                Next i
                If prm > minfrm And prm < maxfrm Then
                    line = "p" & Str(nf) & Str(ch) & "+ " & Format(prm, "####.0000")
                    ListBox4.Items.Add(line)
                End If
            End If
        Next ch
    End Sub

    ''' <summary>
    ''' Multiplies in one per-atom peak list at a time, comp(j) times for element j, normalizing and
    ''' trimming after each step.
    ''' </summary>
    Public Sub dist()
        Dim j As Integer
        ' mimass is the sum of comp(i)*mim(i) over all natom entries and does not depend on the
        ' pattern built below.
        mimass = 0
        For i = 1 To natom
            mimass = mimass + comp(i) * mim(i)
        Next i
        ' The pattern starts as a single peak of height 1 at index 1; p..q is its live range, and
        ' entries below prec (1e-7) are trimmed away.
        p = 1 : q = 1 : prec = 0.0000001 : ReDim cpatt(q)
        cpatt(1) = 1
        For j = 1 To natom
            For i = 1 To comp(j)
                Erase d
                ' d must reach index q+npeak(j)-1, the highest position the convolution writes.
                ReDim d(q + npeak(j))
                For k = p To q
                    For l = 1 To npeak(j)
                        ' Convolution step: with cpatt(1) = 1 and abund(j,1..2) = 0.9 and 0.1,
                        ' d(1) becomes 0.9 and d(2) becomes 0.1.
                        d(k + l - 1) = d(k + l - 1) + cpatt(k) * abund(j, l)
                    Next l
                Next k
                ' Each step widens the range by npeak(j)-1 positions.
                q = q + npeak(j) - 1 : max = 0
                For k = p To q
                    If d(k) > max Then max = d(k)
                Next k
                ' After scaling, the tallest peak is exactly 1, so the example becomes 1 and about
                ' 0.111, and at least one entry always passes the trim.
                For k = p To q
                    d(k) = d(k) / max
                Next k
                For k = p To q
                    ' VB evaluates the For limits once, so changing p does not alter this loop;
                    ' setting k = q makes Next step past q and ends the search at the first entry
                    ' above prec.
                    If d(k) > prec Then p = k : k = q
                Next k
                For k = q To p Step -1
                    ' The same early exit searches downward for the last entry above prec to set
                    ' the new q.
                    If d(k) > prec Then q = k : k = p
                Next k
                Erase cpatt
                ' ReDim clears cpatt, so indices below p are zero, and only p..q receive the
                ' trimmed values.
                ReDim cpatt(q)
                For k = p To q
                    cpatt(k) = d(k)
                Next k
            Next i
        Next j
    End Sub
End Class
