''' <summary>
''' Splits one delimited line into fields while honouring double quotes. A delimiter inside quotes
''' stays part of the value, and a doubled quote inside quotes gives one literal quote. OrSplitStr
''' walks the string by a 1-based position, appends each piece to the last array element, and grows
''' the array only when a new field begins. Pieces are trimmed, and empty fields stay Nothing.
''' </summary>
Module basCSV
    'データ列内にカンマを持つデータの区切りをカンマ区切りで行う為の関数
    Public Function OrSplitStr(ByVal xSTRING As String, ByVal KUGIRI As String) As String()
        Dim iCHECK As Integer                           ' " のチェック用変数
        Dim iLEN As Integer                             ' 切り出し単位の長さ
        Dim iSTART As Integer                           ' 切り出し開始位置
        Dim iLAST As Integer                            ' 最終分のチェック用変数
        Dim iKUGIRI As Integer                          ' 区切り分析変数
        Dim iSPTR As Integer                            ' 分析開始位置ポインタ
        Dim i As Integer                                ' ループ用変数
        Dim JK As Integer                               ' ループ用変数
        Dim SPLITSTR() As String = Nothing

        ' String comparison with Nothing treats Nothing and "" alike, so both are passed to the
        ' standard Split.
        If xSTRING = Nothing Then
            Return Split(xSTRING, KUGIRI, -1, CompareMethod.Binary)
        End If

        iLEN = 0
        i = 0

        iSPTR = 1
        Do While iSPTR <= Len(xSTRING)
            ' JK = 0 means the previous piece ended a field, so a new element is added. JK = 1
            ' keeps appending to the current one.
            If JK = 0 Then
                If i = 0 Then
                    ReDim SPLITSTR(0)
                Else
                    ReDim Preserve SPLITSTR(i)
                End If
                i = i + 1
            End If

            ' A quote opens quoting only at the start of a field or right after a closing quote. A
            ' quote in the middle of an unquoted field is ordinary text.
            If Mid$(xSTRING, iSPTR, 1) = """" And iCHECK = 0 Then
                JK = 1
                iCHECK = 1
                iSPTR = iSPTR + 1
            Else
                iSTART = iSPTR
                If iCHECK = 0 Then
                    iKUGIRI = InStr(iSPTR, xSTRING, KUGIRI, CompareMethod.Binary)
                    If iKUGIRI > 0 Then
                        ' A delimiter that ends the string means a trailing empty field. For
                        ' "a,b," this marks the last pass, which adds a third element left as
                        ' Nothing.
                        If iKUGIRI + Len(KUGIRI) - 1 >= Len(xSTRING) Then
                            iLAST = 1
                        End If
                        iLEN = iKUGIRI - iSTART
                        iSPTR = iSPTR + iLEN + Len(KUGIRI)
                    Else
                        iLEN = Len(xSTRING) - iSTART + 1
                        iSPTR = iSPTR + iLEN + Len(KUGIRI)
                    End If
                    JK = 0
                Else
                    iKUGIRI = InStr(iSPTR, xSTRING, """", CompareMethod.Binary)
                    If iKUGIRI > 0 Then
                        ' A doubled quote keeps one quote and skips both, so "a""b" becomes a"b. A
                        ' single quote closes quoting.
                        If Mid$(xSTRING, iKUGIRI + 1, 1) = """" Then
                            iLEN = iKUGIRI - iSTART + 1
                            iSPTR = iKUGIRI + 2
                        Else
                            iCHECK = 0
                            iLEN = iKUGIRI - iSTART
                            iSPTR = iKUGIRI + 1
                        End If
                    Else
                        iLEN = Len(xSTRING) - iSTART + 1
                        iSPTR = iSPTR + iLEN + Len(KUGIRI)
                    End If
                End If
                If iLEN > 0 Then
                    SPLITSTR(UBound(SPLITSTR)) = SPLITSTR(UBound(SPLITSTR)) + Trim$(Mid$(xSTRING, iSTART, iLEN))
                End If

                If iLAST = 1 Then
                    ReDim Preserve SPLITSTR(i)
                    i = i + 1
                    Exit Do
                End If
            End If
        Loop

        Return SPLITSTR
    End Function
End Module
