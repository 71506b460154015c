''' <summary>
''' One second after the form loads, the timer starts a routine that writes an ftp command script
''' and runs the command-line ftp client hidden to download a zip archive. It then polls once a
''' second until no ftp process remains, deletes the script, checks that the archive opens as a zip,
''' and runs an unzip tool on it. After that tool's process ends, it deletes the archive and
''' launches the extracted program. The progress bar only advances once per poll and does not
''' measure the download.
''' </summary>
Public Class Form1
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Timer1.Interval = 1000 'Fire off timer after 1 sec.
        Timer1.Start()
    End Sub
    Sub FTP_load()
        Dim FTP_File As String
        Dim FindProcess() As Process
        Dim path As String = System.Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles)
        path = path & "\Deer Days\"

        Do
            ' "Broke" is a marker set in the Catch below, so the next pass retries the script
            ' write in the program's own folder.
            If path = "Broke" Then : path = Application.StartupPath & "\" : End If

            ' ftp -s reads these lines in order: user, password, the get into path, and quit. The
            ' path is quoted so the space in the folder name survives.
            FTP_File = "FTP_USER" & vbCrLf & "FTP_PASSWORD" & vbCrLf & _
                             "get DeerDays.Zip """ & path & "DeerDays.Zip" _
                             & """" & vbCrLf & "quit"
            Try
                WriteFile(FTP_File, "PreInstall.dll", path)
                Exit Do
            Catch ex As Exception
                Dim answer As MsgBoxResult
                answer = MsgBox("Is this file in the DeerDays Directory?", vbYesNo)
                Select Case answer
                    Case vbYes
                        path = "Broke"
                    Case vbNo
                        MsgBox("Please Place this file in the DeerDays Directory and run it again.")
                        End
                    Case Else
                        path = "Broke"
                End Select
            End Try
        Loop

        ' Removing any old archive means the OpenRead check below passes only on a file this run
        ' downloaded.
        System.IO.File.Delete(path & "DeerDays.Zip")

        Shell("ftp -s:" & """" & path & "PreInstall.dll" & """" & " ftp.example", vbHide)

        ' If ftp has not started yet, the first poll finds no process and goes straight to the
        ' completion path.
        System.Threading.Thread.Sleep(3000)

        ProgressBar1.Maximum = 10
        ProgressBar1.Value = 0

        Do
            Application.DoEvents()
            ProgressBar1.Value = ProgressBar1.Value + 1

            ' Change the Maximum value of the ProgressBar if it's equal to the current Maximum value.
            If ProgressBar1.Value = ProgressBar1.Maximum Then
                ' This keeps Value below Maximum, which would otherwise throw. For example, Value
                ' 10 with Maximum 10 becomes Maximum 20.
                ProgressBar1.Maximum = ProgressBar1.Maximum + 10
            End If

            System.Threading.Thread.Sleep(1000)
            FindProcess = Process.GetProcessesByName("ftp")
            Try
                ' With no ftp process the array is empty, so indexing element 0 throws and the
                ' Catch runs as the completion path. A non-empty array restarts the poll.
                If FindProcess(0) Is Nothing Then
                Else
                    Continue Do
                End If
            Catch
                ProgressBar1.Visible = False
                Label1.Text = "All done"
                System.IO.File.Delete(path & "PreInstall.dll")
                Try
                    ' Opening and disposing only proves the file is a readable zip. A missing or
                    ' broken download throws here.
                    System.IO.Compression.ZipFile.OpenRead(path & "DeerDays.Zip").Dispose()
                Catch ex As Exception
                    MsgBox("The update could not be downloaded. Please try again later.")
                    Me.Close()
                    Exit Sub
                End Try

                Shell("""" & path & "Unzip.exe" & """" & " -o " & """" & path & _
                        "DeerDays.Zip" + """" & " -d " & """" & path & """", vbMinimizedFocus)
                Label1.Text = "Extracting."
                Do
                    Application.DoEvents()
                    Me.Refresh()
                    FindProcess = Process.GetProcessesByName("Unzip")
                    System.Threading.Thread.Sleep(1000)
                    Try
                        ' This uses the same empty-array throw, so the Catch runs once Unzip has
                        ' exited.
                        If FindProcess(0) Is Nothing Then

                        Else
                            Continue Do
                        End If
                    Catch
                        System.IO.File.Delete(path & "DeerDays.Zip")
                        MsgBox("All done!")
                        Process.Start(path & "Deer Days.exe")
                        Me.Close()
                    End Try
                    Exit Do
                Loop
            End Try
            ' This runs only after the Catch path, so the poll repeats only through Continue Do.
            Exit Do
        Loop
    End Sub
    Sub WriteFile(ByVal Line As String, ByVal FileName As String, Optional ByVal Path As String = "")
        Dim sw As System.IO.StreamWriter

        If Path = "" Then
            Path = Application.StartupPath() + "\"
        End If

        ' If the folder cannot be written, this throws, which FTP_load catches to offer the
        ' startup folder instead.
        sw = New System.IO.StreamWriter(Path & FileName)

        sw.WriteLine(Line)

        sw.Close()
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' Stopping first makes the update run once, because FTP_load blocks the UI thread
        ' throughout.
        Timer1.Stop()
        FTP_load()
    End Sub
End Class
