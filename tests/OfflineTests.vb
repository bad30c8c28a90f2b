''' <summary>
''' Form2's offline jobs, in local mode as the start opens it with no arguments.
''' </summary>
Public Class OfflineTests
    Implements IDisposable
    ''' <summary>
    ''' Each test gets a fresh Form2 with no link. Started also sets message boxes to be answered
    ''' with OK.
    ''' </summary>
    Private ReadOnly MyForm As Form2 = Started()

    Public Sub Dispose() Implements IDisposable.Dispose
        ' OK is answered again here because a test may have left Cancel set, which would stop
        ' Close.
        Answer(DialogResult.OK)
        MyForm.Close()
    End Sub

    <Fact>
    Public Sub OpenFillsSettingsAndPhoneList()
        MyForm.OpenSet(Sample)
        ' In the sample's "3,1,0,5,12,1,2,24", NCyc takes field 1, TB field 4, TZ1 field 5, TE
        ' field 7 and TP field 8.
        Assert.Equal({"3", "5", "12", "2", "24"}, {MyForm.NCycBox.Text, MyForm.TBBox.Text, MyForm.TZ1Box.Text, MyForm.TEBox.Text, MyForm.TPBox.Text})
        ' Fields 2, 3 and 6 are 1, 0 and 1, so BATT is checked, AC is not, and OT1 is checked.
        Assert.True(MyForm.BATTCheckBox.Checked And MyForm.OT1CheckBox.Checked And Not MyForm.ACCheckBox.Checked)
        Assert.Equal({"12", "15"}, MyForm.myList.Items.Cast(Of String))
        ' The count of non-empty phone numbers is 3: two under apartment 12 and one under 15.
        Assert.Equal("3", MyForm.TUsedBox.Text)
    End Sub

    <Fact>
    Public Sub NewEmptiesEverything()
        MyForm.OpenSet(Sample)
        MyForm.myList.SelectedIndex = 0
        MyForm.NewToolStripButton.PerformClick()
        Assert.Equal("", MyForm.NCycBox.Text & MyForm.TPBox.Text & MyForm.Tel1Box.Text & MyForm.AppBox.Text)
        Assert.False(MyForm.BATTCheckBox.Checked Or MyForm.Tel1E.Checked)
        Assert.Empty(MyForm.myList.Items)
        Assert.Equal("0", MyForm.TUsedBox.Text)
    End Sub

    <Fact>
    Public Sub SaveWritesSettingsAndWholePhoneList()
        MyForm.OpenSet(Sample)
        MyForm.TPBox.Text = "48"
        Dim Name As String = IO.Path.GetTempFileName()
        MyForm.SaveSet(Name)
        ' The saved file must match the sample byte for byte, including CRLFs and empty phone
        ' slots, apart from the last settings field.
        Assert.Equal(IO.File.ReadAllText(Sample).Replace(",24" & vbCrLf, ",48" & vbCrLf), IO.File.ReadAllText(Name))
        MyForm.Close()
        Assert.Empty(Boxes)
    End Sub

    <Fact>
    Public Sub EditedFormWarnsOnCloseAndCancelKeepsItOpen()
        MyForm.OpenSet(Sample)
        MyForm.myList.SelectedIndex = 1
        MyForm.Tel1A.Checked = False
        Answer(DialogResult.Cancel)
        MyForm.Close()
        ' Answer clears Boxes each time, so each Single below counts only the boxes since the
        ' latest Answer.
        Assert.Single(Boxes)
        Assert.True(MyForm.Visible)
        Answer(DialogResult.OK)
        MyForm.Close()
        Assert.Single(Boxes)
        Assert.False(MyForm.Visible)
    End Sub

    <Fact>
    Public Sub OpeningAndSelectingAreNoEdits()
        MyForm.OpenSet(Sample)
        MyForm.myList.SelectedIndex = 0
        MyForm.Close()
        Assert.Empty(Boxes)
    End Sub

    <Fact>
    Public Sub PhoneListShowsAddsAndEditsApartments()
        MyForm.OpenSet(Sample)
        MyForm.myList.SelectedItem = "12"
        Assert.Equal({"12", "4", "0888123456", "0877111222"}, {MyForm.AppBox.Text, MyForm.CoutBox1.Text, MyForm.Tel1Box.Text, MyForm.Tel2Box.Text})
        ' Flags 3 on phone 1 and 1 on phone 2 give these checks. Together with 6 for D+A and 7 for
        ' all three, this implies E = 1, D = 2 and A = 4.
        Assert.Equal({True, True, False, True, False}, {MyForm.Tel1E.Checked, MyForm.Tel1D.Checked, MyForm.Tel1A.Checked, MyForm.Tel2E.Checked, MyForm.Tel2D.Checked})
        Assert.False(MyForm.Tel3Box.Enabled)
        MyForm.EButton.PerformClick()
        Assert.True(MyForm.Tel3Box.Enabled And MyForm.Tel9Box.Enabled)

        MyForm.Tel3Box.Text = "0811000111"
        MyForm.Tel3A.Checked = True
        MyForm.Tel3D.Checked = True
        MyForm.AppBox.Text = "30"
        ' Enter on a number not in the list adds the apartment and selects it. Phone 3's edits
        ' made before this stay with apartment 12, as the saved lines show.
        Enter(MyForm.AppBox)
        Assert.Equal("30", MyForm.myList.SelectedItem)
        MyForm.Tel9Box.Text = "0800"
        MyForm.CoutBox1.Text = "2"
        MyForm.AppBox.Text = "15"
        ' Entering an existing apartment loads its record. The used count becomes 5, the earlier 3
        ' plus 0811000111 and 0800.
        Enter(MyForm.AppBox)
        Assert.Equal("0899555666", MyForm.Tel1Box.Text)
        Assert.Equal("5", MyForm.TUsedBox.Text)

        Dim Name As String = IO.Path.GetTempFileName()
        MyForm.SaveSet(Name)
        ' Apartments are saved in list order, and each new or edited one holds all nine phone
        ' slots.
        Assert.Equal({"12,4,0888123456,3,0877111222,1,0811000111,6,,0,,0,,0,,0,,0,,0",
                      "15,0,0899555666,7,,0,,0,,0,,0,,0,,0,,0,,0",
                      "30,2,,0,,0,,0,,0,,0,,0,,0,,0,0800,0"}, IO.File.ReadAllLines(Name).Skip(1))
    End Sub

    <Fact>
    Public Sub DeployMsgTakesEightFieldsAfterTheColon()
        ' The trailing comma gives nine parts, but only the eight fields after the colon are
        ' taken.
        MyForm.DeployMsg("RS,3.0:1,0,1,2,3,0,4,5,")
        Assert.Equal({"1", "2", "3", "4", "5"}, {MyForm.NCycBox.Text, MyForm.TBBox.Text, MyForm.TZ1Box.Text, MyForm.TEBox.Text, MyForm.TPBox.Text})
        Assert.True(MyForm.ACCheckBox.Checked And Not MyForm.BATTCheckBox.Checked)
        ' Seven fields, or a missing colon, must throw and leave the fields as they were.
        Assert.ThrowsAny(Of Exception)(Sub() MyForm.DeployMsg("RS,3.0:9,1,1,9,9,1,9"))
        Assert.ThrowsAny(Of Exception)(Sub() MyForm.DeployMsg("RS,3.0 9,1,1,9,9,1,9,9"))
        Assert.Equal("1", MyForm.NCycBox.Text)
        MyForm.Close()
        Assert.Empty(Boxes)
    End Sub

    <Fact>
    Public Sub MalformedSetFileIsReportedAndChangesNothing()
        MyForm.OpenSet(Sample)
        ' The first file's phone line has too few fields, and the second file's header lacks a
        ' colon. Each must be reported and must leave the sample's state in place.
        For Each Bad As String In {"RS,2.1:1,1,1,1,1,1,1,1" & vbCrLf & "20,0,,0" & vbCrLf, "RS,2.1 1,1,1,1,1,1,1,1" & vbCrLf}
            Dim Name As String = IO.Path.GetTempFileName()
            IO.File.WriteAllText(Name, Bad)
            MyForm.OpenSet(Name)
            Assert.StartsWith("Грешен файл", MyForm.DialogBox.Text)
            Assert.Equal("3", MyForm.NCycBox.Text)
            Assert.Equal(2, MyForm.myList.Items.Count)
        Next
    End Sub
End Class
