' Converts a chosen input file by running ffmpeg.exe from the application's bin folder on a
' background worker, and checks online for a newer version. The Open and Save dialogs fill two
' text boxes, and Start launches the worker only while those boxes still match the dialogs. The
' worker builds the command line, starts the shared proc process and copies ffmpeg's error output
' line by line into the progress box. Stop cancels the worker and kills that same process. After
' the form is shown, a second worker's completion handler runs the version check.
Imports System.IO

Namespace videoConverter
Public Class Form1
    ''' <summary>
    ''' Shared process object: the worker starts it for each conversion and btnStop_Click kills it.
    ''' </summary>
    Dim proc As New Process

    ''*********************************GRAPHIC INTERFACE***************************************************'
    Public Function startConversion()
        Dim src As String
        Dim dst As String
        Dim ffpmegpath As String
        Dim args As String
        Dim line As String
        Dim quality As Integer

        Control.CheckForIllegalCrossThreadCalls = False
        ' This runs on the worker thread, so control values are read through Invoke. Quality is
        ' twice the trackbar value, so a value of 3 gives -qscale 6.
        Me.Invoke(New MethodInvoker(Sub()
                                        src = dlgOpen.FileName
                                        dst = dlgSave.FileName
                                        quality = TrackBar1.Value * 2
                                    End Sub))
        ffpmegpath = Application.StartupPath & "\bin\ffmpeg.exe"

        ' With src C:\a.avi, dst C:\b.mp3 and quality 6, this gives -i "C:\a.avi" -ar 22050
        ' -qscale 6 -y "C:\b.mp3". The -ar option sets a 22050 Hz audio sample rate, and -y
        ' overwrites the output without asking.
        args = " -i " & Chr(34) & src & Chr(34) & " -ar 22050 -qscale " & quality & " -y " & Chr(34) & dst & Chr(34)

        Dim StartInfo As New ProcessStartInfo
        StartInfo.FileName = ffpmegpath
        StartInfo.Arguments = args
        ' Redirecting the standard streams requires UseShellExecute to be False.
        StartInfo.UseShellExecute = False
        StartInfo.WindowStyle = ProcessWindowStyle.Hidden
        StartInfo.RedirectStandardError = True
        StartInfo.RedirectStandardOutput = True
        StartInfo.CreateNoWindow = True

        proc.StartInfo = StartInfo
        proc.Start()

        Me.Invoke(New MethodInvoker(Sub() lblInfo.Text = "Conversion en cours... Veuillez attendre..."))
        ' ffmpeg writes its progress lines to standard error, so that stream is shown rather than
        ' standard output.
        Dim sr As StreamReader = proc.StandardError
        Me.Invoke(New MethodInvoker(Sub() btnStart.Enabled = False))

        ' Cancellation is checked before each read, and a cancelled run returns without the
        ' completion message. ReadLine returns Nothing once ffmpeg closes the stream, which ends
        ' the loop.
        Do
            If BackgroundWorker1.CancellationPending Then
                Exit Function
            End If
            line = sr.ReadLine
            Me.Invoke(New MethodInvoker(Sub() txtProgress.Text = line))
        Loop Until line Is Nothing

        Me.Invoke(New MethodInvoker(Sub()
                                        txtProgress.Text = "Terminé !"
                                        lblInfo.Text = "Terminé!"

                                        MsgBox("Conversion terminée!", MsgBoxStyle.Exclamation)
                                        Me.btnStart.Enabled = True
                                    End Sub))
        Return 0
    End Function

    Private Sub btnStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStart.Click
        ' A box that differs from the dialog's FileName, such as a typed path, is refused along
        ' with an empty one.
        If (txtOpen.Text = "" Or txtOpen.Text <> dlgOpen.FileName) Then
            MsgBox("Select a file to convert", MsgBoxStyle.Information, "Select a file")
        ElseIf (txtSave.Text = "" Or txtSave.Text <> dlgSave.FileName) Then
            MsgBox("Select your output filename", MsgBoxStyle.Information, "Select a file")
        Else
            BackgroundWorker1.RunWorkerAsync()
        End If
    End Sub

    Private Sub dlgSave_FileOk(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles dlgSave.FileOk
        ' These settings are made after a file was accepted, so they take effect on later openings
        ' of the dialog.
        dlgSave.OverwritePrompt = True
        dlgSave.DereferenceLinks = True
        dlgSave.CreatePrompt = True
        dlgSave.DefaultExt = ".mp3"
        txtSave.Text = dlgSave.FileName
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        dlgSave.ShowDialog()
    End Sub

    Private Sub btnOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpen.Click
        dlgOpen.ShowDialog()
    End Sub

    Private Sub dlgOpen_FileOk(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles dlgOpen.FileOk
        dlgOpen.CheckFileExists = True
        txtOpen.Text = dlgOpen.FileName
    End Sub

    Private Sub btnStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStop.Click
        ' Any error, such as Kill on a process that was never started or has exited, jumps to the
        ' end and skips the remaining steps.
        On Error GoTo L0

        BackgroundWorker1.CancelAsync()
        ' A disabled Start button means a conversion is running. Otherwise Stop closes the form,
        ' and Kill is still attempted.
        If btnStart.Enabled = False Then
            lblInfo.Text = "Conversion Canceled!"
            MsgBox("Conversion has been cancelled!", MsgBoxStyle.Exclamation)
            btnStart.Enabled = True
        Else
            Me.Close()
        End If
        proc.Kill()

L0:    End Sub

    Private Sub BackgroundWorker1_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        startConversion()
    End Sub

    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

    Private Sub Form1_Show(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        BackgroundWorker2.RunWorkerAsync()
    End Sub

    Private Sub checkVersion()
        Dim v As String = Application.ProductVersion
        Dim link As String = "https://updates.example/media/videoconverter/version.txt"

        Try
            Dim request As Net.WebRequest = Net.WebRequest.Create(link)
            request.Proxy = Net.WebProxy.GetDefaultProxy()
            Dim content As String = ""
            Using response As Net.WebResponse = request.GetResponse
                Using ResponseStream As IO.Stream = response.GetResponseStream
                    Using reader As New System.IO.StreamReader(ResponseStream)
                        content = reader.ReadToEnd()
                    End Using
                End Using
            End Using
            ' This is a substring test, so the prompt appears whenever the downloaded text does
            ' not contain the running version string. The trimmed text then names the setup file
            ' to download.
            If Not content.Contains(v) Then
                If MessageBox.Show("Une nouvelle version est disponible, voulez-vous le télécharger?", "Nouvelle version", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                    WebBrowser1.Navigate("https://updates.example/media/videoconverter/setup-videoConverter-" & Uri.EscapeDataString(content.Trim()) & ".exe")
                    MessageBox.Show("Maintenant fermer le programme et effectue la mise à jour")
                End If
            End If

        Catch ex As Exception
            ' Network and read failures are shown here instead of stopping the form.
            MessageBox.Show(ex.Message, "Erreur")
        End Try
    End Sub

    Private Sub BackgroundWorker2_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker2.RunWorkerCompleted
        ' This runs after the second worker finishes, on the thread that handles its completion
        ' event.
        checkVersion()
    End Sub
End Class
End Namespace
