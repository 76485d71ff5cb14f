' Builds a database connection string from four keys read out of 接続.txt, and converts text between
' representations. DataBun flags characters that do not survive the ANSI code page. LenB counts
' Shift_JIS bytes. Utf8Decode decodes 1- to 3-byte UTF-8 by hand. UTF8_Uni turns a hex string into
' bytes through iDec3 and decodes them as UTF-8. UF is a public module-wide UserField value;
' nothing here reads or writes it.
Imports iClassLibrary

Module iModule
    Public UF As UserField

    Structure UserField
        Dim d_異動事由 As Integer
        Dim d_転確自 As Integer
        Dim d_転確郵便 As Integer
        Dim d_転確場1 As Integer
        Dim d_転確場2 As Integer
        Dim d_転確日 As Integer
        Dim d_異予事由 As Integer
        Dim d_転予自 As Integer
        Dim d_転予郵便 As Integer
        Dim d_転予場1 As Integer
        Dim d_転予場2 As Integer
        Dim d_転予日 As Integer
    End Structure
    ''' <summary>
    ''' Returns 1 and sets idb_Win.MyCon only when SV, UID, PWD and DB are all non-empty after
    ''' iNull. Otherwise it returns 0 and leaves MyCon unchanged.
    ''' </summary>
    Public Function Open_ddc() As Integer

        Dim val(3) As String
        Dim ret As Integer

        ret = 0

        'Sv取得
        val(0) = icom_Win.INF_Get(idb_Win.App & "接続.txt", "SV")
        val(1) = icom_Win.INF_Get(idb_Win.App & "接続.txt", "UID")
        val(2) = icom_Win.INF_Get(idb_Win.App & "接続.txt", "PWD")
        val(3) = icom_Win.INF_Get(idb_Win.App & "接続.txt", "DB")

        If icom_Win.iNull(val(0)) = "" Or icom_Win.iNull(val(1)) = "" Or _
            icom_Win.iNull(val(2)) = "" Or icom_Win.iNull(val(3)) = "" Then
            ret = 0
        Else
            'MDCの作成
            idb_Win.MyCon = "Server=" & val(0) & ";UID=" & val(1) & ";PWD=" & val(2) & ";Database=" & val(3)
            ret = 1
        End If

            Open_ddc = ret

    End Function

    ''' <summary>
    ''' Returns 1 if any character fails the round trip, else 0. Empty or Nothing input returns 0
    ''' with both outputs set to "".
    ''' </summary>
    Public Function DataBun(ByVal Data As String, ByRef SJIS As String, ByRef UNI As String) As Integer

        Dim i As Integer
        Dim sjs As Integer
        Dim uni2 As Integer

        Dim stz1 As String

        DataBun = 0

        SJIS = ""
        UNI = ""

        stz1 = "" & Data

        If stz1 = "" Then Exit Function

        For i = 0 To Data.Length - 1

            sjs = Asc(Data.Substring(i, 1))
            uni2 = AscW(Data.Substring(i, 1))

            If Chr(sjs) <> ChrW(uni2) Then
                SJIS = SJIS & "☆"
                UNI = UNI & "\u" & uni2.ToString & "?"
                DataBun = 1
            Else
                SJIS = SJIS & Chr(sjs)
                UNI = UNI & Chr(sjs)
            End If

        Next

    End Function
    Public Function LenB(ByVal stTarget As String) As Integer
        ' ASCII characters count 1 byte each and full-width characters usually count 2, so this
        ' measures byte width rather than character count.
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function


    ''' <summary>
    ''' ret is the index of the last byte to decode, not a count, so ret = -1 yields "". With
    ''' strDefaultChar set, the first invalid or 4-byte sequence makes the whole call return that
    ''' string. Otherwise the bad byte is skipped.
    ''' </summary>
    Public Function Utf8Decode(ByRef bytUtf8() As Byte, ByRef ret As Integer, _
            Optional ByRef strDefaultChar As String = "") As String

        Dim cnt As Integer, lngCnt2 As Integer, lngDefaultLen As Integer
        Dim bytWk(1) As Byte
        Dim idx As Integer, buf As String

        On Error GoTo error_

        cnt = ret

        On Error GoTo 0

        lngDefaultLen = Len(strDefaultChar)

        If lngDefaultLen <> 0 Then
            ' Each input byte yields at most one character, so cnt+1 characters is enough room for
            ' the Mid writes.
            buf = New String(Chr(0), (cnt + 1) * lngDefaultLen)
        Else
            buf = New String(Chr(0), cnt + 1)
        End If
        idx = 1

        While cnt >= lngCnt2
            If bytUtf8(lngCnt2) <= &H7FS Then
                Mid(buf, idx, 1) = ChrW(bytUtf8(lngCnt2))
                idx = idx + 1
                lngCnt2 = lngCnt2 + 1

            ElseIf bytUtf8(lngCnt2) >= &HC2S And bytUtf8(lngCnt2) <= &HDFS Then
                If (lngCnt2 + 1) <= cnt Then
                    If bytUtf8(lngCnt2 + 1) >= &H80S And bytUtf8( _
                            lngCnt2 + 1) <= &HBFS Then
                        ' This assembles the UTF-16 code unit as a little-endian byte pair. For C3
                        ' A9, the low byte is 3*64 + 0x29 = 0xE9 and the high byte is 0, giving
                        ' U+00E9.
                        bytWk(0) = (bytUtf8(lngCnt2) And &H3) * 64 + _
                                    (bytUtf8(lngCnt2 + 1) And &H3F)
                        bytWk(1) = (bytUtf8(lngCnt2) And &H1C) \ 4
                        Mid(buf, idx, 1) = System.Text.Encoding.Unicode.GetString(bytWk)
                        idx = idx + 1
                        lngCnt2 = lngCnt2 + 2

                    Else
                        If lngDefaultLen <> 0 Then Return strDefaultChar
                        lngCnt2 = lngCnt2 + 1
                    End If

                Else
                    If lngDefaultLen <> 0 Then Return strDefaultChar
                    lngCnt2 = lngCnt2 + 1
                End If

            ElseIf bytUtf8(lngCnt2) >= &HE0S And bytUtf8(lngCnt2) <= &HEFS Then
                If (lngCnt2 + 2) <= cnt Then
                    If bytUtf8(lngCnt2 + 1) >= &H80S And bytUtf8(lngCnt2 + 1) <= &HBFS And _
                            bytUtf8(lngCnt2 + 2) >= &H80S And bytUtf8(lngCnt2 + 2) <= &HBFS Then
                        ' For E3 81 82, the low byte is 1*64 + 2 = 0x42 and the high byte is
                        ' 0x3*16 Or 0 = 0x30, giving U+3042.
                        bytWk(0) = (bytUtf8(lngCnt2 + 1) And &H3) * 64 + _
                                    (bytUtf8(lngCnt2 + 2) And &H3F)
                        bytWk(1) = (bytUtf8(lngCnt2) And &HF) * 16 Or _
                                    (bytUtf8(lngCnt2 + 1) And &H3C) \ 4
                        Mid(buf, idx, 1) = System.Text.Encoding.Unicode.GetString(bytWk)
                        idx = idx + 1
                        lngCnt2 = lngCnt2 + 3

                    Else
                        If lngDefaultLen <> 0 Then Return strDefaultChar
                        lngCnt2 = lngCnt2 + 1
                    End If

                Else
                    If lngDefaultLen <> 0 Then Return strDefaultChar
                    lngCnt2 = lngCnt2 + 1
                End If

            Else
                If lngDefaultLen <> 0 Then Return strDefaultChar
                lngCnt2 = lngCnt2 + 1
            End If
        End While

        Return Left(buf, idx - 1)


error_:
        Exit Function
    End Function
    Public Function UTF8_Uni(ByVal wk As String) As String
        Dim i As Integer
        Dim buf As String = ""

        ' Every 4 hex characters become 2 bytes, so "E38182" gives a 3-byte array.
        Dim bytUtf8(wk.Length \ 2 - 1) As Byte
        Dim k As Integer = 0

        For i = 0 To wk.Length - 1 Step 4
            ' A group that is too short or not hex is swallowed. Bytes it did not fill stay 0.
            Try
                bytUtf8(k + 0) = iDec3(wk.Substring(i, 2))
                bytUtf8(k + 1) = iDec3(wk.Substring(i + 2, 2))
            Catch ex As Exception

            End Try
            k = k + 2
        Next

        Try
            ' If decoding throws, the result stays "".
            buf = System.Text.Encoding.GetEncoding("UTF-8").GetString(bytUtf8)
        Catch ex As Exception

        End Try

        Return buf

    End Function
    ''' <summary>
    ''' Only the first two characters are read, and only uppercase A–F is accepted. Lowercase or
    ''' other non-digits make Integer.Parse throw. Empty or Nothing input returns 0.
    ''' </summary>
    Public Function iDec3(ByVal wk As String) As Byte
        Dim tmp As String
        Dim i As Integer
        Dim d(1) As String
        Dim ret As Byte
        Dim dec As Byte

        ret = 0

        Dim stz0 As String

        stz0 = "" & wk

        If stz0 = "" Then Exit Function

        tmp = iClassLibrary.icom_Win.iLeft(wk, 2)

        d(0) = tmp.Substring(0, 1)
        d(1) = tmp.Substring(1, 1)

        For i = 0 To 1

            Select Case d(i)
                Case "A"
                    dec = 10
                Case "B"
                    dec = 11
                Case "C"
                    dec = 12
                Case "D"
                    dec = 13
                Case "E"
                    dec = 14
                Case "F"
                    dec = 15
                Case Else
                    dec = Integer.Parse(d(i))
            End Select

            If i = 0 Then
                ' The first character is the high nibble, so "3F" gives 3*16 + 15 = 63, and the
                ' largest value, "FF" = 255, still fits in a Byte.
                ret = ret + 16 * dec
            Else
                ret = ret + dec
            End If

        Next
        Return (ret)

    End Function
End Module
