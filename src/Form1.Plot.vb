' Draws three stacked spectrum panels on a shared bitmap and lets the user zoom, pan and rescale
' them with the mouse. Each peak is a vertical line whose x comes from its m value and whose
' height comes from its int value. drawms draws every panel at its full range, sets the shared
' mass window (mmin/mmax, mminst/mmaxst, mr) from spectrum 1, and saves the bitmap to ms as PNG.
' pb_MouseDown stores the press position and pb_MouseUp pairs it with the release to change the
' window or the per-panel height scales maxint1z..maxint3z. It then clears, calls drawms1, drawms2
' and drawms3, and saves a new snapshot. predict_teps separately builds running per-character
' totals from the text in TextBox1.
Imports System.IO
Imports System.Math
Imports System.Drawing.Bitmap
Imports System.Drawing.Pen
Imports System.Drawing
Imports System.Drawing.Color
Imports Microsoft.VisualBasic.Strings

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Plots spectrum 3 in the current window: mmin..mmax maps linearly onto maxw pixels, and
    ''' heights scale against maxint3z, which may be a zoomed or right-drag value rather than the
    ''' true maximum. It does not clear the graphics, so callers clear first.
    ''' </summary>
    Sub drawms3()

        g.DrawLine(Pens.Black, ltx3, maxh + lty3, maxw + ltx3, maxh + lty3)
        g.DrawLine(Pens.Black, ltx3, lty3, ltx3, maxh + lty3)

        ' Axis labels drop the fraction by cutting the Str text at the decimal point; Str always
        ' uses "." and puts a leading space before non-negative values, so 1234.56 gives " 1234".
        drs = Str(maxint3z)
        pp = InStr(drs, ".")
        If pp > 0 Then drs = Mid(drs, 1, pp - 1)
        g.DrawString(drs, df, Brushes.Black, ltx3, lty3)

        drs = Str(mmin)
        pp = InStr(drs, ".")
        If pp > 0 Then drs = Mid(drs, 1, pp - 1)
        g.DrawString(drs, df, Brushes.Black, ltx3 - 10, maxh + lty3)

        drs = Str(mmax)
        pp = InStr(drs, ".")
        If pp > 0 Then drs = Mid(drs, 1, pp - 1)
        g.DrawString(drs, df, Brushes.Black, maxw - 20 + ltx3, maxh + lty3)

        For i1 = 1 To nm3
            ' Bounds are strict, so a peak exactly at mmin or mmax is not drawn. Example: with
            ' ltx3=50, maxw=500, mmin=300 and mr=300, a peak at 450 lands at
            ' 50+Round(150*500/300)=300.
            If m3(i1) > mmin And m3(i1) < mmax Then
                x1 = ltx3 + Round(((m3(i1) - mmin) * maxw) / mr)
                x2 = x1
                y1 = lty3 + maxh
                y2 = lty3 + maxh - ((int3(i1) * maxh) / maxint3z)

                g.DrawLine(Pens.Black, x1, y1, x2, y2)

                ' Mass labels appear only when the window is 50 units wide or narrower, and only
                ' on peaks more than 4 px tall.
                If mr <= 50 Then
                    If y2 < (maxh + lty3) - 4 Then ' И если это не сливающиеся пики, то
                        drs = Trim(Str(m3(i1)))
                        pp = InStr(drs, ".")
                        If pp > 0 Then
                            ' Keeps two decimals by truncation, not rounding: "523.2871" becomes
                            ' "523.28". Trim removed the leading space, so pp counts from the
                            ' first digit.
                            drs = Mid(drs, 1, pp + 2)
                        End If
                        g.DrawString(drs, df, Brushes.Black, x2, y2 - 12)
                    End If
                End If
            End If

        Next

    End Sub

    ''' <summary>
    ''' Resets the whole view. It clears with the form's back colour and scales each spectrum to its
    ''' own m range and largest intensity. It also sets the shared window and the z height scales
    ''' back to these full values.
    ''' </summary>
    Sub drawms()

        g.Clear(Me.BackColor)
        g.DrawLine(Pens.Black, ltx, maxh + lty, maxw + ltx, maxh + lty)
        g.DrawLine(Pens.Black, ltx, lty, ltx, maxh + lty)

        ' The start values act as sentinels for the scan; a spectrum whose masses all lie above
        ' 1000 keeps minm1 at 1000.
        maxm1 = 0
        minm1 = 1000
        maxint1 = 0

        For i1 = 1 To nm1
            If m1(i1) > maxm1 Then maxm1 = m1(i1)
            If m1(i1) < minm1 Then minm1 = m1(i1)
            If int1(i1) > maxint1 Then maxint1 = int1(i1)
        Next
        maxint1z = maxint1

        For i1 = 1 To nm1
            ' Positions use spectrum 1's own range, because mmin and mmax are only set after this
            ' loop.
            x1 = ltx + Round(((m1(i1) - minm1) * maxw) / (maxm1 - minm1))
            x2 = x1
            y1 = lty + maxh
            y2 = lty + maxh - ((int1(i1) * maxh) / maxint1)
            g.DrawLine(Pens.Black, x1, y1, x2, y2)
        Next

        ' The shared window starts as spectrum 1's range; the mouse handlers zoom and pan relative
        ' to mminst/mmaxst.
        mminst = minm1
        mmaxst = maxm1
        mmin = minm1
        mmax = maxm1
        mr = mmaxst - mminst

        drs1 = Str(maxint1)
        pp = InStr(drs1, ".")
        If pp > 0 Then
            drs1 = Mid(drs1, 1, pp - 1)
        End If
        g.DrawString(drs1, df, Brushes.Black, ltx, lty)

        drs1 = Str(mminst)
        pp = InStr(drs1, ".")
        If pp > 0 Then
            drs1 = Mid(drs1, 1, pp - 1)
        End If
        g.DrawString(drs1, df, Brushes.Black, ltx - 10, maxh + lty)
        ' With CheckBox1 ticked, the range combos mirror the plotted bounds as truncated text.
        If CheckBox1.Checked Then ComboBox4.Text = drs1

        drs1 = Str(mmaxst)
        pp = InStr(drs1, ".")
        If pp > 0 Then
            drs1 = Mid(drs1, 1, pp - 1)
        End If
        g.DrawString(drs1, df, Brushes.Black, maxw - 20 + ltx, maxh + lty)
        If CheckBox1.Checked Then ComboBox5.Text = drs1

        g.DrawLine(Pens.Black, ltx, maxh + lty2, maxw + ltx, maxh + lty2)
        g.DrawLine(Pens.Black, ltx, lty2, ltx, maxh + lty2)

        maxm2 = 0
        minm2 = 1000
        maxint2 = 0

        For i1 = 1 To nm2
            If m2(i1) > maxm2 Then maxm2 = m2(i1)
            If m2(i1) < minm2 Then minm2 = m2(i1)
            If int2(i1) > maxint2 Then maxint2 = int2(i1)
        Next
        maxint2z = maxint2

        For i1 = 1 To nm2
            ' Spectrum 2 is positioned by its own range, while its axis labels below show
            ' mminst/mmaxst, which come from spectrum 1.
            x1 = ltx + Round(((m2(i1) - minm2) * maxw) / (maxm2 - minm2))
            x2 = x1
            y1 = lty2 + maxh
            y2 = lty2 + maxh - ((int2(i1) * maxh) / maxint2)
            g.DrawLine(Pens.Black, x1, y1, x2, y2)
        Next

        drs2 = Str(maxint2)
        pp = InStr(drs2, ".")
        If pp > 0 Then
            drs2 = Mid(drs2, 1, pp - 1)
        End If
        g.DrawString(drs2, df, Brushes.Black, ltx, lty2)

        drs2 = Str(mminst)
        pp = InStr(drs2, ".")
        If pp > 0 Then
            drs2 = Mid(drs2, 1, pp - 1)
        End If
        g.DrawString(drs2, df, Brushes.Black, ltx - 10, maxh + lty2)

        drs2 = Str(mmaxst)
        pp = InStr(drs2, ".")
        If pp > 0 Then
            drs2 = Mid(drs2, 1, pp - 1)
        End If
        g.DrawString(drs2, df, Brushes.Black, maxw - 20 + ltx, maxh + lty2)

        '--------------------------------------------------------------------------------------------------------

        g.DrawLine(Pens.Black, ltx, maxh + lty3, maxw + ltx, maxh + lty3)
        g.DrawLine(Pens.Black, ltx, lty3, ltx, maxh + lty3)

        maxm3 = 0
        minm3 = 1000
        maxint3 = 0

        For i1 = 1 To nm3
            If m3(i1) > maxm3 Then maxm3 = m3(i1)
            If m3(i1) < minm3 Then minm3 = m3(i1)
            If int3(i1) > maxint3 Then maxint3 = int3(i1)
        Next
        maxint3z = maxint3

        For i1 = 1 To nm3
            x1 = ltx + Round(((m3(i1) - minm3) * maxw) / (maxm3 - minm3))
            x2 = x1
            y1 = lty3 + maxh
            y2 = lty3 + maxh - ((int3(i1) * maxh) / maxint3)
            g.DrawLine(Pens.Black, x1, y1, x2, y2)
        Next

        drs3 = Str(maxint3)
        pp = InStr(drs3, ".")
        If pp > 0 Then
            drs3 = Mid(drs3, 1, pp - 1)
        End If
        g.DrawString(drs3, df, Brushes.Black, ltx, lty3)

        drs3 = Str(mminst)
        pp = InStr(drs3, ".")
        If pp > 0 Then
            drs3 = Mid(drs3, 1, pp - 1)
        End If
        g.DrawString(drs3, df, Brushes.Black, ltx - 10, maxh + lty3)

        drs3 = Str(mmaxst)
        pp = InStr(drs3, ".")
        If pp > 0 Then
            drs3 = Mid(drs3, 1, pp - 1)
        End If
        g.DrawString(drs3, df, Brushes.Black, maxw - 20 + ltx, maxh + lty3)

        pb.Image = bm
        ' The HDX locates reload the plot from ms, so the newly drawn spectra are saved there too.
        ms.Dispose()
        ' Disposing the old stream first means ms holds only the latest PNG snapshot.
        ms = New IO.MemoryStream
        bm.Save(ms, System.Drawing.Imaging.ImageFormat.Png)

    End Sub

    ''' <summary>
    ''' Zones are measured from panel 1's axes. A left press in panel 1's plot area starts a zoom,
    ''' and one in the 30 px strip under it starts a pan. A right press in the 30 px strip left of
    ''' the y axis stores the Y for each panel containing it, and one in the strip under panel 1
    ''' starts an x zoom. pb_MouseUp reads these fields, so a release acts on the last stored press.
    ''' </summary>
    Sub pb_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)

        If e.Button = Windows.Forms.MouseButtons.Left Then
            If ltx < e.X And e.X < maxw + ltx Then
                If lty < e.Y And e.Y < maxh + lty Then lmbdx = e.X
                If maxh + lty < e.Y And e.Y < maxh + lty + 30 Then lmbdxsh = e.X
            End If
        End If

        If e.Button = Windows.Forms.MouseButtons.Right Then
            If ltx - 30 < e.X And e.X < ltx Then
                If lty < e.Y And e.Y < maxh + lty Then rmbdy1 = e.Y
                If lty2 < e.Y And e.Y < maxh + lty2 Then rmbdy2 = e.Y
                If lty3 < e.Y And e.Y < maxh + lty3 Then rmbdy3 = e.Y
            End If
            If ltx < e.X And e.X < maxw + ltx Then
                If maxh + lty < e.Y And e.Y < maxh + lty + 30 Then rmbdxz = e.X
            End If
        End If

    End Sub

    Sub pb_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)

        If e.Button = Windows.Forms.MouseButtons.Left Then
            If ltx < e.X And e.X < maxw + ltx Then
                If lty < e.Y And e.Y < maxh + lty Then
                    lmbux = e.X
                    g.Clear(SystemColors.Control)
                    pb.Image = bm
                    xmin = lmbdx
                    xmax = lmbux
                    ' Orders the selection so dragging right to left gives the same window.
                    If lmbux < lmbdx Then
                        xmin = lmbux
                        xmax = lmbdx
                    End If
                    ' A click without a drag resets to spectrum 1's full range and, below,
                    ' restores the full heights.
                    If lmbux = lmbdx Then
                        mminst = minm1
                        mmaxst = maxm1
                        xmin = ltx
                        xmax = maxw + ltx
                    End If
                    ' Converts pixels to masses within the current window. With ltx=50, maxw=500
                    ' and a window of 100..1100, a drag from 150 to 300 gives mmin 300 and mmax
                    ' 600.
                    mmin = mminst + ((xmin - ltx) * (mmaxst - mminst)) / maxw
                    mmax = mminst + ((xmax - ltx) * (mmaxst - mminst)) / maxw
                    mr = mmax - mmin
                    mminst = mmin
                    mmaxst = mmax
                    If lmbdx = lmbux Then
                        maxint1z = maxint1
                        maxint2z = maxint2
                        maxint3z = maxint3
                    Else
                        maxint1c = 0
                        ' Each scan stops after the first mass beyond mmax, which relies on m1..m3
                        ' being in ascending order.
                        For i1 = 1 To nm1
                            If m1(i1) > mmin Then
                                If int1(i1) > maxint1c Then maxint1c = int1(i1)
                            End If
                            If m1(i1) > mmax Then Exit For
                        Next
                        maxint2c = 0
                        For i1 = 1 To nm2
                            If m2(i1) > mmin Then
                                If int2(i1) > maxint2c Then maxint2c = int2(i1)
                            End If
                            If m2(i1) > mmax Then Exit For
                        Next
                        maxint3c = 0
                        For i1 = 1 To nm3
                            If m3(i1) > mmin Then
                                If int3(i1) > maxint3c Then maxint3c = int3(i1)
                            End If
                            If m3(i1) > mmax Then Exit For
                        Next
                        maxint1z = maxint1c * (1 + (1 / 5)) ' Увеличиваем высоту первого спектра на 1/5
                        maxint2z = maxint2c * (1 + (1 / 5))
                        maxint3z = maxint3c * (1 + (1 / 5))
                    End If
                    drawms1()
                    drawms2()
                    drawms3()
                End If
            End If
            If ltx < e.X And e.X < maxw + ltx Then
                If maxh + lty < e.Y And e.Y < maxh + lty + 30 Then
                    g.Clear(SystemColors.Control)
                    lmbuxsh = e.X
                    ' xshift is press minus release, so dragging right moves the window to lower
                    ' masses. With a range of 1000 over 500 px, dragging from x=300 to 200 shifts
                    ' both bounds up by 200.
                    xshift = lmbdxsh - lmbuxsh
                    mshift = xshift * (mmaxst - mminst) / maxw
                    mmin = mminst + mshift
                    mmax = mmaxst + mshift
                    mminst = mmin
                    mmaxst = mmax
                    mr = mmax - mmin
                    drawms1()
                    drawms2()
                    drawms3()
                End If
            End If
            ' Every left release, whether or not a zone matched, replaces the snapshot in ms with
            ' the current bitmap.
            ms.Dispose()
            ms = New IO.MemoryStream
            pb.Image = bm
            bm.Save(ms, System.Drawing.Imaging.ImageFormat.Png)
        End If

        If e.Button = Windows.Forms.MouseButtons.Right Then
            rmbuy = e.Y
            rmbux = e.X
            If ltx - 30 < rmbux And rmbux < ltx Then
                ' The scale is multiplied by the press distance above the baseline over the
                ' release distance. With the baseline at 210, a press at 110 and a release at 60,
                ' maxint1z is multiplied by 100/150 and peaks grow 1.5 times. The release Y lies
                ' strictly above the baseline, so the divisor is positive.
                If lty < e.Y And e.Y < maxh + lty Then maxint1z = maxint1z * (lty + maxh - rmbdy1) / (lty + maxh - rmbuy) ' Увеличиваем высоту первого спектра
                If lty2 < e.Y And e.Y < maxh + lty2 Then maxint2z = maxint2z * (lty2 + maxh - rmbdy2) / (lty2 + maxh - rmbuy) ' Увеличиваем высоту второго спектра
                If lty3 < e.Y And e.Y < maxh + lty3 Then maxint3z = maxint3z * (lty3 + maxh - rmbdy3) / (lty3 + maxh - rmbuy) ' Увеличиваем высоту третьего спектра
                g.Clear(SystemColors.Control)
                drawms1()
                drawms2()
                drawms3()
                ' The stored press Y for panels 2 and 3 moves to the release point; rmbdy1 keeps
                ' its press value.
                If lty2 < e.Y And e.Y < maxh + lty2 Then rmbdy2 = e.Y
                If lty3 < e.Y And e.Y < maxh + lty3 Then rmbdy3 = e.Y
            End If
            If ltx < rmbux And rmbux < ltx + maxw And maxh + lty < rmbuy And rmbuy < maxh + lty + 30 Then
                g.Clear(SystemColors.Control)
                ' Only the upper bound is scaled, and mmin stays fixed: pressing at ltx+200 and
                ' releasing at ltx+100 doubles mmax. rmbux lies strictly right of ltx, so the
                ' divisor is positive.
                mmax = mmax * (rmbdxz - ltx) / (rmbux - ltx)
                ' An upper bound pushed below mmin is reset to one unit above it, so mr stays
                ' positive.
                If mmax < mmin Then mmax = mmin + 1
                mr = mmax - mmin
                mminst = mmin
                mmaxst = mmax
                drawms1()
                drawms2()
                drawms3()
            End If
            ms.Dispose()
            ms = New IO.MemoryStream
            pb.Image = bm
            bm.Save(ms, System.Drawing.Imaging.ImageFormat.Png)
        End If

        ' Int floors the bounds, and Str adds a leading space for non-negative values.
        If CheckBox1.Checked Then
            ComboBox4.Text = Str(Int(mmin))
            ComboBox5.Text = Str(Int(mmax))
        End If

    End Sub

    ''' <summary>
    ''' Builds running totals over the characters of TextBox1: tepc1(i) holds the total after the
    ''' first i characters from the start, and tepz1(k) holds it after k characters counted from the
    ''' end.
    ''' </summary>
    Sub predict_teps()

        prs = TextBox1.Text
        nf = TextBox1.TextLength

        ' Arrays sized nf take indices 0..nf, so the 1-based loops fit.
        ReDim tepc1(nf), tepz1(nf)

        tepc = 4
        For i = 1 To nf
            aar = Mid(prs, i, 1)
            ' Each character adds 1 plus its aarscp entry; the 1-based InStr position in aars is
            ' shifted to a 0-based index, and "P" adds one less. If the first two characters had
            ' aarscp values 3 and 0, tepc1 would be 8 and then 9.
            tepc = tepc + 1 + aarscp(InStr(aars, aar) - 1)
            If aar = "P" Then tepc = tepc - 1
            tepc1(i) = tepc
        Next
        teppr1 = tepc1(nf) - 1

        ' The reverse pass starts from 1 instead of 4 and stores by distance from the end, so
        ' tepz1(1) belongs to the last character.
        tepz = 1
        For i = nf To 1 Step -1
            aar = Mid(prs, i, 1)
            tepz = tepz + 1 + aarscp(InStr(aars, aar) - 1)
            If aar = "P" Then tepz = tepz - 1
            tepz1(nf - i + 1) = tepz
        Next

    End Sub


End Class
