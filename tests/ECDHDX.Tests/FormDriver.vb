Imports System.IO

<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Drives Form1 as a user does: the window is created and shown, buttons are clicked, and the
''' file dialogs and message boxes that a click brings up are answered from a WinForms timer.
''' </summary>
Module FormDriver

    ''' <summary>Creates and shows the window, so Form1_Load runs as it does at start.</summary>
    Function Open() As Form1
        Dim f As New Form1()
        f.Show()
        Application.DoEvents()
        Return f
    End Function

    ''' <summary>Copies a file of data/ into a new temporary folder and returns the copy's path.</summary>
    Function Copy(name As String) As String
        Dim dir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(dir)
        Dim target As String = Path.Combine(dir, name)
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", name), target)
        Return target
    End Function

    ''' <summary>
    ''' Opens the window, loads data/seq.txt and the named mass list 1, and predicts c,z ions of
    ''' charges 1 to 2 over the list's m/z range.
    ''' </summary>
    Function Predicted(massList1 As String) As Form1
        Dim f = Open()
        ClickOpen(f.Button1, Copy("seq.txt"))
        ClickOpen(f.Button2, Copy(massList1))
        f.ComboBox3.Text = "2"
        f.Button5.PerformClick()
        Return f
    End Function

    ''' <summary>Selects the first ListBox4 row that starts with the text.</summary>
    Sub SelectRow(f As Form1, start As String)
        For i = 0 To f.ListBox4.Items.Count - 1
            If f.ListBox4.Items(i).ToString().StartsWith(start) Then f.ListBox4.SelectedIndex = i : Return
        Next
        Throw New ArgumentException("no row " & start)
    End Sub

    ' The colour of a pixel of the plot, the picture box that Form1_Load adds.
    Function Pixel(f As Form1, x As Integer, y As Integer) As Integer
        Return CType(f.Controls.OfType(Of PictureBox)().Single().Image, Bitmap).GetPixel(x, y).ToArgb()
    End Function

    ' A mouse drag on the plot, through the handlers that Form1_Load attaches to it.
    Sub Drag(f As Form1, button As MouseButtons, x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer)
        f.pb_MouseDown(Nothing, New MouseEventArgs(button, 1, x1, y1, 0))
        f.pb_MouseUp(Nothing, New MouseEventArgs(button, 1, x2, y2, 0))
    End Sub

    Private Function Find(parent As Control, match As Func(Of Control, Boolean)) As Control
        For Each child As Control In parent.Controls
            If match(child) Then Return child
            Dim found As Control = Find(child, match)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Clicks the button while a timer waits for a form other than Form1 to come up, and lets
    ''' answer handle it; returns whether such a form came up.
    ''' </summary>
    Private Function ClickAnswering(button As Button, answer As Func(Of Form, Boolean)) As Boolean
        Dim answered As Boolean
        Dim timer As New Timer With {.Interval = 200}
        AddHandler timer.Tick,
            Sub()
                For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
                    If Not TypeOf f Is Form1 AndAlso answer(f) Then answered = True : timer.Stop()
                Next
            End Sub
        timer.Start()
        button.PerformClick()
        timer.Stop()
        timer.Dispose()
        Application.DoEvents()
        Return answered
    End Function

    ''' <summary>Clicks a button that opens a file dialog and answers it with the path.</summary>
    Sub ClickOpen(button As Button, fileName As String)
        Dim opened As Boolean = ClickAnswering(button,
            Function(dialog)
                Dim nameBox = Find(dialog, Function(c) c.GetType() Is GetType(ComboBox) AndAlso CType(c, ComboBox).DropDownStyle = ComboBoxStyle.DropDown)
                Dim openButton = Find(dialog, Function(c) TypeOf c Is Button AndAlso c.Text = "Open")
                If nameBox Is Nothing OrElse openButton Is Nothing Then Return False
                nameBox.Text = fileName
                CType(openButton, Button).PerformClick()
                Return True
            End Function)
        If Not opened Then Throw New InvalidOperationException("no file dialog came up")
    End Sub

    ''' <summary>Clicks a button and closes the message box it brings up; returns whether one came up.</summary>
    Function ClickMessage(button As Button) As Boolean
        Return ClickAnswering(button,
            Function(box)
                If box.Controls.Count <> 1 OrElse box.Controls(0).Text <> "OK" Then Return False
                CType(box.Controls(0), Button).PerformClick()
                Return True
            End Function)
    End Function

End Module
