Imports System.IO
Imports Xunit

''' <summary>Tests of the HDX mass lists 2 and 3 and their fragment lists.</summary>
Public Class HdxTests

    Private list2, list3 As String

    ''' <summary>All three mass lists loaded, c,z ions predicted and the row located on list 1.</summary>
    Private Function Located(row As String) As Form1
        Dim f = Predicted("list1.txt")
        list2 = Copy("list2.txt")
        list3 = Copy("list3.txt")
        ClickOpen(f.Button3, list2)
        ClickOpen(f.Button4, list3)
        SelectRow(f, row)
        f.Button7.PerformClick()
        Return f
    End Function

    Private Shared Function Selected(list As ListBox) As String()
        Return list.SelectedItems.Cast(Of String)().ToArray()
    End Function

    <Fact>
    Sub LocateHdx2_ScoresTheExchangeCountAndDrawsPattern()
        Dim f = Located("c 8 1+ ")
        f.NumericUpDown1.Value = 3
        f.Button8.PerformClick()
        Assert.Equal({"1.0000  3"}, f.ListBox7.Items.Cast(Of String)())
        Assert.Equal({"891.4058 84.4", "892.4121 364.4", "893.4184 600.0", "894.4247 255.7", "895.4310 71.3"}, Selected(f.ListBox2))
        ' 893.4184 lies at x 576 of panel 2, whose axis is at y 630.
        Assert.Equal(Color.Red.ToArgb(), Pixel(f, 576, 600))
        f.Close()
    End Sub

    <Fact>
    Sub LocateHdx2_AfterLoadingList2_KeepsItsSpectrumUnderThePattern()
        Dim f = Predicted("list1.txt")
        SelectRow(f, "c 8 1+ ")
        f.NumericUpDown1.Value = 3
        ClickOpen(f.Button3, Copy("list2.txt"))
        f.Button8.PerformClick()
        Assert.Equal({"1.0000  3"}, f.ListBox7.Items.Cast(Of String)())
        Assert.Contains(Enumerable.Range(101, 999), Function(x) Pixel(f, x, 627) = Color.Black.ToArgb())
        Assert.Equal(Color.Red.ToArgb(), Pixel(f, 576, 600))
        f.Close()
    End Sub

    <Fact>
    Sub AutoHdx_TriesEachCountDownToOneAndKeepsTheBest()
        Dim f = Located("c 8 1+ ")
        Assert.Equal(18, f.NumericUpDown1.Value)
        f.Button28.PerformClick()
        Assert.Equal(3, f.NumericUpDown1.Value)
        Assert.Equal(19, f.ListBox7.Items.Count)
        Assert.Equal("1.0000  3", f.ListBox7.Items(18))
        f.Close()
    End Sub

    <Fact>
    Sub LocateAllHdx_AddsEachScoredRowWithItsExchangeCount()
        Dim f = Located("c 5 1+ ")
        f.ComboBox11.Text = "0.9"
        f.Button21.PerformClick()
        f.Button29.PerformClick()
        Dim rows = f.ListBox5.Items.Cast(Of String)().Select(Function(r) Split(r, " ")).ToList()
        Assert.Equal({"c 5", "c 8", "z 6", "c 12", "z 10"}, rows.Select(Function(r) r(0) & " " & r(1)))
        Assert.All(rows, Sub(r) Assert.Equal({"1.0000", "3"}, {r(6), r(8)}))
        f.Close()
    End Sub

    <Fact>
    Sub FragmentListHdx2_AddSaveAppendClearLoadRemove()
        Dim f = Located("c 8 1+ ")
        f.Button28.PerformClick()
        CheckFragmentList(f, f.ListBox5, f.Button9, f.Button10, f.Button26, f.Button30, f.Button15, f.Button18,
                          "c 8 1+ 890.9334 1.0000 893.3487 1.0000 18 3 15 N 9", list2.Replace(".txt", "_HDXfragments.txt"))
    End Sub

    <Fact>
    Sub LocateHdx3_ScoresTheExchangeCountAndDrawsPattern()
        Dim f = Located("c 8 1+ ")
        f.NumericUpDown2.Value = 5
        f.Button20.PerformClick()
        Assert.Equal({"1.0000  5"}, f.ListBox8.Items.Cast(Of String)())
        Assert.Equal({"893.4184 249.2", "894.4247 557.5", "895.4310 600.0", "896.4373 239.4", "897.4436 64.7"}, Selected(f.ListBox3))
        ' 895.4310 lies at x 578 of panel 3, whose axis is at y 940.
        Assert.Equal(Color.Red.ToArgb(), Pixel(f, 578, 910))
        f.Close()
    End Sub

    <Fact>
    Sub FragmentListHdx3_AddSaveAppendClearLoadRemove()
        Dim f = Located("c 8 1+ ")
        f.NumericUpDown2.Value = 5
        f.Button20.PerformClick()
        CheckFragmentList(f, f.ListBox6, f.Button12, f.Button11, f.Button27, f.Button31, f.Button16, f.Button19,
                          "c 8 1+ 894.9585 1.0000 18 5 13 N 9", list3.Replace(".txt", "_HDXfragments.txt"))
    End Sub

    <Fact>
    Sub Locate_PatternAtTheEndOfTheMassList_ScoresItOnEachList()
        Dim f = Predicted("list1.txt")
        SelectRow(f, "c 8 1+ ")
        ' List 1 ending with the c8 envelope, then with one more peak just past it.
        For Each last In {New String() {}, New String() {"900.0000" & vbTab & "10.0"}}
            ClickOpen(f.Button2, Trimmed("list1.txt", last))
            f.Button7.PerformClick()
            Assert.Equal("1.0000", f.TextBox2.Text)
        Next
        ClickOpen(f.Button3, Trimmed("list2.txt", {}))
        f.NumericUpDown1.Value = 3
        f.Button8.PerformClick()
        Assert.Equal({"1.0000  3"}, f.ListBox7.Items.Cast(Of String)())
        ' List 1 ending with the c5 monoisotopic peak measured 0.005 low: no peak reaches the
        ' pattern, and the scan takes the list's last peak.
        Dim ending = Copy("list1.txt")
        File.WriteAllLines(ending, File.ReadAllLines(ending).Take(2).Concat({"447.2146" & vbTab & "1000.0"}))
        ClickOpen(f.Button2, ending)
        SelectRow(f, "c 5 1+ ")
        f.Button7.PerformClick()
        Assert.Equal({2}, f.ListBox1.SelectedIndices.Cast(Of Integer)())
        f.Close()
    End Sub

    ''' <summary>A copy of a data file without its last two peaks (the noise above every envelope), then the given lines.</summary>
    Private Shared Function Trimmed(name As String, last As String()) As String
        Dim target = Copy(name)
        Dim lines = File.ReadAllLines(target)
        File.WriteAllLines(target, lines.Take(lines.Length - 2).Concat(last))
        Return target
    End Function

    ''' <summary>
    ''' Adds the selected fragment (giving the row), saves the list beside its mass list, appends
    ''' it, clears it, loads the file back, and removes the first row.
    ''' </summary>
    Private Shared Sub CheckFragmentList(f As Form1, list As ListBox, add As Button, save As Button, append As Button,
                                         clear As Button, load As Button, remove As Button, row As String, written As String)
        add.PerformClick()
        Assert.Equal({row}, list.Items.Cast(Of String)())
        Assert.True(ClickMessage(save))
        Assert.Equal({row.Replace(" ", vbTab)}, File.ReadAllLines(written))
        Assert.True(ClickMessage(append))
        Assert.Equal({row.Replace(" ", vbTab), row.Replace(" ", vbTab)}, File.ReadAllLines(written))
        clear.PerformClick()
        Assert.Empty(list.Items)
        ClickOpen(load, written)
        Assert.Equal({row, row}, list.Items.Cast(Of String)())
        list.SelectedIndex = 0
        remove.PerformClick()
        Assert.Equal({row}, list.Items.Cast(Of String)())
        f.Close()
    End Sub

End Class
