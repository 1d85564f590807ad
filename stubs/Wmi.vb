' Stand-in for WMI (Windows Management Instrumentation), a Windows service that other systems lack.
' src/VMPCL.vbproj compiles it only where the OS is not Windows; there VB binds this GetObject before
' Microsoft.VisualBasic's, so Detect_x86orx64 runs unchanged. Only the members it calls are here.
Friend Module Wmi

    ''' <summary>
    ''' Returns the WMI services object for any moniker, such as "WinMgmts:/root/cimv2".
    ''' </summary>
    Friend Function GetObject(ByVal PathName As String) As Object
        Return New WmiServices
    End Function

    Friend Class WmiServices
        ''' <summary>
        ''' Returns the instances of the class named after FROM: one for Win32_ComputerSystem,
        ''' none for any other class.
        ''' </summary>
        Public Function ExecQuery(ByVal Query As String) As Object
            Dim Words() As String = Query.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
            Dim ClassName As String = Words(Array.FindIndex(Words, Function(Word) Word.ToLower = "from") + 1)
            Dim Instances As New List(Of Object)
            If ClassName.ToLower = "win32_computersystem" Then Instances.Add(New ComputerSystem)
            Return Instances
        End Function
    End Class

    Friend Class ComputerSystem
        ''' <summary>
        ''' This machine's architecture as Windows words it, such as "x64-based PC".
        ''' </summary>
        Public ReadOnly Property SystemType As String
            Get
                Dim OSArchitecture = Runtime.InteropServices.RuntimeInformation.OSArchitecture
                Select Case OSArchitecture
                    Case Runtime.InteropServices.Architecture.X64
                        Return "x64-based PC"
                    Case Else
                        Return OSArchitecture.ToString.ToUpper & "-based PC"
                End Select
            End Get
        End Property
    End Class

End Module
