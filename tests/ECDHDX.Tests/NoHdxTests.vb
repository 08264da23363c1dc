Imports Xunit

''' <summary>The jobs on the sequence, the fragment list and mass list 1 (no HDX).</summary>
Public Class NoHdxTests

    <Fact>
    Sub PlusZeroOneTwoFit_AddInsertsRowWithFittedWeights()
        Dim f = Predicted("mix1.txt")
        SelectRow(f, "c 8 1+ ")
        f.CheckBox3.Checked = True
        f.Button7.PerformClick()
        Assert.Equal("0.9964", f.TextBox2.Text)
        f.Button25.PerformClick()
        Assert.Equal("c 8 1+ 890.9334", f.ListBox4.SelectedItem)
        Assert.Equal("c+012 8 1+ 890.9334 0.9964 0.49 0.31 0.19", f.ListBox4.Items(f.ListBox4.SelectedIndex + 1))
        f.Close()
    End Sub

End Class
