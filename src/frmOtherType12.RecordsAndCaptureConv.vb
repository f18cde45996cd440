' Declares record structures, each with an Initialize method that resets every field, and
' captureConv, which copies stored capture pictures into the application's own tables. captureConv
' reads capture rows for a date range and keeps only rows whose image file exists on disk. For
' each new chart-and-date pair it inserts one header record through caTableInsert. It then inserts
' each picture into a per-year table named "cap" plus the four-digit year, creating that table
' when the year changes. Progress is shown on motherForm's barsub, lblinfomain and lblinfosub
' controls, which the routine resets at the start.
Imports pelnodexModCommon

Partial Public Class frmOtherType12
    Inherits DevComponents.DotNetBar.OfficeForm
    ''' <summary>
    ''' Holds only String fields. Initialize sets each one to an empty string, so callers do not
    ''' meet Nothing when they concatenate or compare these fields.
    ''' </summary>
    Private Structure monthSelectRecord
        Dim Ym As String
        Dim Fymd As String
        Dim Lymd As String

        Dim jrTable As String
        Dim jcTable As String
        Dim jnTable As String
        Dim jsTable As String
        Dim jyTable As String
        Dim kbTable As String
        Dim syTable As String

        Dim jinryoDbName As String
        Dim jinryoGu As String

        Dim nixJDbName As String
        Dim nixLstTbl As String
        Dim nixChHedTbl As String
        Dim nixChLicTbl As String
        Dim nixChMemTbl As String
        Dim nixChSlpTbl As String
        Dim nixChDisTbl As String
        Dim nixChDdyTbl As String
        Dim nixChPreTbl As String
        Dim nixPsHedTbl As String
        Dim nixPsSlpTbl As String
        Dim nixPsMemTbl As String
        Dim nixLabEtcTbl As String

        ''' <summary>
        ''' VB structures cannot declare a parameterless Sub New, so callers must call Initialize
        ''' themselves after declaring a variable. Until then every String field is Nothing.
        ''' </summary>
        Public Sub Initialize()
            Ym = ""
            Fymd = ""
            Lymd = ""

            jrTable = ""
            jcTable = ""
            jnTable = ""
            jsTable = ""
            jyTable = ""
            kbTable = ""
            syTable = ""

            jinryoDbName = ""
            jinryoGu = ""

            nixJDbName = ""
            nixLstTbl = ""
            nixChHedTbl = ""
            nixChLicTbl = ""
            nixChMemTbl = ""
            nixChSlpTbl = ""
            nixChDisTbl = ""
            nixChDdyTbl = ""
            nixChPreTbl = ""
            nixPsHedTbl = ""
            nixPsSlpTbl = ""
            nixPsMemTbl = ""
            nixLabEtcTbl = ""
        End Sub
    End Structure
    ''' <summary>
    ''' Holds twelve String fields. Initialize only clears them to empty strings.
    ''' </summary>
    Private Structure nixInjukRecord
        Dim Chymd As String
        Dim Yuhyung As String
        Dim saupKiho As String
        Dim Jungno As String
        Dim Piboname As String
        Dim Pibojumin As String
        Dim Kwange As String
        Dim Jongbl As String
        Dim Upchemyung As String
        Dim Sungkiho As String
        Dim Sagoymd As String
        Dim Okymd As String

        Public Sub Initialize()
            Chymd = ""
            Yuhyung = ""
            saupKiho = ""
            Jungno = ""
            Piboname = ""
            Pibojumin = ""
            Kwange = ""
            Jongbl = ""
            Upchemyung = ""
            Sungkiho = ""
            Sagoymd = ""
            Okymd = ""
        End Sub
    End Structure
    ''' <summary>
    ''' Element type of the nmsR array in nixTalmeroRecord. It mixes strings, five Double price
    ''' fields and Integer flags.
    ''' </summary>
    Private Structure nixTalmeroSubRecord
        Dim pCode As String
        Dim Dcode As String
        Dim Age As String '110 + 20
        Dim Dos As String
        Dim Day As String
        Dim Jg As String '의약품 규격
        Dim Jk As String 'jungkyeong
        Dim Price1 As Double '재료비 + bypass
        Dim Price2 As Double '조제료
        Dim Price3 As Double '관리료
        Dim Price4 As Double '영상진단료
        Dim Price5 As Double '처치 및 수술료
        Dim nmK As String
        Dim nmE As String
        Dim yCode As String
        Dim Tt As String '보험타입(4-선택)[양호/이중/가감/행위/선택 ) '
        Dim Comp As String '관련자료(5-선택)[제형,함량,용량/산정기준/금기사항/특이사항/보험인정사항/]
        Dim Sungbun As String '성분(2-없으면 선택)
        Dim durSw As String
        Dim durAge As Integer
        Dim durAgeSw As Integer
        Dim Br1 As Integer
        Dim Br2 As Integer
        Dim Br3 As Integer
        Dim Br4 As Integer
        Dim Br5 As Integer
        Dim Br6 As Integer
        Dim Br7 As Integer
        Dim Surgical As Integer
        Dim Thoracic As Integer
        Dim RTLP As Integer
        Dim AskUnit As String
        ''' <summary>
        ''' Numeric fields are set to 0 and String fields to empty strings, so a reset element can
        ''' be summed or concatenated without null checks.
        ''' </summary>
        Public Sub Initialize()
            pCode = ""
            Dcode = ""
            Age = ""
            Dos = ""
            Day = ""
            Jg = ""
            Jk = ""
            Price1 = 0
            Price2 = 0
            Price3 = 0
            Price4 = 0
            Price5 = 0
            nmK = ""
            nmE = ""
            yCode = ""
            Tt = ""
            Comp = ""
            Sungbun = ""
            durSw = ""
            durAge = 0
            durAgeSw = 0
            Br1 = 0
            Br2 = 0
            Br3 = 0
            Br4 = 0
            Br5 = 0
            Br6 = 0
            Br7 = 0
            Surgical = 0
            Thoracic = 0
            RTLP = 0
            AskUnit = ""
        End Sub
    End Structure
    ''' <summary>
    ''' A header record that carries a small array of nixTalmeroSubRecord entries in nmsR.
    ''' </summary>
    Private Structure nixTalmeroRecord
        Dim Code As String
        Dim No As Integer
        Dim Unit As String
        Dim Br1 As Integer
        Dim Br2 As Integer
        Dim Br3 As Integer
        Dim Br4 As Integer
        Dim Br5 As Integer
        Dim Br6 As Integer
        Dim Br7 As Integer
        Dim Nc As Integer
        Dim Fixs As Integer
        Dim Tn1 As Integer
        Dim Tn2 As Integer
        Dim Deche As String
        Dim Junmun As String
        Dim sw_Sigan As String
        Dim sw_Nai As String
        Dim sw_Hengwi As String
        Dim sw_Wonwe As String
        Dim sw_Chonggu As String '허혈성 심질환(협심증, 심근경색) 검사료 가
        Dim sw_Etc As String
        Dim sw_Cdate As String
        Dim Adrg As Integer
        Dim Dementia As Integer
        Dim JTMemo As Integer
        ''' <summary>
        ''' Array fields inside a VB structure cannot be declared with bounds, so nmsR is Nothing
        ''' until Initialize sizes it.
        ''' </summary>
        Dim nmsR() As nixTalmeroSubRecord
        Public Sub Initialize()
            Code = ""
            No = 0
            Unit = ""
            Br1 = 0
            Br2 = 0
            Br3 = 0
            Br4 = 0
            Br5 = 0
            Br6 = 0
            Br7 = 0
            Nc = 0
            Fixs = 0
            Tn1 = 0
            Tn2 = 0
            Deche = ""
            Junmun = ""
            sw_Sigan = ""
            sw_Nai = ""
            sw_Hengwi = ""
            sw_Wonwe = ""
            sw_Chonggu = ""
            sw_Etc = ""
            sw_Cdate = ""
            Adrg = 0
            Dementia = 0
            JTMemo = 0
            ' Erase sets nmsR to Nothing, so the ReDim Preserve that follows has nothing to keep
            ' and yields a fresh six-element array, indices 0 to 5.
            Erase nmsR
            ReDim Preserve nmsR(5)
            Dim i As Integer
            ' Only indices 1 to 5 are reset here. Element 0 keeps the structure's default value,
            ' whose String fields are Nothing.
            For i = 1 To 5
                nmsR(i).Initialize()
            Next
        End Sub
    End Structure
    ''' <summary>
    ''' Element type of the ngsR array in nixGroupRecord.
    ''' </summary>
    Private Structure nixGroupSubRecord
        Dim Code As String
        Dim Nm As String 'name
        Dim Dos As Double
        Dim Day As Integer
        Dim Yb As String '약번호
        Dim Sw As Integer
        Dim Bun As Integer
        Public Sub Initialize()
            Code = ""
            Nm = ""
            Dos = 0
            Day = 0
            Yb = ""
            Sw = 0
            Bun = 0
        End Sub
    End Structure
    Private Structure nixGroupRecord
        Dim Key As String
        Dim Code As String
        Dim Ymd As String
        Dim No As String
        Dim Gb1 As Integer
        Dim Gb2 As Integer
        Dim Gb3 As Integer
        Dim Gb4 As Integer
        Dim Gb5 As Integer
        Dim Tn1 As Integer
        Dim Tn2 As Integer
        Dim Tt1 As String
        Dim Tt2 As String
        Dim DefDay As String

        ''' <summary>
        ''' Starts as Nothing, because structure array fields cannot carry bounds, and is sized only
        ''' by Initialize.
        ''' </summary>
        Dim ngsR() As nixGroupSubRecord

        Public Sub Initialize()
            Key = ""
            Code = ""
            Ymd = ""
            No = ""
            Gb1 = 0
            Gb2 = 0
            Gb3 = 0
            Gb4 = 0
            Gb5 = 0
            Tn1 = 0
            Tn2 = 0
            Tt1 = ""
            Tt2 = ""
            DefDay = ""
            Erase ngsR
            ' Gives 31 elements, indices 0 to 30. They are not reset one by one, so their Integer
            ' and Double fields are 0 and their String fields stay Nothing.
            ReDim Preserve ngsR(30)
        End Sub
    End Structure
    Private Structure nixListRecord
        Dim Key As String
        Dim Code As String
        Dim Ymd As String
        Dim ID As String
        Dim Nm As String
        Dim Gb1 As Integer
        Dim Gb2 As String
        Dim Gb3 As Integer
        Dim Gb4 As Integer
        Dim Gb5 As Integer
        Dim Gb6 As Integer
        Dim Nw As Integer
        Dim Tme As String
        Dim Sw1 As Integer
        Dim Sw2 As Integer
        Dim Sw3 As Integer
        Dim Sw4 As Integer
        Dim Sw5 As Integer
        Dim Tn1 As Integer
        Dim Tn2 As Integer
        Dim Tn3 As Integer
        Dim Tn4 As Integer
        Dim Tn5 As Integer
        Dim Tt1 As String
        Dim Tt2 As String
        Dim Tt3 As String
        Dim Tt4 As String
        Dim Tt5 As String
        Dim FIbymd As String
        Dim Ibymd As String
        Dim Teymd As String
        Dim Startymd As String
        Dim Endymd As String
        Dim Jabo As String
        Dim bsCode As String
        Dim bonGubun As String
        Dim admNumber As String
        Dim Jinchal As String
        Public Sub Initialize()
            Key = ""
            Code = ""
            Ymd = ""
            ID = ""
            Nm = ""
            Gb1 = 0
            Gb2 = ""
            Gb3 = 0
            Gb4 = 0
            Gb5 = 0
            Gb6 = 0
            Nw = 0
            Tme = ""
            Sw1 = 0
            Sw2 = 0
            Sw3 = 0
            Sw4 = 0
            Sw5 = 0
            Tn1 = 0
            Tn2 = 0
            Tn3 = 0
            Tn4 = 0
            Tn5 = 0
            Tt1 = ""
            Tt2 = ""
            Tt3 = ""
            Tt4 = ""
            Tt5 = ""
            FIbymd = ""
            Ibymd = ""
            Teymd = ""
            Startymd = ""
            Endymd = ""
            Jabo = ""
            bsCode = ""
            bonGubun = ""
            admNumber = ""
            Jinchal = ""
        End Sub
    End Structure
    ''' <summary>
    ''' Element type of the ndsR array in nixDisRecord. All of its fields are strings.
    ''' </summary>
    Private Structure nixDisSubRecord
        Dim Code As String
        Dim Nm As String
        Dim Tuk As String
        Dim Sang As String
        Dim Gb As String
        Dim Susul As String
        Dim Kwa As String
        Dim Day As String
        Dim Way As String
        Dim Kulka As String
        Dim tempText As String
        Dim Daye As String
        Dim Ro As String
        Dim disID As String '20110609: detailed referral support
        Public Sub Initialize()
            Code = ""
            Nm = ""
            Tuk = ""
            Sang = ""
            Gb = ""
            Susul = ""
            Kwa = ""
            Day = ""
            Way = ""
            Kulka = ""
            tempText = ""
            Daye = ""
            Ro = ""
            disID = ""
        End Sub
    End Structure
    ''' <summary>
    ''' A header record that carries an ndsR array of nixDisSubRecord entries.
    ''' </summary>
    Private Structure nixDisRecord
        Dim Key As String
        Dim Code As String
        Dim Sw As String
        Dim No As Integer
        Dim Tn1 As Integer
        Dim Tn2 As Integer
        Dim Tt1 As String
        Dim Tt2 As String
        Dim License As String
        Dim ndsR() As nixDisSubRecord
        Public Sub Initialize()
            Key = ""
            Code = ""
            Sw = ""
            No = 0
            Tn1 = 0
            Tn2 = 0
            Tt1 = ""
            Tt2 = ""
            License = ""
            Erase ndsR
            ' After Erase, this creates 13 elements, indices 0 to 12. The loop below resets
            ' indices 1 to 12 only, so element 0 keeps Nothing in its String fields.
            ReDim Preserve ndsR(12)
            Dim i As Integer
            For i = 1 To 12
                ndsR(i).Initialize()
            Next
        End Sub
    End Structure
    ''' <summary>
    ''' Element type of the nssR array in nixSlipRecord.
    ''' </summary>
    Private Structure nixSlipSubRecord
        Dim Code As String
        Dim Nm As String
        Dim Dos As Double
        Dim Day As Integer
        Dim Yb As String
        Dim Sw As Integer
        Dim Bun As Integer
        Dim Sw_a As String
        Public Sub Initialize()
            Code = ""
            Nm = ""
            Dos = 0
            Day = 0
            Yb = ""
            Sw = 0
            Bun = 0
            Sw_a = ""
        End Sub
    End Structure
    ''' <summary>
    ''' A header record that carries an nssR array of nixSlipSubRecord entries.
    ''' </summary>
    Private Structure nixSlipRecord
        Dim Key As String
        Dim Code As String
        Dim Ymd As String
        Dim No As String
        Dim Gb1 As Integer
        Dim Gb2 As Integer
        Dim Gb3 As Integer
        Dim Gb4 As Integer
        Dim Gb5 As Integer
        Dim Tn1 As Integer
        Dim Tn2 As Integer
        Dim Tt1 As String
        Dim Tt2 As String
        Dim joHap_Bun As Integer
        Dim Johap As String
        Dim kwanGe As String
        Dim boho_Sung As String
        Dim Jumin As String
        Dim Yulyek As String
        Dim Nm As String
        Dim pNm As String
        Dim Gb6 As Integer
        Dim nssR() As nixSlipSubRecord
        Public Sub Initialize()
            Key = ""
            Code = ""
            Ymd = ""
            No = ""
            Gb1 = 0
            Gb2 = 0
            Gb3 = 0
            Gb4 = 0
            Gb5 = 0
            Tn1 = 0
            Tn2 = 0
            Tt1 = ""
            Tt2 = ""
            joHap_Bun = 0
            Johap = ""
            kwanGe = ""
            boho_Sung = ""
            Jumin = ""
            Yulyek = ""
            Nm = ""
            pNm = ""
            Gb6 = 0
            Erase nssR
            ' Gives 31 elements, indices 0 to 30. None are reset through
            ' nixSlipSubRecord.Initialize, so their strings remain Nothing.
            ReDim Preserve nssR(30)
        End Sub
    End Structure

    ''' <summary>
    ''' Reads capture rows from msCon whose ymd lies between Symd and Eymd, inclusive. It writes one
    ''' header per chart-and-date pair and one picture row per existing image file. It returns False
    ''' at once when no rows match, and True after the loop and the completion message.
    ''' </summary>
    Private Function captureConv(ByVal msCon As SqlClient.SqlConnection, ByVal Symd As String, ByVal Eymd As String) As Boolean
        Dim nowDS As DataTable
        Dim strSQL As String
        Dim caR As New caRecord
        Dim capR As New capRecord
        Dim curChart As String
        Dim curYmd As String
        Dim curPicno As Integer
        Dim curPicnm As String
        Dim curTempt As String
        Dim curCode As String = "", oriPath As String = ""
        Dim ccode As String
        Dim fname As String
        Dim cpTable As String = ""
        Dim progCount As Integer = 0, totCount As Integer
        Dim pCodeNum As String = ""
        motherForm.barsub.value = 0
        motherForm.lblinfomain.text = ""
        motherForm.lblinfosub.text = ""

        strSQL = " SELECT * FROM capture "
        ' Doubling single quotes keeps each bound value inside its SQL literal. ymd is compared as
        ' text, so both bounds must use the same fixed-width form, for example "20190301" to
        ' "20190331".
        strSQL = strSQL & " WHERE ymd >= '" & Replace(Symd, "'", "''") & "' "
        strSQL = strSQL & " AND ymd <= '" & Replace(Eymd, "'", "''") & "' "
        ' This order keeps all rows of one date, and within it one chart, next to each other. The
        ' year check and the header grouping below depend on that adjacency.
        strSQL = strSQL & " ORDER BY ymd DESC, code ASC, picno ASC "
        nowDS = MSSQL_SELECT(msCon, strSQL, "")

        ' On an empty result the method returns without the completion message box. The progress
        ' controls stay at the values just reset.
        If nowDS.Rows.Count < 1 Then
            nowDS = Nothing
            Return False
        End If

        totCount = nowDS.Rows.Count
        For Each dRow As DataRow In nowDS.Rows
            ' Lets the form repaint the progress label and bar while this long loop runs on the UI
            ' thread.
            Application.DoEvents()
            progCount += 1
            ' Appending "" turns a DBNull column into an empty string before Trim. picno on the
            ' line after next has no such guard.
            ccode = Trim(dRow.Item("key") & "")
            curChart = Trim(dRow.Item("code") & "")
            curYmd = Trim(dRow.Item("ymd") & "")
            curPicno = dRow.Item("picno")
            curPicnm = dRow.Item("picnm") & ""
            curTempt = Trim(dRow.Item("tt2") & "")
            ' Rows without a date or picture name are skipped, but they still count toward the
            ' progress bar below.
            If Trim(curYmd) <> "" AndAlso Trim(curPicnm) <> "" Then
                ' Val turns "20190315" into 20190315, and the eight digit placeholders format it
                ' as 2019년 03월 15일.
                motherForm.lblinfosub.text = "캡쳐 변환 (" & progCount & "/" & totCount & ") - " & _
                    "진료일자 : " & Format(Val(curYmd), "0000년 00월 00일")
                ' For example, imageDir "C:\img", tt2 "A01", code "123" and picnm "jpg" give
                ' "C:\img\A01\123.jpg".
                fname = selR.imageDir & _
                    "\" & curTempt & "\" & curChart & "." & curPicnm
                ' Header and picture rows are created only inside this branch. A chart-date whose
                ' image files are all missing therefore gets no header.
                If System.IO.File.Exists(fname) Then '이미지가 있을때에만 캡쳐 처리 함
                    ' oriPath starts empty, so the first usable row always enters. Rows are sorted
                    ' by ymd, so each year's rows are contiguous and the table check runs once per
                    ' year. For example, ymd "20190315" selects "cap2019".
                    If Trim(oriPath) <> Microsoft.VisualBasic.Left(curYmd, 4) Then
                        cpTable = "cap" & Microsoft.VisualBasic.Left(curYmd, 4)
                        ' The per-year table is checked on myCon with WSREC.DBDir, not on the
                        ' msCon source connection.
                        TableExist(myCon, "cap", WSREC.DBDir, cpTable, True)
                        oriPath = Microsoft.VisualBasic.Left(curYmd, 4)
                    End If
                    pCodeNum = curChart & curYmd
                    ' Chart "123" on "20190315" gives the key "12320190315". A new header is
                    ' written only when this key changes from the previous picture's key.
                    If Trim(curCode) <> Trim(pCodeNum) Then
                        caR.Initialize()

                        caR.Auto = 0
                        ' The header stores the value returned by otherChartSeek for the source
                        ' code, not the raw code itself.
                        caR.Chart = otherChartSeek(curChart, 0, True)
                        caR.Yuhyung = ""
                        caR.Ymd = curYmd
                        caR.Gubun = "S"
                        caR.Etc = ""
                        caR.Chamgo = ""
                        caR.Username = ""
                        caR.Dc = ""
                        caR.inDate = ""
                        caR.upDate = ""
                        caR.dcDate = ""
                        caR.inUser = ""
                        caR.upUser = ""
                        caR.dcUser = ""
                        caR.Etc1 = ""
                        caR.Etc2 = ""
                        caR.Etc3 = ""
                        caR.Etc4 = ""
                        caR.Etc5 = ""

                        ' The header is inserted before any picture of this group, so the pictures
                        ' below can copy its fields.
                        caTableInsert(caR)

                        ' Updated only after the insert, so later pictures with the same chart and
                        ' date reuse this caR.
                        curCode = Trim(pCodeNum)

                    End If

                    ' Each picture gets a freshly reset capR. The header fields are copied from
                    ' the current caR, so a picture always matches the chart-date group it belongs
                    ' to.
                    capR.Initialize()

                    capR.Auto = 0
                    ' Takes caR.Auto as it stands after caTableInsert has run for this group.
                    capR.caAuto = caR.Auto
                    capR.Chart = caR.Chart
                    capR.Yuhyung = caR.Yuhyung
                    capR.Ymd = caR.Ymd
                    capR.Gubun = "S"
                    capR.Etc = caR.Etc
                    capR.No = curPicno
                    capR.Path = fname
                    capR.Index = "0"
                    capR.Dc = ""
                    capR.inDate = ""
                    capR.upDate = ""
                    capR.dcDate = ""
                    capR.inUser = ""
                    capR.upUser = ""
                    capR.dcUser = ""
                    capR.Etc1 = ""
                    capR.Etc2 = ""
                    capR.Etc3 = ""
                    capR.Etc4 = ""
                    capR.Etc5 = ""
                    ' The stored buffer is whatever CompressByte returns for the image file at
                    ' fname.
                    capR.imgBuffer = CompressByte(fname)

                    ' Written into the per-year table chosen when this row's year was last seen
                    ' changing.
                    capTableInsert(cpTable, capR)

                End If

            End If
            With motherForm.barsub
                ' For example, 1 of 8 rows gives 12.5, which CLng rounds half to even to 12. The
                ' last row gives exactly 100.
                .value = CLng(progCount / totCount * 100)
                .text = .value & " %"
            End With
        Next dRow
        ' Releases the result table before showing the completion message and returning True.
        nowDS.Dispose()
        nowDS = Nothing
        Call MsgBox("캡쳐 변환이 완료되었습니다.!!", vbInformation, _
            "한 빛 정 보 (주)")
        Return True

    End Function

End Class
