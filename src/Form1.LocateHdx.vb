Imports System.Math
Imports System.IO

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Public Sub Locate_Fragment_HDX()
        mt2 = Val(ComboBox7.Text)               'mass tolerance from combobox
        intcutoff = Val(ComboBox10.Text) / 100  'intensity cutoff from combobox as a fraction of the maximum
        D2Ocont = Val(ComboBox8.Text)           'D2O content from combobox as a percentage
        ' Row 6 serves the tep hydrogens in comp(6): the second column holds D2Ocont and the first
        ' the rest, both in percent.
        abund(6, 2) = D2Ocont
        abund(6, 1) = 100 - abund(6, 2)
        line = ""
        line = ListBox4.SelectedItem   '1 cleavage and 9 neutral loss as starting positions

        ' An unselected list gives Nothing, and VB compares Nothing equal to "", so this also
        ' catches no selection.
        If line = "" Then              'required to avoid error message in the next step
            MsgBox("Select fragment ion to locate.")
            Exit Sub
        End If
        ' Items are space-separated as type, residue count and charge. An item with fewer than
        ' three fields makes sl(2) throw.
        sl = Split(line, " ")         'break into varaibles
        it = sl(0)                       'fragment type 
        fr = Val(sl(1))                  'starting residue
        ch = Val(sl(2))                  'starting charge 

        ' These variants are handed off before ListBox2 is cleared or comp is built.
        If Mid(sl(0), 2, 4) = "-210" Then
            Locate_Fragment_HDX_210()
            Exit Sub
        End If
        If Mid(sl(0), 2, 4) = "+012" Then
            Locate_Fragment_HDX_012()
            Exit Sub
        End If

        ListBox2.SelectedItems.Clear()
        ' ReDim without Preserve zeroes all eight slots, and the type blocks below add onto them.
        ' Slots 1 to 5 are C, H, N, O and S.
        ReDim comp(natom)
        pexp = 0
        If NumericUpDown3.Value > 0 Then
            pexp = 1                                          'number of protons to be added/substracted (manually input)
            ' Row 7 serves comp(7). It is refreshed only when NumericUpDown3 is above 0; otherwise
            ' comp(7) stays 0.
            abund(7, 2) = D2Ocont * NumericUpDown3.Value      '
            abund(7, 1) = 100 - abund(7, 2)
        End If

        If it = "a" Then
            tep = NumericUpDown1.Value                               'number of protons to be transferred from the cap to fragment
            comp(1) = -1                                             'subtract a carbon and an oxygen from C terminal residues
            comp(2) = ch                                             'add charge to H atoms
            comp(4) = -1                                             'a ions have one O atom substracted
            For i = 1 To fr                                          'calculate composition of complementary c fragment
                aar = Mid(prs, i, 1)                                 'first case for -1 oxidation state
                ' InStr is 1-based while the residue tables are indexed from 0 by position in
                ' aars, hence the -1. Every letter of prs must occur in aars; a missing one gives
                ' index -1 and throws.
                comp(1) = comp(1) + rc(InStr(aars, aar) - 1)
                comp(2) = comp(2) + rh(InStr(aars, aar) - 1)
                comp(3) = comp(3) + rn(InStr(aars, aar) - 1)
                comp(4) = comp(4) + ro(InStr(aars, aar) - 1)
                comp(5) = comp(5) + rs(InStr(aars, aar) - 1)
            Next i
            ' The transferred (tep) and manually added (pexp) hydrogens move out of the plain H
            ' count into slots 6 and 7, which carry the D2O-based abundances. The total H stays
            ' the same. Every type block below does the same.
            comp(2) = comp(2) - tep - pexp
            comp(6) = tep                   'tep with new code is the number of protons transferred from the cap to the fragment
            comp(7) = pexp
        End If

        If it = "a+1" Then
            tep = NumericUpDown1.Value                               'number of protons to be transferred from the cap to fragment
            comp(1) = -1                                             'subtract a carbon and an oxygen from C terminal residues
            comp(2) = ch + 1  'c fragments always have one extra H+ i.e. c+1 than the equivalent z ions
            comp(4) = -1                                             'a ions have one O atom substracted
            For i = 1 To fr                                          'calculate composition of complementary c fragment
                aar = Mid(prs, i, 1)                                 'first case for -1 oxidation state
                comp(1) = comp(1) + rc(InStr(aars, aar) - 1)
                comp(2) = comp(2) + rh(InStr(aars, aar) - 1)
                comp(3) = comp(3) + rn(InStr(aars, aar) - 1)
                comp(4) = comp(4) + ro(InStr(aars, aar) - 1)
                comp(5) = comp(5) + rs(InStr(aars, aar) - 1)
            Next i
            comp(2) = comp(2) - tep - pexp
            comp(6) = tep                   'tep with new code is the number of protons transferred from the cap to the fragment
            comp(7) = pexp
        End If

        If it = "a+2" Then
            tep = NumericUpDown1.Value                               'number of protons to be transferred from the cap to fragment
            comp(1) = -1                                             'subtract a carbon and an oxygen from C terminal residues
            comp(2) = ch + 2  'c fragments always have two extra H+ i.e. c+2 than the equivalent z ions
            comp(4) = -1                                             'a ions have one O atom substracted
            For i = 1 To fr                                          'calculate composition of complementary c fragment
                aar = Mid(prs, i, 1)                                 'first case for -1 oxidation state
                comp(1) = comp(1) + rc(InStr(aars, aar) - 1)
                comp(2) = comp(2) + rh(InStr(aars, aar) - 1)
                comp(3) = comp(3) + rn(InStr(aars, aar) - 1)
                comp(4) = comp(4) + ro(InStr(aars, aar) - 1)
                comp(5) = comp(5) + rs(InStr(aars, aar) - 1)
            Next i
            comp(2) = comp(2) - tep - pexp
            comp(6) = tep                   'tep with new code is the number of protons transferred from the cap to the fragment
            comp(7) = pexp
        End If

        If it = "b" Then
            tep = NumericUpDown1.Value                               'number of protons to be transferred from the cap to fragment
            comp(2) = ch                                             'charge
            For i = 1 To fr
                aar = Mid(prs, i, 1)                                  'for N-terminal getters
                comp(1) = comp(1) + rc(InStr(aars, aar) - 1)
                comp(2) = comp(2) + rh(InStr(aars, aar) - 1)
                comp(3) = comp(3) + rn(InStr(aars, aar) - 1)
                comp(4) = comp(4) + ro(InStr(aars, aar) - 1)
                comp(5) = comp(5) + rs(InStr(aars, aar) - 1)
            Next i
            comp(2) = comp(2) - tep - pexp
            comp(6) = tep                   'tep with new code is the number of protons transferred from the cap to the fragment
            comp(7) = pexp

        End If

        If it = "c" Then
            tep = NumericUpDown1.Value                               'number of protons to be transferred from the cap to fragment
            comp(2) = 3 + ch 'charge of c+3 minus the tep added 13/7/12
            comp(3) = 1       'add NH2 group to N terminal of residue
            For i = 1 To fr
                aar = Mid(prs, i, 1)                                 'for N-terminal getters
                comp(1) = comp(1) + rc(InStr(aars, aar) - 1)
                comp(2) = comp(2) + rh(InStr(aars, aar) - 1)
                comp(3) = comp(3) + rn(InStr(aars, aar) - 1)
                comp(4) = comp(4) + ro(InStr(aars, aar) - 1)
                comp(5) = comp(5) + rs(InStr(aars, aar) - 1)
            Next i
            comp(2) = comp(2) - tep - pexp 'changed 13/7/12
            comp(6) = tep                   'tep with new code is the number of protons transferred from the cap to the fragment
            comp(7) = pexp
        End If

        If it = "x" Then
            tep = NumericUpDown1.Value                               'number of protons to be transferred from the cap to fragment
            '!!!!!!!!! Subtraction OF PROTON DONE in the residue compositions-entered for -1 cases only
            comp(1) = +1   'carbon from carbonyl carbon C(total-1 or carbons-1)
            comp(2) = ch    'charge
            comp(3) = 0        'no changes for N
            comp(4) = 2        'add oxygen here

            ' C-terminal types take the last fr residues, walking back from residue nf.
            For i = nf To nf - fr + 1 Step -1
                aar = Mid(prs, i, 1)                                 'for N-terminal getters
                comp(1) = comp(1) + rc(InStr(aars, aar) - 1)
                comp(2) = comp(2) + rh(InStr(aars, aar) - 1)
                comp(3) = comp(3) + rn(InStr(aars, aar) - 1)
                comp(4) = comp(4) + ro(InStr(aars, aar) - 1)
                comp(5) = comp(5) + rs(InStr(aars, aar) - 1)
            Next i
            comp(2) = comp(2) - tep - pexp
            comp(6) = tep                   'tep with new code is the number of protons transferred from the cap to the fragment
            comp(7) = pexp
        End If

        If it = "y" Then
            tep = NumericUpDown1.Value                               'number of protons to be transferred from the cap to fragment

            comp(2) = 2 + ch                                           'charge of +2 for NH2-CH2-CO-NH2 cap on C terminal of residue
            comp(3) = 0       'changed 12/7/12
            comp(4) = 1       'change 13/7/12
            For i = nf To nf - fr + 1 Step -1
                aar = Mid(prs, i, 1)                             'for C-terminal getters
                comp(1) = comp(1) + rc(InStr(aars, aar) - 1)    'carbon
                comp(2) = comp(2) + rh(InStr(aars, aar) - 1)     'H atoms
                comp(3) = comp(3) + rn(InStr(aars, aar) - 1)      'N atoms
                comp(4) = comp(4) + ro(InStr(aars, aar) - 1)      'Oxygen atoms
                comp(5) = comp(5) + rs(InStr(aars, aar) - 1)      'Sulphur atoms
            Next i
            comp(2) = comp(2) - tep - pexp
            comp(6) = tep                   'tep with new code is the number of protons transferred from the cap to the fragment
            comp(7) = pexp

        End If

        If it = "y-1" Then

            tep = NumericUpDown1.Value                               'number of protons to be transferred from the cap to fragment

            comp(2) = 2 + ch - 1   'ETD frag has 1 less proton than intended, 17/08/15
            comp(3) = 0       'changed 12/7/12
            comp(4) = 1       'change 13/7/12


            For i = nf To nf - fr + 1 Step -1
                aar = Mid(prs, i, 1)                             'for C-terminal getters
                comp(1) = comp(1) + rc(InStr(aars, aar) - 1)    'carbon
                comp(2) = comp(2) + rh(InStr(aars, aar) - 1)     'H atoms
                comp(3) = comp(3) + rn(InStr(aars, aar) - 1)      'N atoms
                comp(4) = comp(4) + ro(InStr(aars, aar) - 1)      'Oxygen atoms
                comp(5) = comp(5) + rs(InStr(aars, aar) - 1)      'Sulphur atoms
            Next i
            comp(2) = comp(2) - tep - pexp
            comp(6) = tep                   'tep with new code is the number of protons transferred from the cap to the fragment
            comp(7) = pexp

        End If

        If it = "y-2" Then
            tep = NumericUpDown1.Value                               'number of protons to be transferred from the cap to fragment

            comp(2) = 2 + ch - 2   'ETD frag has 2 less protons than intended, 17/08/15
            comp(3) = 0       'changed 12/7/12
            comp(4) = 1       'change 13/7/12


            For i = nf To nf - fr + 1 Step -1
                aar = Mid(prs, i, 1)                             'for C-terminal getters
                comp(1) = comp(1) + rc(InStr(aars, aar) - 1)    'carbon
                comp(2) = comp(2) + rh(InStr(aars, aar) - 1)     'H atoms
                comp(3) = comp(3) + rn(InStr(aars, aar) - 1)      'N atoms
                comp(4) = comp(4) + ro(InStr(aars, aar) - 1)      'Oxygen atoms
                comp(5) = comp(5) + rs(InStr(aars, aar) - 1)      'Sulphur atoms
            Next i
            comp(2) = comp(2) - tep - pexp
            comp(6) = tep                   'tep with new code is the number of protons transferred from the cap to the fragment
            comp(7) = pexp

        End If

        If it = "z" Then
            tep = NumericUpDown1.Value                       'number of protons to be transferred from the cap to fragment

            comp(2) = 0 + ch
            comp(3) = -1    'leave out one N and two H in the C terminal ammonia cap (3/6/13)
            comp(4) = 1     ' leave out the O added in the C terminal cap and add N instead(3/6/13)
            For i = nf To nf - fr + 1 Step -1
                aar = Mid(prs, i, 1)                             'for C-terminal getters
                comp(1) = comp(1) + rc(InStr(aars, aar) - 1)    'carbon
                comp(2) = comp(2) + rh(InStr(aars, aar) - 1)     'H atoms
                comp(3) = comp(3) + rn(InStr(aars, aar) - 1)      'N atoms
                comp(4) = comp(4) + ro(InStr(aars, aar) - 1)      'Oxygen atoms
                comp(5) = comp(5) + rs(InStr(aars, aar) - 1)      'Sulphur atoms
            Next i
            comp(2) = comp(2) - tep - pexp
            comp(6) = tep                   'tep with new code is the number of protons transferred from the cap to the fragment
            comp(7) = pexp

        End If

        If it = "p" Then
            tep = NumericUpDown1.Value 'number of protons to be transferred from the cap to fragment
            comp(2) = 2 + ch
            comp(4) = 1
            ' Sums all nf residues, so the residue count from the item is not used for this type.
            For i = 1 To nf
                aar = Mid(prs, i, 1)
                comp(1) = comp(1) + rc(InStr(aars, aar) - 1)
                comp(2) = comp(2) + rh(InStr(aars, aar) - 1)
                comp(3) = comp(3) + rn(InStr(aars, aar) - 1)
                comp(4) = comp(4) + ro(InStr(aars, aar) - 1)
                comp(5) = comp(5) + rs(InStr(aars, aar) - 1)
            Next i
            comp(2) = comp(2) - tep - pexp
            comp(6) = tep                   'tep with new code is the number of protons transferred from the cap to the fragment
            comp(7) = pexp

        End If

        dist()

        ReDim mpatt(q)
        ReDim intpatt(q)
        ReDim mmpatt(q)

        For k = p To q
            ' k = 1 is the monoisotopic peak, and each step adds 1.0063 before dividing by charge.
            ' For example, mimass 1000, ch 2, k 3 gives 1002.0126 / 2 = 501.0063.
            mpatt(k) = (mimass + (k - 1) * 1.0063) / ch
        Next k
        'find start and stop positions for evaluation
        'start
        istart = nm2
        For i = 1 To nm2
            ' Assumes m2 is ascending from index 1. Starts one peak below the first at or above
            ' the monoisotopic m/z. If none qualifies, istart stays at the list's last peak.
            If m2(i) >= mimass / ch Then
                istart = i - 1
                Exit For
            End If
        Next i
        'stop
        istop = nm2
        For i = istart To nm2 - 1
            ' Stops one peak past the first above the last pattern peak, at the list's last peak
            ' at most.
            If mpatt(q) < m2(i) Then
                istop = i + 1
                Exit For
            End If
        Next i

        ' individual matching pattern based approach to evaluate product of average square of resid (same as old)
        Dim avInt, sumInt, maxInt, sumRes, sumTot, sumMass, sumPatt As Double
        ' These locals start at 0 on every call, so the repeated calls from the auto search do not
        ' carry sums over.
        Dim nMatch As Integer
        For k = p To q
            For i = istart To istop
                ' The match window is absolute in m/z. One measured peak can match several
                ' predicted peaks and is counted for each.
                If Abs(mpatt(k) - m2(i)) < mt2 Then
                    ' intcutoff is a fraction, so cpatt must be on the same 0 to 1 scale.
                    If cpatt(k) > intcutoff Then
                        If int2(i) > maxInt Then
                            maxInt = int2(i)
                        End If
                        sumInt += int2(i)
                        nMatch = nMatch + 1
                        ' m2 starts at index 1 while list indices start at 0.
                        ListBox2.SetSelected(i - 1, True)
                    End If
                End If
            Next i
        Next k

        ' Mean of the matched intensities, each scaled to the largest match. For example, matches
        ' of 50, 100 and 25 give 175 / 3 / 100 = 0.5833. With no match, nMatch is 0 and this is
        ' 0/0, so avInt and r22 both become NaN.
        avInt = sumInt / nMatch / maxInt


        For k = p To q  'evaluates average square of residuals
            For i = istart To istop
                If Abs(mpatt(k) - m2(i)) < mt2 Then
                    If cpatt(k) > intcutoff Then
                        sumRes += (int2(i) / maxInt - cpatt(k)) ^ 2    'sum of square of the residuals
                        sumTot += (int2(i) / maxInt - avInt) ^ 2       'sum of squares about the mean
                    End If
                End If
            Next i
        Next k

        ' Coefficient of determination of measured against predicted relative intensities: 1 for a
        ' perfect fit, below 0 when worse than the mean. With only one match sumTot is 0, so r22
        ' becomes -Infinity or NaN.
        r22 = 1 - sumRes / sumTot                                     'individual 1-sum of ^2 of resid/ 1-av of ^2 of resid
        ' The label is the total added protons, NumericUpDown1 plus NumericUpDown3.
        ListBox7.Items.Add(Format(r22, "0.0000") & " " & Str(NumericUpDown1.Value + NumericUpDown3.Value))
        'always add last position to the end of list so it is always en focus
        ListBox7.TopIndex = ListBox7.Items.Count - 1


        ' DISPLAY RESULTS (DRAW HISTOGRAM)
        For k = p To q
            ' Scales the prediction to the largest matched peak so it overlays the measured
            ' spectrum at that height.
            intpatt(k) = cpatt(k) * maxInt                       'maxInt is the intensity of the largest matched peak
            sumMass += mpatt(k) * cpatt(k)                       'mass pattern per charge product with calc intensities
            sumPatt += cpatt(k)                                  'sum of calc intensities
        Next k
        mpattav = sumMass / sumPatt                              'mass pattern average
        g.Clear(Me.BackColor)                                    'clear old trace in memory and picturebox
        ' Reloading the base image from ms drops the red lines from the previous call. Drawing on
        ' the old bitmap would stack them.
        bm = Bitmap.FromStream(ms)                               'load original image back into memory
        g.Dispose()
        g = Graphics.FromImage(bm)                               'same is also true for with graphics function
        For k = p To q                                          'draw a line for each peak in isotope pattern
            ' Linear map of the window mmin to mmin + mr onto maxw pixels. For example, mmin 400,
            ' mr 200 and maxw 800 put 501.0063 at ltx + 404.
            x1 = ltx + Round((mpatt(k) - mmin) * maxw / mr)
            x2 = x1

            y1 = lty2 + maxh
            ' The baseline is lty2 + maxh and the height scales against maxint2z, so a peak above
            ' maxint2z reaches past the top.
            y2 = lty2 + maxh - intpatt(k) * maxh / maxint2z
            g.DrawLine(Pens.Red, x1, y1, x2, y2)
        Next
        pb.Image.Dispose() : pb.Image = bm

    End Sub

    Public Sub Locate_Fragment_HDX_Auto()

        ep2start = NumericUpDown1.Value 'capture original value before autofit

        ' Any finite r22 above -1000 replaces this. If none does, ep2opt stays at the starting
        ' value.
        r22max = -1000
        ep2opt = NumericUpDown1.Value 'set value of e- or proton transferred to max
        ' The control value is how each step reaches Locate_Fragment_HDX, which reads it as tep.
        ' Every pass also adds a line to ListBox7.
        For ep2 As Integer = ep2start To 1 Step -1
            Call Locate_Fragment_HDX()

            ' Strict greater-than keeps the higher proton count on ties. A NaN r22 never passes,
            ' so a step with no matched peak cannot win.
            If r22 > r22max Then
                r22max = r22
                ep2opt = ep2
            End If
            ' On the last pass this sets 0, so NumericUpDown1.Minimum must allow 0 or the
            ' assignment throws. A count of 0 is itself never scored.
            NumericUpDown1.Value = ep2 - 1 'subtract 1 before repeating the procedure
        Next ep2 'checks if error decreases with 1 less proton added (f-d search for min error)

        NumericUpDown1.Value = ep2opt 'assign value of e- or proton with min error to c      

        ' Runs once more at the best count so the drawn pattern and ListBox2 selection show that
        ' fit, not the last step tried.
        Call Locate_Fragment_HDX()
    End Sub

End Class
