' Manages a list of candidate fragments and two lists of HDX fragments on the form through button
' handlers. A text file of fragments is loaded into ListBox4 with tabs turned into spaces. Picking
' a row and clicking an add button builds a space-separated row from that row's fields, form-level
' values such as mpattav, r22 or r23 and tepmax, and the numeric selectors, then adds it to
' ListBox5 or ListBox6. Either HDX list can be loaded, edited, cleared, written or appended to a
' tab-delimited file named after filename2 or filename3. The handlers share form-level fields such
' as line, sl and filename, and VB file number 1, and the remaining handlers forward clicks to
' routines of the form.
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    'Reading in the list of HDX fragments

    Private Sub Add_Fragment_HDX() Handles Button9.Click
        'Get current fragment from list 4
        line = ListBox4.SelectedItem
        ' The row is split on single spaces, which works because loaded tabs were already turned
        ' into spaces; two spaces in a row give an empty field.
        sl = Split(line, " ")
        ' No selection splits into one empty field; a row needs type, length, charge and m/z.
        If sl.Length < 4 Then MsgBox("Select fragment ion to add.") : Exit Sub
        ' Fields after the fifth are dropped. A line with four fields takes its fifth field from
        ' TextBox2.
        If sl.Length > 4 Then
            line = sl(0) & " " & sl(1) & " " & sl(2) & " " & sl(3) & " " & sl(4)
        Else
            line = sl(0) & " " & sl(1) & " " & sl(2) & " " & sl(3) & " " & TextBox2.Text
        End If
        ' Str puts a leading space before a non-negative number, so the last three values carry
        ' their own separators; the last is tepmax minus both selectors, e.g. tepmax 30 with
        ' selectors 4 and 2 appends " 30 6 24".
        line = line & " " & Format(mpattav, "####.0000") & " " & Format(r22, "0.0000") & Str(tepmax) _
         & Str(NumericUpDown1.Value + NumericUpDown3.Value) _
         & Str(tepmax - NumericUpDown1.Value - NumericUpDown3.Value)
        ' The fragment type is the first character of the first field, so y7 counts as y; a type
        ' other than a, b, c, x, y or z gets neither a terminus nor a position.
        it1 = Mid(sl(0), 1, 1)
        If it1 = "a" Or it1 = "b" Or it1 = "c" Then
            line = line & " " & "N"
        End If
        If it1 = "y" Or it1 = "x" Or it1 = "z" Then
            line = line & " " & "C"
        End If
        ' Positions count from the N terminus for a, b and c and from the C terminus for x, y and
        ' z; with nf 20 and fr 5, a or b gives 5, c gives 6, y or x gives 16 and z gives 17.
        If it1 = "a" Or it1 = "b" Then line = line & Str(fr)
        If it1 = "c" Then line = line & Str(fr + 1)
        If it1 = "y" Or it1 = "x" Then line = line & Str(nf - fr + 1)
        If it1 = "z" Then line = line & Str(nf - fr + 2)
        'Add fragment to list
        ListBox5.Items.Add(line)

    End Sub

    Private Sub Remove_Fragment_HDX() Handles Button18.Click
        'remove existing HDX fragment from list
        ListBox5.Items.Remove(ListBox5.SelectedItem)
    End Sub

    ''' <summary>
    ''' Builds a row for ListBox6 like Add_Fragment_HDX, but keeps only the first three fields, uses
    ''' r23 with NumericUpDown2 and NumericUpDown4, and classifies by the form-level value it rather
    ''' than by the row's first character.
    ''' </summary>
    Private Sub Add_Fragment_HDX2() Handles Button12.Click
        'Get current fragment from list 4
        line = ListBox4.SelectedItem
        sl = Split(line, " ")
        ' Fewer than three fields, as when nothing is selected, stops here before any field is
        ' read.
        If sl.Length < 3 Then MsgBox("Select fragment ion to add.") : Exit Sub
        line = sl(0) & " " & sl(1) & " " & sl(2) & " " _
        & Format(mpattav, "####.0000") & " " & Format(r23, "0.0000") & Str(tepmax) _
         & Str(NumericUpDown2.Value + NumericUpDown4.Value) _
         & Str(tepmax - NumericUpDown2.Value - NumericUpDown4.Value)
        ' Only these exact strings give a terminus and position; a+1 and a+2 are placed like a,
        ' y-1 and y-2 like y, and any other value of it adds neither.
        If it = "a" Or it = "a+1" Or it = "a+2" Or it = "b" Or it = "c" Then
            line = line & " " & "N"
        End If
        If it = "y" Or it = "y-1" Or it = "y-2" Or it = "x" Or it = "z" Then
            line = line & " " & "C"
        End If
        If it = "a" Or it = "a+1" Or it = "a+2" Or it = "b" Then line = line & Str(fr)
        If it = "c" Then line = line & Str(fr + 1)
        If it = "y" Or it = "y-1" _
        Or it = "y-2" Or it = "x" Then line = line & Str(nf - fr + 1)
        If it = "z" Then line = line & Str(nf - fr + 2)
        'Add fragment to list
        ListBox6.Items.Add(line)

    End Sub

    Private Sub Remove_Fragment_HDX2() Handles Button19.Click
        'remove existing HDX fragment from list
        ListBox6.Items.Remove(ListBox6.SelectedItem)
    End Sub

    ''' <summary>
    ''' The chosen file replaces the whole list, and tabs become spaces so the add handlers can
    ''' split each row on spaces.
    ''' </summary>
    Private Sub Load_Fragments(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        'Used to load a proteome file with fragments
        Dim fd As OpenFileDialog = New OpenFileDialog()
        fd.InitialDirectory = CurDir()
        fd.Multiselect = False
        fd.Filter = "txt files (*.txt)|*.txt|All files (*.*)|*.*"
        ' The list is cleared once a file is chosen, so cancelling keeps it.
        If fd.ShowDialog() <> DialogResult.OK Then Exit Sub
        ListBox4.Items.Clear()
        filename = fd.FileName
        ' File number 1 is used by every loader and saver here, and each closes it when finished,
        ' since opening a number that is still open fails.
        FileOpen(1, filename, OpenMode.Input)
        While Not EOF(1)
            line = LineInput(1)
            line = line.Replace(vbTab, (" "))
            ListBox4.Items.Add(line)
        End While
        FileClose(1)

    End Sub

    Private Sub Load_Fragment_HDX(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button15.Click
        'Used to load a HDX fragments file
        Dim fd As OpenFileDialog = New OpenFileDialog()
        fd.InitialDirectory = CurDir()
        fd.Multiselect = False
        fd.Filter = "txt files (*.txt)|*.txt|All files (*.*)|*.*"
        If fd.ShowDialog() <> DialogResult.OK Then Exit Sub
        ' Rows loaded here go into ListBox5 as stored, without being rebuilt by the add handler.
        ListBox5.Items.Clear()
        filename = fd.FileName
        FileOpen(1, filename, OpenMode.Input)
        While Not EOF(1)
            line = LineInput(1)
            line = line.Replace(vbTab, (" "))
            ListBox5.Items.Add(line)
        End While
        FileClose(1)

    End Sub

    Private Sub Save_Fragment_HDX() Handles Button10.Click
        'Used to save the file with HDX fragments
        FileOpen(1, Mid(filename2, 1, Len(filename2) - 4) & "_HDXfragments.txt", OpenMode.Output)
        For i = 1 To ListBox5.Items.Count
            'Change spaces to tabs
            line = ListBox5.Items.Item(i - 1)
            ' Spaces turn back into tabs, so the file is tab-delimited and loads again as the same
            ' rows; a space inside a field also becomes a tab.
            line = line.Replace(" ", vbTab)
            PrintLine(1, line)
        Next i
        FileClose(1)
        MsgBox("HDX fragments are written to file: " _
         & Mid(filename2, 1, Len(filename2) - 4) & "_HDXfragments.txt")

    End Sub

    Private Sub Append_Fragment_HDX() Handles Button26.Click
        'Used to append a file with HDX fragments
        For i = 1 To ListBox5.Items.Count
            'Change spaces to tabs
            line = ListBox5.Items.Item(i - 1)
            ' Each row gets its own line break and its own WriteAllText call, which creates the
            ' file if absent and otherwise writes after its end, so clicking twice stores every
            ' row twice.
            line = line.Replace(" ", vbTab) & vbCrLf
            My.Computer.FileSystem.WriteAllText(Mid(filename2, 1, Len(filename2) - 4) & "_HDXfragments.txt" _
            , line, True)
        Next i
        MsgBox("HDX fragments are appended to file: " _
         & Mid(filename2, 1, Len(filename2) - 4) & "_HDXfragments.txt")
    End Sub

    Private Sub Fragment_HDX_Clear() Handles Button30.Click
        'Used to clear the list with HDX fragments
        ListBox5.Items.Clear()
    End Sub

    ''' <summary>
    ''' Same steps as Load_Fragment_HDX, but the rows fill ListBox6.
    ''' </summary>
    Private Sub Load_Fragment_HDX2(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button16.Click
        'Used to load a 2nd HDX fragment file
        Dim fd As OpenFileDialog = New OpenFileDialog()
        fd.InitialDirectory = CurDir()
        fd.Multiselect = False
        fd.Filter = "txt files (*.txt)|*.txt|All files (*.*)|*.*"
        If fd.ShowDialog() <> DialogResult.OK Then Exit Sub
        ListBox6.Items.Clear()
        filename = fd.FileName
        FileOpen(1, filename, OpenMode.Input)
        While Not EOF(1)
            line = LineInput(1)
            line = line.Replace(vbTab, (" "))
            ListBox6.Items.Add(line)
        End While
        FileClose(1)

    End Sub

    Private Sub Save_Fragment_HDX2() Handles Button11.Click
        'Used to save the file with 2nd set of HDX fragments
        FileOpen(1, Mid(filename3, 1, Len(filename3) - 4) & "_HDXfragments.txt", OpenMode.Output)
        For i = 1 To ListBox6.Items.Count
            'Change spaces to tabs
            line = ListBox6.Items.Item(i - 1)
            line = line.Replace(" ", vbTab)
            PrintLine(1, line)
        Next i
        FileClose(1)
        MsgBox("HDX fragments are written to file: " _
         & Mid(filename3, 1, Len(filename3) - 4) & "_HDXfragments.txt")

    End Sub

    Private Sub Append_Fragment_HDX2() Handles Button27.Click
        'Used to append a file with the 2nd set of HDX fragments
        For i = 1 To ListBox6.Items.Count
            'Change spaces to tabs
            line = ListBox6.Items.Item(i - 1)
            line = line.Replace(" ", vbTab) & vbCrLf
            ' Appends to the file named from filename3, one call per row, just as the first set
            ' does with filename2.
            My.Computer.FileSystem.WriteAllText(Mid(filename3, 1, Len(filename3) - 4) & "_HDXfragments.txt" _
            , line, True)
        Next i
        MsgBox("HDX fragments are appended to file: " _
         & Mid(filename3, 1, Len(filename3) - 4) & "_HDXfragments.txt")
    End Sub

    Private Sub Fragment_HDX2_Clear() Handles Button31.Click
        'Used to clear the list with the 2nd set of HDX fragments
        ListBox6.Items.Clear()
    End Sub

    ''' <summary>
    ''' These handlers only forward each click to a routine of the form, passing no arguments.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Predict_Fragments()
    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        Locate_Fragment()
    End Sub

    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        Locate_Fragment_HDX()
    End Sub

    Private Sub Button20_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button20.Click
        Locate_Fragment_HDX2()
    End Sub

    Private Sub Button13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button13.Click
        Recalculate_R22()
    End Sub

    Private Sub Button14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button14.Click
        Recalculate_R23()
    End Sub

    Private Sub Button17_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button17.Click
        Recalculate_R21()
    End Sub

    Private Sub Button21_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button21.Click
        Locate_All_Fragments()
    End Sub

    Private Sub Button22_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button22.Click
        Save_Fragments_noHDX()
    End Sub

    Private Sub Button23_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button23.Click
        Append_Fragment_noHDX()
    End Sub

    Private Sub Button24_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button24.Click
        Remove_Fragment_R2_noHDX()
    End Sub

    Private Sub Button25_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button25.Click
        Add_Fragment_R2_noHDX()
    End Sub

    Private Sub Button28_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button28.Click
        Locate_Fragment_HDX_Auto()
    End Sub

    Private Sub Button29_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button29.Click
        Locate_Fragment_HDX_Auto_All()
    End Sub

End Class
