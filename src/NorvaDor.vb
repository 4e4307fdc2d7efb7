Imports System.Net

''' <summary>
''' Form that stops running copies of the tool, downloads a replacement beside it, swaps it in, then
''' relaunches it.
''' </summary>
Public Class NorvaDor
    Dim directoryPath As String = My.Application.Info.DirectoryPath
    Dim WithEvents wClient As WebClient = New WebClient()
    Dim tool As String = directoryPath + "\IXVAREL App Legacy.exe"
    ''' <summary>
    ''' The download goes to a separate file so the current executable stays intact until the
    ''' transfer succeeds.
    ''' </summary>
    Dim download As String = tool & ".download"
    Dim updateUrl As String = System.Configuration.ConfigurationManager.AppSettings("UpdateUrl")
    Private Sub NorvaDor_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        For Each pro In Process.GetProcesses()
            ' Each match is killed and awaited so the executable is no longer locked when it is
            ' later replaced.
            If pro.ProcessName = "IXVAREL App Legacy" Then
                pro.Kill()
                pro.WaitForExit()
            End If
        Next
        getUpdate()
    End Sub
    Sub getUpdate()
        If IO.File.Exists(tool) Then
            wClient.DownloadFileAsync(New Uri(updateUrl), download)
            Timer1.Start()
        Else
            IO.File.Delete(tool)
            wClient.DownloadFileAsync(New Uri(updateUrl), download)
            Timer1.Start()
        End If
    End Sub

    Private Sub wClient_DownloadFileCompleted(sender As Object, e As System.ComponentModel.AsyncCompletedEventArgs) Handles wClient.DownloadFileCompleted
        If e.Error Is Nothing Then
            ' The old file is deleted first because File.Move throws if the destination exists.
            IO.File.Delete(tool)
            IO.File.Move(download, tool)
        Else
            IO.File.Delete(download)
        End If
    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        ' The side file still existing means the download or swap hasn't finished; after it is
        ' moved or deleted, the tool starts.
        If IO.File.Exists(download) Then Return
        Process.Start(tool)
        Application.Exit()
    End Sub
End Class
