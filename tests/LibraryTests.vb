''' <summary>
''' Checks four library parts against this machine and bundled test data: the product version
''' string, the detected OS architecture, the Microsoft signature check, and the shapes of three
''' rounded-rectangle paths.
''' </summary>
Public Class LibraryTests

    <Fact>
    Public Sub ProductVersionIsTheLibrarysThreePartVersion()
        Dim Version = GetType(SoftwareInfo).Assembly.GetName.Version
        Assert.Equal("v" & Version.ToString(3), SoftwareInfo.ProductVersion)
    End Sub

    <Fact>
    Public Sub DetectsThisMachinesArchitecture()
        ' Any architecture other than X86, Arm64 included, is expected to read as x64.
        Dim Expected = If(RuntimeInformation.OSArchitecture = Architecture.X86, "x86", "x64")
        Assert.Equal(Expected, Detect_x86orx64.Detect_x86x64())
    End Sub

    <Fact>
    Public Sub OnlyASignatureByMicrosoftIsVerified()
        Dim Data = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data")
        ' Environment variables are process-wide, so the Finally below clears this one even when
        ' an assertion fails.
        Environment.SetEnvironmentVariable("SIGNTOOL_CAFILE", Path.Combine(Data, "TestRoot.pem"))
        Try
            Assert.True(MicrosoftDigitalSign.FileDigitalSignVerified(Path.Combine(Data, "SignedByMicrosoft.dll")))
            ' Its signer, "Microsoft Corporation Fans", only holds Microsoft's name.
            Assert.False(MicrosoftDigitalSign.FileDigitalSignVerified(Path.Combine(Data, "SignedByOther.dll")))
            ' The library's own assembly must fail the check too.
            Assert.False(MicrosoftDigitalSign.FileDigitalSignVerified(GetType(SoftwareInfo).Assembly.Location))
        Finally
            Environment.SetEnvironmentVariable("SIGNTOOL_CAFILE", Nothing)
        End Try
    End Sub

    <Fact>
    Public Sub RoundedCornersHaveTheRadiusAsked()
        Dim Box As New Rectangle(0, 0, 100, 50)
        Using Round = GraphicsTools.CreateRoundRectangle(Box, 10),
              Top = GraphicsTools.CreateTopRoundRectangle(Box, 10),
              Bottom = GraphicsTools.CreateBottomRoundRectangle(Box, 10)
            ' With radius 10 the top-left arc centres on (10,10), and (2,2) lies about 11.3 from
            ' it, so it falls outside the curve.
            Assert.False(Round.IsVisible(2, 2))
            Assert.False(Round.IsVisible(98, 48))
            Assert.True(Round.IsVisible(50, 25))
            Assert.False(Top.IsVisible(98, 2))
            Assert.True(Top.IsVisible(1, 48))
            Assert.True(Top.IsVisible(50, 25))
            Assert.False(Bottom.IsVisible(2, 48))
            Assert.True(Bottom.IsVisible(1, 1))
            Assert.True(Bottom.IsVisible(50, 25))
        End Using
    End Sub

End Class
