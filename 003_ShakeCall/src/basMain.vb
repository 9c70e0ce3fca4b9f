Imports System.IO

Module basMain

    'データファイル名
    Const DataFileName As String = "ShakeCall.xml"

    ''' <summary>
    ''' Loads the data file beside the program, sets the language (the first argument, else the
    ''' first Language row's) and opens the copy-setting dialog on the first CopySetting row; OK
    ''' writes the data file back.
    ''' </summary>
    Public Sub Main(ByVal args() As String)
        Try
            ErrFileInit()

            Dim strPath As String = Path.Combine(Application.StartupPath, DataFileName)
            Dim Dst As New dstShakeCall
            Dst.ReadXml(strPath)

            clsLanguageInfo.Dst = Dst
            If args.Length > 0 Then
                clsLanguageInfo.Language = args(0)
            Else
                clsLanguageInfo.Language = CStr(Dst.Tables("Language").Rows(0)("languageName"))
            End If

            Dim frm As New frmCopySetting
            frm.Dst = Dst
            frm.dRow = Dst.Tables("CopySetting").Rows(0)
            If frm.ShowDialog() = DialogResult.OK Then
                Dst.WriteXml(strPath)
            End If
        Catch ex As Exception
            ErrFileWrite(ex)
        End Try
    End Sub

End Module
