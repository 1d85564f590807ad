' Asks WMI for Win32_ComputerSystem through late binding and returns "x86" if the first result's
' SystemType contains "x86" in any case, otherwise "x64". A failed query or an empty result also
' gives "x86".
Option Strict Off
Option Explicit On
Public Class Detect_x86orx64
    Public Shared Function Detect_x86x64() As String
        Try
            Dim Machine
            Dim SystemInfo
            Machine = GetObject("WinMgmts:/root/cimv2")
            SystemInfo = Machine.ExecQuery("SELECT * From Win32_ComputerSystem")
            For Each Computer In SystemInfo
                Dim SystemType As String = Computer.SystemType

                If InStr(SystemType.ToLower, "x86") > 0 Then
                    Return "x86"
                Else
                    Return "x64"
                End If

            Next
        Catch ex As Exception

        End Try
        Return "x86"
    End Function
End Class
