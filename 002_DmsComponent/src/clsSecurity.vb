Option Explicit On

Imports System.IO
Imports System.Security.Cryptography



''' <summary>
''' Encrypts strings with RijndaelManaged under the bytKey and bytIV fields and writes the
''' ciphertext as space-separated decimal byte values. StringDecode turns that text back into bytes
''' with GetByteData and decrypts it with the same key and IV. A string therefore decodes only
''' through an instance whose key and IV fields hold the same values as those used to encode it.
''' </summary>
Public Class clsSecurity
    ''' <summary>
    ''' 16 bytes, so a 128-bit key; both StringEncode and StringDecode read this field.
    ''' </summary>
    Private bytKey() As Byte = {0, 0, 0, 0, 0, 0, 0, 0, _
        0, 0, 0, 0, 0, 0, 0, 0}
    ''' <summary>
    ''' Must be 16 bytes to match RijndaelManaged's default 128-bit block.
    ''' </summary>
    Private bytIV() As Byte = {0, 0, 0, 0, 0, 0, 0, 0, _
        0, 0, 0, 0, 0, 0, 0, 0}

    ' プライベートメンバ変数 -----------------------------------------------
    ' 暗号化するための秘密鍵 ※必ず16の倍数文字に敢て書かないと例外が発生する
    ' 初期化ベクタ            ※必ず16の倍数文字に敢て書かないと例外が発生する
    '-------------------------------------------------------------------------

    Public Function StringEncode(ByVal wStr As String) As String
        'Encodeする文字列の準備
        Dim msEncodeString As New System.IO.MemoryStream()

        Dim Aes As New System.Security.Cryptography.RijndaelManaged()
        Try
            'バイト型配列に対して暗号化を実行( 3_4_2参照)
            Dim cce As New System.Security.Cryptography.CryptoStream( _
                                msEncodeString, _
                                Aes.CreateEncryptor(bytKey, bytIV), _
                                Security.Cryptography.CryptoStreamMode.Write)

            ' Format変換した文字列をbyteデータにし、暗号化する
            Dim swEncodeString As New System.IO.StreamWriter(cce)
            ' WriteLine appends a line break and the writer encodes as UTF-8, so StringDecode
            ' returns the input followed by that line break.
            swEncodeString.WriteLine(wStr)
            swEncodeString.Flush()
            ' Writes the padded last block. ToArray before this would miss that block, so the
            ' order Flush, then FlushFinalBlock, then ToArray matters.
            cce.FlushFinalBlock()

            'ms.ToArray()で読み取り可能なbyte配列を生成し取得
            Dim rBytes() As Byte = msEncodeString.ToArray()
            swEncodeString.Close()
            msEncodeString.Close()
            cce.Close()

            ' *****ここ好み*****
            ' 変換された byteコードを文字列へ Format
            Dim tmpStr As String = Nothing  'バッファー
            Dim wByte As Byte
            For Each wByte In rBytes
                ' E.g. bytes 12 and 200 become "12 200 ", and Trim drops the trailing space.
                tmpStr = tmpStr & wByte.ToString & " "
            Next
            Return Trim(tmpStr)

        Catch ex As Exception        '何か変なことがあったら・・
            ' After the message box the function ends without Return, so the caller gets Nothing.
            MsgBox(ex.Message, vbExclamation + vbOKOnly)
        End Try
    End Function

    Public Function StringDecode(ByVal wStr As String) As String
        Dim ae As New System.Security.Cryptography.RijndaelManaged()
        ' *****ここ好み*****
        ' 暗号化された文字列からバイト型配列へ戻す
        Dim rBytes() As Byte = GetByteData(wStr)

        ' 暗号化されているバイト型配列から普通の文字列を取り出す...
        Dim ms As New System.IO.MemoryStream(rBytes)      ' バイト型配列から入力を定義
        ' 復号のために変換対象の配列とオプションを指定
        Dim cs As New System.Security.Cryptography.CryptoStream( _
                           ms, ae.CreateDecryptor(bytKey, bytIV), _
                           Security.Cryptography.CryptoStreamMode.Read)
        ' There is no error handling here: a malformed token or bad ciphertext raises an exception
        ' to the caller.
        Dim srDecodeString As New System.IO.StreamReader(cs)
        Dim Str As String = srDecodeString.ReadToEnd()
        srDecodeString.Close()
        cs.Close()
        Return Str
    End Function

    Public Function GetByteData(ByVal wStr As String) As Byte()
        Dim tmpBytes() As Byte

        Dim tmpArray() As String

        Dim wBuf As String
        ' Each space-separated token must convert to a value from 0 to 255, or CByte throws; the
        ' array grows by one element per token.
        tmpArray = Split(Trim(wStr), " ")
        For Each wBuf In tmpArray
            If tmpBytes Is Nothing Then
                ReDim tmpBytes(0)
                tmpBytes(0) = CByte(wBuf)
            Else
                ReDim Preserve tmpBytes(UBound(tmpBytes) + 1)
                tmpBytes(UBound(tmpBytes)) = CByte(wBuf)
            End If
        Next
        Return tmpBytes

    End Function

End Class
