Imports System.Math
Imports System.Data.OleDb
Imports cv = System.Runtime.InteropServices.Marshal
Imports VB = Microsoft.VisualBasic

Partial Public Class Form1
    Inherits System.Windows.Forms.Form



    ''' <summary>
    ''' Each row of ListBox4 is selected in turn and processed. An empty row stops the whole run, so
    ''' the rows after it are never processed.
    ''' </summary>
    Public Sub Locate_Fragment_HDX_Auto_All()
        npf = ListBox4.Items.Count
        For i1 = 1 To npf
            ListBox4.SetSelected(i1 - 1, True)
            line = ""
            line = ListBox4.SelectedItem
            If line = "" Then MsgBox("No fragment ions to locate.") : Exit Sub
            sl = Split(line, " ")
            ' Only rows with more than four space-separated fields are located and added. Shorter
            ' rows are skipped.
            If sl.Length > 4 Then Locate_Fragment() : Locate_Fragment_HDX_Auto() : Add_Fragment_HDX()
        Next
    End Sub

    ''' <summary>
    ''' Computes 1 - SSres/SStot between the selected ListBox2 peaks (m/z, intensity) and the
    ''' theoretical pattern, using only pattern peaks within mt2 and above intcutoff.
    ''' </summary>
    Public Sub Recalculate_R22()
        Dim sumRes, sumTot, avInt, maxInt As Double
        Dim nMatch As Integer
        Dim n As Integer = ListBox2.SelectedItems.Count
        Dim mlist(n), Ilist(n) As Double
        For i = 0 To n - 1
            sl = Split(ListBox2.SelectedItems(i))
            mlist(i) = Val(sl(0))
            Ilist(i) = Val(sl(1))
        Next
        For k = p To q
            For i = 0 To n - 1
                If Abs(mpatt(k) - mlist(i)) < mt2 Then
                    If cpatt(k) > intcutoff Then
                        If Ilist(i) > maxInt Then maxInt = Ilist(i)
                        avInt += Ilist(i)
                        nMatch += 1
                    End If
                End If
            Next
        Next
        ' The mean is divided by nMatch, the count of matched peaks as in the locate, then by
        ' maxInt. This puts it on the same 0-1 scale as Ilist/maxInt. For example, peaks of 50
        ' and 100 become 0.5 and 1.0.
        avInt /= nMatch
        avInt /= maxInt
        For k = p To q
            For i = 0 To n - 1
                If Abs(mpatt(k) - mlist(i)) < mt2 Then
                    If cpatt(k) > intcutoff Then
                        sumRes += (((Ilist(i) / maxInt) - cpatt(k)) ^ 2)
                        sumTot += (((Ilist(i) / maxInt) - avInt) ^ 2)
                    End If
                End If
            Next
        Next
        r22 = 1 - sumRes / sumTot
        ListBox7.Items.Add(Format(r22, "0.0000") + " " + Str(NumericUpDown1.Value))
        ListBox7.TopIndex = ListBox7.Items.Count - 1
    End Sub

    Public Sub Locate_Fragment_HDX2()

        mt3 = Val(ComboBox9.Text)
        ' The box holds a percent, and cpatt is a fraction. An entry of 5 gives a cutoff of 0.05.
        intcutoff = Val(ComboBox10.Text) / 100
        D2Ocont = Val(ComboBox8.Text)
        ' Row 6 holds D2Ocont in column 2 and the remainder in column 1, so the pair sums to 100.
        ' For example, 85 gives 15.
        abund(6, 2) = D2Ocont
        abund(6, 1) = 100 - abund(6, 2)

        line = ""
        line = ListBox4.SelectedItem
        If line = "" Then MsgBox("Select fragment ion to locate.") : Exit Sub

        ' The row reads as type, fragment number, charge. ch divides every mass below, so it must
        ' be nonzero.
        sl = Split(line, " ")
        it = sl(0)
        fr = Val(sl(1))
        ch = Val(sl(2))

        ListBox3.SelectedItems.Clear()
        ' Slots 1-5 are C, H, N, O, S. Slot 6 is tep and slot 7 is pexp. If the type matches none
        ' of the letters below, every slot stays 0.
        ReDim comp(natom)
        pexp = 0
        ' Row 7 is used only when NumericUpDown4 is above zero. D2Ocont 90 with a value of 0.5
        ' gives 45 and 55.
        If NumericUpDown4.Value > 0 Then pexp = 1 : abund(7, 2) = D2Ocont * NumericUpDown4.Value : abund(7, 1) = 100 - abund(7, 2)
        If it = "a" Then
            tep = NumericUpDown2.Value
            comp(1) = -1
            comp(2) = ch 'hydrogen
            comp(4) = -1 'oxygen
            For i = 1 To fr
                aar = Mid(prs, i, 1) 'amino acid return a single amino acid residue as string
                ' Every residue letter in prs must occur in aars. If it does not, InStr returns 0
                ' and the index becomes -1.
                comp(1) += rc(InStr(aars, aar) - 1)
                comp(2) += rh(InStr(aars, aar) - 1)
                comp(3) += rn(InStr(aars, aar) - 1)
                comp(4) += ro(InStr(aars, aar) - 1)
                comp(5) += rs(InStr(aars, aar) - 1)
            Next
            ' Exchangeable hydrogens move to slots 6 and 7. For example, 40 H with tep 5 and pexp
            ' 1 leaves 34.
            comp(2) -= tep + pexp 'ideutirum calculation for hydrogen // minus deutrium
            comp(6) = tep 'maximum number of deutrium
            comp(7) = pexp
        End If

        If it = "b" Then
            tep = NumericUpDown2.Value
            comp(2) = ch 'hydrogen
            For i = 1 To fr
                aar = Mid(prs, i, 1) 'amino acid return a single amino acid residue as string
                comp(1) += rc(InStr(aars, aar) - 1)
                comp(2) += rh(InStr(aars, aar) - 1)
                comp(3) += rn(InStr(aars, aar) - 1)
                comp(4) += ro(InStr(aars, aar) - 1)
                comp(5) += rs(InStr(aars, aar) - 1)
            Next
            comp(2) -= tep + pexp 'ideutirum calculation for hydrogen // minus deutrium
            comp(6) = tep 'maximum number of deutrium
            comp(7) = pexp
        End If

        If it = "c" Then
            tep = NumericUpDown2.Value
            comp(2) = 3 + ch 'hydrogen
            comp(3) = 1 'nitrogen
            For i = 1 To fr
                aar = Mid(prs, i, 1) 'amino acid return a single amino acid residue as string
                comp(1) += rc(InStr(aars, aar) - 1)
                comp(2) += rh(InStr(aars, aar) - 1)
                comp(3) += rn(InStr(aars, aar) - 1)
                comp(4) += ro(InStr(aars, aar) - 1)
                comp(5) += rs(InStr(aars, aar) - 1)
            Next
            comp(2) -= tep + pexp 'ideutirum calculation for hydrogen // minus deutrium
            comp(6) = tep 'maximum number of deutrium
            comp(7) = pexp
        End If

        If it = "x" Then
            tep = NumericUpDown2.Value
            comp(1) = 1
            comp(2) = ch 'hydrogen
            comp(3) = 0 'nitrogen
            comp(4) = 2 'oxygen
            ' x, y and z take the last fr residues, counting back from nf. a, b and c take the
            ' first fr, and p takes all nf.
            For i = nf To nf - fr + 1 Step -1
                aar = Mid(prs, i, 1) 'amino acid return a single amino acid residue as string
                comp(1) += rc(InStr(aars, aar) - 1)
                comp(2) += rh(InStr(aars, aar) - 1)
                comp(3) += rn(InStr(aars, aar) - 1)
                comp(4) += ro(InStr(aars, aar) - 1)
                comp(5) += rs(InStr(aars, aar) - 1)
            Next
            comp(2) -= tep + pexp 'ideutirum calculation for hydrogen // minus deutrium
            comp(6) = tep 'maximum number of deutrium
            comp(7) = pexp
        End If

        If it = "y" Then
            tep = NumericUpDown2.Value
            comp(2) = 2 + ch 'hydrogen
            comp(3) = 0 'nitrogen
            comp(4) = 1 'oxygen
            For i = nf To nf - fr + 1 Step -1
                aar = Mid(prs, i, 1) 'amino acid return a single amino acid residue as string
                comp(1) += rc(InStr(aars, aar) - 1)
                comp(2) += rh(InStr(aars, aar) - 1)
                comp(3) += rn(InStr(aars, aar) - 1)
                comp(4) += ro(InStr(aars, aar) - 1)
                comp(5) += rs(InStr(aars, aar) - 1)
            Next
            comp(2) -= tep + pexp 'ideutirum calculation for hydrogen // minus deutrium
            comp(6) = tep 'maximum number of deutrium
            comp(7) = pexp
        End If

        If it = "z" Then
            tep = NumericUpDown2.Value
            comp(2) = ch 'hydrogen
            comp(3) = -1 'nitrogen
            comp(4) = 1 'oxygen
            For i = nf To nf - fr + 1 Step -1
                aar = Mid(prs, i, 1) 'amino acid return a single amino acid residue as string
                comp(1) += rc(InStr(aars, aar) - 1)
                comp(2) += rh(InStr(aars, aar) - 1)
                comp(3) += rn(InStr(aars, aar) - 1)
                comp(4) += ro(InStr(aars, aar) - 1)
                comp(5) += rs(InStr(aars, aar) - 1)
            Next
            comp(2) -= tep + pexp 'ideutirum calculation for hydrogen // minus deutrium
            comp(6) = tep 'maximum number of deutrium
            comp(7) = pexp
        End If

        If it = "p" Then
            tep = NumericUpDown2.Value
            comp(2) = 2 + ch 'hydrogen
            comp(4) = 1 'oxygen
            For i = 1 To nf
                aar = Mid(prs, i, 1) 'amino acid return a single amino acid residue as string
                comp(1) += rc(InStr(aars, aar) - 1)
                comp(2) += rh(InStr(aars, aar) - 1)
                comp(3) += rn(InStr(aars, aar) - 1)
                comp(4) += ro(InStr(aars, aar) - 1)
                comp(5) += rs(InStr(aars, aar) - 1)
            Next
            comp(2) -= tep + pexp 'ideutirum calculation for hydrogen // minus deutrium
            comp(6) = tep 'maximum number of deutrium
            comp(7) = pexp
        End If

        ' The code below reads p, q, mimass and cpatt, so they must describe the composition just
        ' built.
        dist()

        ReDim mpatt(q), intpatt(q), mmpatt(q)
        For k = p To q
            ' For example, mimass 1000, ch 2 and k 3 give (1000 + 2.0126)/2 = 501.0063.
            mpatt(k) = (mimass + (k - 1) * 1.0063) / ch
        Next

        istart = nm3
        For i = 1 To nm3
            ' If no measured peak reaches the monoisotopic m/z, istart stays at the list's last
            ' peak.
            If m3(i) >= mimass / ch Then istart = i - 1 : Exit For
        Next
        istop = nm3
        For i = istart To nm3 - 1
            If mpatt(q) < m3(i) Then istop = i + 1 : Exit For
        Next


        'R23 Calculation

        Dim sumRes, sumTot, avInt As Double
        Dim maxInt As Double
        Dim nMatch As Integer

        For k = p To q
            For i = istart To istop
                If Abs(mpatt(k) - m3(i)) < mt3 Then
                    If cpatt(k) > intcutoff Then
                        If int3(i) > maxInt Then maxInt = int3(i) 'maximum intensity
                        avInt += int3(i) ' averaged intensity
                        nMatch += 1 'number of matched peaks
                        ' ListBox3 row i-1 must show m3(i), so both must be in the same order. A
                        ' peak near two pattern masses is counted once for each.
                        ListBox3.SetSelected(i - 1, True)
                    End If
                End If
            Next
        Next
        ' With no matched peaks nMatch is 0, and Double division gives NaN, which carries into r23.
        avInt /= nMatch
        avInt /= maxInt

        'R23 denominator components
        For k = p To q
            For i = istart To istop
                If Abs(mpatt(k) - m3(i)) < mt3 Then
                    If cpatt(k) > intcutoff Then
                        sumRes += (((int3(i) / maxInt) - cpatt(k)) ^ 2)
                        sumTot += (((int3(i) / maxInt) - avInt) ^ 2)
                    End If
                End If
            Next
        Next

        ' A value of 1 means a perfect fit. The value falls below 0 when the fit is worse than the
        ' mean.
        r23 = 1 - (sumRes / sumTot)
        ListBox8.Items.Add(Format(r23, "0.0000") + " " + Str(NumericUpDown2.Value + NumericUpDown4.Value))
        ListBox8.TopIndex = ListBox8.Items.Count - 1

        Dim sumMass, sumPatt As Double


        For k = p To q
            ' The pattern is scaled to the tallest matched peak so the drawn sticks line up with
            ' the spectrum.
            intpatt(k) = cpatt(k) * maxInt
            sumMass += mpatt(k) * cpatt(k)
            sumPatt += cpatt(k)
        Next
        ' For example, masses 500 and 500.5 with weights 1 and 0.5 give 750.25/1.5 = 500.1667.
        mpattav = sumMass / sumPatt

        g.Clear(BackColor)
        ' The spectrum image is reloaded from ms so red sticks from an earlier call are not kept.
        bm = Bitmap.FromStream(ms)
        g.Dispose()
        g = Graphics.FromImage(bm)


        For k = p To q
            ' For example, mmin 400, mr 200, maxw 800 and m/z 500 place x at ltx + 400.
            x1 = ltx + Round((mpatt(k) - mmin) * maxw / mr)
            x2 = x1
            y1 = lty3 + maxh
            y2 = lty3 + maxh - intpatt(k) * maxh / maxint3z
            g.DrawLine(Pens.Red, x1, y1, x2, y2)
        Next
        pb.Image.Dispose() : pb.Image = bm
    End Sub

    ''' <summary>
    ''' Same fit as Recalculate_R22, using the ListBox3 selection and the mt3 tolerance.
    ''' </summary>
    Public Sub Recalculate_R23()
        Dim sumRes, sumTot, avInt, maxInt As Double
        Dim nMatch As Integer
        Dim n As Integer = ListBox3.SelectedItems.Count
        Dim mlist(n), Ilist(n) As Double
        For i = 0 To n - 1
            sl = Split(ListBox3.SelectedItems(i))
            mlist(i) = Val(sl(0))
            Ilist(i) = Val(sl(1))
        Next
        For k = p To q
            For i = 0 To n - 1
                If Abs(mpatt(k) - mlist(i)) < mt3 Then
                    If cpatt(k) > intcutoff Then
                        If Ilist(i) > maxInt Then maxInt = Ilist(i)
                        avInt += Ilist(i)
                        nMatch += 1
                    End If
                End If
            Next
        Next
        avInt /= nMatch
        avInt /= maxInt
        For k = p To q
            For i = 0 To n - 1
                If Abs(mpatt(k) - mlist(i)) < mt3 Then
                    If cpatt(k) > intcutoff Then
                        sumRes += (((Ilist(i) / maxInt) - cpatt(k)) ^ 2)
                        sumTot += (((Ilist(i) / maxInt) - avInt) ^ 2)
                    End If
                End If
            Next
        Next
        r23 = 1 - sumRes / sumTot
        ListBox8.Items.Add(Format(r23, "0.0000") + " " + Str(NumericUpDown2.Value))
        ListBox8.TopIndex = ListBox8.Items.Count - 1
    End Sub
End Class
