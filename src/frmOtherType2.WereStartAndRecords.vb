' Converts one month of reception rows from the Oracle table adm050t into visit records (jr) and
' their companion records (jn) in the target database named by a monthSelectRecord. wereStart and
' wereStartH run the same per-row pipeline, split by department code: for each row, resolve the
' chart, build a jrRecord, insert it, obtain its Auto key, build and insert the jn record, then
' hand the visit to the detail conversions. Both report progress through motherForm.barSub and
' lblInfoSub. The remaining handlers set a business selection from the patient-type combo and fill
' the connection fields with preset values.
Imports System.Windows.Forms
Imports pelnodexCalculateStructure.clsCalculateStructure
Imports pelnodexModCommon.modCommon

Partial Public Class frmOtherType2
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Groups a date key with three Double amounts; Initialize resets the date to an empty string
    ''' and every amount to zero.
    ''' </summary>
    Private Structure usrDangaRecord
        Dim Ymd As String
        Dim boDanga As Double
        Dim jbDanga As Double
        Dim ilDanga As Double
        Public Sub Initialize()
            Ymd = ""
            boDanga = 0
            jbDanga = 0
            ilDanga = 0
        End Sub
    End Structure
    ''' <summary>
    ''' Describes one month being converted. Ym is shown in the progress label through Val and the
    ''' "0000년 00월" mask, so it is expected as six digits. Fymd and Lymd are the inclusive acpdate
    ''' bounds of the source query. jinryoDbName, jrTable and jnTable name the insert targets. The
    ''' whole record is passed on to the detail conversions.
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
        Dim jinryoDbName As String
        Dim syTable As String
        Dim jsiTable As String
        Dim disiTable As String
        Dim triTable As String
        Dim jsoTable As String
        Dim disoTable As String
        Dim troTable As String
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
            jsiTable = ""
            disiTable = ""
            triTable = ""
            jsoTable = ""
            disoTable = ""
            troTable = ""
        End Sub
    End Structure
    ''' <summary>
    ''' Holds the values of one adm050t row plus the Chart resolved from chartNo. A single instance
    ''' is reused for every row and passed to the detail conversions.
    ''' </summary>
    Private Structure friposJinryoRecord
        Dim orderDate As String
        Dim enterSeq As String
        Dim chartNo As String
        Dim Section As String
        Dim deptCode As String
        Dim spcCode As String
        Dim Chart As String
        Dim Yuhyung As String
        Dim Jinchal As String
        Dim Kwamok As String
        Dim Jongbl As String
        Public Sub Initialize()
            orderDate = ""
            enterSeq = ""
            chartNo = ""
            Section = ""
            deptCode = ""
            spcCode = ""
            Chart = ""
            Yuhyung = ""
            Jinchal = ""
            Kwamok = ""
            Jongbl = ""
        End Sub
    End Structure

    ''' <summary>
    ''' Converts the reception rows whose deptcode sorts below '50'. It returns False when the month
    ''' has no rows; otherwise it returns True once the loop finishes.
    ''' </summary>
    Private Function wereStart(ByVal orCon As OracleClient.OracleConnection, ByVal msR As monthSelectRecord) As Boolean
        Dim Dt As DataTable = Nothing
        Dim mySQL As String
        Dim myRec As friposJinryoRecord
        Dim strData As String

        Dim jrinput As pelnodexCalculateStructure.clsCalculateStructure.jrRecord
        Dim jninput As pelnodexCalculateStructure.clsCalculateStructure.jnRecord

        myRec = New friposJinryoRecord
        jrinput = New pelnodexCalculateStructure.clsCalculateStructure.jrRecord
        jninput = New pelnodexCalculateStructure.clsCalculateStructure.jnRecord

        motherForm.barSub.Value = 0
        motherForm.lblInfoSub.Text = ""

        mySQL = " SELECT * FROM adm050t "
        ' Single quotes in the bounds are doubled so each date stays one SQL string literal. Both
        ' bounds are inclusive.
        mySQL = mySQL & " WHERE acpdate >= '" & Replace(msR.Fymd & "", "'", "''") & "' "
        mySQL = mySQL & " AND acpdate <= '" & Replace(msR.Lymd & "", "'", "''") & "' "
        mySQL = mySQL + " AND delflag IS NULL "
        ' deptcode is compared as text, so '5' and '9' sort above '50', while '100' sorts below
        ' it. wereStartH takes the complementary range with >= '50'.
        mySQL = mySQL + " AND deptcode < '50' "
        ' Rows are ordered by chart, section, date and sequence, so each patient's visits are
        ' inserted in chronological order.
        mySQL = mySQL + " ORDER BY chartno ASC, section ASC, acpdate ASC, acpseq ASC "
        Dt = modOtherDatabaseConnect.or_Select(orCon, mySQL)
        If Dt.Rows.Count < 1 Then
            Dt = Nothing
            Return False
        End If

        Dim totalNo As Integer
        Dim readNo As Integer
        Dim wereSeq As Integer

        ' The function result is set before the loop so that a completed pass returns True.
        wereStart = True

        totalNo = Dt.Rows.Count
        readNo = 0

        For Each dr As DataRow In Dt.Rows
            ' Gives the form a chance to repaint the progress bar and label during a long loop.
            Application.DoEvents()
            readNo = readNo + 1
            ' myRec is reused across rows, so it is cleared first to keep values from the previous
            ' row from carrying over.
            myRec.Initialize()
            myRec.orderDate = dr("acpdate")
            myRec.enterSeq = dr("acpseq")
            myRec.chartNo = Trim(dr("chartno") & "")
            myRec.Section = Trim(dr("section") & "")
            myRec.deptCode = Trim(dr("deptcode") & "")
            myRec.spcCode = Trim(dr("spccode") & "")

            myRec.Chart = friposChartSeek(myRec.chartNo)
            strData = myRec.chartNo & myRec.enterSeq & myRec.orderDate & myRec.deptCode
            jrinput.Initialize()
            jrinput.Auto = 0
            jrinput.Saup = Trim(selR.Saup)
            jrinput.Weibgu = "2" '외래
            jrinput.Chart = myRec.Chart
            jrinput.Jongbl = ""
            jrinput.Gongsang = "0"
            ' A date of the form yyyy-mm-dd becomes yyyymmdd, and Mid(Ymd, 7, 2) then takes the
            ' two day digits.
            jrinput.Ymd = Replace(myRec.orderDate, "-", "")
            jrinput.Dd = Mid(jrinput.Ymd, 7, 2)
            jrinput.Jinchal = myRec.deptCode
            If Trim(jrinput.Weibgu) = "1" Then
                '입원
                jrinput.Chojae = "1"
                jrinput.Yewe = "*"
            Else
                '외래
                If Trim(dr("dnhflag") & "") = "1" Then
                    If Trim(dr("fsflag") & "") = "20" Then
                        jrinput.Chojae = "4"
                    Else
                        jrinput.Chojae = "3"
                    End If
                Else
                    If Trim(dr("fsflag") & "") = "20" Then
                        jrinput.Chojae = "2"
                    Else
                        jrinput.Chojae = "1"
                    End If
                End If

                jrinput.Yewe = ""
            End If
            jrinput.Kwamok = doctorKwamokSeek(jrinput.Jinchal, jrinput.Ymd)
            ' Only the first four characters of acptime are kept. An empty or null time yields an
            ' empty string.
            jrinput.Time = Microsoft.VisualBasic.Left(Trim(dr("acptime") & ""), 4)

            jrinput.Gyobu = 0
            jrinput.Jy = ""
            jrinput.Gongje = 0
            jrinput.Toyak = 0
            jrinput.Chong = 0
            jrinput.Bon = 0
            jrinput.Chung = 0
            jrinput.Bigub = 0
            jrinput.Chongto = 0
            jrinput.Gigan = 0
            jrinput.ChkTime = 0
            jrinput.Username = ""
            jrinput.Etc9 = Trim(jrinput.Jinchal)
            jrinput.teChongto = 0
            jrinput.SaupKiho = ""
            jrinput.Jungno = ""
            jrinput.Piboname = ""

            ' Yuhyung must be resolved before InjukSeek, which receives it together with the chart
            ' and date. Jongbl and Gongsang are set above and passed in alongside sjHuhyu.
            jrinput.Yuhyung = friposYuhyungSeek(myRec.Section, jrinput.Jongbl, jrinput.Gongsang, jrinput.sjHuhyu)
            ' Fills the patient fields (name, Jumin, sex, birthDay, Jongbl and others) on jrinput.
            ' birthDay must be filled before Age is calculated below.
            InjukSeek(jrinput.Chart, jrinput.Yuhyung, jrinput.Ymd, jrinput.SaupKiho, jrinput.Suname, jrinput.Jumin, jrinput.Jungno, jrinput.Piboname, jrinput.Jongbl, jrinput.Sex, jrinput.birthDay)

            docMeonheoSeek(jrinput.Jinchal, jrinput.Ymd, jrinput.Etc10, jrinput.Etc11)

            ' Val reads only the leading digits of the first three characters of AgeCalculate's
            ' result. For example, "45세" becomes 45.
            jrinput.Age = Val(Microsoft.VisualBasic.Left(AgeCalculate(jrinput.Ymd, jrinput.birthDay), 3))
            jrinput.encType = WSREC.Setup237

            ' The key found by this lookup is carried into the insert.
            jrinput.Auto = jrAutoSeek(msR.jinryoDbName, msR.jrTable, jrinput.Saup,
                                      jrinput.Weibgu, jrinput.Chart,
                                      jrinput.Yuhyung, jrinput.Jinchal, jrinput.Ymd)
            jrTableInsert(msR.jinryoDbName, msR.jrTable, jrinput)

            ' If no key was found before the insert, the lookup is repeated so that
            ' jnRecordSetting can read the key of the row just inserted.
            If jrinput.Auto = 0 Then
                jrinput.Auto = jrAutoSeek(msR.jinryoDbName, msR.jrTable, jrinput.Saup,
                                          jrinput.Weibgu, jrinput.Chart,
                                          jrinput.Yuhyung, jrinput.Jinchal, jrinput.Ymd)
            End If

            ' The jn record is built only after the insert, so that it is built from the completed
            ' jrinput, including Auto.
            jninput = jnRecordSetting(jrinput)
            jnTableInsert(msR.jinryoDbName, msR.jnTable, jninput)

            motherForm.lblinfosub.Text = "외래진료내역변환 => (" & readNo & "/" & totalNo & ")" & " " & _
                                     " 변환년월:" & Format(Val(msR.Ym), "0000년 00월") & " " & _
                                     "차트번호:" & jrinput.Chart & " " & _
                                     "수진자명:" & jrinput.Suname & " " & _
                                     "진료일자:" & Format(Val(jrinput.Ymd), "0000년 00월 00일") & " " & _
                                     "자료 변환중..."

            ' The detail conversions run after both inserts, so they receive jrinput with its key
            ' and patient fields already set.
            wereJsConv(orCon, msR, myRec, jrinput)

            ' The counter restarts at zero for each visit before it is passed to the detail
            ' conversions.
            wereSeq = 0
            wereJyConv(orCon, msR, myRec, jrinput, wereSeq)
            wereKbConv(orCon, msR, myRec, jrinput, wereSeq)

            With motherForm
                ' The percentage is computed as a ratio of Integers. For example, 3 of 12 rows
                ' gives 0.25 * 100 = 25.
                .barSub.Value = CLng((readNo / totalNo) * 100)
                .barSub.Text = .barSub.Value & " %"
            End With
        Next dr
        Dt = Nothing

    End Function

    ''' <summary>
    ''' Same pipeline as wereStart, applied to departments whose code sorts at or above '50'. It
    ''' calls wereJyConvH for the detail step and makes no wereKbConv call.
    ''' </summary>
    Private Function wereStartH(ByVal orCon As OracleClient.OracleConnection, ByVal msR As monthSelectRecord) As Boolean
        Dim Dt As DataTable = Nothing
        Dim mySQL As String
        Dim myRec As friposJinryoRecord
        Dim strData As String

        Dim jrinput As pelnodexCalculateStructure.clsCalculateStructure.jrRecord
        Dim jninput As pelnodexCalculateStructure.clsCalculateStructure.jnRecord

        myRec = New friposJinryoRecord
        jrinput = New pelnodexCalculateStructure.clsCalculateStructure.jrRecord
        jninput = New pelnodexCalculateStructure.clsCalculateStructure.jnRecord

        motherForm.barSub.Value = 0
        motherForm.lblInfoSub.Text = ""

        mySQL = " SELECT * FROM adm050t "
        mySQL = mySQL & " WHERE acpdate >= '" & Replace(msR.Fymd & "", "'", "''") & "' "
        mySQL = mySQL & " AND acpdate <= '" & Replace(msR.Lymd & "", "'", "''") & "' "
        mySQL = mySQL & " AND delflag IS NULL "
        mySQL = mySQL + " AND deptcode >= '50' "
        mySQL = mySQL + " ORDER BY chartno ASC, section ASC, acpdate ASC, acpseq ASC "
        Dt = modOtherDatabaseConnect.or_Select(orCon, mySQL)
        If Dt.Rows.Count < 1 Then
            Dt = Nothing
            Return False
        End If

        Dim totalNo As Integer
        Dim readNo As Integer
        Dim wereSeq As Integer

        wereStartH = True

        totalNo = Dt.Rows.Count
        readNo = 0

        For Each dr As DataRow In Dt.Rows
            Application.DoEvents()
            readNo = readNo + 1
            myRec.Initialize()
            myRec.orderDate = dr("acpdate")
            myRec.enterSeq = dr("acpseq")
            myRec.chartNo = Trim(dr("chartno") & "")
            myRec.Section = Trim(dr("section") & "")
            myRec.deptCode = Trim(dr("deptcode") & "")
            myRec.spcCode = Trim(dr("spccode") & "")

            myRec.Chart = friposChartSeek(myRec.chartNo)
            strData = myRec.chartNo & myRec.enterSeq & myRec.orderDate & myRec.deptCode
            jrinput.Initialize()
            jrinput.Auto = 0
            jrinput.Saup = Trim(selR.Saup)
            jrinput.Weibgu = "2" '외래
            jrinput.Chart = myRec.Chart
            jrinput.Jongbl = ""
            jrinput.Gongsang = "0"
            jrinput.Ymd = Replace(myRec.orderDate, "-", "")
            jrinput.Dd = Mid(jrinput.Ymd, 7, 2)
            jrinput.Jinchal = myRec.deptCode
            If Trim(jrinput.Weibgu) = "1" Then
                '입원
                jrinput.Chojae = "1"
                jrinput.Yewe = "*"
            Else
                '외래
                If Trim(dr("dnhflag") & "") = "1" Then
                    If Trim(dr("fsflag") & "") = "20" Then
                        jrinput.Chojae = "4"
                    Else
                        jrinput.Chojae = "3"
                    End If
                Else
                    If Trim(dr("fsflag") & "") = "20" Then
                        jrinput.Chojae = "2"
                    Else
                        jrinput.Chojae = "1"
                    End If
                End If

                jrinput.Yewe = ""
            End If
            jrinput.Kwamok = doctorKwamokSeek(jrinput.Jinchal, jrinput.Ymd)
            jrinput.Time = Microsoft.VisualBasic.Left(Trim(dr("acptime") & ""), 4)

            jrinput.Gyobu = 0
            jrinput.Jy = ""
            jrinput.Gongje = 0
            jrinput.Toyak = 0
            jrinput.Chong = 0
            jrinput.Bon = 0
            jrinput.Chung = 0
            jrinput.Bigub = 0
            jrinput.Chongto = 0
            jrinput.Gigan = 0
            jrinput.ChkTime = 0
            jrinput.Username = ""
            jrinput.Etc9 = Trim(jrinput.Jinchal)
            jrinput.teChongto = 0
            jrinput.SaupKiho = ""
            jrinput.Jungno = ""
            jrinput.Piboname = ""

            jrinput.Yuhyung = friposYuhyungSeek(myRec.Section, jrinput.Jongbl, jrinput.Gongsang, jrinput.sjHuhyu)
            InjukSeek(jrinput.Chart, jrinput.Yuhyung, jrinput.Ymd, jrinput.SaupKiho, jrinput.Suname, jrinput.Jumin, jrinput.Jungno, jrinput.Piboname, jrinput.Jongbl, jrinput.Sex, jrinput.birthDay)

            docMeonheoSeek(jrinput.Jinchal, jrinput.Ymd, jrinput.Etc10, jrinput.Etc11)

            jrinput.Age = Val(Microsoft.VisualBasic.Left(AgeCalculate(jrinput.Ymd, jrinput.birthDay), 3))
            jrinput.encType = WSREC.Setup237

            jrinput.Auto = jrAutoSeek(msR.jinryoDbName, msR.jrTable, jrinput.Saup,
                                      jrinput.Weibgu, jrinput.Chart,
                                      jrinput.Yuhyung, jrinput.Jinchal, jrinput.Ymd)
            jrTableInsert(msR.jinryoDbName, msR.jrTable, jrinput)

            If jrinput.Auto = 0 Then
                jrinput.Auto = jrAutoSeek(msR.jinryoDbName, msR.jrTable, jrinput.Saup,
                                          jrinput.Weibgu, jrinput.Chart,
                                          jrinput.Yuhyung, jrinput.Jinchal, jrinput.Ymd)
            End If

            jninput = jnRecordSetting(jrinput)
            jnTableInsert(msR.jinryoDbName, msR.jnTable, jninput)

            motherForm.lblinfosub.Text = "외래진료내역변환 => (" & readNo & "/" & totalNo & ")" & " " & _
                                     " 변환년월:" & Format(Val(msR.Ym), "0000년 00월") & " " & _
                                     "차트번호:" & jrinput.Chart & " " & _
                                     "수진자명:" & jrinput.Suname & " " & _
                                     "진료일자:" & Format(Val(jrinput.Ymd), "0000년 00월 00일") & " " & _
                                     "자료 변환중..."

            wereJsConv(orCon, msR, myRec, jrinput)

            wereSeq = 0
            ' This range uses the H variant of the Jy conversion and has no Kb step after it.
            wereJyConvH(orCon, msR, myRec, jrinput, wereSeq)

            With motherForm
                .barSub.Value = CLng((readNo / totalNo) * 100)
                .barSub.Text = .barSub.Value & " %"
            End With
        Next dr
        Dt = Nothing

    End Function

    ''' <summary>
    ''' A patient-type entry whose first character is "1" selects the "01" business; any other entry
    ''' selects "02".
    ''' </summary>
    Private Sub cmbYh_DropDownClosed(sender As System.Object, e As System.EventArgs) Handles cmbYh.DropDownClosed
        If Trim(Microsoft.VisualBasic.Left(cmbYh.Text, 1)) = "1" Then
            cmbSaup.Text = "01 사업자"
        Else
            cmbSaup.Text = "02 사업자"
        End If
    End Sub

    ''' <summary>
    ''' Clicking the label fills the server, database, user and password boxes with preset
    ''' connection values.
    ''' </summary>
    Private Sub lblBase_Click(sender As System.Object, e As System.EventArgs) Handles lblBase.Click
        txtServer.Text = "192.168.1.195"
        txtDataBase.Text = "orcl"
        txtID.Text = "system"
        txtPassword.Text = "YOUR_DB_PASSWORD"
    End Sub

    Private Sub cmdIlyun_Click(sender As System.Object, e As System.EventArgs) Handles cmdIlyun.Click


    End Sub

End Class
