' Checks one comma-separated product import line and records its fields for row intLine.
' FncCSV_Data_処理 grows the row arrays, splits the line and passes each column to
' FncCSV_Data_Check_Main for every flagged item definition mapped to it. Check_Main runs the
' numeric, zero and length checks in that order, then either stores the value in the item's slot
' or writes an error flag to slot 90 and a message to slot 91. Afterwards the row's mintERR
' decides whether the tax and price calculations run and whether the OK or NG counter rises.
Imports System.Text

Partial Public Class ProductImportForm
    Inherits Form

    Private Function FncCSV_Data_処理(strData As String, intLine As Integer) As Boolean

        FncCSV_Data_処理 = True

        '明細の部数を設定
        ReDim Preserve gudtSYOHN(intLine)

        'Object部数の増やす。
        SubGobjSyohn_New(intLine)

        'カンマで分解（データーの数をチェック）
        Dim work() As String = Split(strData, ",")

        ' A line with fewer fields than gintMax_colam is rejected before any field is checked,
        ' while extra trailing fields are ignored; with gintMax_colam 10, 9 fields fail and 12
        ' fields check only the first 10.
        If work.Length < gintMax_colam Then
            '項目数が少ない
            Call FncCSV_Data_Set(intLine, 90, "1")
            Call FncCSV_Data_Set(intLine, 91, "全体長(" & work.Length & ")")

            FncCSV_Data_処理 = False
        Else

            For i As Integer = 0 To gintMax_colam - 1

                'データー抜き出し
                For j As Integer = 2 To 80
                    If gudt項目Data(j).intFlag = 1 Then
                        ' Column i is zero-based but intColam is 1-based, so an item with intColam
                        ' 3 reads work(2); all double quotes are stripped and spaces trimmed
                        ' first.
                        If gudt項目Data(j).intColam = i + 1 Then
                            'データーのチェック（マスターチェックよりも前に実行）
                            '名称0(文字列)、数値0(float)、Byte0(ZeroFill)、NULL 0(NULLOK)
                            If FncCSV_Data_Check_Main(intLine, j, work(i).Replace("""", "").Trim) = False Then
                                '文字列の数値チェックでエラー時
                                FncCSV_Data_処理 = False
                                Exit For
                            End If

                        End If
                    End If
                Next

                '数値チェック,Byteチェックでエラー時はループをぬける
                If FncCSV_Data_処理 = False Then Exit For

            Next

        End If

        'エラーチェック
        If gudtSYOHN(intLine).mintERR = 0 Then
            'エラー無し、画面設定


            '売り消費税
            Call SubURITAX_Set(intLine)
            '売価金額の計算
            Call SubUKIN_Set(intLine)
            '売価金額の計算
            Call SubDKIN_Set(intLine)

            ' The OK or NG count follows the row's mintERR, not this function's return value.
            gintOK_Co += 1
        Else

            gintNG_Co += 1
        End If

    End Function

    'データーのチェック
    Private Function FncCSV_Data_Check_Main(intLine As Integer, intXml As Integer, strData As String) As Boolean

        FncCSV_Data_Check_Main = True

        Dim strItemName As String           '項目名称
        Dim intNumeric As Integer    '数字
        Dim intZero As Integer       'Zero
        Dim intNull As Integer       'Null
        Dim intByte As Integer       'byte

        ' Per-item rules: intNumeric 1 demands a number, intZero 1 forbids zero, a nonzero intNull
        ' forbids an empty field, and intByte caps length or magnitude.
        strItemName = gudt項目Data(intXml).strName.Trim
        intNumeric = gudt項目Data(intXml).intNumeric
        intZero = gudt項目Data(intXml).intZero
        intByte = gudt項目Data(intXml).intByte
        intNull = gudt項目Data(intXml).intNull

        If strData = vbNullString Then
            '数値が設定されていない場合。
            If intNull = 0 Then
                'NULL OK

                '数値
                If intNumeric = 0 Then
                    '文字列の場合
                    strData = " "


                Else
                    '数値の場合
                    strData = "0"

                End If


            Else
                'error　Null
                Call FncCSV_Data_Set(intLine, 90, "1")
                Call FncCSV_Data_Set(intLine, 91, strItemName & "(Nu)")

            End If


        Else

            'データーの数値チェック(strData,数値=1、文字列=0、数値どちらか=2)
            If FncNumeric_check(strData, intNumeric) = True Then
                'データーの0チェック(strData,0Zero=1、0NULL=0)
                If FncZero_check(strData, intZero, intNumeric) = True Then
                    'data桁数チェック
                    If FncByte_check(strData, intByte, intNumeric) = False Then
                        'byteの数が多い
                        Call FncCSV_Data_Set(intLine, 90, "1")
                        ' The first failing check records one error with suffix N, Z or B, and
                        ' only a value passing all three is stored in slot intXml.
                        Call FncCSV_Data_Set(intLine, 91, strItemName & "(B)")
                    Else
                        '通常処理 
                        Call FncCSV_Data_Set(intLine, intXml, strData)
                    End If
                Else
                    'error　Zero
                    Call FncCSV_Data_Set(intLine, 90, "1")
                    Call FncCSV_Data_Set(intLine, 91, strItemName & "(Z)")
                End If
            Else
                'error 数値
                Call FncCSV_Data_Set(intLine, 90, "1")
                Call FncCSV_Data_Set(intLine, 91, strItemName & "(N)")
            End If

        End If
    End Function

    '数値チェック関数
    Private Function FncNumeric_check(strData As String, intNumeric As Integer) As Boolean

        FncNumeric_check = True
        ' Only intNumeric 1 enforces IsNumeric; any other setting accepts any text.
        If intNumeric = 1 Then ' 数値チェック 
            If IsNumeric(strData) = False Then
                '数値で無い
                FncNumeric_check = False
            End If
        End If
    End Function
    '0チェック関数
    Private Function FncZero_check(strData As String, intZero As Integer, intNumeric As Integer) As Boolean
        FncZero_check = True
        If intNumeric = 1 Then ' 数値チェック 
            If intZero = 1 Then
                ' CLng rounds, so "0.4" becomes 0 and is rejected while "0.6" becomes 1 and
                ' passes.
                If CLng(strData) = 0 Then
                    'Zero Error
                    FncZero_check = False

                End If
            End If
        End If
    End Function

    'Byteチェック関数
    Private Function FncByte_check(strData As String, intByte As Integer, intnumeric As Integer) As Boolean

        FncByte_check = True
        ' Text length is counted in Shift_JIS bytes, so a full-width character takes 2 bytes. A
        ' numeric value of a nonzero intNumeric is compared as a value instead.
        If intnumeric = 0 OrElse IsNumeric(strData) = False Then
            'Byte数のチェック
            If System.Text.Encoding.GetEncoding("Shift_JIS") _
             .GetByteCount(strData) > intByte Then
                'byteの数が多い
                FncByte_check = False
            End If
        Else
            ' intByte counts digits: 5 gives 10^5 - 1 = 99999, so "99999" passes and "100000"
            ' fails; CLng rounds first, so "99999.6" becomes 100000 and fails.
            Dim lngMax As Long = CLng(Math.Pow(10, intByte) - 1)
            If CLng(strData) > lngMax Then
                'Byteの数が大きい
                FncByte_check = False
            End If
        End If

    End Function

End Class
