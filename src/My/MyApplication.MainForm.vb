Imports Foxtable

Namespace My
    Partial Friend Class MyApplication

        ' Opens the project as the host would.
        Protected Overrides Sub OnCreateMainForm()
            ' The list starts with a comma so it can be appended straight after "编号" or "存档日期".
            ' Each entry below therefore reads as the table name followed by its columns.
            Dim business = ",姓名,单位,业务变动,办理时间,医疗基数,养老基数,失业基数,工伤基数,公积金金额"
            For Each t In {"员工信息,编号,姓名,单位", "业务处理,编号" & business, "业务记录,存档日期" & business}
                Dim cols = t.Split(","c)
                Dim data As New DataTable(cols(0))
                ' Dates end in 期 or 间, amounts in 数 or 额.
                For Each c In cols.Skip(1)
                    ' The patterns are VB character lists. For example, 办理时间 ends in 间 and becomes
                    ' Date, and 公积金金额 ends in 额 and becomes Decimal. 编号 matches neither pattern,
                    ' so it stays String and keeps zero-padded values such as "00001" as text.
                    data.Columns.Add(c, If(c Like "*[期间]", GetType(Date), If(c Like "*[数额]", GetType(Decimal), GetType(String))))
                Next
                ' Registering the table by name lets user code and the tests look it up through
                ' Tables(...).
                Tables(cols(0)) = New Table(data)
            Next

            Dim entry As New Form With {.Text = "录入"}
            Dim panel As New FlowLayoutPanel With {.Dock = DockStyle.Fill}
            ' FilterRecords finds the keyword box by the name "TextBox10", so renaming it breaks
            ' filtering.
            entry.Controls.AddRange({panel, New TextBox With {.Name = "TextBox10", .Dock = DockStyle.Top}})
            For Each b In New Dictionary(Of String, Action(Of ControlEventArgs)) From {
                {"上一条", AddressOf PreviousRecord}, {"下一条", AddressOf NextRecord},
                {"最后", AddressOf LastRecord}, {"新增", AddressOf NewRecord},
                {"删除", AddressOf DeleteRecord}, {"筛选", AddressOf FilterRecords},
                {"清除", AddressOf ClearFilter}}
                ' Each button's name equals its caption, so Controls.Find(caption) in the tests
                ' locates it.
                Dim button As New Button With {.Name = b.Key, .Text = b.Key}
                ' Every click sends fresh arguments that carry this form, because FilterRecords
                ' reads its controls through e.Form.
                AddHandler button.Click, Sub() b.Value.Invoke(New ControlEventArgs With {.Form = entry})
                panel.Controls.Add(button)
            Next
            ' Closing or Close() only hides the form, so the switch to not visible is the close
            ' signal. That means every hide, including the one from MainTableChanged, saves the
            ' employee table.
            AddHandler entry.VisibleChanged, Sub() If Not entry.Visible Then EntryFormClosed(New FormEventArgs With {.Form = entry})
            Foxtable.Forms("录入") = entry

            Dim ribbon As New ToolStrip
            For Each b In New Dictionary(Of String, Action(Of RibbonButtonEventArgs)) From {
                {"新增", AddressOf NewDraft}, {"删除", AddressOf DeleteDraft},
                {"员工信息", AddressOf ShowStaff}, {"业务处理", AddressOf ShowDrafts},
                {"存档打印", AddressOf ArchiveAndPrint}}
                ' The item name is set to its caption so that Items(caption) can find it.
                ribbon.Items.Add(b.Key, Nothing, Sub() b.Value.Invoke(New RibbonButtonEventArgs)).Name = b.Key
            Next
            MainForm = New Windows.Forms.Form With {.Text = "社保变动", .Width = 900, .Height = 500}
            MainForm.Controls.AddRange({Grid, ribbon})
            ' The handler must be attached before MainTable is assigned. Otherwise the first
            ' switch would neither install the 编号 list nor close the entry form.
            AddHandler Host.MainTableChanged, AddressOf MainTableChanged
            MainTable = Tables("业务处理")
        End Sub

    End Class
End Namespace
