Imports System.IO
Imports Xunit

''' <summary>Tests of the sequence, the fragment list and mass list 1 (no HDX).</summary>
Public Class NoHdxTests

    <Fact>
    Sub LoadSequence_JoinsLinesAndRebuildsLengthChoices()
        Dim f = Open()
        ClickOpen(f.Button1, Copy("seq.txt"))
        ' The file's lines are joined into one 43-residue sequence with no breaks.
        Assert.Equal("GLSDGEWQQVLNVWGKVEADIAGHGQEVLIRLFTGHPETLEKF", f.TextBox1.Text)
        ' The length choices end at the sequence length, and the maximum length box is set to it.
        ' Because length bounds are inclusive, a fragment of the full 43 residues can still be
        ' listed.
        Assert.Equal({39, 40, 41, 42, 43}, f.ComboBox13.Items.Cast(Of Integer)())
        Assert.Equal(43, CInt(Val(f.ComboBox13.Text)))
        f.Close()
    End Sub

    <Fact>
    Sub LoadMassLists_ListsPeaksDrawsSpectraAndSetsMassRange()
        Dim f = Open()
        ' Each list ends with a blank line, and list 1 starts with a line without a tab: both are skipped.
        Dim ended = Function(name As String, first As String)
                        Dim target = Copy(name)
                        File.WriteAllText(target, first & File.ReadAllText(target) & vbLf)
                        Return target
                    End Function
        ClickOpen(f.Button2, ended("list1.txt", "m/z" & vbLf))
        ClickOpen(f.Button3, ended("list2.txt", ""))
        ClickOpen(f.Button4, ended("list3.txt", ""))
        Assert.Equal(25, f.ListBox1.Items.Count)
        Assert.Equal("447.2196 1000.0", f.ListBox1.Items(2))
        Assert.Equal(39, f.ListBox2.Items.Count)
        Assert.Equal("890.3995 6.8", f.ListBox2.Items(30))
        Assert.Equal(43, f.ListBox3.Items.Count)
        ' Loading list 1 fills the mass range boxes, which Predict_Fragments reads as exclusive
        ' bounds on each ion's m/z.
        Assert.Equal(250, Val(f.ComboBox4.Text))
        Assert.Equal(1600, Val(f.ComboBox5.Text))
        ' Each panel shows peaks just above its axis: panel 1 ends at y 320, 2 at 630, 3 at 940.
        For Each baseline In {320, 630, 940}
            ' The scan covers columns 101 to 1099, three pixels above each panel's axis.
            Assert.True(Enumerable.Range(101, 999).Any(Function(x) Pixel(f, x, baseline - 3) = Color.Black.ToArgb()))
        Next
        f.Close()
    End Sub

    <Fact>
    Sub Plot_ZoomPanRescaleMassAndIntensity()
        Dim f = Open()
        ClickOpen(f.Button2, Copy("list1.txt"))
        ' The 447.2196 peak, the tallest, stands at x 246 from the axis (y 320) to the top (y 40).
        Assert.Equal(Color.Black.ToArgb(), Pixel(f, 246, 100))
        Drag(f, MouseButtons.Left, 350, 200, 600, 200)
        ' The axis maps m/z 250 to 1600 onto x 100 to 1100, at 1.35 per pixel. A left drag above
        ' the axis from x 350 to 600 therefore zooms to 250 + 250 × 1.35 = 587.5 and 250 + 500 ×
        ' 1.35 = 925, shown as whole numbers.
        Assert.Equal({587, 925}, {Val(f.ComboBox4.Text), Val(f.ComboBox5.Text)})
        Drag(f, MouseButtons.Left, 600, 335, 500, 335)
        ' A left drag below the axis, at y 335, pans the window. Moving 100 px left over the
        ' 338-wide window, at 0.338 per pixel, raises both ends by about 34.
        Assert.Equal({621, 958}, {Val(f.ComboBox4.Text), Val(f.ComboBox5.Text)})
        Drag(f, MouseButtons.Right, 300, 335, 200, 335)
        ' A right drag below the axis keeps the lower bound and widens the window.
        Assert.Equal({621, 1917}, {Val(f.ComboBox4.Text), Val(f.ComboBox5.Text)})
        Drag(f, MouseButtons.Left, 400, 200, 400, 200)
        ' Pressing and releasing at the same point restores the full range that loading set.
        Assert.Equal({250, 1600}, {Val(f.ComboBox4.Text), Val(f.ComboBox5.Text)})
        ' Pressing 120 px above the axis and releasing 60 px above it doubles the intensity ceiling.
        Drag(f, MouseButtons.Right, 80, 200, 80, 260)
        Assert.NotEqual(Color.Black.ToArgb(), Pixel(f, 246, 170))
        ' With the ceiling doubled, the tallest peak reaches only 320 - 280 / 2 = y 180, so it
        ' covers y 190 but not y 170.
        Assert.Equal(Color.Black.ToArgb(), Pixel(f, 246, 190))
        f.Close()
    End Sub

    <Fact>
    Sub Predict_ListsIonsOfTheChosenTypeChargesAndRanges()
        Dim f = Predicted("list1.txt")
        Dim rows = f.ListBox4.Items.Cast(Of String)().ToList()
        Assert.Equal(71, rows.Count)
        ' Rows come charge by charge, with the c series before the z series, each in order of
        ' length.
        Assert.Equal("c 3 1+ 275.3294", rows(0))
        Assert.Contains("c 5 1+ 447.4708", rows)
        ' z lengths count residues from the C-terminal end.
        Assert.Contains("z 10 2+ 572.1382", rows)
        ' z 7 starts with the proline of ...HPETLEKF and is not listed.
        Assert.DoesNotContain(rows, Function(r) r.StartsWith("z 7 "))
        ' Every row keeps the format built in Predict_Fragments: type, length, charge with +, and
        ' m/z to four decimals.
        Assert.All(rows, Sub(r) Assert.Matches("^[cz] \d+ [12]\+ \d+\.\d{4}$", r))
        f.ComboBox1.Text = "b,y"
        f.ComboBox12.Text = "10"
        f.ComboBox13.Text = "11"
        f.Button5.PerformClick()
        ' The order follows the loops of Predict_Fragments: charge outermost, then the b series,
        ' then the y series. Both are limited to lengths 10 and 11, which are inclusive.
        Assert.Equal({"b 10 1+ 1101.1677", "b 11 1+ 1214.3282", "y 10 1+ 1159.2923", "y 11 1+ 1306.4701",
                      "b 10 2+ 551.0875", "b 11 2+ 607.6677", "y 10 2+ 580.1498", "y 11 2+ 653.7387"}, f.ListBox4.Items.Cast(Of String)())
        ' No c ion ends just before the proline of ...HPETLEKF (residue 37): c 36 is not listed, c 37 is.
        f.ComboBox1.Text = "c"
        f.ComboBox2.Text = "3"
        f.ComboBox3.Text = "3"
        f.ComboBox12.Text = "36"
        f.ComboBox13.Text = "37"
        f.Button5.PerformClick()
        ' Residue 37 is P, so the look-ahead drops c 36. c 37 is followed by E and is listed. Only
        ' charge 3 is asked for.
        Assert.Equal({"c 37 3+ 1353.2014"}, f.ListBox4.Items.Cast(Of String)())
        f.Close()
    End Sub

    <Fact>
    Sub LoadFragments_ShowsTheFileRowsWithSpaces()
        Dim f = Open()
        Dim fragments = Copy("seq.txt").Replace("seq.txt", "fragments.txt")
        ' The fragment file sits in the same temporary folder as the sequence copy, and its two
        ' rows have different field counts.
        File.WriteAllLines(fragments, {"c" & vbTab & "5" & vbTab & "1+" & vbTab & "447.4708" & vbTab & "1.0000", "z" & vbTab & "6" & vbTab & "1+" & vbTab & "750.8517"})
        ClickOpen(f.Button6, fragments)
        ' Each tab is shown as a space, and each row keeps its own number of fields.
        Assert.Equal({"c 5 1+ 447.4708 1.0000", "z 6 1+ 750.8517"}, f.ListBox4.Items.Cast(Of String)())
        f.Close()
    End Sub

    <Fact>
    Sub Locate_ScoresSelectsPeaksAndDrawsPattern()
        Dim f = Predicted("list1.txt")
        SelectRow(f, "c 5 1+ ")
        f.Button7.PerformClick()
        ' TextBox2 holds the score of the located row.
        Assert.Equal("1.0000", f.TextBox2.Text)
        ' Peaks 2 and 3 of list 1 are selected, and peak 2 is the 447.2196 peak.
        Assert.Equal({2, 3}, f.ListBox1.SelectedIndices.Cast(Of Integer)())
        Assert.Equal(11, f.NumericUpDown1.Value)
        ' The sequence box highlights the five N-terminal residues that make up c 5.
        Assert.Equal({0, 5}, {f.TextBox1.SelectionStart, f.TextBox1.SelectionLength})
        ' The pattern is drawn in red at x 246, the column of the 447.2196 peak, since 100 +
        ' (447.22 - 250) / 1.35 ≈ 246.
        Assert.Equal(Color.Red.ToArgb(), Pixel(f, 246, 200))
        f.Close()
    End Sub

    <Fact>
    Sub MinusTwoOneZeroFit_FitsMixtureAndTickingOneBoxClearsTheOther()
        Dim f = Predicted("mix1.txt")
        f.CheckBox2.Checked = True
        f.CheckBox3.Checked = True
        ' Ticking one fit box clears the other, so only one of the two fits is ever chosen.
        Assert.False(f.CheckBox2.Checked)
        f.CheckBox2.Checked = True
        Assert.False(f.CheckBox3.Checked)
        SelectRow(f, "z 6 1+ ")
        f.Button7.PerformClick()
        Assert.True(Val(f.TextBox2.Text) > 0.99)
        f.Button25.PerformClick()
        ' Add after a fit inserts a new row just below the located one instead of changing it.
        Dim inserted = Split(f.ListBox4.Items(f.ListBox4.SelectedIndex + 1), " ")
        ' The inserted row names its fit z-210 and keeps length, charge and m/z. It carries the
        ' score from TextBox2, then three weights.
        Assert.Equal({"z-210", "6", "1+", "750.8517", f.TextBox2.Text}, inserted.Take(5))
        ' The three fitted weights add up to about 1.
        Assert.InRange(Val(inserted(5)) + Val(inserted(6)) + Val(inserted(7)), 0.98, 1.02)
        f.Close()
    End Sub

    <Fact>
    Sub PlusZeroOneTwoFit_AddInsertsRowWithFittedWeights()
        Dim f = Predicted("mix1.txt")
        SelectRow(f, "c 8 1+ ")
        f.CheckBox3.Checked = True
        f.Button7.PerformClick()
        Assert.Equal("0.9964", f.TextBox2.Text)
        f.Button25.PerformClick()
        Assert.Equal("c 8 1+ 890.9334", f.ListBox4.SelectedItem)
        ' The located row stays unscored. In the new row the weights 0.49, 0.31 and 0.19 follow
        ' the score.
        Assert.Equal("c+012 8 1+ 890.9334 0.9964 0.49 0.31 0.19", f.ListBox4.Items(f.ListBox4.SelectedIndex + 1))
        f.Close()
    End Sub

    <Fact>
    Sub AddAndRemoveR2_AppendsAndDropsTheScore()
        Dim f = Predicted("list1.txt")
        SelectRow(f, "c 5 1+ ")
        f.Button7.PerformClick()
        f.Button25.PerformClick()
        ' Without a fit, Add appends the score to the selected row itself, and Button24 strips it
        ' again.
        Assert.Equal("c 5 1+ 447.4708 1.0000", f.ListBox4.SelectedItem)
        f.Button24.PerformClick()
        Assert.Equal("c 5 1+ 447.4708", f.ListBox4.SelectedItem)
        f.Close()
    End Sub

    <Fact>
    Sub LocateAll_ScoresTheRowsAboveTheCutoff()
        Dim f = Predicted("list1.txt")
        f.ComboBox11.Text = "0.9"
        f.Button21.PerformClick()
        ' Only rows with a fifth field carry a score. At a cutoff of 0.9, five rows across both
        ' series and both charges get one.
        Assert.Equal({"c 5 1+ 447.4708 1.0000", "c 8 1+ 890.9334 1.0000", "z 6 1+ 750.8517 1.0000", "c 12 2+ 673.2353 1.0000", "z 10 2+ 572.1382 1.0000"},
                     f.ListBox4.Items.Cast(Of String)().Where(Function(r) Split(r, " ").Length > 4))
        Assert.Equal(Color.Red.ToArgb(), Pixel(f, 246, 200))
        f.Close()
    End Sub

    <Fact>
    Sub Locate_OnCompositionRows_FitsTheirMixtureAgain()
        Dim f = Predicted("mix1.txt")
        SelectRow(f, "c 8 1+ ")
        f.CheckBox3.Checked = True
        f.Button7.PerformClick()
        f.Button25.PerformClick()
        SelectRow(f, "z 6 1+ ")
        f.CheckBox2.Checked = True
        f.Button7.PerformClick()
        f.Button25.PerformClick()
        f.CheckBox2.Checked = False
        SelectRow(f, "c+012 8 1+ ")
        f.Button7.PerformClick()
        Assert.Equal("0.9964", f.TextBox2.Text)
        ' Clearing the score box makes the next assertion depend on a fresh locate.
        f.TextBox2.Text = ""
        SelectRow(f, "z-210 6 1+ ")
        f.Button7.PerformClick()
        Assert.True(Val(f.TextBox2.Text) > 0.99)
        f.Close()
    End Sub

    <Fact>
    Sub LocateAll_AfterZoom_ScoresOnlyRowsInsideTheWindow()
        Dim f = Predicted("list1.txt")
        f.ComboBox11.Text = "0.9"
        ' Zooms panel 1 to m/z 385 to 790.
        Drag(f, MouseButtons.Left, 200, 200, 500, 200)
        f.Button21.PerformClick()
        ' The zoom window 385 to 790 comes from 250 + 100 × 1.35 and 250 + 400 × 1.35. c 8 at
        ' 890.9334 lies outside it and stays unscored.
        Assert.Equal({"c 5 1+ 447.4708 1.0000", "z 6 1+ 750.8517 1.0000", "c 12 2+ 673.2353 1.0000", "z 10 2+ 572.1382 1.0000"},
                     f.ListBox4.Items.Cast(Of String)().Where(Function(r) Split(r, " ").Length > 4))
        f.Close()
    End Sub

    <Fact>
    Sub RecalculateR2_ScoresTheChosenPeaksOfEachList()
        Dim f = Predicted("list1.txt")
        ClickOpen(f.Button3, Copy("list2.txt"))
        ClickOpen(f.Button4, Copy("list3.txt"))
        SelectRow(f, "c 8 1+ ")
        f.Button7.PerformClick()
        ' Without the tallest peak (row 19) the other two are scaled to the 288 peak; the noise
        ' peak of row 0 matches no pattern peak and leaves the score as it is.
        f.ListBox1.SetSelected(19, False)
        f.ListBox1.SetSelected(0, True)
        f.Button17.PerformClick()
        ' A negative R2 means the remaining peaks fit the pattern worse than their own mean does.
        Assert.Equal("-0.1761", f.TextBox2.Text)
        ' A wrong exchange count gives a poor fit; recalculating the peaks it chose gives it again.
        f.NumericUpDown1.Value = 2
        f.Button8.PerformClick()
        f.ListBox2.SetSelected(0, True)
        f.Button13.PerformClick()
        Assert.Equal(2, f.ListBox7.Items.Count)
        ' Recalculating adds a second row to ListBox7. It equals the first because the extra peak
        ' matches no pattern peak.
        Assert.Equal(f.ListBox7.Items(0), f.ListBox7.Items(1))
        ' An exchange count of 2 does not give a perfect fit.
        Assert.NotEqual("1.0000  2", f.ListBox7.Items(1))
        f.NumericUpDown2.Value = 4
        f.Button20.PerformClick()
        f.ListBox3.SetSelected(0, True)
        f.Button14.PerformClick()
        Assert.Equal(2, f.ListBox8.Items.Count)
        Assert.Equal(f.ListBox8.Items(0), f.ListBox8.Items(1))
        Assert.NotEqual("1.0000  4", f.ListBox8.Items(1))
        f.Close()
    End Sub

    <Fact>
    Sub SaveAndAppend_WriteTheListBesideMassList1()
        Dim f = Open()
        Dim list1 = Copy("list1.txt")
        ClickOpen(f.Button2, list1)
        f.ComboBox3.Text = "2"
        f.Button5.PerformClick()
        Dim rows = f.ListBox4.Items.Cast(Of String)().Select(Function(r) r.Replace(" ", vbTab)).ToList()
        ' The list is written beside mass list 1, under its name with _noHDXfragments added.
        Dim written = list1.Replace("list1.txt", "list1_noHDXfragments.txt")
        Assert.True(ClickMessage(f.Button22))
        ' Each row is written with its spaces turned into tabs.
        Assert.Equal(rows, File.ReadAllLines(written))
        Assert.True(ClickMessage(f.Button23))
        ' Append writes the rows again after those already in the file.
        Assert.Equal(rows.Concat(rows), File.ReadAllLines(written))
        f.Close()
    End Sub

End Class
