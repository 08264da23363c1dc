' Edits, scores and saves the fragment-ion entries listed in ListBox4. Recalculate_R21 matches the
' peaks selected in ListBox1 against pattern entries p to q and writes an R2-style fit score to
' TextBox2. Add_Fragment_R2_noHDX appends that text to the selected entry, and
' Remove_Fragment_R2_noHDX cuts the entry back to its first four space-separated fields.
' Append_Fragment_noHDX writes every entry to a file named after filename1. All of these methods
' use the shared fields line and sl as scratch space.
Imports System.IO

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Private Sub Remove_Fragment_R2_noHDX()
        line = ""
        line = ListBox4.SelectedItem

        If line = "" Then
            MsgBox("Select fragment ion to remove R2 value.")
            Exit Sub
        End If

        sl = Split(line, " ")
        line = sl(0) & " " & sl(1) & " " & sl(2) & " " & sl(3)
        ListBox4.Items.Item(ListBox4.SelectedIndex) = line

        ListBox4.Update()

    End Sub

    Private Sub Add_Fragment_R2_noHDX()
        line = ""
        line = ListBox4.SelectedItem

        If line = "" Then
            MsgBox("Select fragment ion to add R2 value.")
            Exit Sub
        End If

        sl = Split(line, " ")

        ' If neither box is checked, the entry is replaced in place. Each checked box instead
        ' inserts a new entry at the same index below the selection, so the CheckBox3 line ends up
        ' above the CheckBox2 line.
        If CheckBox2.CheckState = CheckState.Unchecked And CheckBox3.CheckState = CheckState.Unchecked Then
            line = sl(0) & " " & sl(1) & " " & sl(2) & " " & sl(3) & " " & TextBox2.Text
            ListBox4.Items.Item(ListBox4.SelectedIndex) = line
        End If

        If CheckBox2.CheckState <> CheckState.Unchecked Then
            ' The first character of the first field is kept and "-210" is added to it. The values
            ' c2, c1 and c0 follow with two decimals; the CheckBox3 branch uses the reverse order.
            line = Mid(sl(0), 1, 1) & "-210 " & sl(1) & " " & sl(2) & " " & sl(3) & " " & TextBox2.Text & Format(c2, " 0.00") & Format(c1, " 0.00") & Format(c0, " 0.00")
            ListBox4.Items.Insert(ListBox4.SelectedIndex + 1, line)
        End If

        If CheckBox3.CheckState <> CheckState.Unchecked Then
            line = Mid(sl(0), 1, 1) & "+012 " & sl(1) & " " & sl(2) & " " & sl(3) & " " & TextBox2.Text & Format(c0, " 0.00") & Format(c1, " 0.00") & Format(c2, " 0.00")
            ListBox4.Items.Insert(ListBox4.SelectedIndex + 1, line)
        End If

        ListBox4.Update()
    End Sub

    Private Sub Append_Fragment_noHDX()
        For i = 1 To ListBox4.Items.Count
            line = ListBox4.Items.Item(i - 1)
            ' Spaces become tabs to make a tab-separated row. Appending adds to any existing file
            ' instead of replacing it.
            line = line.Replace(" ", vbTab) & vbNewLine
            ' The last four characters of filename1 are dropped, so "run.txt" becomes
            ' "run_noHDXfragments.txt".
            My.Computer.FileSystem.WriteAllText(Mid(filename1, 1, Len(filename1) - 4) & "_noHDXfragments.txt", line, True)
        Next

        MsgBox("noHDX fragments are appended to file: " & Mid(filename1, 1, Len(filename1) - 4) & "_noHDXfragments.txt")

    End Sub

    Public Sub Recalculate_R21()
        Dim sumRes, sumTot, avInt, maxInt As Double
        Dim n, nMatch As Integer
        Dim mlist(), Ilist() As Double

        n = ListBox1.SelectedItems.Count
        ' Each array gets n+1 slots, but only slots 0 to n-1 are filled.
        ReDim mlist(n), Ilist(n)

        For i = 0 To n - 1
            sl = Split(ListBox1.SelectedItems(i), " ")
            mlist(i) = Val(sl(0))
            Ilist(i) = Val(sl(1))
        Next


        For k = p To q
            For i = 0 To n - 1
                ' A peak can match several pattern entries and is counted once for each match.
                If Math.Abs(mpatt(k) - mlist(i)) < mt Then
                    If cpatt(k) > intcutoff Then
                        If Ilist(i) > maxInt Then
                            maxInt = Ilist(i)
                        End If
                        avInt += Ilist(i)
                        nMatch += 1
                    End If
                End If
            Next
        Next

        ' Mean of the normalised matched intensities, divided by the matched peaks as in
        ' Locate_Fragment. Example: peaks 50 and 100 matched gives 150 / 2 / 100 = 0.75.
        avInt = avInt / nMatch / maxInt

        For k = p To q
            For i = 0 To n - 1
                If Math.Abs(mpatt(k) - mlist(i)) < mt Then
                    If cpatt(k) > intcutoff Then
                        sumRes += (Ilist(i) / maxInt - cpatt(k)) ^ 2
                        sumTot += (Ilist(i) / maxInt - avInt) ^ 2
                    End If
                End If
            Next
        Next

        ' The score is 1 minus the residual sum over the total sum; for example, sumRes 0.02 and
        ' sumTot 0.1 give 0.8.
        r21 = 1 - sumRes / sumTot
        TextBox2.Text = Format(r21, "0.0000")
    End Sub
End Class
