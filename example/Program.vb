' Usage: Example.exe SETTINGS.xml [FILE ...]
' Prints the product information and the OS architecture, writes a list view and one value into the
' settings file, reads both back, then tells for each FILE whether Microsoft signed it.
Module Program

    Sub Main(ByVal Args() As String)
        Console.WriteLine("{0} {1}, {2}, {3}", SoftwareInfo.ProductName, SoftwareInfo.ProductVersion, SoftwareInfo.CompanyName, SoftwareInfo.MyCopyright)
        Console.WriteLine(SoftwareInfo.MyDescription)
        Console.WriteLine("Support: {0}, {1}", SoftwareInfo.SupportMail, SoftwareInfo.CompanyURL)
        Console.WriteLine("OS architecture: " & Detect_x86orx64.Detect_x86x64())

        Dim SettingsPath As String = Args(0)
        Dim Files As New ListView With {.CheckBoxes = True}
        Files.Columns.Add("Name")
        Files.Columns.Add("Size")
        Files.Items.Add(New ListViewItem({"readme.txt", "120"})).Checked = True
        Files.Items.Add(New ListViewItem({"photo.png", "5400"}))
        MyClsAccessXML.XMLWriteDataTable(SettingsPath, "Files", MyClsAccessXML.ListViewToDataTable(Files))
        MyClsAccessXML.XMLWriteNode(SettingsPath, "Language", "name", "English")

        For Each Row As DataRow In MyClsAccessXML.XMLRead3(SettingsPath, "Files").Rows
            Console.WriteLine("Files: {0} {1} checked={2}", Row("key"), Row("value1"), Row("value2"))
        Next
        For Each Row As DataRow In MyClsAccessXML.XMLRead2(SettingsPath, "Language").Rows
            Console.WriteLine("Language: {0}={1}", Row("key"), Row("value1"))
        Next

        For Each FileName In Args.Skip(1)
            Console.WriteLine("{0} signed by Microsoft: {1}", FileName, MicrosoftDigitalSign.FileDigitalSignVerified(FileName))
        Next
    End Sub

End Module
