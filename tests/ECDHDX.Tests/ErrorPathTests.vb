Imports Xunit

''' <summary>The errors that the code itself checks: each shows a message and changes nothing.</summary>
Public Class ErrorPathTests

    <Fact>
    Sub NoFragmentSelected_LocateAddRemoveAndHdxLocatesShowMessage()
        ' After Predicted no row of ListBox4 is selected, so each of these buttons has no fragment
        ' to work on and answers only with a message box.
        Dim f = Predicted("list1.txt")
        Dim rows = f.ListBox4.Items.Cast(Of String)().ToList()
        For Each button In {f.Button7, f.Button25, f.Button24, f.Button8, f.Button20, f.Button9, f.Button12}
            Assert.True(ClickMessage(button), button.Name)
        Next
        ' The rows captured before the clicks are compared with the rows after them, so no button
        ' added, removed or changed a row. The asserts after this one check that no score, peak
        ' selection or HDX list appeared.
        Assert.Equal(rows, f.ListBox4.Items.Cast(Of String)())
        Assert.Equal("", f.TextBox2.Text)
        Assert.Empty(f.ListBox1.SelectedItems)
        Assert.Empty(f.ListBox7.Items)
        Assert.Empty(f.ListBox8.Items)
        Assert.Empty(f.ListBox5.Items)
        Assert.Empty(f.ListBox6.Items)
        f.Close()
    End Sub

    <Fact>
    Sub ProteinRow_CompositionFitsAreRefused()
        Dim f = Open()
        ' The protein type lists only the full-length ion, one row per charge, with no length
        ' filter. The first row shows that the window opens with a 153-residue sequence.
        f.ComboBox1.Text = "protein"
        f.Button5.PerformClick()
        Assert.Equal("p 153 6+ 2826.2762", f.ListBox4.Items(0))
        f.ListBox4.SelectedIndex = 0
        For Each box In {f.CheckBox2, f.CheckBox3}
            box.Checked = True
            Assert.True(ClickMessage(f.Button7), box.Name)
            Assert.Equal("", f.TextBox2.Text)
        Next
        ' Neither refusal added or removed a row, so the five protein rows stay as they were.
        Assert.Equal(5, f.ListBox4.Items.Count)
        f.Close()
    End Sub

End Class
