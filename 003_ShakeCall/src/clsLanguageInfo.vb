''' <summary>
''' Supplies UI label text for the current language from a shared dataset. Dst and Language are
''' shared state that callers must set before any lookup. Every text function filters the dataset's
''' "Language" table on languageName equal to Language. It returns one column of the first matching
''' row as a String, or Nothing when no row matches. Nothing is cached, so a change to Language
''' takes effect on the next call. The four code functions at the end translate numeric copy-type
''' and target-control codes to and from these labels.
''' </summary>
Public Class clsLanguageInfo
    ''' <summary>
    ''' Dataset used by every lookup. Until it is assigned, the Tables access in each text function
    ''' throws a NullReferenceException.
    ''' </summary>
    Private Shared _Dst As dstShakeCall
    ''' <summary>
    ''' Key compared with languageName. Every text function reads it at call time, so setting it
    ''' once switches all labels together.
    ''' </summary>
    Private Shared _Language As String

    Public Shared Property Dst() As dstShakeCall
        Get
            Return _Dst
        End Get
        Set(ByVal Value As dstShakeCall)
            ' Only the reference is stored, so later edits to the dataset's Language table show up
            ' in lookups without reassigning.
            _Dst = Value
        End Set
    End Property

    Public Shared Property Language() As String
        Get
            Return _Language
        End Get
        Set(ByVal Value As String)
            _Language = Value
        End Set
    End Property


    ''' <summary>
    ''' Template for the text functions below. Each builds the same filter, runs DataTable.Select on
    ''' the "Language" table and returns one column of the first row, or Nothing when no row
    ''' matches.
    ''' </summary>
    Public Shared Function ExtensionDefinition() As String
        Dim dr As DataRow()
        Dim strSql As String
        ' For Language "ja" the filter becomes languageName ='ja', an exact match in DataTable
        ' expression syntax.
        strSql = "languageName ='" & _Language & "'"

        dr = _Dst.Tables("Language").Select(strSql)
        ' Several rows for one language are allowed, but only dr(0) is read and the rest are
        ' ignored.
        If dr.Length > 0 Then
            Return CType(dr(0)("extensionDefinition"), String)
        End If

        'データセットに設定無
        Return Nothing

    End Function

    Public Shared Function CopyLimitation() As String
        Dim dr As DataRow()
        Dim strSql As String
        strSql = "languageName ='" & _Language & "'"

        dr = _Dst.Tables("Language").Select(strSql)
        If dr.Length > 0 Then
            Return CType(dr(0)("copyLimitation"), String)
        End If

        'データセットに設定無
        Return Nothing

    End Function

    ''' <summary>
    ''' Same lookup on the copyType column. It is not one of the four labels used by getCopyType and
    ''' setCopyType.
    ''' </summary>
    Public Shared Function CopyType() As String
        Dim dr As DataRow()
        Dim strSql As String
        strSql = "languageName ='" & _Language & "'"

        dr = _Dst.Tables("Language").Select(strSql)
        If dr.Length > 0 Then
            Return CType(dr(0)("copyType"), String)
        End If

        'データセットに設定無
        Return Nothing

    End Function

    ''' <summary>
    ''' Label for copy code 4 in getCopyType and setCopyType.
    ''' </summary>
    Public Shared Function NoCopy() As String
        Dim dr As DataRow()
        Dim strSql As String
        strSql = "languageName ='" & _Language & "'"

        dr = _Dst.Tables("Language").Select(strSql)
        If dr.Length > 0 Then
            Return CType(dr(0)("noCopy"), String)
        End If

        'データセットに設定無
        Return Nothing

    End Function

    ''' <summary>
    ''' Label for copy code 1. When Language has no row, getCopyType(1) returns Nothing.
    ''' </summary>
    Public Shared Function FullCapacity() As String
        Dim dr As DataRow()
        Dim strSql As String
        strSql = "languageName ='" & _Language & "'"

        dr = _Dst.Tables("Language").Select(strSql)
        If dr.Length > 0 Then
            Return CType(dr(0)("fullCapacity"), String)
        End If

        'データセットに設定無
        Return Nothing

    End Function

    ''' <summary>
    ''' Label for copy code 2 in getCopyType and setCopyType.
    ''' </summary>
    Public Shared Function ControlCapacity() As String
        Dim dr As DataRow()
        Dim strSql As String
        strSql = "languageName ='" & _Language & "'"

        dr = _Dst.Tables("Language").Select(strSql)
        If dr.Length > 0 Then
            Return CType(dr(0)("controlCapacity"), String)
        End If

        'データセットに設定無
        Return Nothing

    End Function

    ''' <summary>
    ''' Label for copy code 3, read from the controlFiles column.
    ''' </summary>
    Public Shared Function ControlFiles() As String
        Dim dr As DataRow()
        Dim strSql As String
        strSql = "languageName ='" & _Language & "'"

        dr = _Dst.Tables("Language").Select(strSql)
        If dr.Length > 0 Then
            Return CType(dr(0)("controlFiles"), String)
        End If

        'データセットに設定無
        Return Nothing

    End Function

    ''' <summary>
    ''' The function name matches its column, targetFolda, spelling included.
    ''' </summary>
    Public Shared Function targetFolda() As String
        Dim dr As DataRow()
        Dim strSql As String
        strSql = "languageName ='" & _Language & "'"

        dr = _Dst.Tables("Language").Select(strSql)
        If dr.Length > 0 Then
            Return CType(dr(0)("targetFolda"), String)
        End If

        'データセットに設定無
        Return Nothing

    End Function

    Public Shared Function FoldaControl() As String
        Dim dr As DataRow()
        Dim strSql As String
        strSql = "languageName ='" & _Language & "'"

        dr = _Dst.Tables("Language").Select(strSql)
        If dr.Length > 0 Then
            Return CType(dr(0)("foldaControl"), String)
        End If

        'データセットに設定無
        Return Nothing

    End Function

    ''' <summary>
    ''' Label for target-control code 1 in getTargetControl and setTargetControl.
    ''' </summary>
    Public Shared Function FileAddition() As String
        Dim dr As DataRow()
        Dim strSql As String
        strSql = "languageName ='" & _Language & "'"

        dr = _Dst.Tables("Language").Select(strSql)
        If dr.Length > 0 Then
            Return CType(dr(0)("fileAddition"), String)
        End If

        'データセットに設定無
        Return Nothing

    End Function

    Public Shared Function FoldaSelect() As String
        Dim dr As DataRow()
        Dim strSql As String
        strSql = "languageName ='" & _Language & "'"

        dr = _Dst.Tables("Language").Select(strSql)
        If dr.Length > 0 Then
            Return CType(dr(0)("foldaSelect"), String)
        End If

        'データセットに設定無
        Return Nothing

    End Function

    ''' <summary>
    ''' Label for target-control code 2 in getTargetControl and setTargetControl.
    ''' </summary>
    Public Shared Function FileDelete() As String
        Dim dr As DataRow()
        Dim strSql As String
        strSql = "languageName ='" & _Language & "'"

        dr = _Dst.Tables("Language").Select(strSql)
        If dr.Length > 0 Then
            Return CType(dr(0)("fileDelete"), String)
        End If

        'データセットに設定無
        Return Nothing

    End Function

    Public Shared Function AddCategory() As String
        Dim dr As DataRow()
        Dim strSql As String
        strSql = "languageName ='" & _Language & "'"

        dr = _Dst.Tables("Language").Select(strSql)
        If dr.Length > 0 Then
            Return CType(dr(0)("addCategory"), String)
        End If

        'データセットに設定無
        Return Nothing
    End Function

    Public Shared Function AddExtension() As String
        Dim dr As DataRow()
        Dim strSql As String
        strSql = "languageName ='" & _Language & "'"

        dr = _Dst.Tables("Language").Select(strSql)
        If dr.Length > 0 Then
            Return CType(dr(0)("addExtension"), String)
        End If

        'データセットに設定無
        Return Nothing
    End Function

    ''' <summary>
    ''' Unlike most of the text functions, this name differs from its column, moveToTheTop.
    ''' </summary>
    Public Shared Function MoveTop() As String
        Dim dr As DataRow()
        Dim strSql As String
        strSql = "languageName ='" & _Language & "'"

        dr = _Dst.Tables("Language").Select(strSql)
        If dr.Length > 0 Then
            Return CType(dr(0)("moveToTheTop"), String)
        End If

        'データセットに設定無
        Return Nothing
    End Function

    Public Shared Function DeleteItem() As String
        Dim dr As DataRow()
        Dim strSql As String
        strSql = "languageName ='" & _Language & "'"

        dr = _Dst.Tables("Language").Select(strSql)
        If dr.Length > 0 Then
            Return CType(dr(0)("deleteItem"), String)
        End If

        'データセットに設定無
        Return Nothing
    End Function

    Public Shared Function AddCopyOrigin() As String
        Dim dr As DataRow()
        Dim strSql As String
        strSql = "languageName ='" & _Language & "'"

        dr = _Dst.Tables("Language").Select(strSql)
        If dr.Length > 0 Then
            Return CType(dr(0)("addCopyOrigin"), String)
        End If

        'データセットに設定無
        Return Nothing

    End Function

    Public Shared Function DeleteCopyOrigin() As String
        Dim dr As DataRow()
        Dim strSql As String
        strSql = "languageName ='" & _Language & "'"

        dr = _Dst.Tables("Language").Select(strSql)
        If dr.Length > 0 Then
            Return CType(dr(0)("deleteCopyOrigin"), String)
        End If

        'データセットに設定無
        Return Nothing

    End Function

    ''' <summary>
    ''' The search and list functions from here to FileSearch repeat the same lookup and differ only
    ''' in the column they return.
    ''' </summary>
    Public Shared Function SearchOfFile() As String
        Dim dr As DataRow()
        Dim strSql As String
        strSql = "languageName ='" & _Language & "'"

        dr = _Dst.Tables("Language").Select(strSql)
        If dr.Length > 0 Then
            Return CType(dr(0)("searchOfFile"), String)
        End If

        'データセットに設定無
        Return Nothing
    End Function

    Public Shared Function SearchOfLowerFolda() As String
        Dim dr As DataRow()
        Dim strSql As String
        strSql = "languageName ='" & _Language & "'"

        dr = _Dst.Tables("Language").Select(strSql)
        If dr.Length > 0 Then
            Return CType(dr(0)("searchOfLowerFolda"), String)
        End If

        'データセットに設定無
        Return Nothing
    End Function

    Public Shared Function ListClear() As String
        Dim dr As DataRow()
        Dim strSql As String
        strSql = "languageName ='" & _Language & "'"

        dr = _Dst.Tables("Language").Select(strSql)
        If dr.Length > 0 Then
            Return CType(dr(0)("listClear"), String)
        End If

        'データセットに設定無
        Return Nothing
    End Function

    Public Shared Function FileSearch() As String
        Dim dr As DataRow()
        Dim strSql As String
        strSql = "languageName ='" & _Language & "'"

        dr = _Dst.Tables("Language").Select(strSql)
        If dr.Length > 0 Then
            Return CType(dr(0)("fileSearch"), String)
        End If

        'データセットに設定無
        Return Nothing
    End Function

    ''' <summary>
    ''' The four tree-view item functions read addTVItem, delTVItem, moveTVItem and renameTVItem.
    ''' Each returns Nothing when Language has no row.
    ''' </summary>
    Public Shared Function AddTVItem() As String
        Dim dr As DataRow()
        Dim strSql As String
        strSql = "languageName ='" & _Language & "'"

        dr = _Dst.Tables("Language").Select(strSql)
        If dr.Length > 0 Then
            Return CType(dr(0)("addTVItem"), String)
        End If

        'データセットに設定無
        Return Nothing
    End Function

    Public Shared Function DelTVItem() As String
        Dim dr As DataRow()
        Dim strSql As String
        strSql = "languageName ='" & _Language & "'"

        dr = _Dst.Tables("Language").Select(strSql)
        If dr.Length > 0 Then
            Return CType(dr(0)("delTVItem"), String)
        End If

        'データセットに設定無
        Return Nothing
    End Function

    Public Shared Function MoveTVItem() As String
        Dim dr As DataRow()
        Dim strSql As String
        strSql = "languageName ='" & _Language & "'"

        dr = _Dst.Tables("Language").Select(strSql)
        If dr.Length > 0 Then
            Return CType(dr(0)("moveTVItem"), String)
        End If

        'データセットに設定無
        Return Nothing
    End Function

    Public Shared Function RenameTVItem() As String
        Dim dr As DataRow()
        Dim strSql As String
        strSql = "languageName ='" & _Language & "'"

        dr = _Dst.Tables("Language").Select(strSql)
        If dr.Length > 0 Then
            Return CType(dr(0)("renameTVItem"), String)
        End If

        'データセットに設定無
        Return Nothing
    End Function

    ''' <summary>
    ''' Maps codes 1 to 4 to the four copy labels. Any other code leaves the Select Case with no
    ''' Return, so the result is Nothing. For example, getCopyType(3) returns the controlFiles text
    ''' for the current language.
    ''' </summary>
    Public Shared Function getCopyType(ByVal CopyType As Integer) As String
        Select Case CopyType
            Case 1       '全容量
                Return FullCapacity()
            Case 2       '制御容量
                Return ControlCapacity()
            Case 3       '制御ファイル
                Return ControlFiles()
            Case 4       '非コピー
                Return NoCopy()
        End Select
    End Function

    ''' <summary>
    ''' Inverse of getCopyType; text matching no label gives 0, the Integer default. Each Case runs
    ''' a fresh dataset lookup, in order, so if two labels are equal the earlier Case wins.
    ''' </summary>
    Public Shared Function setCopyType(ByVal CopyType As String) As Integer
        Select Case CopyType
            ' If Language has no row, this label is Nothing. VB string comparison treats Nothing
            ' as empty, so an empty CopyType would match here and give 1.
            Case FullCapacity()       '全容量
                Return 1
            Case ControlCapacity()       '制御容量
                Return 2
            Case ControlFiles()     '制御ファイル
                Return 3
            Case NoCopy()       '非コピー
                Return 4
        End Select
    End Function

    ''' <summary>
    ''' Only codes 1 and 2 are handled: 1 gives the fileAddition label and 2 the fileDelete label.
    ''' Any other code returns Nothing.
    ''' </summary>
    Public Shared Function getTargetControl(ByVal CopyType As Integer) As String
        Select Case CopyType
            Case 1       'Fileの追加
                Return FileAddition()
            Case 2       'Fileの削除
                Return FileDelete()
        End Select
    End Function

    ''' <summary>
    ''' Inverse of getTargetControl: label text maps back to 1 or 2, and text matching neither gives
    ''' 0. If the two labels are equal, the first Case wins.
    ''' </summary>
    Public Shared Function setTargetControl(ByVal CopyType As String) As Integer
        Select Case CopyType
            ' Each Case runs its own dataset lookup, so reaching the second label costs two Select
            ' calls.
            Case FileAddition()       'Fileの追加
                Return 1
            Case FileDelete()       'Fileの削除
                Return 2
        End Select
    End Function
End Class
