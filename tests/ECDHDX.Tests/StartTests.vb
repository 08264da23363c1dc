Imports Xunit

Public Class StartTests

    <Fact>
    Sub Start_ShowsDefaultSequenceAndChoices()
        ' Assertions run right after opening, before any input, so they check the starting values.
        Dim f = Open()
        Assert.Equal("HDX Match 20170526", f.Text)
        Assert.Equal(153, f.TextBox1.Text.Length)
        Assert.StartsWith("GLSDGEWQQVLNVWGKVEAD", f.TextBox1.Text)
        Assert.Equal("c,z", f.ComboBox1.Text)
        Assert.Equal("1", f.ComboBox2.Text)
        Assert.Equal("10", f.ComboBox3.Text)
        Assert.Equal("200", f.ComboBox4.Text)
        Assert.Equal("3000", f.ComboBox5.Text)
        ' The five items run from 149 to 153, ending at the 153-character sequence length checked
        ' above.
        Assert.Equal({149, 150, 151, 152, 153}, f.ComboBox13.Items.Cast(Of Integer)())
        ' Val parses the combo text as a number, so the default choice must be the last item, 153.
        Assert.Equal(153, CInt(Val(f.ComboBox13.Text)))
        f.Close()
    End Sub

End Class
