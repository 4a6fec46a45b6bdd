' Stand-in for the maker's update library (updater.UpdateMe), which cannot be had.
' The source is the folder at UPDATEME_URL (http:// or file://): <code>.txt lists "<md5>  <path>" a line,
' and the files lie under <code>/. Missing or changed files are downloaded and put in place.
Public Class UpdateMe
    Public Event onStartUpdate(ByRef nCount As String, ByVal nTitle As String)
    Public Event onCompleteUpdate(ByVal onok As Boolean)

    Private WithEvents client As New WebClient
    Private sPath, sName, sSource As String
    Private lstFiles As New List(Of String)
    Private nDone As Integer
    Private sTemp As String

    Public Sub SubRunUpdate(ByVal path As String, ByVal name As String, ByVal code As String)
        Dim url As String = Environment.GetEnvironmentVariable("UPDATEME_URL")
        If String.IsNullOrEmpty(url) Then
            RaiseEvent onCompleteUpdate(False)
            Return
        End If
        sPath = path
        sName = name
        sSource = url.TrimEnd("/"c) & "/" & code
        client.DownloadStringAsync(New Uri(sSource & ".txt"))
    End Sub

    Private Sub client_DownloadStringCompleted(ByVal sender As Object, ByVal e As DownloadStringCompletedEventArgs) Handles client.DownloadStringCompleted
        If e.Error IsNot Nothing Then
            RaiseEvent onCompleteUpdate(False)
            Return
        End If
        For Each line As String In e.Result.Split({vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries)
            Dim name As String = line.Substring(34)
            Dim file As String = IO.Path.Combine(sPath, name)
            If Not IO.File.Exists(file) OrElse Not FileMD5(file).Equals(line.Substring(0, 32), StringComparison.OrdinalIgnoreCase) Then
                lstFiles.Add(name)
            End If
        Next
        NextFile()
    End Sub

    Private Sub NextFile()
        If nDone = lstFiles.Count Then
            RaiseEvent onCompleteUpdate(True)
            Return
        End If
        RaiseEvent onStartUpdate(CStr(nDone * 100 \ lstFiles.Count), sName & ": " & lstFiles(nDone))
        sTemp = IO.Path.GetTempFileName()
        client.DownloadFileAsync(New Uri(sSource & "/" & lstFiles(nDone)), sTemp)
    End Sub

    Private Sub client_DownloadFileCompleted(ByVal sender As Object, ByVal e As ComponentModel.AsyncCompletedEventArgs) Handles client.DownloadFileCompleted
        If e.Error IsNot Nothing Then
            IO.File.Delete(sTemp)
            RaiseEvent onCompleteUpdate(False)
            Return
        End If
        Dim file As String = IO.Path.Combine(sPath, lstFiles(nDone))
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(file))
        IO.File.Copy(sTemp, file, True)
        IO.File.Delete(sTemp)
        nDone += 1
        NextFile()
    End Sub

    Private Shared Function FileMD5(ByVal file As String) As String
        Using md5 = Security.Cryptography.MD5.Create(), stream = IO.File.OpenRead(file)
            Return BitConverter.ToString(md5.ComputeHash(stream)).Replace("-", "")
        End Using
    End Function
End Class
