Imports System.Net

Public Class Updater
    ''' <summary>
    ''' Returns True only when a newer installer was downloaded, whether or not the user then
    ''' installs it. Every other outcome (fetch error, download error, user declining, already
    ''' current) returns False. Each exit path disposes both the dialog and the WebClient itself.
    ''' </summary>
    Public Function Update(ByVal URI As String, ByVal FVI As FileVersionInfo) As Boolean
        Dim Dialog As New Dialog1
        Dialog.Show()
        ' Forces an immediate paint, since the synchronous downloads below block the UI thread.
        Dialog.Refresh()
        ' Keeps the folder of the running file with its trailing separator, e.g. "C:\App\x.exe"
        ' gives "C:\App\". The installer is saved there.
        Dim Path As String = FVI.FileName.Substring(0, FVI.FileName.LastIndexOfAny("\/".ToCharArray) + 1)
        Dim Base As String = URI & "/software/" & FVI.ProductName & "/"

        Dim WC As New WebClient
        Dim Info As Version
        Try
            Info = New Version(WC.DownloadString(Base & "version.info").Trim)
        Catch ex As Exception
            Dialog.Dispose()
            WC.Dispose()
            MsgBox(String.Format("There was an error while fetching the update information{0}{0}Details:{0}{1}", vbCrLf, ex.Message), MsgBoxStyle.Critical)
            Return False
        End Try
        ' Version compares each component as a number, so 1.10 counts as newer than 1.9.
        If Info > New Version(FVI.ProductVersion) Then
            If MsgBox("An update for this software is available." & vbCrLf & "Would you like to download it?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                Dialog.Dispose()
                WC.Dispose()
                Return False
            End If
            Dialog.Label1.Text = "Downloading Software Update... Please Wait."
            Dim File As String = "Install_" & FVI.ProductName & ".exe"
            Try
                WC.DownloadFile(Base + File, Path & File)
            Catch ex As Exception
                Dialog.Dispose()
                WC.Dispose()
                MsgBox(String.Format("There was an error while downloading the update{0}{0}Details:{0}{1}", vbCrLf, ex.Message), MsgBoxStyle.Critical)
                Return False
            End Try
            Dialog.Dispose()
            WC.Dispose()
            ' The installer is launched only on Yes; True is returned either way.
            If MsgBox("Update downloaded successfully." & vbCrLf & "Would you like to install it?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then Process.Start(Path & File)
            Return True
        Else
            Dialog.Dispose()
            WC.Dispose()
            MsgBox("This software is up to date.", MsgBoxStyle.Information)
            Return False
        End If
    End Function


End Class
