' Saves a DataSet as Rijndael-encrypted XML and loads it back, using the caller's key and IV.
' While a save or load runs, an optional wait dialog runs on a second thread. That thread polls
' the shared MsgFlg every 500 ms and closes once the save or load clears it. Dst, BytKey and BytIV
' must be set before either call. Failures are written to the console and return False.
Imports System.IO
Imports System.Data
Imports System.Security.Cryptography
Imports System.Threading
Imports System.Xml

Public Class clsDataSet
  Private _Dst As DataSet
  Private _BytKey() As Byte
  Private _BytIV() As Byte
  Private _ShowMessage As Boolean = True
  Private MsgFlg As Boolean
  Private MsgThread As Thread

  Public Property Dst() As DataSet
    Get
      Return _Dst
    End Get
    Set(ByVal Value As DataSet)
      _Dst = Value
    End Set
  End Property
  Public Property BytKey() As Byte()
    Get
      Return _BytKey
    End Get
    Set(ByVal Value As Byte())
      _BytKey = Value
    End Set
  End Property
  Public Property BytIV() As Byte()
    Get
      Return _BytIV
    End Get
    Set(ByVal Value As Byte())
      _BytIV = Value
    End Set
  End Property
  Public Property ShowMessage() As Boolean
    Get
      Return _ShowMessage
    End Get
    Set(ByVal Value As Boolean)
      _ShowMessage = Value
    End Set
  End Property

  Public Function WriteXmlSecurity(ByVal filePath As String) As Boolean
    Dim Rdm As New RijndaelManaged
    Dim fs As FileStream
    Dim Cst As CryptoStream

    Try

      ' Returns before the dialog thread starts, so no dialog is left open.
      If _Dst Is Nothing Then
        Return False
      End If
      If ShowMessage = True Then
        MsgFlg = True
        MsgThread = New Thread(AddressOf Me.WritingMessage)
        MsgThread.Start()
      End If

      ' FileMode.Create overwrites any existing file at filePath.
      fs = New FileStream(filePath, FileMode.Create)
      Cst = New CryptoStream(fs, Rdm.CreateEncryptor(_BytKey, _BytIV), CryptoStreamMode.Write)

      'データベース書き込み
      _Dst.WriteXml(Cst)

      ' The CryptoStream is closed first so it writes its final padded block into fs; closing fs
      ' first would lose that block.
      Cst.Close()
      fs.Close()

      MsgFlg = False

      Return True

    Catch e As Exception
      Console.WriteLine(e.Message)
      Console.WriteLine(e.StackTrace)

      If Not Cst Is Nothing Then
        Cst.Close()
      End If
      If Not fs Is Nothing Then
        fs.Close()
      End If

      ' The flag is also cleared on failure; otherwise the dialog thread would loop forever.
      MsgFlg = False
      Return False

    End Try

  End Function

  ''' <summary>
  ''' Swaps PictureBox1 and PictureBox2 every half second. DoEvents pumps this thread's messages
  ''' because the dialog has no message loop of its own.
  ''' </summary>
  Private Sub WritingMessage()
    Dim dlg As New frmSecurityAccessMessage
    Dim WriteImage As Boolean
    Try
      dlg.Label1.Text = "暗号化データを書き込み中です。" & Chr(13) & Chr(10) & "しばらくお待ちください。"
      dlg.Show()

      Do
        If MsgFlg = False Then
          dlg.Close()
          dlg.Refresh()
          System.Windows.Forms.Application.DoEvents()
          Exit Sub
        End If
        dlg.PictureBox3.Visible = False
        If WriteImage = True Then
          dlg.PictureBox1.Visible = False
          dlg.PictureBox2.Visible = True
          WriteImage = False
        Else
          dlg.PictureBox1.Visible = True
          dlg.PictureBox2.Visible = False
          WriteImage = True
        End If
        dlg.Refresh()
        System.Windows.Forms.Application.DoEvents()
        System.Threading.Thread.Sleep(500)
      Loop

    Catch e As Exception
      Console.WriteLine(e.Message)
      Console.WriteLine(e.StackTrace)

    End Try

  End Sub

  Public Function ReadXmlSecurity(ByVal filePath As String) As Boolean
    Dim Rdm As New RijndaelManaged
    Dim fs As FileStream
    Dim Cst As CryptoStream

    Try

      If _Dst Is Nothing Then
        Return False
      End If
      If ShowMessage = True Then
        MsgFlg = True
        MsgThread = New Thread(AddressOf Me.ReadingMessage)
        MsgThread.Start()
      End If

      ' FileMode.Open throws if the file does not exist, which ends in the catch and returns
      ' False.
      fs = New FileStream(filePath, FileMode.Open, FileAccess.Read)
      Cst = New CryptoStream(fs, Rdm.CreateDecryptor(_BytKey, _BytIV), CryptoStreamMode.Read)

      Dim xmlSettings As New XmlReaderSettings
      ' Prohibiting DTDs and removing the resolver stops the decrypted XML from loading external
      ' entities.
      xmlSettings.DtdProcessing = DtdProcessing.Prohibit
      xmlSettings.XmlResolver = Nothing
      ' A wrong key or IV usually shows up here as an exception, so the method returns False.
      _Dst.ReadXml(XmlReader.Create(Cst, xmlSettings))

      fs.Close()
      Cst.Close()

      MsgFlg = False

      Return True

    Catch e As Exception
      Console.WriteLine(e.Message)
      Console.WriteLine(e.StackTrace)

      If Not fs Is Nothing Then
        fs.Close()
      End If

      MsgFlg = False
      Return False

    End Try

  End Function

  ''' <summary>
  ''' Same loop as WritingMessage, but it swaps PictureBox1 and PictureBox3 while PictureBox2 stays
  ''' hidden.
  ''' </summary>
  Private Sub ReadingMessage()
    Dim dlg As New frmSecurityAccessMessage
    Dim ReadImage As Boolean

    Try
      dlg.Label1.Text = "暗号化データを読み込み中です。" & Chr(13) & Chr(10) & "しばらくお待ちください。"
      dlg.Show()

      Do
        If MsgFlg = False Then
          dlg.Close()
          dlg.Refresh()
          System.Windows.Forms.Application.DoEvents()
          Exit Sub
        End If
        dlg.PictureBox2.Visible = False
        If ReadImage = True Then
          dlg.PictureBox1.Visible = False
          dlg.PictureBox3.Visible = True
          ReadImage = False
        Else
          dlg.PictureBox1.Visible = True
          dlg.PictureBox3.Visible = False
          ReadImage = True
        End If
        dlg.Refresh()
        System.Windows.Forms.Application.DoEvents()
        System.Threading.Thread.Sleep(500)
      Loop

    Catch e As Exception
      Console.WriteLine(e.Message)
      Console.WriteLine(e.StackTrace)

    End Try

  End Sub


End Class
