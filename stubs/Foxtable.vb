' Stands in for the host program that this project's code runs inside.

Public Module Host
    Public ReadOnly ProjectPath As String = AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c) & "/"
    Public ReadOnly Tables As New Dictionary(Of String, Table)
    Public ReadOnly Forms As New Dictionary(Of String, Form)
    Public ReadOnly Grid As New DataGridView With {.Dock = DockStyle.Fill, .AllowUserToAddRows = False}
    ''' <summary>
    ''' This stub returns the same filtered view object for DataTables and Tables. Foxtable keeps
    ''' DataTable and Table as separate types, so here DataTables(...).Rows lists only rows that
    ''' pass the current filter.
    ''' </summary>
    Public ReadOnly DataTables As Dictionary(Of String, Table) = Tables
    Public Event MainTableChanged()

    Public Property MainTable As Table
        Get
            Return Grid.DataSource
        End Get
        Set(value As Table)
            Grid.DataSource = Nothing
            Grid.Columns.Clear()
            Grid.DataSource = value
            RaiseEvent MainTableChanged()
        End Set
    End Property
End Module

Public Module Output
    Public Sub Show(text As String)
        Console.WriteLine(text)
    End Sub
End Module

Public Class Table
    Inherits BindingSource
    Public ReadOnly Name As String
    Friend ReadOnly Data As DataTable

    Public Sub New(table As DataTable)
        MyBase.New(table, "")
        Data = table
        Name = table.TableName
        If IO.File.Exists(ProjectPath & Name & ".xml") Then table.ReadXml(ProjectPath & Name & ".xml")
    End Sub

    Public Function Rows() As List(Of Row)
        Return List.Cast(Of DataRowView).Select(Function(v) New Row With {.Data = v.Row}).ToList()
    End Function

    Public Shadows Function AddNew() As Row
        RemoveFilter()
        AddNew = New Row With {.Data = Data.Rows.Add()}
        Position = Count - 1
    End Function

    Public Function Cols(name As String) As Col
        Return New Col With {.Name = name}
    End Function

    Public Sub Save()
        Data.WriteXml(ProjectPath & Name & ".xml")
    End Sub

    Public Sub DeleteFor(filter As String)
        For Each r In Data.Select(filter)
            r.Delete()
        Next
    End Sub
End Class

Public Class Row
    Friend Data As DataRow

    Default Public Property Item(name As String) As Object
        Get
            Return Data(name)
        End Get
        Set(value As Object)
            Data(name) = value
        End Set
    End Property
End Class

Public Class Col
    Friend Name As String

    Public WriteOnly Property DataMap As Object()
        Set(value As Object())
            Dim old = Grid.Columns(Name)
            Grid.Columns.Insert(old.Index, New DataGridViewComboBoxColumn With {.Name = Name, .DataPropertyName = Name, .DataSource = value})
            Grid.Columns.Remove(old)
        End Set
    End Property
End Class

Public Class TableDataMap
    Public DataTable, ValueCol, DisplayCol, ListCols, Sort As String

    Public Function CreateDataMap() As Object()
        Return Tables(DataTable).Data.Select("", Sort).Select(Function(r) r(ValueCol)).ToArray()
    End Function
End Class

Public Class Form
    Inherits System.Windows.Forms.Form

    Public Sub Open(left As Integer, top As Integer)
        Dim area = Screen.PrimaryScreen.WorkingArea
        Location = New Drawing.Point(Math.Min(left, area.Right - Width), Math.Min(top, area.Bottom - Height))
        Show()
    End Sub

    ' Hidden, so that it opens again.
    Public Shadows Sub Close()
        Hide()
    End Sub

    Protected Overrides Sub OnFormClosing(e As FormClosingEventArgs)
        e.Cancel = e.CloseReason = CloseReason.UserClosing
        If e.Cancel Then Hide()
    End Sub
End Class

Public Class TextBox
    Inherits System.Windows.Forms.TextBox

    Public Function Value() As Object
        Return If(Text = "", Nothing, Text)
    End Function
End Class

Public Class FormEventArgs
    Public Form As Form
End Class

Public Class ControlEventArgs
    Inherits FormEventArgs
End Class

Public Class RibbonButtonEventArgs
End Class

Public Class Process
    Public File As String

    Public Sub Start()
        System.Diagnostics.Process.Start("xdg-open", """" & File.Replace("\", "/") & """")
    End Sub
End Class

Namespace XLS
    Public Class Book
        Private Lines As IEnumerable(Of String)

        Public Sub New(template As String)
            Lines = IO.File.ReadAllLines(template)
        End Sub

        ' A line that begins with <table> repeats for each row of that table, [column] filled in.
        Public Sub Build()
            Lines = Lines.SelectMany(Function(l) If(l.StartsWith("<"), Tables(l.Substring(1, l.IndexOf(">") - 1)).Rows.Select(
                Function(r) Text.RegularExpressions.Regex.Replace(l.Substring(l.IndexOf(">") + 1), "\[(.+?)\]", Function(c) r(c.Groups(1).Value).ToString())), {l})).ToList()
        End Sub

        Public Sub Save(file As String)
            IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(file))
            IO.File.WriteAllLines(file, Lines)
        End Sub
    End Class
End Namespace
