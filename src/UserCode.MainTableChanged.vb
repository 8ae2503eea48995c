' On each main-table switch, gives 业务处理's 编号 column a pick list from 员工信息, and keeps the 录入 form
' open only while 员工信息 is the main table.
Option Compare Text
Imports shebaobiandong.Public
Imports Foxtable

Partial Public Module UserCode
    Public Sub MainTableChanged()
        '主表切换时执行的代码
        If MainTable.Name = "业务处理" Then
            '设置编号列的数据映射
            Dim DataMap As New TableDataMap
            DataMap.DataTable = "员工信息"
            DataMap.ValueCol = "编号"
            DataMap.DisplayCol = "编号"
            ' The dropdown shows both number and name, but the cell stores and displays only the
            ' number.
            DataMap.ListCols = "编号,姓名"
            DataMap.Sort = "编号"
            Tables("业务处理").Cols("编号").DataMap = DataMap.CreateDataMap()
        End If
        If MainTable.Name = "员工信息" Then
            Forms("录入").Open(Integer.MaxValue, Integer.MaxValue)
        Else
            Forms("录入").Close()
        End If
    End Sub

End Module
