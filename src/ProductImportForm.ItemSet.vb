' Converts one raw CSV field into one member of one imported product record and validates it
' there. The caller passes a record index, a column code and the field text; the code selects the
' target member of the shared gudtSYOHN array. The column's display name and its check flag come
' from the shared gudt項目Data table, looked up by the same code. A failed check never stops the
' import: it sets the record's mintERR to 1 and appends a comma-led entry to its mstrErr, so one
' record can collect several errors across calls. Two checks read members that other column codes
' fill, so those columns must be stored first for the same record.
Partial Public Class ProductImportForm
    Inherits System.Windows.Forms.Form
#Region "CSV取込処理"
    ''' <summary>
    ''' intLine indexes gudtSYOHN, and intXml picks the column: codes 2 to 74 are data columns, and
    ''' 90 and 91 are special codes. strData is trimmed before use. CInt, CLng and CDec throw on
    ''' text that is not a number, including an empty field. That exception leaves this function
    ''' without recording any error on the record, so the caller receives it instead.
    ''' </summary>
    Private Function FncCSV_Data_Set(ByVal intLine As Integer, ByVal intXml As Integer, ByVal strData As String) As Boolean
        ' The result is set to True here and nothing below changes it. Callers therefore learn
        ' about bad data only through mintERR and mstrErr on the record.
        FncCSV_Data_Set = True
        Dim strXmlName As String = ""
        Dim intXmlCheck As Integer = 0
        ' Codes 90 and 91 are not looked up in gudt項目Data. For those codes strXmlName stays empty
        ' and intXmlCheck stays 0.
        If intXml < 90 Then
            strXmlName = gudt項目Data(intXml).strName.Trim
            intXmlCheck = gudt項目Data(intXml).intCheck
        End If
        ' Codes with no matching Case, such as 0, 1 or 75 to 89, store nothing and flag nothing.
        Select Case intXml
            Case 2
                ' The converted value is stored before it is checked. A record that fails the
                ' check still holds the rejected value next to its error flag.
                gudtSYOHN(intLine).mintTENPO = CInt(strData.Trim)
                ' The lookup check runs only when the column's flag is 1. With any other flag the
                ' value is stored unchecked. The same pattern repeats for every column that has a
                ' check function below.
                If intXmlCheck = 1 Then
                    '1:必須入力

                    If Not FncTenpo_Check(gudtSYOHN(intLine).mintTENPO) Then
                        gudtSYOHN(intLine).mintERR = 1
                        ' Each failure adds the column name with the offending value in
                        ' parentheses. For example, a column named A that rejects the value 7
                        ' appends ",A(7)". A later failure on column B with 9 makes the text
                        ' ",A(7),B(9)", always with a leading comma. mintERR is only ever set to 1
                        ' here and is never cleared.
                        gudtSYOHN(intLine).mstrErr &= "," & strXmlName & "(" & gudtSYOHN(intLine).mintTENPO & ")"
                    End If
                End If

            Case 3
                gudtSYOHN(intLine).mlngCD = CLng(strData.Trim)

                ' The code check goes through the shared gobjJan object: the input is set first
                ' and fncＪＡＮ_Chk is called after it. This check does not depend on intXmlCheck, so
                ' it runs for every value in this column.
                gobjJan.mlngInJAN = gudtSYOHN(intLine).mlngCD
                If gobjJan.fncＪＡＮ_Chk = False Then
                    gudtSYOHN(intLine).mintERR = 1
                    gudtSYOHN(intLine).mstrErr &= "," & strXmlName & "(" & gudtSYOHN(intLine).mlngCD & ")"
                End If

            Case 4
                gudtSYOHN(intLine).mlngSCD = CLng(strData.Trim)
                ' The same gobjJan is reused, so mlngInJAN now holds mlngSCD and the value set for
                ' column 3 is overwritten.
                gobjJan.mlngInJAN = gudtSYOHN(intLine).mlngSCD
                If gobjJan.fncＪＡＮ_Chk = False Then
                    gudtSYOHN(intLine).mintERR = 1
                    gudtSYOHN(intLine).mstrErr &= "," & strXmlName & "(" & gudtSYOHN(intLine).mlngSCD & ")"
                End If
            Case 5
                ' Text columns such as this one are only trimmed and stored. No length or content
                ' check is made.
                gudtSYOHN(intLine).mstrNM = strData.Trim
            Case 6
                gudtSYOHN(intLine).mstrKANA = strData.Trim
            Case 7
                gudtSYOHN(intLine).mstrKIKAKU = strData.Trim
            Case 8
                gudtSYOHN(intLine).mintBUMON = CInt(strData.Trim)
                If intXmlCheck = 1 Then
                    '1:必須入力
                    If Not FncBumon_Check(gudtSYOHN(intLine).mintBUMON) Then
                        gudtSYOHN(intLine).mintERR = 1
                        gudtSYOHN(intLine).mstrErr &= "," & strXmlName & "(" & gudtSYOHN(intLine).mintBUMON & ")"
                    End If
                End If
            Case 9
                gudtSYOHN(intLine).mintMAKER = CInt(strData.Trim)
                If intXmlCheck = 1 Then
                    '1:必須入力
                    If Not FncMaker_Check(gudtSYOHN(intLine).mintMAKER) Then
                        gudtSYOHN(intLine).mintERR = 1
                        gudtSYOHN(intLine).mstrErr &= "," & strXmlName & "(" & gudtSYOHN(intLine).mintMAKER & ")"
                    End If
                End If

            Case 10
                gudtSYOHN(intLine).mintCLASS = CInt(strData.Trim)
                If intXmlCheck = 1 Then
                    '1:必須入力
                    If Not FncClass_Check(gudtSYOHN(intLine).mintCLASS) Then
                        gudtSYOHN(intLine).mintERR = 1
                        gudtSYOHN(intLine).mstrErr &= "," & strXmlName & "(" & gudtSYOHN(intLine).mintCLASS & ")"
                    End If
                End If
            Case 11
                gudtSYOHN(intLine).mintREPOT = CInt(strData.Trim)
            Case 12
                gudtSYOHN(intLine).mstrHINBAN = strData.Trim
                If intXmlCheck = 1 Then
                    '1:必須入力
                    If Not FncHinban_Check(gudtSYOHN(intLine).mintMAKER, gudtSYOHN(intLine).mstrHINBAN) Then
                        gudtSYOHN(intLine).mintERR = 1
                        gudtSYOHN(intLine).mstrErr &= "," & strXmlName & "(" & gudtSYOHN(intLine).mstrHINBAN & ")"
                    End If
                End If
            Case 13
                gudtSYOHN(intLine).mstrCOLOR = strData.Trim
            Case 14
                gudtSYOHN(intLine).mstrSSIZE = strData.Trim
            Case 15
                gudtSYOHN(intLine).mintURITAX = CInt(strData.Trim)
                ' Only 0, 1, 2 and 12 pass. Any other number is flagged with the marker "(C)"
                ' instead of the value. For example, 3 in a column named A appends ",A(C)". This
                ' range check ignores intXmlCheck.
                If gudtSYOHN(intLine).mintURITAX = 2 Or gudtSYOHN(intLine).mintURITAX = 12 Or gudtSYOHN(intLine).mintURITAX = 1 Or gudtSYOHN(intLine).mintURITAX = 0 Then
                Else
                    gudtSYOHN(intLine).mintERR = 1
                    gudtSYOHN(intLine).mstrErr &= "," & strXmlName & "(C)"
                End If
            Case 16
                gudtSYOHN(intLine).mintSIRTAX = CInt(strData.Trim)
                ' Only 0, 1, 2 and 9 pass here, and any other number appends the "(C)" marker.
                If gudtSYOHN(intLine).mintSIRTAX = 0 Or gudtSYOHN(intLine).mintSIRTAX = 1 Or gudtSYOHN(intLine).mintSIRTAX = 2 Or gudtSYOHN(intLine).mintSIRTAX = 9 Then
                Else
                    gudtSYOHN(intLine).mintERR = 1
                    gudtSYOHN(intLine).mstrErr &= "," & strXmlName & "(C)"
                End If
            Case 17
                gudtSYOHN(intLine).mintITAK = CInt(strData.Trim)
            Case 18
                gudtSYOHN(intLine).mintSETKUB = CInt(strData.Trim)
                ' Only 0 or 1 pass, and anything else appends the "(C)" marker.
                If gudtSYOHN(intLine).mintSETKUB = 0 Or gudtSYOHN(intLine).mintSETKUB = 1 Then
                Else
                    gudtSYOHN(intLine).mintERR = 1
                    gudtSYOHN(intLine).mstrErr &= "," & strXmlName & "(C)"
                End If
            Case 19
                gudtSYOHN(intLine).mintNKUBN1 = CInt(strData.Trim)
            Case 20
                gudtSYOHN(intLine).mintNKUBN2 = CInt(strData.Trim)
            Case 21
                gudtSYOHN(intLine).mintPBAISU = CInt(strData.Trim)
            Case 22
                gudtSYOHN(intLine).mintMIX = CInt(strData.Trim)
            Case 23
                gudtSYOHN(intLine).mintTANABAN = CInt(strData.Trim)
            Case 24
                gudtSYOHN(intLine).mlngTANTO = CLng(strData.Trim)
                If intXmlCheck = 1 Then
                    '1:必須入力
                    If Not FncTanto_Check(gudtSYOHN(intLine).mlngTANTO) Then
                        gudtSYOHN(intLine).mintERR = 1
                        gudtSYOHN(intLine).mstrErr &= "," & strXmlName & "(" & gudtSYOHN(intLine).mlngTANTO & ")"
                    End If
                End If
            Case 25
                gudtSYOHN(intLine).mintSYUKYU = CInt(strData.Trim)
                If intXmlCheck = 1 Then
                    '1:必須入力
                    If Not FncSName_Check(21, gudtSYOHN(intLine).mintSYUKYU) Then
                        gudtSYOHN(intLine).mintERR = 1
                        gudtSYOHN(intLine).mstrErr &= "," & strXmlName & "(" & gudtSYOHN(intLine).mintSYUKYU & ")"
                    End If
                End If
            Case 26
                gudtSYOHN(intLine).mdecDOSUU = CDec(strData.Trim)
            Case 27
                gudtSYOHN(intLine).mdecYOURYOU = CDec(strData.Trim)
                If intXmlCheck = 1 Then
                    '1:必須入力
                    If Not FncSName_Check(17, gudtSYOHN(intLine).mdecYOURYOU) Then
                        gudtSYOHN(intLine).mintERR = 1
                        gudtSYOHN(intLine).mstrErr &= "," & strXmlName & "(" & gudtSYOHN(intLine).mdecYOURYOU & ")"
                    End If
                End If
            Case 28
                gudtSYOHN(intLine).mdecIRISUU = CDec(strData.Trim)
            Case 29
                gudtSYOHN(intLine).mintTANI = CInt(strData.Trim)
            Case 30
                gudtSYOHN(intLine).mdecTEIKA = CDec(strData.Trim)
            Case 31
                gudtSYOHN(intLine).mdecIDKIN = CDec(strData.Trim)
            Case 32
                gudtSYOHN(intLine).mintSIIRE = CInt(strData.Trim)
                If intXmlCheck = 1 Then
                    '1:必須入力
                    If Not FncSiire_Check(gudtSYOHN(intLine).mintSIIRE) Then
                        gudtSYOHN(intLine).mintERR = 1
                        gudtSYOHN(intLine).mstrErr &= "," & strXmlName & "(" & gudtSYOHN(intLine).mintSIIRE & ")"
                    End If
                End If
            Case 33
                gudtSYOHN(intLine).mdecUKINS = CDec(strData.Trim)
            Case 34
                gudtSYOHN(intLine).mdecUKIN = CDec(strData.Trim)
            Case 35
                ' This value and the one in column 36 are divided by 100 when stored. For example,
                ' the text "1250" becomes 12.5. Neighbouring amount columns 33, 34 and 37 to 53
                ' are stored exactly as given.
                gudtSYOHN(intLine).mdecDKINS = CDec(strData.Trim) / 100
            Case 36
                gudtSYOHN(intLine).mdecDKIN = CDec(strData.Trim) / 100
                '旧価格情報	
            Case 37
                gudtSYOHN(intLine).mdecTUKINS = CDec(strData.Trim)
            Case 38
                gudtSYOHN(intLine).mdecTUKIN = CDec(strData.Trim)
            Case 39
                gudtSYOHN(intLine).mdecTDKINS = CDec(strData.Trim)
            Case 40
                gudtSYOHN(intLine).mdecTDKIN = CDec(strData.Trim)
                '仕入情報1
            Case 41
                ' The same FncSiire_Check used for column 32 validates this first alternate value
                ' and the one in column 46.
                gudtSYOHN(intLine).mintSIIRE1 = CInt(strData.Trim)
                If intXmlCheck = 1 Then
                    '1:必須入力
                    If Not FncSiire_Check(gudtSYOHN(intLine).mintSIIRE1) Then
                        gudtSYOHN(intLine).mintERR = 1
                        gudtSYOHN(intLine).mstrErr &= "," & strXmlName & "(" & gudtSYOHN(intLine).mintSIIRE1 & ")"
                    End If
                End If
            Case 42
                gudtSYOHN(intLine).mdecUKINS1 = CDec(strData.Trim)
            Case 43
                gudtSYOHN(intLine).mdecUKIN1 = CDec(strData.Trim)
            Case 44
                gudtSYOHN(intLine).mdecDKINS1 = CDec(strData.Trim)
            Case 45
                gudtSYOHN(intLine).mdecDKIN1 = CDec(strData.Trim)
                '仕入情報2
            Case 46
                gudtSYOHN(intLine).mintSIIRE2 = CInt(strData.Trim)
                If intXmlCheck = 1 Then
                    '1:必須入力
                    If Not FncSiire_Check(gudtSYOHN(intLine).mintSIIRE2) Then
                        gudtSYOHN(intLine).mintERR = 1
                        gudtSYOHN(intLine).mstrErr &= "," & strXmlName & "(" & gudtSYOHN(intLine).mintSIIRE2 & ")"
                    End If
                End If
            Case 47
                gudtSYOHN(intLine).mdecUKINS2 = CDec(strData.Trim)
            Case 48
                gudtSYOHN(intLine).mdecUKIN2 = CDec(strData.Trim)
            Case 49
                gudtSYOHN(intLine).mdecDKINS2 = CDec(strData.Trim)
            Case 50
                gudtSYOHN(intLine).mdecDKIN2 = CDec(strData.Trim)
                '組構売価	
            Case 51
                gudtSYOHN(intLine).mdecKUKIN1 = CDec(strData.Trim)
            Case 52
                gudtSYOHN(intLine).mdecKUKIN2 = CDec(strData.Trim)
            Case 53
                gudtSYOHN(intLine).mdecKUKIN3 = CDec(strData.Trim)
            Case 54
                gudtSYOHN(intLine).mintUDATE = CInt(strData.Trim)
                If intXmlCheck = 1 Then
                    '1:必須入力
                    If Not FncDate_Check(gudtSYOHN(intLine).mintUDATE) Then
                        gudtSYOHN(intLine).mintERR = 1
                        gudtSYOHN(intLine).mstrErr &= "," & strXmlName & "(DATE)"
                    End If
                End If
            Case 55
                gudtSYOHN(intLine).mintSSDATE = CInt(strData.Trim)
                If intXmlCheck = 1 Then
                    '1:必須入力
                    If Not FncDate_Check(gudtSYOHN(intLine).mintSSDATE) Then
                        gudtSYOHN(intLine).mintERR = 1
                        gudtSYOHN(intLine).mstrErr &= "," & strXmlName & "(DATE)"
                    End If
                End If
            Case 56
                gudtSYOHN(intLine).mintESDATE = CInt(strData.Trim)
                If intXmlCheck = 1 Then
                    '1:必須入力
                    If Not FncDate_Check(gudtSYOHN(intLine).mintESDATE) Then
                        gudtSYOHN(intLine).mintERR = 1
                        gudtSYOHN(intLine).mstrErr &= "," & strXmlName & "(DATE)"
                    End If
                End If
            Case 57
                gudtSYOHN(intLine).mintCOLONO = CInt(strData.Trim)
                If intXmlCheck = 1 Then
                    '1:必須入力
                    If Not FncSName_Check(8, gudtSYOHN(intLine).mintCOLONO) Then
                        gudtSYOHN(intLine).mintERR = 1
                        gudtSYOHN(intLine).mstrErr &= "," & strXmlName & "(" & gudtSYOHN(intLine).mintCOLONO & ")"
                    End If
                End If
            Case 58
                gudtSYOHN(intLine).mintSIZENO = CInt(strData.Trim)
                If intXmlCheck = 1 Then
                    '1:必須入力
                    If Not FncSName_Check(6, gudtSYOHN(intLine).mintSIZENO) Then
                        gudtSYOHN(intLine).mintERR = 1
                        gudtSYOHN(intLine).mstrErr &= "," & strXmlName & "(" & gudtSYOHN(intLine).mintSIZENO & ")"
                    End If
                End If
            Case 59
                gudtSYOHN(intLine).mintKISETU = CInt(strData.Trim)
                If intXmlCheck = 1 Then
                    '1:必須入力
                    If Not FncSName_Check(3, gudtSYOHN(intLine).mintKISETU) Then
                        gudtSYOHN(intLine).mintERR = 1
                        gudtSYOHN(intLine).mstrErr &= "," & strXmlName & "(" & gudtSYOHN(intLine).mintKISETU & ")"
                    End If
                End If
            Case 60
                gudtSYOHN(intLine).mintGENKA = CInt(strData.Trim)
            Case 61
                gudtSYOHN(intLine).mintPRES = CInt(strData.Trim)
            Case 62
                gudtSYOHN(intLine).mintKIKAKCD1 = CInt(strData.Trim)
                If intXmlCheck = 1 Then
                    '1:必須入力
                    If Not FncSName_Check(61, gudtSYOHN(intLine).mintKIKAKCD1) Then
                        gudtSYOHN(intLine).mintERR = 1
                        gudtSYOHN(intLine).mstrErr &= "," & strXmlName & "(" & gudtSYOHN(intLine).mintKIKAKCD1 & ")"
                    End If
                End If
            Case 63
                gudtSYOHN(intLine).mintKIKAKCD2 = CInt(strData.Trim)
                If intXmlCheck = 1 Then
                    '1:必須入力
                    If Not FncSName_Check(62, gudtSYOHN(intLine).mintKIKAKCD2) Then
                        gudtSYOHN(intLine).mintERR = 1
                        gudtSYOHN(intLine).mstrErr &= "," & strXmlName & "(" & gudtSYOHN(intLine).mintKIKAKCD2 & ")"
                    End If
                End If
            Case 64
                gudtSYOHN(intLine).mintKIKAKCD3 = CInt(strData.Trim)
                If intXmlCheck = 1 Then
                    '1:必須入力
                    If Not FncSName_Check(63, gudtSYOHN(intLine).mintKIKAKCD3) Then
                        gudtSYOHN(intLine).mintERR = 1
                        gudtSYOHN(intLine).mstrErr &= "," & strXmlName & "(" & gudtSYOHN(intLine).mintKIKAKCD3 & ")"
                    End If
                End If
            Case 65
                gudtSYOHN(intLine).mintKIKAKCD4 = CInt(strData.Trim)
                If intXmlCheck = 1 Then
                    '1:必須入力
                    If Not FncSName_Check(64, gudtSYOHN(intLine).mintKIKAKCD4) Then
                        gudtSYOHN(intLine).mintERR = 1
                        gudtSYOHN(intLine).mstrErr &= "," & strXmlName & "(" & gudtSYOHN(intLine).mintKIKAKCD4 & ")"
                    End If
                End If
            Case 66
                gudtSYOHN(intLine).mintKIKAKCD5 = CInt(strData.Trim)
                If intXmlCheck = 1 Then
                    '1:必須入力
                    If Not FncSName_Check(65, gudtSYOHN(intLine).mintKIKAKCD5) Then
                        gudtSYOHN(intLine).mintERR = 1
                        gudtSYOHN(intLine).mstrErr &= "," & strXmlName & "(" & gudtSYOHN(intLine).mintKIKAKCD5 & ")"
                    End If
                End If
            Case 67
                gudtSYOHN(intLine).mintKIKAKCD6 = CInt(strData.Trim)
                If intXmlCheck = 1 Then
                    '1:必須入力
                    If Not FncSName_Check(66, gudtSYOHN(intLine).mintKIKAKCD6) Then
                        gudtSYOHN(intLine).mintERR = 1
                        gudtSYOHN(intLine).mstrErr &= "," & strXmlName & "(" & gudtSYOHN(intLine).mintKIKAKCD6 & ")"
                    End If
                End If
            Case 68
                gudtSYOHN(intLine).mintHINKUBN1 = CInt(strData.Trim)
            Case 69
                gudtSYOHN(intLine).mintHINKUBN2 = CInt(strData.Trim)
                If intXmlCheck = 1 Then
                    '1:必須入力
                    If Not FncSName_Check(gudtSYOHN(intLine).mintHINKUBN1, gudtSYOHN(intLine).mintHINKUBN2) Then
                        gudtSYOHN(intLine).mintERR = 1
                        gudtSYOHN(intLine).mstrErr &= "," & strXmlName & "(" & gudtSYOHN(intLine).mintHINKUBN2 & ")"
                    End If
                End If

            Case 70
                ' Columns 70 to 72 are converted to Decimal and stored without any check.
                gudtSYOHN(intLine).mdecZKOSU = CDec(strData.Trim)
            Case 71
                gudtSYOHN(intLine).mdecZDKEI = CDec(strData.Trim)
            Case 72
                gudtSYOHN(intLine).mdecZUKEI = CDec(strData.Trim)

            Case 73
                gudtSYOHN(intLine).mstrOPEN1 = strData.Trim
            Case 74
                gudtSYOHN(intLine).mintKINKYU = CInt(strData.Trim)
                ' Only 0 to 4 pass, whatever intXmlCheck is. Any other number appends the "(C)"
                ' marker.
                If gudtSYOHN(intLine).mintKINKYU = 0 Or gudtSYOHN(intLine).mintKINKYU = 1 Or gudtSYOHN(intLine).mintKINKYU = 2 Or gudtSYOHN(intLine).mintKINKYU = 3 Or gudtSYOHN(intLine).mintKINKYU = 4 Then
                Else
                    gudtSYOHN(intLine).mintERR = 1
                    gudtSYOHN(intLine).mstrErr &= "," & strXmlName & "(C)"
                End If
            Case 90 '項目が存在し無い場合
                ' Code 90 flags the record without adding any text to mstrErr.
                gudtSYOHN(intLine).mintERR = 1
            Case 91 'CSVのデータ不整合
                ' Code 91 appends the caller's text as given after a comma, with no column name.
                ' It does not set mintERR itself.
                gudtSYOHN(intLine).mstrErr &= "," & strData
        End Select

    End Function
#End Region
End Class
