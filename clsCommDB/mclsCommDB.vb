''' <summary>
''' Common routines of the DB classes: the change log, the error log and the current date. Both
''' logs are text files in the program's folder, LOG.txt and ERRLOG.txt, one time-stamped line a call.
''' </summary>
Public Class mclsCommDB

    Const C_LOG As String = "LOG.txt"                   '更新ログ
    Const C_ERRLOG As String = "ERRLOG.txt"             'エラーログ

    '更新ログ出力
    Public Sub psbログ出力(ByVal strMSG As String)

        fncLOG_Write(C_LOG, strMSG)

    End Sub

    'エラーログ出力（画面から）: the line also goes to standard error for the person at the screen.
    Public Sub psbログ出力ERR(ByVal strPGMID As String, ByVal strSQL As String)

        Console.Error.WriteLine(fncLOG_Write(C_ERRLOG, strPGMID & "," & strSQL))

    End Sub

    'エラーログ出力（自動処理用）: the log file only.
    Public Sub psbログ出力ERR_LOG(ByVal strPGMID As String, ByVal strSQL As String)

        fncLOG_Write(C_ERRLOG, strPGMID & "," & strSQL)

    End Sub

    'システム日付
    Public Function pfcGetSysdate() As Date

        Return Now

    End Function

    ' Appends the line, after the date and time, to the file in the program's folder and returns it.
    Private Function fncLOG_Write(ByVal strFile As String, ByVal strMSG As String) As String

        Dim strLine As String = Format(Now, "yyyy/MM/dd HH:mm:ss") & "," & strMSG
        File.AppendAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, strFile), strLine & vbCrLf)
        Return strLine

    End Function

End Class
