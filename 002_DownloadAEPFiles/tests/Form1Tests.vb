Imports Ionic.Zip

''' <summary>
''' Tests drive Form1 directly: showing it, unpacking an archive, downloading with credentials from
''' a local HTTP listener, deleting the downloaded archive, round-tripping Encrypt and psDecrypt,
''' and rewriting bulletin file paths in an Access database. Private fields and one private method
''' are reached by reflection, by name, so renaming them in Form1 breaks these tests. Files are
''' written under a fresh temp folder or beside the test host's startup path.
''' </summary>
Public Class Form1Tests

    <Fact>
    Public Sub LoadWithHiddenCredentialsBlankClosesTheForm()
        Dim frm As New Form1()
        ' Showing the form is expected to leave it disposed, so IsDisposed is checked right after
        ' Show returns.
        frm.Show()
        Assert.True(frm.IsDisposed)
    End Sub

    <Fact>
    Public Sub UnzipFileUnpacksAndSkipsEntriesOutsideTheFolder()
        ' A new GUID folder under temp keeps runs from sharing files.
        Dim strRoot As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Dim strZip As String = Path.Combine(strRoot, "AEP.zip")
        Dim strTarget As String = Path.Combine(strRoot, "CommonFiles") & Path.DirectorySeparatorChar
        Directory.CreateDirectory(strTarget)
        Using zip As New ZipFile()
            zip.AddEntry("AEB001.pdf", "bulletin")
            ' Unpacked naively, this entry would land at strRoot\escaped.txt, one level above
            ' CommonFiles, which the assertion below checks is absent.
            zip.AddEntry("../escaped.txt", "outside")
            zip.Save(strZip)
        End Using
        Using frm As New Form1()
            frm.UnzipFile(strZip, strTarget)
        End Using
        Assert.Equal("bulletin", File.ReadAllText(Path.Combine(strTarget, "AEB001.pdf")))
        Assert.False(File.Exists(Path.Combine(strRoot, "escaped.txt")))
        ' An archive that can't be read is reported to the caller, which then keeps it and the database.
        File.WriteAllText(strZip, "not an archive")
        Using frm As New Form1()
            ' ThrowsAny passes for any exception type, so the test does not fix which one Form1
            ' raises.
            Assert.ThrowsAny(Of Exception)(Sub() frm.UnzipFile(strZip, strTarget))
        End Using
        Directory.Delete(strRoot, True)
    End Sub

    <Fact>
    Public Sub DownloadSendsTheUserNameAndPassword()
        ' A local server that asks for Basic authentication stands in for the download server.
        Dim tcpPort As New System.Net.Sockets.TcpListener(System.Net.IPAddress.Loopback, 0)
        tcpPort.Start()
        Dim intPort As Integer = CType(tcpPort.LocalEndpoint, System.Net.IPEndPoint).Port
        ' Binding to port 0 lets the system pick a free port; stopping the listener frees it for
        ' HttpListener.
        tcpPort.Stop()
        Using objServer As New System.Net.HttpListener()
            objServer.Prefixes.Add("http://localhost:" & intPort & "/")
            ' With Basic required, the listener answers the first unauthenticated request with a
            ' challenge, and the context only completes once the client resends with credentials.
            objServer.AuthenticationSchemes = System.Net.AuthenticationSchemes.Basic
            objServer.Start()
            ' The request is awaited before DownloadFiles starts, so the listener is already
            ' waiting when the client connects.
            Dim arRequest As IAsyncResult = objServer.BeginGetContext(Nothing, Nothing)
            Using frm As New Form1()
                ' These private fields are set by name; the install path is a unique temp file.
                For Each kv In {({"UserName", "pss"}), ({"Password", "secret"}), ({"strInstalledpathAEP", Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".zip")})}
                    GetType(Form1).GetField(kv(0), BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(frm, kv(1))
                Next
                GetType(Form1).GetField("URIAEP", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(frm, New Uri("http://localhost:" & intPort & "/AEP.zip"))
                frm.DownloadFiles()
                ' The client's answers come through the form's message loop, which the test runs.
                Dim dtEnd As Date = Date.Now.AddSeconds(20)
                ' The loop ends when the request arrives or after 20 seconds; a timeout fails the
                ' next assertion.
                While Not arRequest.IsCompleted AndAlso Date.Now < dtEnd
                    System.Windows.Forms.Application.DoEvents()
                    Threading.Thread.Sleep(20)
                End While
                Assert.True(arRequest.IsCompleted)
                Dim objContext As System.Net.HttpListenerContext = objServer.EndGetContext(arRequest)
                Dim objUser = CType(objContext.User.Identity, System.Net.HttpListenerBasicIdentity)
                Assert.Equal({"pss", "secret"}, {objUser.Name, objUser.Password})
                ' A 404 ends the download without sending any archive.
                objContext.Response.StatusCode = 404
                objContext.Response.Close()
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub DeleteZipfilesDeletesTheArchive()
        ' Under a test run, StartupPath is the test host's folder.
        Dim strZip As String = Path.Combine(System.Windows.Forms.Application.StartupPath, "CommonFiles", "AEP.zip")
        Directory.CreateDirectory(Path.GetDirectoryName(strZip))
        File.WriteAllText(strZip, "archive")
        Using frm As New Form1()
            frm.DeleteZipfiles()
        End Using
        Assert.False(File.Exists(strZip))
    End Sub

    <Fact>
    Public Sub EncryptThenDecryptGivesTheStringBack()
        Using frm As New Form1()
            Dim strCipher As String = frm.Encrypt("Compressor R-404A")
            ' The cipher must differ from the plain text and must decrypt back to it exactly.
            Assert.NotEqual("Compressor R-404A", strCipher)
            Assert.Equal("Compressor R-404A", frm.psDecrypt(strCipher))
        End Using
    End Sub

    <Fact>
    Public Sub AebDBCorrectionPointsTheBulletinFilesAtCommonFiles()
        ' Form1 reads Data\P.mdb beside the program (under dotnet test: the test host's folder); it is rebuilt there
        ' from the SQL text the build ships.
        Dim strDb As String = Path.Combine(System.Windows.Forms.Application.StartupPath, "Data", "P.mdb")
        Directory.CreateDirectory(Path.GetDirectoryName(strDb))
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data", "P.mdb.sql"), strDb & ".sql", True)
        File.Delete(strDb)
        Using frm As New Form1()
            ' AebDB_Correction is private and takes no arguments.
            GetType(Form1).GetMethod("AebDB_Correction", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(frm, Nothing)
        End Using
        Dim dt As New DataTable
        Dim da As New OleDbDataAdapter(New OleDbCommand("select BulletinNo, FileName from AEBulletinTitle_Portugues order by BulletinNo", New OleDbConnection("Data Source=" & strDb)))
        da.Fill(dt)
        Assert.Equal(3, dt.Rows.Count)
        For Each dr As DataRow In dt.Rows
            ' Each FileName must be the base directory, then CommonFiles\, then the bulletin
            ' number and .pdf; bulletin AEB001 would give BaseDirectory &
            ' "CommonFiles\AEB001.pdf".
            Assert.Equal(AppDomain.CurrentDomain.BaseDirectory & "CommonFiles\" & dr("BulletinNo") & ".pdf", dr("FileName"))
        Next
    End Sub

End Class
