''' <summary>
''' Opens the form through Gui.OpenForm with default settings and no gauge running, and checks the
''' starting state: English tab and menu texts, zero statistics, a Not Connect status in the chart
''' legend and the device menu disabled.
''' </summary>
Public Class MainWindowTests

    <Fact>
    Public Sub OpensInEnglishWithEmptyStatus()
        Using form As Form1 = Gui.OpenForm()
            Assert.Equal("Graph", form.TabControl1.TabPages(0).Text)
            Assert.Equal("Data(0)", form.TabControl1.TabPages(1).Text)
            Assert.Equal(">>Connect<<", form.ConnectToolStripMenuItem.Text)
            Assert.Equal("Max : 0 N", form.MaxLabel.Text)
            Assert.Equal("COV : 0 %", form.CovLabel.Text)
            Assert.Equal("Connection : Not Connect", form.Chart1.Series(5).Name)
            Assert.False(form.MenuStrip2.Enabled)
            Assert.Equal({"0", "0"}, {form.ToolStripTextBox5.Text, form.ToolStripTextBox7.Text})
            Assert.Equal(Color.White, form.ToolStripTextBox5.BackColor)
        End Using
    End Sub
End Class
