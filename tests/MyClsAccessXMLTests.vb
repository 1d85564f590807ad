''' <summary>
''' Exercises MyClsAccessXML against a temporary XML file: each test starts from an empty
''' configuration root, writes through XMLWriteDataTable or XMLWriteNode or writes raw XML itself,
''' then reads back through XMLRead1, XMLRead2 or XMLRead3. The helpers below flatten a DataTable
''' into column names and pipe-joined rows, so a whole result compares in one assertion. xUnit
''' builds a fresh instance per test, so each test gets its own file, which Dispose deletes.
''' </summary>
Public Class MyClsAccessXMLTests
    Implements IDisposable

    ''' <summary>
    ''' GetTempFileName creates the file empty; the constructor then gives it a root element.
    ''' </summary>
    Private ReadOnly XMLPath As String = Path.GetTempFileName()

    Public Sub New()
        File.WriteAllText(XMLPath, "<configuration></configuration>")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        File.Delete(XMLPath)
    End Sub

    Private Shared Function Columns(ByVal Table As DataTable) As String()
        Return Table.Columns.Cast(Of DataColumn).Select(Function(Column) Column.ColumnName).ToArray
    End Function

    Private Shared Function Rows(ByVal Table As DataTable) As String()
        ' A DBNull or empty cell joins as an empty field, so a three-column row with two empty
        ' cells reads a||.
        Return Table.Rows.Cast(Of DataRow).Select(Function(Row) String.Join("|", Row.ItemArray)).ToArray
    End Function

    Private Shared Function KeyValueTable(ParamArray ColumnNames() As String) As DataTable
        Dim Table As New DataTable
        For Each Name In ColumnNames
            Table.Columns.Add(Name, GetType(String))
        Next
        Return Table
    End Function

    <Fact>
    Public Sub WrittenTableReadsBackIgnoringTheNodeNamesCase()
        Dim Table = KeyValueTable("key", "value1", "value2")
        Table.Rows.Add("a", "1", "x")
        Table.Rows.Add("b", "2", "y")
        MyClsAccessXML.XMLWriteDataTable(XMLPath, "Grid", Table)

        ' Written as Grid but read as grid and GRID, so node names match regardless of case;
        ' XMLRead1 yields only the key column.
        Dim Read3 = MyClsAccessXML.XMLRead3(XMLPath, "grid")
        Assert.Equal({"key", "value1", "value2"}, Columns(Read3))
        Assert.Equal({"a|1|x", "b|2|y"}, Rows(Read3))
        Assert.Equal({"a", "b"}, Rows(MyClsAccessXML.XMLRead1(XMLPath, "GRID")))
    End Sub

    <Fact>
    Public Sub WrittenNodeHoldsOnlyTheLastKeyValue()
        MyClsAccessXML.XMLWriteNode(XMLPath, "Window", "width", "640")
        Assert.Equal({"width|640"}, Rows(MyClsAccessXML.XMLRead2(XMLPath, "Window")))
        MyClsAccessXML.XMLWriteNode(XMLPath, "Window", "height", "480")
        ' The second write replaces width rather than adding a row beside it.
        Assert.Equal({"height|480"}, Rows(MyClsAccessXML.XMLRead2(XMLPath, "Window")))
    End Sub

    <Fact>
    Public Sub ReadingStopsOnlyWhereTheFileFailsIt()
        ' key 2 lacks value1: the rest of its node is dropped, the next node is still read.
        File.WriteAllText(XMLPath, "<c><a><add key=""1"" value1=""x""/><add key=""2""/><add key=""3"" value1=""z""/></a>" &
                                   "<A><add key=""4"" value1=""w""/></A></c>")
        ' The upper-case A node matches too, and its row follows 1|x in document order.
        Assert.Equal({"1|x", "4|w"}, Rows(MyClsAccessXML.XMLRead2(XMLPath, "a")))
        File.WriteAllText(XMLPath, "<c><!-- root --><a><!-- node --><add key=""1"" value1=""x""/></a></c>")
        ' XML comments at root and node level are skipped rather than stopping the read.
        Assert.Equal({"1|x"}, Rows(MyClsAccessXML.XMLRead2(XMLPath, "a")))

        File.WriteAllText(XMLPath, "not xml")
        Dim Unreadable = MyClsAccessXML.XMLRead3(XMLPath, "a")
        ' An unparseable file gives an empty table that still has all three columns, not an
        ' exception.
        Assert.Equal({"key", "value1", "value2"}, Columns(Unreadable))
        Assert.Empty(Unreadable.Rows)
    End Sub

    <Fact>
    Public Sub TableWithDBNullCellLeavesTheFileAsItWas()
        MyClsAccessXML.XMLWriteNode(XMLPath, "Grid", "k", "v")
        Dim Before = File.ReadAllText(XMLPath)
        Dim Table = KeyValueTable("key", "value1")
        Table.Rows.Add("a", DBNull.Value)
        MyClsAccessXML.XMLWriteDataTable(XMLPath, "Grid", Table)
        ' The file must stay byte for byte as it was, so the earlier Grid node survives.
        Assert.Equal(Before, File.ReadAllText(XMLPath))
    End Sub

    <Fact>
    Public Sub ListViewRowsGainACheckedColumnOnlyWithCheckBoxes()
        Using List As New ListView With {.CheckBoxes = True}
            List.Columns.Add("Name")
            List.Columns.Add("Size")
            List.Items.Add(New ListViewItem({"a", "1"})).Checked = True
            List.Items.Add(New ListViewItem({"b", "2"}))

            Dim Checked = MyClsAccessXML.ListViewToDataTable(List)
            Assert.Equal({"key", "value1", "value2"}, Columns(Checked))
            ' Columns are renamed key and value1 whatever the headers say, and the check state
            ' becomes value2.
            Assert.Equal({"a|1|True", "b|2|False"}, Rows(Checked))

            List.CheckBoxes = False
            Dim Plain = MyClsAccessXML.ListViewToDataTable(List)
            Assert.Equal({"key", "value1"}, Columns(Plain))
            Assert.Equal({"a|1", "b|2"}, Rows(Plain))
        End Using
    End Sub

End Class
