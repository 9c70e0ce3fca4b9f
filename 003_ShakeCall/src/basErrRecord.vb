' Keeps a plain-text error log, ErrLog.txt, in the application's startup folder. ErrFileWrite and
' DeveloperFileWrite append a timestamped entry and open and close the file on every call.
' ErrFileInit truncates the log, ErrFileCopy duplicates it and ErrFileRead returns its text. Those
' three report their own failures through ErrFileWrite. ErrFileWrite has no handler, so a failure
' while writing the log reaches its caller.
Imports System.IO

Module basErrRecord

    'エラーログのファイル名
    Const LogFileName As String = "ErrLog.txt"

    'ファイルへのエラー出力
    Public Sub ErrFileWrite(ByVal wex As Exception)
        Dim strPath As String

        strPath = Path.Combine(Application.StartupPath, LogFileName)

        ' True opens the file in append mode and creates it if absent. Encoding.Default is the
        ' system default encoding, and ErrFileRead reads with the same one.
        Dim sw As StreamWriter = New StreamWriter(strPath, True, System.Text.Encoding.Default)

        sw.WriteLine("Error : " & CStr(Now) & " Ver 1.0.00")
        sw.WriteLine(wex.Message)
        sw.WriteLine(wex.StackTrace)
        sw.WriteLine()

        sw.Close()

        ' After the entry is written, the same text is shown in a dialog that blocks until it is
        ' dismissed, then echoed to the console.
        MessageBox.Show(wex.Message & vbCrLf & wex.StackTrace, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
        Console.WriteLine(wex.Message)
        Console.WriteLine(wex.StackTrace)
    End Sub

    Public Sub DeveloperFileWrite(ByVal wStr As String)
        Dim strPath As String

        strPath = Path.Combine(Application.StartupPath, LogFileName)

        Dim sw As StreamWriter = New StreamWriter(strPath, True, System.Text.Encoding.Default)

        sw.WriteLine("Developer Information : " & CStr(Now))
        sw.WriteLine(wStr)
        sw.WriteLine()

        sw.Close()

    End Sub

    'ファイルの初期化
    Public Sub ErrFileInit()
        Dim strPath As String
        Dim sw As StreamWriter
        Try
            strPath = Path.Combine(Application.StartupPath, LogFileName)
            ' False overwrites any existing log, leaving just one blank line.
            sw = New StreamWriter(strPath, False, System.Text.Encoding.Default)

            sw.WriteLine()

            sw.Close()
        Catch ex As Exception
            If Not sw Is Nothing Then
                sw.Close()
            End If
            ErrFileWrite(ex)
        End Try
    End Sub

    'ファイルのコピー
    Public Sub ErrFileCopy(ByVal CopyFileName)
        Try
            Dim strPath As String

            strPath = Path.Combine(Application.StartupPath, LogFileName)

            ' File.Copy without an overwrite flag throws if the destination already exists. That
            ' exception is logged here, not raised to the caller.
            File.Copy(strPath, CStr(CopyFileName))

        Catch ex As Exception
            ErrFileWrite(ex)
        End Try
    End Sub

    'ファイルの読み込み
    Public Function ErrFileRead() As String
        Dim sr As StreamReader
        Try
            Dim strPath As String
            Dim strRead As String

            strPath = Path.Combine(Application.StartupPath, LogFileName)
            strRead = Nothing

            ' A missing log returns Nothing. So does an empty one, because strRead starts as
            ' Nothing and the loop never runs.
            If File.Exists(strPath) Then
                sr = New StreamReader(strPath, System.Text.Encoding.Default)
                Dim strWk As String = sr.ReadLine()
                Do While Not strWk Is Nothing
                    ' Each line is re-terminated with CRLF whatever its original line ending was.
                    strRead = strRead & strWk & vbCrLf
                    strWk = sr.ReadLine()
                Loop
                sr.Close()
            End If

            Return strRead

        Catch ex As Exception
            ' On failure the function ends without a Return, so it yields Nothing.
            If Not sr Is Nothing Then
                sr.Close()
            End If
            ErrFileWrite(ex)
        End Try
    End Function
End Module
