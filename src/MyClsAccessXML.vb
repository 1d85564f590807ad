' Reads and writes settings sections in an XML file whose root holds named elements, each
' containing <add key=... value1=... value2=...> children. XMLRead1, XMLRead2 and XMLRead3 return
' a DataTable with one, two or three string columns, one row per child of the matching section.
' XMLWriteDataTable and XMLWriteNode rebuild a section by removing it, appending a fresh one to
' the root and saving the file. ListViewToDataTable produces the same key/valueN column layout, so
' its result can be passed straight to XMLWriteDataTable. The XML methods swallow every exception:
' reads return the rows gathered so far, and writes leave the file alone if they fail before Save.
Option Strict Off
Option Explicit On

Imports System.Xml
Imports VMPCL.MyAllDLLClass
Imports VMPCL.MyAllAttributesClass
Imports VMPCL.MyTranslateClass
Imports ProgressDialogTest
Imports System.Security
Imports Microsoft.Win32.SafeHandles
Imports Microsoft.VisualBasic.ApplicationServices
Imports System.Runtime.InteropServices
Imports Microsoft.Win32

Public Class MyClsAccessXML

    '用法类似于ApplicationSettingsBase类，但不完全兼容


    Public Shared Function XMLRead1(ByVal XMLPath As String, ByVal XMLNodeName As String) As DataTable
        Dim DTResult As New DataTable
        ' One buffer is reused for every row; each Rows.Add builds a new row from the array's
        ' current values.
        Dim DTSetting(0) As String
        Try
            DTResult.Columns.Add("key", GetType(String))
            Dim XMLDoc As XmlDocument = New XmlDocument()
            ' With no resolver, Load does not fetch external DTDs or entities that the file
            ' references.
            XMLDoc.XmlResolver = Nothing
            XMLDoc.Load(XMLPath)
            ' SelectNodes("*") returns element children only, so comments and text under the root
            ' never reach the XmlElement loop.
            Dim mNodeList As XmlNodeList = XMLDoc.DocumentElement.SelectNodes("*")
            For Each mXmlElement As XmlElement In mNodeList    'Application节点
                ' A child without a key attribute makes Attributes("key") return Nothing, and
                ' .Value then throws. This catch drops the rest of that section but keeps the rows
                ' already added, and later sections are still read.
                Try
                    If mXmlElement.Name.ToLower() = XMLNodeName.ToLower Then
                        Dim SubNodes As XmlNodeList = mXmlElement.SelectNodes("*")
                        If SubNodes.Count > 0 Then
                            For Each SubXmlElement As XmlElement In SubNodes
                                DTSetting(0) = SubXmlElement.Attributes("key").Value
                                DTResult.Rows.Add(DTSetting)
                            Next
                        End If
                    End If
                Catch ex As Exception

                End Try
            Next
        Catch ex As Exception

        End Try
        ' The column is added before Load, so an unreadable file still returns a table with the
        ' key column and no rows.
        Return DTResult
    End Function

    ''' <summary>
    ''' Scans the same way as XMLRead1, but each row also needs value1; missing either attribute
    ''' ends that section.
    ''' </summary>
    Public Shared Function XMLRead2(ByVal XMLPath As String, ByVal XMLNodeName As String) As DataTable
        Dim DTResult As New DataTable
        Dim DTSetting(1) As String
        Try
            DTResult.Columns.Add("key", GetType(String))
            DTResult.Columns.Add("value1", GetType(String))
            Dim XMLDoc As XmlDocument = New XmlDocument()
            XMLDoc.XmlResolver = Nothing
            XMLDoc.Load(XMLPath)
            Dim mNodeList As XmlNodeList = XMLDoc.DocumentElement.SelectNodes("*")
            For Each mXmlElement As XmlElement In mNodeList    'Application节点
                Try
                    If mXmlElement.Name.ToLower() = XMLNodeName.ToLower Then
                        Dim SubNodes As XmlNodeList = mXmlElement.SelectNodes("*")
                        If SubNodes.Count > 0 Then
                            For Each SubXmlElement As XmlElement In SubNodes
                                DTSetting(0) = SubXmlElement.Attributes("key").Value
                                DTSetting(1) = SubXmlElement.Attributes("value1").Value
                                DTResult.Rows.Add(DTSetting)
                            Next
                        End If
                    End If
                Catch ex As Exception

                End Try
            Next
        Catch ex As Exception

        End Try
        Return DTResult
    End Function

    ''' <summary>
    ''' Like XMLRead2 with a third value2 column; an element must carry all three attributes to
    ''' become a row.
    ''' </summary>
    Public Shared Function XMLRead3(ByVal XMLPath As String, ByVal XMLNodeName As String) As DataTable
        Dim DTResult As New DataTable
        Dim DTSetting(2) As String
        Try
            DTResult.Columns.Add("key", GetType(String))
            DTResult.Columns.Add("value1", GetType(String))
            DTResult.Columns.Add("value2", GetType(String))
            Dim XMLDoc As XmlDocument = New XmlDocument()
            XMLDoc.XmlResolver = Nothing
            XMLDoc.Load(XMLPath)
            Dim mNodeList As XmlNodeList = XMLDoc.DocumentElement.SelectNodes("*")
            For Each mXmlElement As XmlElement In mNodeList    'Application节点
                Try
                    If mXmlElement.Name.ToLower() = XMLNodeName.ToLower Then
                        Dim SubNodes As XmlNodeList = mXmlElement.SelectNodes("*")
                        If SubNodes.Count > 0 Then
                            For Each SubXmlElement As XmlElement In SubNodes
                                DTSetting(0) = SubXmlElement.Attributes("key").Value
                                DTSetting(1) = SubXmlElement.Attributes("value1").Value
                                DTSetting(2) = SubXmlElement.Attributes("value2").Value
                                DTResult.Rows.Add(DTSetting)
                            Next
                        End If
                    End If
                Catch ex As Exception

                End Try
            Next
        Catch ex As Exception

        End Try
        Return DTResult
    End Function

Public Shared Sub XMLWriteDataTable(ByVal XMLPath As String, ByVal XMLNodeName As String, ByVal DataTableName As DataTable)
    Try
        ' CByte throws for more than 255 columns; the catch swallows it and the file is not
        ' written.
        Dim ColumnCount As Byte = CByte(DataTableName.Columns.Count)
        Dim xmldoc As XmlDocument
        Dim xmlelem As XmlElement
        Dim xmlnode As XmlNode, xmlNodeNew As XmlNode
        xmldoc = New XmlDocument
        xmldoc.XmlResolver = Nothing
        xmldoc.Load(XMLPath)
        xmlnode = xmldoc.DocumentElement
        ' Root children matching XMLNodeName, ignoring case, are removed so the section is rebuilt
        ' from nothing.
        For Each ChildNode As XmlNode In xmlnode.ChildNodes
            If ChildNode.Name.ToLower() = XMLNodeName.ToLower Then
                xmlnode.RemoveChild(ChildNode)
            End If
        Next

        ' The new element has no namespace and is appended after the remaining children, so the
        ' section moves to the end of the root.
        xmlNodeNew = xmldoc.CreateNode("element", XMLNodeName, "")

        xmlNodeNew.InnerText = ""
        xmlnode.AppendChild(xmlNodeNew)

        ' Each row becomes <add key=col0 value1=col1 ...>; a three-column row gives key, value1
        ' and value2, the layout XMLRead3 reads back. A DBNull cell makes CStr throw, which aborts
        ' the write before Save.
        For Each DR As DataRow In DataTableName.Rows
            xmlelem = xmldoc.CreateElement("add")

            xmlelem.SetAttribute("key", CStr(DR(0)))
            For i As Byte = 1 To ColumnCount - 1
                xmlelem.SetAttribute("value" & i, CStr(DR(i)))
            Next

            xmlNodeNew.AppendChild(xmlelem)
        Next

        ' Save runs only after every row is built, so an earlier exception leaves the file
        ' unchanged.
        xmldoc.Save(XMLPath)
        ' The caller's table is disposed on success and is not disposed when an exception skips
        ' this line.
        DataTableName.Dispose()
    Catch ex As Exception

    End Try
End Sub

''' <summary>
''' Rebuilds the section like XMLWriteDataTable but with a single add element holding Key and Value
''' (as value1), so every other entry in that section is lost.
''' </summary>
Public Shared Sub XMLWriteNode(ByVal XMLPath As String, ByVal XMLNodeName As String, ByVal Key As String, ByVal Value As String)

    Try
        Dim xmldoc As XmlDocument
        Dim xmlelem As XmlElement
        Dim xmlnode As XmlNode, xmlNodeNew As XmlNode
        xmldoc = New XmlDocument
        xmldoc.XmlResolver = Nothing
        xmldoc.Load(XMLPath)
        xmlnode = xmldoc.DocumentElement


        For Each ChildNode As XmlNode In xmlnode.ChildNodes
            If ChildNode.Name.ToLower() = XMLNodeName.ToLower Then
                xmlnode.RemoveChild(ChildNode)
            End If
        Next


        xmlNodeNew = xmldoc.CreateNode("element", XMLNodeName, "")

        xmlNodeNew.InnerText = ""
        xmlnode.AppendChild(xmlNodeNew)

        xmlelem = xmldoc.CreateElement("add")

        xmlelem.SetAttribute("key", Key)
        xmlelem.SetAttribute("value1", Value)

        xmlNodeNew.AppendChild(xmlelem)


        xmldoc.Save(XMLPath)

    Catch ex As Exception

    End Try

End Sub

Public Shared Function ListViewToDataTable(ByVal ListViewName As ListView) As DataTable

    ' A ListView with more than 255 columns makes CByte throw; nothing here catches it.
    Dim ColumnCount As Byte = CByte(ListViewName.Columns.Count)
    Dim ListViewIsCheckBoxes As Boolean = ListViewName.CheckBoxes

    Dim DT As New DataTable

    Dim i, LastValueIndex, LastSubItemIndex As Byte
    Dim LVItem As ListViewItem
    Dim DataTableColumns() As String

    ' There is one slot per column, plus one for the Checked flag when CheckBoxes is on; for
    ' example, 3 columns with checkboxes use indices 0 to 3.
    If ListViewIsCheckBoxes = False Then
        ReDim DataTableColumns(ColumnCount - 1)
    Else
        ReDim DataTableColumns(ColumnCount)
    End If

    DT.Columns.Add("key", GetType(String))
    For i = 1 To ColumnCount - 1
        DT.Columns.Add("value" & i, GetType(String))
        LastValueIndex = i
    Next

    If ListViewIsCheckBoxes = True Then
        ' LastValueIndex is left at ColumnCount - 1, so this adds column number ColumnCount. With
        ' one column it stays 0 and gives value1.
        DT.Columns.Add("value" & (LastValueIndex + 1), GetType(String))
    End If


    ' Text goes to key and SubItems(i) to value i. An item with fewer subitems than columns makes
    ' the indexer throw, and that exception reaches the caller.
    For Each LVItem In ListViewName.Items
        DataTableColumns(0) = LVItem.Text
        For i = 1 To ColumnCount - 1
            DataTableColumns(i) = LVItem.SubItems(i).Text
            LastSubItemIndex = i
        Next
        If ListViewIsCheckBoxes = True Then

            ' After the loop LastSubItemIndex equals ColumnCount - 1 (0 with one column), so
            ' Checked fills the extra last slot as "True" or "False". With 3 columns it lands at
            ' index 3, column value3.
            DataTableColumns(LastSubItemIndex + 1) = CStr(LVItem.Checked)

        End If

        DT.Rows.Add(DataTableColumns)

    Next

    Return DT
End Function


End Class
