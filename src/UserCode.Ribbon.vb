' Ribbon button handlers for a draft table of business entries: they add a draft, delete the
' current one, switch the main table, or archive. Archiving copies every draft row into the record
' table with today's date, builds a workbook from a template, opens it, and clears the drafts only
' if the user confirms.
Imports Foxtable

Partial Public Module UserCode

    Public Sub NewDraft(ByVal e As Foxtable.RibbonButtonEventArgs)
        Tables("业务处理").AddNew()
    End Sub

    Public Sub ShowStaff(ByVal e As Foxtable.RibbonButtonEventArgs)
        MainTable = Tables("员工信息")
        Forms("录入").Open(Int32.MaxValue, Int32.MaxValue)
    End Sub

    Public Sub ShowDrafts(ByVal e As Foxtable.RibbonButtonEventArgs)
        MainTable = Tables("业务处理")
    End Sub

    Public Sub DeleteDraft(ByVal e As Foxtable.RibbonButtonEventArgs)
        ' The null-conditional call skips the delete when no row is current.
        Tables("业务处理").Current?.Delete()
    End Sub
    Public Sub ArchiveAndPrint(ByVal e As Foxtable.RibbonButtonEventArgs)
        '把所有业务处理表数据写入历史表


        For Each r As Row In Tables("业务处理").Rows
            Dim newRow As Row = Tables("业务记录").AddNew
            ' Rows archived on the same day share this date.
            newRow("存档日期") = Date.Today
            newRow("姓名") = r("姓名")
            newRow("单位") = r("单位")
            newRow("业务变动") = r("业务变动")
            newRow("办理时间") = r("办理时间")
            newRow("医疗基数") = r("医疗基数")
            newRow("养老基数") = r("养老基数")
            newRow("失业基数") = r("失业基数")
            newRow("工伤基数") = r("工伤基数")
            newRow("公积金金额") = r("公积金金额")
        Next
        Output.Show(Tables("业务处理").Rows.Count)
        MessageBox.Show("本次存档记录: " & Tables("业务处理").Rows.Count & " 条, " & "  即将打印输出")


        Dim book As New Foxtable.XLS.Book(ProjectPath & "Attachments\" & "医疗保险申报" & ".xls")
        Dim filename As String = ProjectPath & "Reports\" & "医疗保险申报" & ".xls"
        book.Build()
        book.Save(filename)

        Dim p As New Foxtable.Process
        p.File = filename
        p.Start()

        ' The pause blocks the interface thread for three seconds before the confirmation appears.
        Threading.Thread.Sleep(3000)
        Dim result As DialogResult = MessageBox.Show("业务处理草稿将要清空!可在业务记录里查询", "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
        ' If the user answers No, the drafts stay and the next archive run copies them again.
        If result = DialogResult.Yes Then

            DataTables("业务处理").DeleteFor("")

        End If


    End Sub


End Module
