' Converts bundle-code rows from the given table into bundle headers (mc records) and their detail
' lines (mce records), registering each new category along the way. Rows are read sorted by
' category, code and sequence, so a category change or code change is detected simply by comparing
' with the previous row. Each new code starts a header, and every row becomes a detail attached to
' the most recent header. The calculation library is loaded by reflection and called late-bound to
' look up fee records, while the parent form's label and bar report progress.
Imports pelnodexModCommon

Partial Public Class frmOtherType9
    Inherits DevComponents.DotNetBar.OfficeForm

#Region "Disposed Property and Function"

#End Region 'Disposed Property and Function

        ''' <summary>
        ''' groupSeq is passed by reference to mcGroupInsert for every header whose 분류 is not blank.
        ''' </summary>
        Private Sub mcConvSub(ByVal msCon As SqlClient.SqlConnection, ByVal tableName As String, ByRef groupSeq As Integer)   '수가코드 변환
            Dim rsPat As DataTable
            Dim strSql As String
            Dim mcRec As pelnodexModComRecord.modComRecord.mcRecord : mcRec = New pelnodexModComRecord.modComRecord.mcRecord
            Dim mceRec As pelnodexModComRecord.modComRecord.mceRecord : mceRec = New pelnodexModComRecord.modComRecord.mceRecord
            Dim strTemp As String
            Dim strTemp1 As String
            Dim nIPDOPD As Integer, nCodeCnt As Integer
            Dim nDup As Integer : nDup = 0
            Dim strCode As String
            Dim strOldCode As String : strOldCode = ""
            Dim strNewCode As String
            Dim strOldCode2 As String : strOldCode2 = ""
            Dim nDup2 As Integer : nDup2 = 0
            Dim strSubClass As String
            Dim strBoheom As String : strBoheom = ""
            Dim strSubChamgo As String : strSubChamgo = ""
            Dim strOldSubChamgo As String : strOldSubChamgo = ""
            Dim strCodeType2 As String : strCodeType2 = ""
            Dim bCodeReg As Boolean : bCodeReg = False
            Dim sCodeType2 As String : sCodeType2 = ""
            Dim dQty As Double : dQty = 0
            Dim rsHos As pelnodexCalculateStructure.clsCalculateStructure.wysRecord : rsHos = New pelnodexCalculateStructure.clsCalculateStructure.wysRecord
            Dim objCal As Object = Nothing

            motherForm.barSub.Value = 0
            motherForm.lblInfoMain.Text = ""
            motherForm.lblInfoSub.Text = ""
            ' Only rows not marked deleted and flagged for fee calculation are read. The ORDER BY
            ' is what makes the change checks on 구분 and 코드 in the loop work.
            strSql = " SELECT * FROM " & tableName & " "
            strSql = strSql & " WHERE 삭제 = '' "
            strSql = strSql & " AND 수가계산 = 'Y' "
            strSql = strSql & " ORDER BY 구분, 코드 ASC, 순번 ASC "
            rsPat = modCommon.MSSQL_SELECT(msCon, strSql, "")
            ' With no rows, the method returns before the calculation DLL is loaded and leaves the
            ' progress bar at 0.
            If rsPat.Rows.Count < 1 Then
                rsPat.Dispose()
                rsPat = Nothing
                Exit Sub
            End If

            ' objCal is late-bound, so ysReadFromCode is resolved only at run time.
            objCal = modCommon.DllReflection("pelnodexCalculate.dll", "clsCalculate")

            nCodeCnt = rsPat.Rows.Count
            nIPDOPD = 0
            For Each rsData As DataRow In rsPat.Rows
                ' Lets the form repaint its progress labels during a long conversion.
                System.Windows.Forms.Application.DoEvents()
                nIPDOPD = nIPDOPD + 1
                strCode = Trim(rsData("코드") & "")
                strSubClass = Trim(rsData("분류") & "")
                strSubChamgo = Trim(rsData("구분") & "")

                ' Rows with a blank 코드 create nothing, but they still count toward the progress
                ' bar.
                If Trim(strCode) <> "" Then
                    ' Runs once per category group, because rows are sorted by 구분. An unmatched
                    ' category leaves strCodeType2 holding the previous group's value and bCodeReg
                    ' False, so nothing is registered.
                    If Trim(strOldSubChamgo) <> Trim(strSubChamgo) Then
                        bCodeReg = False
                        sCodeType2 = ""
                        Select Case UCase(strSubChamgo)
                            Case "CT"
                                strCodeType2 = "20"
                                bCodeReg = True
                                sCodeType2 = "05"
                            Case "SONO"
                                strCodeType2 = "21"
                                bCodeReg = True
                                sCodeType2 = "05"
                            Case "CAST"
                                strCodeType2 = "31"
                                bCodeReg = True
                            Case "ENDO"
                                strCodeType2 = "32"
                                bCodeReg = True
                                sCodeType2 = "05"
                            Case "ETC"
                                strCodeType2 = "33"
                                bCodeReg = True
                            Case "LAB"
                                strCodeType2 = "01"
                            Case "OR"
                                strCodeType2 = "34"
                                bCodeReg = True
                            Case "PRN"
                                strCodeType2 = "97"
                            Case "PT"
                                strCodeType2 = "03"
                            Case "X-RAY"
                                strCodeType2 = "05"
                            Case "지시"
                                strCodeType2 = "35"
                                bCodeReg = True
                            Case "처치"
                                strCodeType2 = "36"
                                bCodeReg = True
                        End Select

                        ' Registers the category under key "19" plus its type. For example, CT
                        ' becomes "1920" with sub-type "05".
                        If bCodeReg = True Then
                            modOtherConversion.ktTableInsert("kt", "19" & strCodeType2, strSubChamgo, sCodeType2, "")
                        End If
                        strOldSubChamgo = strSubChamgo
                    End If

                    ' A new header is built only when the raw code differs from the previous
                    ' row's. Rows sharing a code fall through to add more details.
                    If Trim(strOldCode) <> Trim(strCode) Then
                        strNewCode = Trim(strCode)
                        ' Codes longer than 8 by HLen are reshaped by mcCodeMake.
                        If modCommon.HLen(strNewCode) > 8 Then strNewCode = Me.mcCodeMake(strCode, 8)
                        ' If the resulting code equals the previous header's code, a suffix keeps
                        ' it unique. The 6-character form plus "-1", then "-2", is used for each
                        ' further consecutive collision. A distinct code resets the counter.
                        If Trim(strOldCode2) <> Trim(strNewCode) Then
                            nDup2 = 0
                            strOldCode2 = strNewCode
                        Else
                            nDup2 = nDup2 + 1
                            strNewCode = Me.mcCodeMake(strNewCode, 6) & "-" & nDup2
                        End If
                        mcRec.Initialize()
                        mcRec.Code = strNewCode
                        mcRec.Jinchal = "00"
                        mcRec.HmCode = strCodeType2
                        mcRec.Myung = modCommon.GetStr(Trim(rsData("명칭") & ""), 0)
                        mcRec.grpCheck = "0"
                        If Trim(strSubClass) <> "" Then Call Me.mcGroupInsert("00", strCodeType2, "0", strSubClass, groupSeq, mcRec.Lgroup, mcRec.LgroupName, mcRec.Mgroup, mcRec.MgroupName, mcRec.Sgroup, mcRec.SgroupName)
                        modOtherConversion.mcTableInsert(mcRec)
                        ' Detail numbering restarts for each header, so the first detail gets Dup
                        ' 1.
                        nDup = 0
                        strOldCode = strCode
                    End If
                    strTemp = Trim(rsData("수가코드") & "")
                    strTemp1 = Trim(rsData("수가명칭") & "")
                    strBoheom = Trim(rsData("보험적용") & "")
                    nDup = nDup + 1
                    mceRec.Initialize()
                    ' mcRec still holds the latest header, which ties this detail to it.
                    mceRec.Code = mcRec.Code
                    mceRec.Index = "A"
                    mceRec.Dup = nDup
                    ' Without a fee code, the detail keeps only the prescription name as a note.
                    If Trim(strTemp) = "" Then
                        mceRec.Chamgo = Trim(rsData("처방명칭") & "")
                    Else
                        mceRec.ysCode = Me.epYscodeSeek(strTemp)
                        mceRec.Gupyeo = ""
                        ' Only "비급여" sets Gupyeo to "2". Every other value leaves it blank.
                        Select Case Trim(strBoheom)
                            Case "비급여"
                                mceRec.Gupyeo = "2"
                        End Select
                        ' Looks up the fee record as of today with type "04". An empty hCode
                        ' triggers yakSugaConvOne for that fee code and one retry.
                        rsHos = objCal.ysReadFromCode(mceRec.ysCode, Format(Now, "yyyyMMdd"), "04", mceRec.Gupyeo)
                        If Trim(rsHos.hCode) = "" Then
                            Call Me.yakSugaConvOne(msCon, strTemp)
                            rsHos = objCal.ysReadFromCode(mceRec.ysCode, Format(Now, "yyyyMMdd"), "04", mceRec.Gupyeo)
                        End If

                        ' Quantity, days and daily count each default to 1 unless the column is
                        ' numeric. CInt rounds to the nearest even number, so 일수 "2.5" gives 2.
                        dQty = "1"
                        If IsNumeric(Trim(rsData("회투여량") & "")) Then
                            dQty = Trim(rsData("회투여량") & "")
                        End If
                        mceRec.chongto = "1"
                        If IsNumeric(Trim(rsData("일수") & "")) Then
                            mceRec.chongto = CStr(CInt(Trim(rsData("일수") & "")))
                        End If

                        mceRec.Haesu = "1"
                        If IsNumeric(Trim(rsData("일횟수") & "")) Then
                            mceRec.Haesu = CStr(CInt(Trim(rsData("일횟수") & "")))
                        End If

                        ' A daily count of 0 is forced to 1, which keeps the daily total from
                        ' collapsing to zero.
                        If (Val(mceRec.Haesu) = 0) Then
                            mceRec.Haesu = 1
                        End If

                        ' Daily total equals dose times daily count. For example, 0.5 and 3 give
                        ' "1.5".
                        mceRec.ilto = CStr(dQty * CDbl(mceRec.Haesu))
                        mceRec.Yongbup = Trim(rsData("용법코드") & "")
                        mceRec.Yewe = ""
                        ' For hCode "09" with Sutakgu above "00" (a string comparison), the daily
                        ' total is overridden to 1.1 regardless of dose.
                        If Trim(rsHos.hCode) = "09" And Trim(rsHos.Sutakgu) > "00" Then
                            mceRec.ilto = CStr(1.1)
                        End If
                    End If
                    modOtherConversion.mceTableInsert(mceRec)
                    motherForm.lblInfoSub.Text = "묶음코드변환 " & "(" & nIPDOPD & "/" & nCodeCnt & ")  => " & "코드:" & mcRec.Code & " " & "묶음명칭:" & mcRec.Myung & " " & "약수가코드:" & mceRec.ysCode
                End If
                With motherForm.barSub
                    ' Percentage of rows processed, rounded by CLng to the nearest even number.
                    ' For example, 3 of 8 gives 37.5, which becomes 38.
                    .Value = CLng(nIPDOPD / nCodeCnt * 100)
                    .Text = .Value & " %"
                End With
            Next
            rsPat = Nothing
            objCal = Nothing
        End Sub
End Class
