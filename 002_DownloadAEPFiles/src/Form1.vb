' Downloads a zip archive over HTTP with credentials, unpacks it beside the program, deletes the
' archive and then rewrites stored file paths in an Access database so they point at the unpacked
' files. Loading the form decrypts the user name, password and download address, then starts an
' asynchronous download on the shared WebClient. The completion handler runs the remaining steps
' in order (unzip, wait, delete, database update) and then ends the process. The decrypt and
' encrypt helpers share one key string and one fixed initialization vector, so only text produced
' by Encrypt can be read back by psDecrypt.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports Ionic.Zip
Imports System.Net
Imports System.Text

Public Class Form1
    ''' <summary>
    ''' Filled by GetCredentialdata and passed to the WebClient as network credentials before the
    ''' download starts.
    ''' </summary>
    Dim UserName, Password As String
    ''' <summary>
    ''' Replaced by the decrypted address in GetCredentialdata, so this initial value is only used
    ''' if that step is skipped.
    ''' </summary>
    Dim URIAEP As New Uri("http://www.downloads.example")
    Dim URIAEM As New Uri("http://www.downloads.example")
    Dim strInstalledpathAEP As String = Application.StartupPath & "\CommonFiles\AEP.zip"
    ''' <summary>
    ''' One shared client, so the handlers attached in DownloadFiles belong to the single download
    ''' this form starts.
    ''' </summary>
    Dim client As New WebClient
    Dim strInstalledpathAEM As String = Application.StartupPath & "\CommonFiles\AEM.zip"
    Dim lbtVector As Byte() = {&H1, &H2, &H3, &H4, &H5, &H6, &H7, &H8}
    Dim lscryptoKey As String = "ChangeThis!"

    ''' <summary>
    ''' Any failure while reading credentials or starting the download closes the form instead of
    ''' showing an error.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            GetCredentialdata()
            DownloadFiles()
        Catch ex As Exception
            Me.Close()
            Exit Sub
        End Try
    End Sub
    Sub GetCredentialdata()
        UserName = psDecrypt("")
        Password = psDecrypt("")
        URIAEP = New Uri(psDecrypt(""))
    End Sub

    ' Implement method for ProgressChanged event handler.
    Private Sub client_ProgressChanged(ByVal sender As Object, ByVal e As System.Net.DownloadProgressChangedEventArgs)
        Dim strpercentage As String
        ' Worked example: 512 bytes of 2048 gives 25, so the bar shows 25 and the label reads "25%
        ' Completed".
        Dim bytesIn As Double = Double.Parse(e.BytesReceived.ToString())
        Dim totalBytes As Double = Double.Parse(e.TotalBytesToReceive.ToString())
        ' A server that sends no length gives no percentage; the completed handler shows 100%.
        If totalBytes <= 0 Then Exit Sub
        Dim percentage As Double = bytesIn / totalBytes * 100
        ProgressBar1.Value = Integer.Parse(Math.Truncate(percentage).ToString())
        strpercentage = ProgressBar1.Value
        lblpercentage.Text = strpercentage & "% Completed"
    End Sub

    ' The archive is unpacked once, after the download has finished and the file is closed.
    Private Sub client_DownloadFileCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
        ' A failed or cancelled download leaves the form open and runs none of the later steps.
        If e.Error IsNot Nothing OrElse e.Cancelled Then Exit Sub
        ProgressBar1.Value = 100
        lblpercentage.Text = "100% Completed"
        ' An archive that can't be unpacked stays, and the database is left as it was.
        Try
            UnzipFile(strInstalledpathAEP, Application.StartupPath + "\CommonFiles\")
        Catch ex As Exception
            Exit Sub
        End Try
        ' Waits four seconds on the UI thread before the archive is deleted.
        System.Threading.Thread.Sleep(4000)
        DeleteZipfiles()
        AebDB_Correction()
        End
    End Sub
    Sub DownloadFiles()
        Try
            client.Credentials = New NetworkCredential(UserName, Password)
            AddHandler client.DownloadProgressChanged, AddressOf client_ProgressChanged
            AddHandler client.DownloadFileCompleted, AddressOf client_DownloadFileCompleted
            ' DownloadFileAsync returns at once, so the handlers are attached first and all later
            ' work happens in the completion handler.
            client.DownloadFileAsync(URIAEP, strInstalledpathAEP)
        Catch ex As Exception
            Me.Close()
            Exit Sub
        End Try
    End Sub
    Sub UnzipFile(ByVal ZipToUnpack As String, ByVal UnpackDirectory As String)
        Dim e As ZipEntry
        Try
            ' The base directory is made absolute and given a trailing separator, so the prefix
            ' test below cannot match a sibling folder such as "CommonFilesX".
            Dim strBaseDir As String = System.IO.Path.GetFullPath(UnpackDirectory)
            If Not strBaseDir.EndsWith(System.IO.Path.DirectorySeparatorChar.ToString()) Then
                strBaseDir &= System.IO.Path.DirectorySeparatorChar
            End If
            Using zip1 As ZipFile = ZipFile.Read(ZipToUnpack)
                For Each e In zip1
                    Dim strTarget As String = System.IO.Path.GetFullPath(System.IO.Path.Combine(strBaseDir, e.FileName))
                    ' An entry such as "..\x.dll" resolves outside the base directory, fails this
                    ' test and is skipped instead of extracted.
                    If Not strTarget.StartsWith(strBaseDir, StringComparison.OrdinalIgnoreCase) Then
                        Continue For
                    End If
                    e.Extract(UnpackDirectory, ExtractExistingFileAction.OverwriteSilently)
                Next
            End Using

        Catch ex As Exception
            Me.Close()
            ' Rethrowing lets the completion handler stop before the archive is deleted or the
            ' database is changed.
            Throw
        End Try
    End Sub
    Sub DeleteZipfiles()
        Try
            ' A failed delete closes the form but does not stop the database step that follows.
            My.Computer.FileSystem.DeleteFile(strInstalledpathAEP, Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs, Microsoft.VisualBasic.FileIO.RecycleOption.DeletePermanently, Microsoft.VisualBasic.FileIO.UICancelOption.DoNothing)
        Catch ex As Exception
            Me.Close()
            Exit Sub
        End Try
    End Sub
    'Decrypt Function
    Public Function psDecrypt(ByVal sQueryString As String) As String
        Dim myTripleDes As New TripleDESCryptoServiceProvider
        Dim myMD5 As New MD5CryptoServiceProvider
        Dim bytebuff As Byte()

        Try
            'Decode the base64 input first
            bytebuff = Convert.FromBase64String(sQueryString)

            'generate MD5 Hash for the key
            myTripleDes.Key = myMD5.ComputeHash(Encoding.ASCII.GetBytes(lscryptoKey))
            'creating a Initialization vector for the Tripple DES service provider
            myTripleDes.IV = lbtVector

            Return Encoding.ASCII.GetString(myTripleDes.CreateDecryptor().TransformFinalBlock(bytebuff, 0, bytebuff.Length))
        Catch e As Exception
            Throw e
        Finally
            myTripleDes.Clear()
            myMD5.Clear()
            myTripleDes = Nothing
            myMD5 = Nothing
        End Try

    End Function
    ''' <summary>
    ''' The inverse of psDecrypt: ASCII bytes are encrypted with the same key and vector and
    ''' returned as Base64, so non-ASCII characters come back as question marks.
    ''' </summary>
    Public Function Encrypt(ByVal sInputVal As String) As String
        Dim myMD5 As New MD5CryptoServiceProvider
        Dim myTripleDes As New TripleDESCryptoServiceProvider
        Dim bData As Byte()
        Try
            'Generate a new MD5 Hash for the Triple DES service provider
            myTripleDes.Key = myMD5.ComputeHash(Encoding.ASCII.GetBytes(lscryptoKey))

            'Creating a new initialization vector for the Triple DES provider
            myTripleDes.IV = lbtVector

            'Converts imput values to byte arrays
            bData = Encoding.ASCII.GetBytes(sInputVal)

            'Encode  the input byte array and convert base64 encoded string
            sInputVal = Convert.ToBase64String(myTripleDes.CreateEncryptor().TransformFinalBlock(bData, 0, bData.Length))

            Return sInputVal
        Catch e As CryptographicException
            Throw e
        Catch e As FormatException
            Throw e
        Catch e As Exception
            Throw e
        Finally
            myTripleDes.Clear()
            myMD5.Clear()
            myTripleDes = Nothing
            myMD5 = Nothing
        End Try
    End Function
    Private Sub AebDB_Correction()
        Try
            Dim ObjCon As String
            Dim dt As DataTable
            Dim dataster As String
            Dim collection As String
            Dim strqry As String
            strqry = "select FileName from AEBulletinTitle_Portugues"
            dt = New DataTable()
            dataster = "DB_PASSWORD_PLACEHOLDER"
            collection = ";Persist Security Info=False; Jet OLEDB:System Database=" & Application.StartupPath & "\secpss.exe;User ID=PssUser;Password=PASSWORD_PLACEHOLDER;"
            ObjCon = "Provider=Microsoft.Jet.Oledb.4.0; Data Source=" & Application.StartupPath & "\Data\P.mdb ;Jet OLEDB:Database Password=" & dataster & collection & ""

            Dim dAdptr As New OleDbDataAdapter
            Dim cnn As New OleDbConnection(ObjCon)
            Dim cmd As New OleDbCommand
            cmd.CommandText = strqry
            cmd.CommandType = CommandType.Text
            cmd.Connection = cnn
            dAdptr.SelectCommand = cmd
            ' Fill opens and closes the connection by itself, so the connection is opened again
            ' below for the updates.
            dAdptr.Fill(dt)
            cnn.Open()
            Try


                ' Only the first row is tested for the marker; if the table is empty, Rows(0)
                ' throws and the inner Catch leaves the database unchanged.
                If dt.Rows(0).Item("FileName").Contains("PSSAutoUpdateDBSetup") Then
                    For i As Integer = 0 To dt.Rows.Count - 1
                        ' OLE DB binds "?" by position, so the new name must be added before the
                        ' old one whatever the parameter names say.
                        strqry = "update AEBulletinTitle_Portugues set FileName = ? Where FileName = ?"
                        cmd.CommandText = strqry
                        cmd.CommandType = CommandType.Text
                        cmd.Parameters.Clear()
                        ' Rows without the old install prefix are written back unchanged, because
                        ' Replace then returns the same text.
                        cmd.Parameters.AddWithValue("@NewFileName", dt.Rows(i).Item("FileName").ToString.Replace("C:\Program Files\Default Company Name\PSSAutoUpdateDBSetup\AEBFiles\", AppDomain.CurrentDomain.BaseDirectory & "CommonFiles\"))
                        cmd.Parameters.AddWithValue("@OldFileName", dt.Rows(i).Item("FileName").ToString)
                        cmd.ExecuteNonQuery()
                    Next
                Else
                    Exit Sub

                End If

            Catch ex As Exception
            Finally
                cnn.Close()
            End Try
        Catch ex As Exception

        End Try
    End Sub


End Class
