' Form startup sets the layout of three stacked plot panels, creates the picture box and the
' bitmap `g` draws on, fills the option combo boxes, loads a default sequence and a per-slot
' `abund` table, then runs `predict_teps`. Button handlers replace the sequence text or one of
' three mass lists; each mass list is read from a tab-separated file into 1-based arrays
' (`m1`/`int1`, `m2`/`int2`, `m3`/`int3`), after which `drawms` is called. `drawms1` and `drawms2`
' draw axes and one vertical stick per peak inside `mmin`..`mmax`, scaled by `mr` and the panel's
' maximum intensity. Every reader uses file number 1, so only one file can be open at a time. `g`
' and `bm` must exist before any drawing, so Load has to run first.
Imports System.IO

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs once before the form is shown; every later handler and drawing routine depends on the
    ''' state set here.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load


        ' Every panel shares one plot height and width in pixels; the left edges are all at x =
        ' 100.
        maxh = 280
        maxw = 1000

        ltx = 100
        lty = 40

        ltx2 = 100
        ' Each panel starts one plot height plus a 30 px gap below the previous one: lty2 = 40 +
        ' 280 + 30 = 350.
        lty2 = lty + maxh + 30

        ltx3 = 100
        ' With the same rule, lty3 = 350 + 280 + 30 = 660, so the third plot's axis lies at y =
        ' 940, inside the 1000 px bitmap.
        lty3 = lty2 + maxh + 30

        ' The picture box covers the form from the top-left corner, at the same size as the
        ' bitmap.
        pb = New PictureBox
        pb.Size = New Size(1600, 1000)
        pb.Location = New Point(0, 0)

        Controls.Add(pb)
        ms = New MemoryStream

        ' All plots are drawn through `g` onto this bitmap; the drawing routines never draw to the
        ' control directly.
        bm = New Bitmap(1600, 1000) '(imageWidth, imageHeight)
        g = Graphics.FromImage(bm)

        ' Mouse presses on the picture box go to `pb_MouseDown` and `pb_MouseUp`.
        AddHandler pb.MouseDown, AddressOf Me.pb_MouseDown
        AddHandler pb.MouseUp, AddressOf Me.pb_MouseUp


        ComboBox1.Items.Add("a")
        ComboBox1.Items.Add("b")
        ComboBox1.Items.Add("c")
        ComboBox1.Items.Add("x")
        ComboBox1.Items.Add("y")
        ComboBox1.Items.Add("z")

        ComboBox1.Items.Add("a,x")
        ComboBox1.Items.Add("b,y")
        ComboBox1.Items.Add("c,z")
        ComboBox1.Items.Add("a,b,c")
        ComboBox1.Items.Add("x,y,z")
        ComboBox1.Items.Add("a,b,c,x,y,z")
        ComboBox1.Items.Add("protein")
        ComboBox1.Items.Add("a+1")
        ComboBox1.Items.Add("a+2")
        ComboBox1.Items.Add("y-1")
        ComboBox1.Items.Add("y-2")
        ComboBox1.Text = "c,z"

        ComboBox2.Items.Add(1)
        ComboBox2.Items.Add(2)
        ComboBox2.Items.Add(3)
        ComboBox2.Items.Add(4)
        ComboBox2.Items.Add(5)
        ComboBox2.Text = "1"

        ComboBox3.Items.Add(1)
        ComboBox3.Items.Add(2)
        ComboBox3.Items.Add(3)
        ComboBox3.Items.Add(4)
        ComboBox3.Items.Add(5)
        ComboBox3.Items.Add(10)
        ComboBox3.Items.Add(15)
        ComboBox3.Text = "10"


        ComboBox4.Items.Add(300)
        ComboBox4.Items.Add(400)
        ComboBox4.Items.Add(500)
        ComboBox4.Text = "200"


        ComboBox5.Items.Add(1000)
        ComboBox5.Items.Add(2000)
        ComboBox5.Items.Add(3000)
        ComboBox5.Text = "3000"

        ComboBox6.Items.Add(0.01)
        ComboBox6.Items.Add(0.02)
        ComboBox6.Items.Add(0.03)
        ComboBox6.Items.Add(0.05)
        ComboBox6.Items.Add(0.08)
        ComboBox6.Text = "0.01"

        ComboBox7.Items.Add(0.01)
        ComboBox7.Items.Add(0.02)
        ComboBox7.Items.Add(0.03)
        ComboBox7.Items.Add(0.05)
        ComboBox7.Items.Add(0.08)
        ComboBox7.Text = "0.01"

        ComboBox9.Items.Add(0.01)
        ComboBox9.Items.Add(0.02)
        ComboBox9.Items.Add(0.03)
        ComboBox9.Items.Add(0.05)
        ComboBox9.Items.Add(0.08)
        ComboBox9.Text = "0.01"


        ComboBox8.Items.Add(78.0)
        ComboBox8.Items.Add(79.0)
        ComboBox8.Items.Add(80.0)
        ComboBox8.Text = "80.0"

        ComboBox10.Items.Add(0)
        ComboBox10.Items.Add(5)
        ComboBox10.Items.Add(10)
        ComboBox10.Items.Add(15)
        ComboBox10.Items.Add(25)
        ComboBox10.Items.Add(50)
        ComboBox10.Text = "10"

        ComboBox11.Items.Add(0.5)
        ComboBox11.Items.Add(0.6)
        ComboBox11.Items.Add(0.7)
        ComboBox11.Items.Add(0.8)
        ComboBox11.Items.Add(0.9)
        ComboBox11.Items.Add(0.99)
        ComboBox11.Text = "0.1"

        ComboBox12.Items.Add(1)
        ComboBox12.Items.Add(2)
        ComboBox12.Items.Add(3)
        ComboBox12.Items.Add(4)
        ComboBox12.Items.Add(5)
        ComboBox12.Items.Add(6)
        ComboBox12.Text = "1"


        TextBox1.Text = "GLSDGEWQQVLNVWGKVEADIAGHGQEVLIRLFTGHPETLEKFDKFKHLKTEAEMKASEDLKKHGTVVLTALGGILKKKGHHEAELKPLAQSHATKHKIPIKYLEFISDAIIHVLHSKHPGDFGADAQGAMTKALELFRNDIAAKYKELGFQG"
        TextBox2.Text = ""

        TextBox1.Select(0, 0)
        CheckBox1.Checked = True

        ' The five choices are the sequence length minus 4, 3, 2, 1 and 0, and the full length is
        ' the default; `Load_Sequence` rebuilds this same list after a new file.
        ComboBox13.Items.Add(TextBox1.Text.Length - 4)
        ComboBox13.Items.Add(TextBox1.Text.Length - 3)
        ComboBox13.Items.Add(TextBox1.Text.Length - 2)
        ComboBox13.Items.Add(TextBox1.Text.Length - 1)
        ComboBox13.Items.Add(TextBox1.Text.Length)
        ComboBox13.Text = Str(TextBox1.Text.Length)

        ' The first index picks a row and the second a slot within it; rows 4 and 5 fill three and
        ' four slots, the others two.
        abund(1, 1) = 98.8922
        abund(1, 2) = 1.1078

        abund(2, 1) = 99.9844
        abund(2, 2) = 0.0156

        abund(3, 1) = 99.6337
        abund(3, 2) = 0.3663

        abund(4, 1) = 99.7628
        abund(4, 2) = 0.0372
        abund(4, 3) = 0.2

        abund(5, 1) = 95.018
        abund(5, 2) = 0.75
        abund(5, 3) = 4.215
        abund(5, 4) = 0.017

        abund(6, 1) = 23.1
        abund(6, 2) = 76.9

        abund(7, 1) = 23.1
        abund(7, 2) = 76.9

        ' The prediction runs once here, after the sequence and every option box have values.
        predict_teps()
    End Sub

    ''' <summary>
    ''' Checking either box clears the other, so at most one is checked; the cleared box fires its
    ''' own handler, which does nothing because that box is now unchecked, so the two handlers never
    ''' loop.
    ''' </summary>
    Private Sub Uncheck_012(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox2.CheckedChanged
        If CheckBox2.CheckState <> CheckState.Unchecked Then CheckBox3.CheckState = CheckState.Unchecked
    End Sub
    Private Sub Uncheck_210(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox3.CheckedChanged
        If CheckBox3.CheckState <> CheckState.Unchecked Then CheckBox2.CheckState = CheckState.Unchecked
    End Sub

    Private Sub Load_Sequence(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        Dim fd As OpenFileDialog = New OpenFileDialog()

        ' The dialog opens in the process's current directory.
        fd.InitialDirectory = CurDir()
        fd.Multiselect = False
        fd.Filter = "txt files (*.txt)|*.txt|All files (*.*)|*.*"


        ' The box is cleared once a file is chosen, so cancelling keeps the sequence.
        If fd.ShowDialog() <> DialogResult.OK Then Exit Sub
        TextBox1.Clear()

        filename = fd.FileName

        ' `LineInput` drops line endings, so a sequence split over several lines is joined into
        ' one string with no breaks.
        FileOpen(1, filename, OpenMode.Input)
        Do Until EOF(1) = True
            line = LineInput(1)

            TextBox1.AppendText(line)

        Loop

        FileClose(1)

        ' The length choices are rebuilt to match the new sequence, and then the prediction runs
        ' again.
        ComboBox13.Items.Clear()
        ComboBox13.Items.Add(TextBox1.Text.Length - 4)
        ComboBox13.Items.Add(TextBox1.Text.Length - 3)
        ComboBox13.Items.Add(TextBox1.Text.Length - 2)
        ComboBox13.Items.Add(TextBox1.Text.Length - 1)
        ComboBox13.Items.Add(TextBox1.Text.Length)
        ComboBox13.Text = Str(TextBox1.Text.Length)

        predict_teps()

    End Sub

    ''' <summary>
    ''' Two passes over the file: the first counts tab lines to size the arrays, the second fills
    ''' them.
    ''' </summary>
    Private Sub Load_MassList1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

        Dim fd As OpenFileDialog = New OpenFileDialog()

        fd.InitialDirectory = CurDir()
        fd.Multiselect = False

        If fd.ShowDialog() <> DialogResult.OK Then Exit Sub
        ListBox1.Items.Clear()

        filename1 = fd.FileName

        FileOpen(1, filename1, OpenMode.Input)
        Try
            nm1 = 0
            ' Only lines with a tab between mass and intensity are peaks; blank lines and lines
            ' without a tab are skipped in both passes.
            Do Until EOF(1)
                If InStr(LineInput(1), vbTab) > 0 Then nm1 = nm1 + 1
            Loop
            ' Rewinds file 1 to its first byte so that the second pass reads from the start.
            Seek(1, 1)
            ' `ReDim` with upper bound `nm1` gives `nm1 + 1` slots; slot 0 is never used, so peaks
            ' sit at 1..`nm1`. With no tab lines, the fill loop does not run and the plot gets no
            ' sticks.
            ReDim m1(nm1)
            ReDim int1(nm1)
            For i = 1 To nm1
                ' Skips lines without a tab; because the count came from the same test, the loop
                ' finds exactly `nm1` lines. Fields after a second tab are ignored.
                Do : line = LineInput(1) : Loop Until InStr(line, vbTab) > 0
                ' Mass and intensity are split by the tab. Val turns non-numeric text into 0.
                sl = Split(line, vbTab)
                m1(i) = Val(sl(0))
                int1(i) = Val(sl(1))
                ListBox1.Items.Add(sl(0) + " " + sl(1))

            Next

        Finally
            ' File number 1 is closed even when reading fails, so later loads can open it.
            FileClose(1)
        End Try

        ' Redraws after the arrays have been replaced, so the plot matches the new list.
        drawms()

    End Sub
    ''' <summary>
    ''' Same two-pass reading as `Load_MassList1`, filling `m2`/`int2` and `ListBox2` for the second
    ''' plot.
    ''' </summary>
    Private Sub Load_MassList2(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click


        Dim fd As OpenFileDialog = New OpenFileDialog()

        fd.InitialDirectory = CurDir()
        fd.Multiselect = False
        If fd.ShowDialog() <> DialogResult.OK Then Exit Sub
        ListBox2.Items.Clear()

        filename2 = fd.FileName

        FileOpen(1, filename2, OpenMode.Input)
        Try
            nm2 = 0
            Do Until EOF(1)
                If InStr(LineInput(1), vbTab) > 0 Then nm2 = nm2 + 1
            Loop
            Seek(1, 1)
            ReDim m2(nm2)
            ReDim int2(nm2)
            For i = 1 To nm2
                Do : line = LineInput(1) : Loop Until InStr(line, vbTab) > 0
                sl = Split(line, vbTab)
                m2(i) = Val(sl(0))
                int2(i) = Val(sl(1))
                ListBox2.Items.Add(sl(0) + " " + sl(1))

            Next
        Finally
            FileClose(1)
        End Try

        drawms()

    End Sub
    ''' <summary>
    ''' Same two-pass reading again, filling `m3`/`int3` and `ListBox3` for the third plot.
    ''' </summary>
    Private Sub Load_MassList3(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click

        Dim fd As OpenFileDialog = New OpenFileDialog()

        fd.InitialDirectory = CurDir()
        fd.Multiselect = False
        If fd.ShowDialog() <> DialogResult.OK Then Exit Sub
        ListBox3.Items.Clear()

        filename3 = fd.FileName

        FileOpen(1, filename3, OpenMode.Input)
        Try
            nm3 = 0
            Do Until EOF(1)
                If InStr(LineInput(1), vbTab) > 0 Then nm3 = nm3 + 1
            Loop
            Seek(1, 1)
            ReDim m3(nm3)
            ReDim int3(nm3)


            For i = 1 To nm3
                Do : line = LineInput(1) : Loop Until InStr(line, vbTab) > 0
                sl = Split(line, vbTab)
                m3(i) = Val(sl(0))
                int3(i) = Val(sl(1))
                ListBox3.Items.Add(sl(0) + " " + sl(1))

            Next
        Finally
            FileClose(1)
        End Try

        drawms()

    End Sub


    ''' <summary>
    ''' Draws the first panel; `mmin`, `mmax`, `mr` and `maxint1z` must already be set, because they
    ''' fix the axis labels and every scale.
    ''' </summary>
    Public Sub drawms1()

        ' The x-axis runs along the bottom of the plot and the y-axis along its left edge.
        g.DrawLine(Pens.Black, ltx, maxh + lty, maxw + ltx, maxh + lty)
        g.DrawLine(Pens.Black, ltx, lty, ltx, maxh + lty)

        drs = Str(maxint1z)
        pp = InStr(drs, ".")
        ' The fraction is cut off, not rounded: `Str(1234.56)` gives " 1234.56", `pp` = 6, and
        ' `Mid` keeps " 1234".
        If pp > 0 Then drs = Mid(drs, 1, pp - 1)
        g.DrawString(drs, df, Brushes.Black, ltx, lty)

        drs = Str(mmin)
        pp = InStr(drs, ".")
        If pp > 0 Then drs = Mid(drs, 1, pp - 1)
        g.DrawString(drs, df, Brushes.Black, ltx - 10, maxh + lty)

        drs = Str(mmax)
        pp = InStr(drs, ".")
        If pp > 0 Then drs = Mid(drs, 1, pp - 1)
        g.DrawString(drs, df, Brushes.Black, maxw - 20 + ltx, maxh + lty)

        ' Only peaks strictly between `mmin` and `mmax` are drawn; a peak exactly at either bound
        ' is skipped.
        For i1 = 1 To nm1
            If m1(i1) > mmin And m1(i1) < mmax Then

                ' Mass maps linearly onto the 1000 px axis: with `mmin` = 500 and `mr` = 100, a
                ' mass of 550 gives x = 100 + Round(50 × 1000 / 100) = 600.
                x1 = ltx + Math.Round((m1(i1) - mmin) * maxw / mr)
                x2 = x1
                y1 = lty + maxh
                ' Height is in proportion to the panel maximum: an intensity of half of `maxint1z`
                ' gives y2 = 40 + 280 − 140 = 180, that is, 140 px tall.
                y2 = lty + maxh - int1(i1) * maxh / maxint1z
                g.DrawLine(Pens.Black, x1, y1, x2, y2)


                ' Mass labels appear only when `mr` is 50 or less.
                If mr <= 50 Then
                    ' Smaller y means a taller stick, so only sticks more than 4 px tall get a
                    ' label.
                    If y2 < (maxh + lty - 4) Then
                        drs = Trim(Str(m1(i1)))
                        pp = InStr(drs, ".")
                        ' Keeps two decimals by cutting: "523.4567" has `pp` = 4, and `Mid(drs, 1,
                        ' 6)` gives "523.45".
                        If pp > 0 Then drs = Mid(drs, 1, pp + 2)
                        g.DrawString(drs, df, Brushes.Black, x2, y2 - 12)
                    End If
                End If

            End If
        Next

    End Sub

    ''' <summary>
    ''' Same drawing as `drawms1`, for the second panel with origin (`ltx2`, `lty2`), data
    ''' `m2`/`int2` and the scale `maxint2z`.
    ''' </summary>
    Public Sub drawms2()

        g.DrawLine(Pens.Black, ltx2, maxh + lty2, maxw + ltx2, maxh + lty2)
        g.DrawLine(Pens.Black, ltx2, lty2, ltx2, maxh + lty2)

        drs = Str(maxint2z)
        pp = InStr(drs, ".")
        If pp > 0 Then drs = Mid(drs, 1, pp - 1)
        g.DrawString(drs, df, Brushes.Black, ltx2, lty2)

        drs = Str(mmin)
        pp = InStr(drs, ".")
        If pp > 0 Then drs = Mid(drs, 1, pp - 1)
        g.DrawString(drs, df, Brushes.Black, ltx2 - 10, maxh + lty2)

        drs = Str(mmax)
        pp = InStr(drs, ".")
        If pp > 0 Then drs = Mid(drs, 1, pp - 1)
        g.DrawString(drs, df, Brushes.Black, maxw - 20 + ltx2, maxh + lty2)

        For i1 = 1 To nm2
            If m2(i1) > mmin And m2(i1) < mmax Then

                x1 = ltx2 + Math.Round((m2(i1) - mmin) * maxw / mr)
                x2 = x1
                y1 = lty2 + maxh
                ' The same height rule, measured from the second panel's axis at `lty2` + `maxh` =
                ' 630.
                y2 = lty2 + maxh - int2(i1) * maxh / maxint2z
                g.DrawLine(Pens.Black, x1, y1, x2, y2)


                If mr <= 50 Then
                    If y2 < (maxh + lty2 - 4) Then
                        drs = Trim(Str(m2(i1)))
                        pp = InStr(drs, ".")
                        If pp > 0 Then drs = Mid(drs, 1, pp + 2)
                        g.DrawString(drs, df, Brushes.Black, x2, y2 - 12)
                    End If
                End If

            End If
        Next

    End Sub


End Class
