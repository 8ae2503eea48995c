' Handlers for a form that pages through, adds, deletes and keyword-filters 员工信息 rows, all acting
' on that table's shared Position and Current row; closing the form saves it.
Option Compare Text

Imports System.Math
Imports Foxtable
Imports Foxtable.Util

Partial Public Module UserCode


    Public Sub EntryFormClosed(ByVal e As Foxtable.FormEventArgs)
Tables("员工信息").Save
    End Sub

    Public Sub PreviousRecord(ByVal e As Foxtable.ControlEventArgs)
'向前翻一页
Tables("员工信息").Position-=1
    End Sub

    Public Sub NewRecord(ByVal e As Foxtable.ControlEventArgs)
'新增记录
Tables("员工信息").AddNew
' The new 编号 is the largest numeric 编号 plus one, padded to five digits: a maximum of 42 gives
' "00043", and blank values count as 0.
Tables("员工信息").Current("编号")=Format(DataTables("员工信息").Rows.Max(Function(r) Val(r("编号") & ""))+1,"00000")

    End Sub

    Public Sub NextRecord(ByVal e As Foxtable.ControlEventArgs)
'向后翻一页
Tables("员工信息").Position+=1

    End Sub

    Public Sub LastRecord(ByVal e As Foxtable.ControlEventArgs)
'到最后一页
Tables("员工信息").Position=Tables("员工信息").Rows.Count-1
    End Sub

    Public Sub DeleteRecord(ByVal e As Foxtable.ControlEventArgs)
'删除记录
Tables("员工信息").Current?.Delete
    End Sub

    Public Sub FilterRecords(ByVal e As Foxtable.ControlEventArgs)
'对员工信息表进行筛选
Dim TextBox as object
TextBox=e.Form.Controls("TextBox10")
if TextBox.Value IsNot Nothing
' Doubling single quotes keeps a quote in the keyword from ending the filter's string literal.
Dim kw As String = Replace(TextBox.Value & "", "'", "''")
Tables("员工信息").Filter=("姓名 like '%"& kw &"%'or 单位 like '%"& kw &"%' ")
end if
    End Sub

    Public Sub ClearFilter(ByVal e As Foxtable.ControlEventArgs)
'清除筛选条件
Tables("员工信息").Filter=""
    End Sub


End Module
