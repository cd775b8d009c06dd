Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Security.Cryptography.X509Certificates
Imports CommonUtility

Public Class UtilityJobsTests

    ''' <summary>
    ''' The selection writes its input file, runs RunSELDALIX.exe in the working folder and reads
    ''' back one row per plate model, with the inlet quality computed by the engine.
    ''' </summary>
    <Fact>
    Public Sub SELDALIXCalculateReadsTheSelectedExchangers()
        clsCommonUtility.objPerfDll.InitializeRefProps()
        clsCommonUtility.objPerfDll.SetRefrigerant("R404A")
        Environment.CurrentDirectory = AppDomain.CurrentDomain.BaseDirectory
        Dim objInputs As New clsSELDALIX.Inputs With {.CondTemp = 100, .HeatExSuperHeat = 10, .EvaporatorMassFlow = 1000, .HeatExDewPoint = 30,
            .CounterCurrent = True, .MaxEvapPresDrop = 5, .MaxLiquidPresDrop = 5, .CondSubcool = 5, .DesiredSubcool = 60, .Refrigerant = "R404A",
            .EvapTemp = 20, .InjMassFlow = 150}
        Dim objOutputs() As clsSELDALIX.Outputs = Nothing

        Call New clsSELDALIX().Calculate(objInputs, objOutputs)

        Assert.InRange(objInputs.HeatExInletQuality, 0.05, 0.6)
        Assert.True(objOutputs(0).hasResult)
        Assert.StartsWith("B", objOutputs(0).ExchangerName)
        ' 1150 lb/h of liquid from 95 F to 60 F.
        Assert.Equal(13685.0, CDbl(objOutputs(0).HeatLoad), 1.0)
        Assert.True(objOutputs(0).Plates > objOutputs(3).Plates)
    End Sub

    ''' <summary>The overall AEER arithmetic chained as the mechanical-subcooling sheet does.</summary>
    <Fact>
    Public Sub OverAllAEERArithmetic()
        Dim objAEER As New clsOverAllAEER()
        Dim intGain As Integer = objAEER.ComputeCapacityGainFromMsc(150, 105.237, 95)
        Assert.Equal(1536, intGain)
        Assert.Equal(0, objAEER.ComputeCapacityGainFromMsc(150, 95, 105))
        Dim intPowerGain As Integer = objAEER.ComputePowerGainFromMsc(intGain, 6000, 900)
        Assert.Equal(230, intPowerGain)
        Dim intTotal As Integer = objAEER.ComputeTotalPower(4200, intPowerGain)
        Assert.Equal(13.54, objAEER.ComputeEachTempEER(60000, intTotal))
        Assert.Equal(532, objAEER.ComputeAnnualEnergyUsed(120, intTotal))
    End Sub

    ''' <summary>Box dimensions, inches to feet or centimetres to metres, added to the whole unit.</summary>
    <Fact>
    Public Sub BoxDesignDimensions()
        Dim objBox As New clsBoxDesign()
        Assert.Equal(6.5, objBox.GetBoxDesign_L_W_H(6, objBox.GetBoxDesign_In_cm(6, "True")))
        Assert.Equal(2.49, objBox.GetBoxDesign_L_W_H(2, objBox.GetBoxDesign_In_cm(49, "False")), 9)
    End Sub

    ''' <summary>
    ''' Both mail paths deliver to an SMTP listener on this machine once the host settings point
    ''' at it, and the connectivity check pings the configured host.
    ''' </summary>
    <Fact>
    Public Sub SendMailAndPingUseTheConfiguredHosts()
        Dim objListener As New TcpListener(IPAddress.Loopback, 0)
        objListener.Start()
        Dim intPort As Integer = CType(objListener.LocalEndpoint, IPEndPoint).Port
        Dim lstReceived As New List(Of String)
        Dim objServer As New Threading.Thread(Sub() ServeSmtp(objListener, 2, lstReceived))
        objServer.IsBackground = True
        objServer.Start()
        mdlCommon.ExternalSmtpHost = "127.0.0.1" : mdlCommon.ExternalSmtpPort = intPort
        mdlCommon.VelledexSmtpHost = "127.0.0.1" : mdlCommon.VelledexSmtpPort = intPort
        mdlCommon.PingHost = "127.0.0.1"
        ' The listener's certificate is made for this test, so the client is told to accept it.
        ServicePointManager.ServerCertificateValidationCallback = Function(sender, cert, chain, errors) True
        Try
            Assert.True(mdlCommon.SendMailUsingExternalNetwork("tool@example.com", "help@example.com", "AEER report", "Body one"))
        Finally
            ServicePointManager.ServerCertificateValidationCallback = Nothing
        End Try
        Assert.True(mdlCommon.SendMailUsingVelledexNetwork("tool@example.com", "help@example.com", "Rating table", "Body two"))
        objServer.Join(10000)
        objListener.Stop()
        ' The external server is reached over the public network, so that message goes over TLS.
        Assert.Contains(lstReceived, Function(s) s.StartsWith("TLS") AndAlso s.Contains("Subject: AEER report"))
        Assert.Contains(lstReceived, Function(s) s.Contains("Subject: Rating table"))
        Assert.True(mdlCommon.IsConnected())
    End Sub

    ''' <summary>
    ''' A minimal SMTP server: answers each command, offers STARTTLS with the self-signed
    ''' localhost.pfx (CN=localhost, no password) and keeps each message's data, marked "TLS" when
    ''' the session was encrypted.
    ''' </summary>
    Private Shared Sub ServeSmtp(ByVal objListener As TcpListener, ByVal intMessages As Integer, ByVal lstReceived As List(Of String))
        Dim objCertificate As New X509Certificate2(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "localhost.pfx"), "")
        For i As Integer = 1 To intMessages
            Using objClient As TcpClient = objListener.AcceptTcpClient()
                Dim objStream As Stream = objClient.GetStream(), strSecured As String = ""
                Dim objReader As New StreamReader(objStream), objWriter As New StreamWriter(objStream) With {.AutoFlush = True, .NewLine = vbCrLf}
                objWriter.WriteLine("220 localhost")
                Do
                    Dim strLine As String = objReader.ReadLine()
                    If strLine Is Nothing Then Exit Do
                    Dim strCommand As String = strLine.ToUpperInvariant()
                    If strCommand.StartsWith("EHLO") Then
                        objWriter.WriteLine("250-localhost")
                        objWriter.WriteLine("250 STARTTLS")
                    ElseIf strCommand.StartsWith("STARTTLS") Then
                        objWriter.WriteLine("220 ready")
                        Dim objSsl As New Net.Security.SslStream(objStream)
                        objSsl.AuthenticateAsServer(objCertificate)
                        objStream = objSsl : strSecured = "TLS"
                        objReader = New StreamReader(objStream) : objWriter = New StreamWriter(objStream) With {.AutoFlush = True, .NewLine = vbCrLf}
                    ElseIf strCommand.StartsWith("DATA") Then
                        objWriter.WriteLine("354 go on")
                        Dim strData As New Text.StringBuilder()
                        Do
                            strLine = objReader.ReadLine()
                            If strLine Is Nothing OrElse strLine = "." Then Exit Do
                            strData.AppendLine(strLine)
                        Loop
                        lstReceived.Add(strSecured & strData.ToString())
                        objWriter.WriteLine("250 queued")
                    ElseIf strCommand.StartsWith("QUIT") Then
                        objWriter.WriteLine("221 bye")
                        Exit Do
                    Else
                        objWriter.WriteLine("250 OK")
                    End If
                Loop
            End Using
        Next
    End Sub

End Class
