Imports Core

Public Class ExampleTests
    <Fact>
    Public Sub ExampleWindowHostsAndPaintsEachControl()
        Using f As New Example.MainForm
            f.Show()
            f.Refresh()
            Application.DoEvents()
            ' Each listed type must appear somewhere in the window's control tree, and FindAll
            ' descends into nested containers.
            For Each t As Type In {GetType(MoNi), GetType(TabGroup), GetType(QFListView.QFList), GetType(dataPaper), GetType(Core.ProgressBar),
                                   GetType(Progress), GetType(ProgerssEx), GetType(MarkLabel), GetType(RoundPanel), GetType(RoundTextBox),
                                   GetType(WaterTextBox), GetType(ss_Group), GetType(RadioEx), GetType(DatagridviewEx), GetType(MyGifBox)}
                Assert.Contains(FindAll(Of Control)(f), Function(c) c.GetType() Is t)
            Next
            ' A ContextMenuStrip is not a child control, so it is checked through the form's
            ' property.
            Assert.IsType(Of ContextMenuStrip_Ex)(f.ContextMenuStrip)
        End Using
    End Sub
End Class
