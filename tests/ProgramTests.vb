Imports Foxtable

Public Class ProgramTests
    Private Staff As Table

    Public Sub New()
        ' Deleting the saved staff file makes the staff table start empty. Open then rebuilds
        ' every table and form.
        IO.File.Delete(ProjectPath & "员工信息.xml")
        Open()
    End Sub

    Private Sub Open()
        ' Reflection looks up the application class in the App assembly and runs its protected
        ' OnCreateMainForm.
        Dim app = Type.GetType("My.MyApplication, App")
        app.GetMethod("OnCreateMainForm", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Activator.CreateInstance(app, True), Nothing)
        Staff = Tables("员工信息")
    End Sub

    Private Sub Ribbon(caption As String)
        ' The ribbon is found through the grid's form.
        Grid.FindForm().Controls.OfType(Of ToolStrip).First().Items(caption).PerformClick()
    End Sub

    Private Sub Press(caption As String)
        CType(Forms("录入").Controls.Find(caption, True)(0), Button).PerformClick()
    End Sub

    <Fact>
    Public Sub EntryFormKeepsStaffAndTheDraftsListTheirNumbers()
        Ribbon("员工信息")
        For Each person In {"张三", "李四", "O'Neil"}
            Press("新增")
            Staff.Current("姓名") = person
            Staff.Current("单位") = If(person = "李四", "张家厂", "")
        Next
        ' The third AddNew leaves Position at 2, and the three presses move it 2→1→0→1.
        Press("上一条")
        Press("上一条")
        Press("下一条")
        Assert.Equal(1, Staff.Position)
        ' "张" matches 张三 by name and 李四 by unit 张家厂. Empty text gives Value Nothing, so the
        ' previous filter and its count of 2 stay. "O'N" finds O'Neil once the quote is doubled.
        For Each search In {("张", 2), ("", 2), ("O'N", 1)}
            Forms("录入").Controls("TextBox10").Text = search.Item1
            Press("筛选")
            Assert.Equal(search.Item2, Staff.Count)
        Next
        Press("清除")
        ' Last then previous selects 李四, so number 00002 is deleted. The filter still set to "O'N"
        ' is removed by AddNew, and the new number is max 3 + 1 = 00004.
        Press("最后")
        Press("上一条")
        Press("删除")
        Press("筛选")
        Press("新增")
        Ribbon("业务处理")
        Assert.Equal({"00001", "00003", "00004"}, CType(Grid.Columns("编号"), DataGridViewComboBoxColumn).DataSource)
        ' Reopening reads the file saved when switching hid the entry form.
        Open()
        Assert.Equal(3, Staff.Count)
    End Sub

    <Theory, InlineData(DialogResult.Yes), InlineData(DialogResult.No)>
    Public Sub RibbonAddsDeletesAndArchivesDrafts(answer As DialogResult)
        Dim report = ProjectPath & "Reports/医疗保险申报.xls"
        If IO.File.Exists(report) Then IO.File.Delete(report)
        ' The empty-named draft is deleted right away, so only 张三 and 李四 get archived.
        For Each name In {"张三", "", "李四"}
            Ribbon("新增")
            Tables("业务处理").Current("姓名") = name
            If name = "" Then Ribbon("删除")
        Next
        ' Answers each message box.
        Dim timer As New Timer With {.Enabled = True}
        ' The timer closes whichever form is open last, normally the current message box, with the
        ' theory's answer.
        AddHandler timer.Tick, Sub() Application.OpenForms(Application.OpenForms.Count - 1).DialogResult = answer
        Ribbon("存档打印")
        timer.Dispose()
        ' Yes clears both drafts, while No keeps them.
        Assert.Equal(If(answer = DialogResult.Yes, 0, 2), Tables("业务处理").Count)
        Dim records = Tables("业务记录").Rows
        Assert.Equal({"张三", "李四"}, records.Select(Function(r) r("姓名")))
        Assert.All(records, Sub(r) Assert.Equal(Date.Today, r("存档日期")))
        Assert.Contains("张三", IO.File.ReadAllText(report))
    End Sub

End Class
