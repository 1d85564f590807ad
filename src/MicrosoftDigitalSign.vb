Imports System.IO

Public Class MicrosoftDigitalSign
    ''' <summary>
    ''' Runs signtool verify on the file and returns True only when the tool exits with 0 and the
    ''' last "Issued to:" name in the signing chain block exactly matches one of three listed names;
    ''' if any step throws, it returns the Boolean default, False.
    ''' </summary>
    Public Shared Function FileDigitalSignVerified(ByVal FileName As String) As Boolean
        Try
            Dim currentProc As New Process

            currentProc.StartInfo.UseShellExecute = False
            currentProc.StartInfo.RedirectStandardOutput = True
            currentProc.StartInfo.CreateNoWindow = True
            currentProc.StartInfo.FileName = "signtool.exe"
            ' The quotes keep a path containing spaces as one argument.
            currentProc.StartInfo.Arguments = "verify /a /pa /v """ & FileName & """"

            currentProc.Start()

            Dim currentProcStreamReader As StreamReader = currentProc.StandardOutput
            Dim signerName As String = Nothing
            Dim inSigningChain As Boolean = False

            Do While Not currentProcStreamReader.EndOfStream
                Dim outputLine As String = currentProcStreamReader.ReadLine
                Dim trimmedLine As String = outputLine.Trim
                If trimmedLine.StartsWith("Signing Certificate Chain:", StringComparison.OrdinalIgnoreCase) Then
                    inSigningChain = True
                ElseIf inSigningChain AndAlso outputLine.Length > 0 AndAlso Not Char.IsWhiteSpace(outputLine(0)) Then
                    inSigningChain = False
                ElseIf inSigningChain AndAlso trimmedLine.StartsWith("Issued to:", StringComparison.OrdinalIgnoreCase) Then
                    ' Each later match overwrites the earlier one, so the name kept is the last
                    ' one listed in the block.
                    signerName = trimmedLine.Substring("Issued to:".Length).Trim
                End If
                Application.DoEvents()
            Loop

            ' Output is read to the end before waiting, so the process cannot stall on a full
            ' output pipe.
            currentProc.WaitForExit()
            ' A Nothing signerName matches no entry.
            Dim verified As Boolean = currentProc.ExitCode = 0 AndAlso Array.IndexOf({"Microsoft Corporation", "Microsoft Windows", "Microsoft Windows Publisher"}, signerName) >= 0

            Call currentProcStreamReader.Close()
            Call currentProc.Close()

            Return verified

        Catch ex As Exception

        End Try
    End Function
End Class
