' Converts one inpatient record read over an Oracle connection into local header, detail and
' diagnosis rows, and supplies price and dose-count lookups for type-2 work against the ys/jk
' tables queried through My_SELECT. jrStructureSetting checks the admission data, fills and
' inserts the jr header, and returns its Auto key through the ByRef jrR. ibwonJcConv and
' ibwonJsConv then read that jrR, so they must run after it. They copy its keys, date, Kwamok and
' Etc10/Etc11 into every jc and js row. All SQL is built by string concatenation, with values
' escaped by MySqlText or OraText.
Option Strict Off
Option Explicit On
Imports System.Data.OracleClient
Imports cspModCommon.modCommon
Imports cspModComRecord.modComRecord
Imports cspCalculateStructure.clsCalculateStructure
Imports milaVia.modOtherConversion
Imports milaVia.modOtherDatabaseConnect
Partial Public Class frmOtherType2
    Inherits DevComponents.DotNetBar.OfficeForm

#Region "  타입2관련 작업들"

    ''' <summary>
    ''' Escapes a value for a single-quoted literal by doubling backslashes and then single quotes,
    ''' e.g. O'K\ becomes O''K\\.
    ''' </summary>
    Private Function MySqlText(value As String) As String
        MySqlText = Replace(Replace(value, "\", "\\"), "'", "''")
    End Function

    ''' <summary>
    ''' Only doubles single quotes, e.g. O'K becomes O''K, because Oracle string literals treat a
    ''' backslash as an ordinary character.
    ''' </summary>
    Private Function OraText(value As String) As String
        OraText = Replace(value, "'", "''")
    End Function

#Region "  타입2 보건소 가져오기 관련"

    ''' <summary>
    ''' Joins ys to jk and takes the jk row with the latest jk_ymd not after Ymd. The result is
    ''' returned through the ByRef arguments. When no row exists, it returns False and leaves hCode,
    ''' mCode, Wecode and Danga unchanged.
    ''' </summary>
    Private Function ysSeek(ysCode As String, Ymd As String, Yuhyung As String, ByRef hCode As String, ByRef mCode As String,
                            ByRef Wecode As String, ByRef Danga As Double, ByRef Gu As String) As Boolean
        Dim RecordSet As DataTable
        Dim SQL As String

        SQL = $" SELECT ys_hmcode, ys_yewe, jk_bodanga, jk_jbdanga, jk_ildanga FROM ys, jk "
        SQL += $" WHERE ys_code = jk_code "
        SQL += $" AND ys_code = '{MySqlText(ysCode)}' "
        SQL += $" AND jk_ymd <= '{MySqlText(Ymd)}' "
        SQL += $" ORDER BY jk_ymd DESC "
        SQL += $" LIMIT 1 "

        RecordSet = My_SELECT(myCon, SQL, WSREC.DBDir)
        If RecordSet.Rows.Count < 1 Then
            RecordSet = Nothing

            ysSeek = False
            Exit Function

        Else
            ' ys_hmcode is split positionally: a value "AB12" gives hCode "AB" and mCode "12".
            hCode = Microsoft.VisualBasic.Left(Trim(RecordSet.Rows(0).Item("ys_hmCode") & ""), 2)
            mCode = Mid(Trim(RecordSet.Rows(0).Item("ys_hmCode") & ""), 3, 2)

            Wecode = Trim(RecordSet.Rows(0).Item("ys_yewe") & "")

            ' Danga starts from jk_bodanga. Yuhyung "06" replaces it with jk_ildanga, and "07"
            ' with jk_jbdanga. Gu "2" is checked last and overrides both with jk_ildanga. A
            ' non-numeric column leaves 0 for the branch that reads it. Values pass through CSng,
            ' so they are narrowed to Single before being stored in the Double.
            Danga = 0
            If IsNumeric(RecordSet.Rows(0).Item("jk_bodanga") & "") = True Then
                Danga = CSng(RecordSet.Rows(0).Item("jk_bodanga"))
            End If
            If Trim(Yuhyung) = "06" Then
                Danga = 0
                If IsNumeric(RecordSet.Rows(0).Item("jk_ildanga") & "") = True Then
                    Danga = CSng(RecordSet.Rows(0).Item("jk_ildanga"))
                End If
            End If
            If Trim(Yuhyung) = "07" Then
                Danga = 0
                If IsNumeric(RecordSet.Rows(0).Item("jk_jbdanga") & "") = True Then
                    Danga = CSng(RecordSet.Rows(0).Item("jk_jbdanga"))
                End If
            End If
            If Trim(Gu) = "2" Then
                Danga = 0
                If IsNumeric(RecordSet.Rows(0).Item("jk_ildanga") & "") = True Then
                    Danga = CSng(RecordSet.Rows(0).Item("jk_ildanga"))
                End If
            End If

            RecordSet = Nothing

            ysSeek = True
            Exit Function
        End If

    End Function

    ''' <summary>
    ''' Uses the earliest jk row dated on or after Jkymd for ysCode as a template. It re-dates that
    ''' row to Jkymd, sets the given prices and inserts it as a new row. Nothing is inserted when no
    ''' such row exists.
    ''' </summary>
    Private Sub jkAddInsert(ysCode As String, Jkymd As String, yCode As String, Yakgu As String, usrGasan As String, boDanga As Double, jbDanga As Double, ilDanga As Double)
        Dim SQL As String
        Dim RecordSet As DataTable
        Dim jkR As JkRecord

        jkR = New JkRecord

        SQL = " SELECT * FROM jk "
        SQL += $" WHERE jk_code = '{MySqlText(ysCode)}' "
        SQL += $" AND jk_ymd >= '{MySqlText(Jkymd)}' "
        SQL += $" ORDER BY jk_ymd ASC "
        SQL += $" LIMIT 1 "

        RecordSet = My_SELECT(myCon, SQL, WSREC.DBDir)

        If RecordSet.Rows.Count < 1 Then
            RecordSet = Nothing

            Exit Sub
        End If

        jkR = jkReadFromDr(RecordSet.Rows(0))

        jkR.Ymd = Jkymd
        jkR.BoDanga = boDanga
        jkR.jbDanga = jbDanga
        jkR.ilDanga = ilDanga

        ' A zero jbDanga or ilDanga is derived from boDanga and a six-character percent string in
        ' WSREC. The first three characters are used normally, and characters 4-6 when usrGasan is
        ' "2". For JaboPer "100120" and boDanga 1000, jbDanga is 1000 normally and 1200 with
        ' usrGasan "2".
        If jbDanga = 0 Then
            If Trim(usrGasan) = "2" Then
                jkR.jbDanga = boDanga * (Mid(WSREC.JaboPer, 4, 3) / 100)
            Else
                jkR.jbDanga = boDanga * (Microsoft.VisualBasic.Left(WSREC.JaboPer, 3) / 100)
            End If
        End If
        If ilDanga = 0 Then
            If Trim(usrGasan) = "2" Then
                jkR.ilDanga = boDanga * (Mid(WSREC.IlbanPer, 4, 3) / 100)
            Else
                jkR.ilDanga = boDanga * (Microsoft.VisualBasic.Left(WSREC.IlbanPer, 3) / 100)
            End If
        End If

        ' These fields are cleared so they stay zero or empty unless yakgaSeekFromJk is called.
        ' Yakgu is compared as a string, so "3" passes the > "2" test but "10" does not.
        jkR.Tejang = 0
        jkR.Dur = ""
        jkR.Age = ""
        jkR.AgeDanwi = ""
        jkR.BoKDanga = 0
        If Trim(Yakgu) > "2" And Trim(jkR.yCode) <> "" Then
            yakgaSeekFromJk(jkR.yCode, jkR.Ymd, jkR.Tejang, jkR.Dur, jkR.Age, jkR.AgeDanwi, jkR.BoKDanga)
        End If

        jkTableInsert(jkR)

        RecordSet = Nothing
        jkR = Nothing
    End Sub

    ''' <summary>
    ''' Counts the "1" characters in Yongbup, e.g. "1010" gives 2 and an empty string gives 0.
    ''' </summary>
    Private Function yongbupHaesuSeek(Yongbup As String) As Integer
        Dim retVal As Integer
        Dim Loop1 As Integer
        Dim YongHaesu As Integer

        YongHaesu = 0
        For Loop1 = 1 To Len(Yongbup)
            If Mid(Yongbup, Loop1, 1) = "1" Then
                YongHaesu = YongHaesu + 1
            End If
        Next Loop1

        retVal = YongHaesu
        yongbupHaesuSeek = retVal
    End Function

    ''' <summary>
    ''' A non-zero count of "1" flags in Yongbup wins. Otherwise, characters 8-9 of Sungbun equal to
    ''' LQ, SS or SY give 1. In all other cases the count comes from Ilto: 3 when myMod(Ilto, 3) is
    ''' 0, else 2 when myMod(Ilto, 2) is 0, else 1. The 3 test is checked first.
    ''' </summary>
    Private Function yHaesuSeek(Sungbun As String, Ilto As Double, Yongbup As String) As Integer
        Dim retVal As Integer
        Dim YongHaesu As Integer

        YongHaesu = 0
        If Trim(Yongbup) <> "" Then
            YongHaesu = yongbupHaesuSeek(Yongbup)
        End If
        If YongHaesu = 0 Then
            Select Case UCase(Mid(Sungbun, 8, 2))
                Case "LQ", "SS", "SY"
                    retVal = 1
                Case Else
                    If myMod(Ilto, 3) = 0 Then
                        YongHaesu = 3
                    ElseIf myMod(Ilto, 2) = 0 Then
                        YongHaesu = 2
                    Else
                        YongHaesu = 1
                    End If
                    retVal = YongHaesu
            End Select
        Else
            retVal = YongHaesu
        End If

        yHaesuSeek = retVal
    End Function

#End Region


#Region "프리포스 데이터 변환 인원 관련"
    ''' <summary>
    ''' Reads the admission row for the chart and admission sequence and returns its section through
    ''' Section. The first row is used if several match. Section is set to empty and False is
    ''' returned when none exist.
    ''' </summary>
    Private Function adm200tRead(orCon As OracleConnection, fjR As friposJinryoRecord, ByRef Section As String) As Boolean
        Dim orDt As DataTable
        Dim q As String

        q = $" SELECT * FROM adm200t "
        q += $" WHERE chartno = '{OraText(fjR.chartNo)}' "
        q += $" AND enterseq = '{OraText(fjR.enterSeq)}' "

        orDt = or_Select(orCon, q)
        If orDt.Rows.Count < 1 Then
            adm200tRead = False

            Section = ""
        Else
            adm200tRead = True

            Section = Trim(orDt.Rows(0).Item("section") & "")
        End If
        orDt = Nothing

    End Function

    ''' <summary>
    ''' Proceeds only when adm220t has at least one non-deleted row for the chart, admission, order
    ''' date and department, and adm200t has the admission. Otherwise it returns False without
    ''' touching jrR. On success it fills jrR with fixed defaults plus looked-up values and inserts
    ''' it.
    ''' </summary>
    Private Function jrStructureSetting(orCon As OracleConnection, ByRef jrR As jrRecord, msR As monthSelectRecord, fjR As friposJinryoRecord,
                                        Weibgu As String) As Boolean

        Dim orDt As DataTable
        Dim Section As String = ""

        Dim q = $" SELECT * FROM adm220t "
        q += $" WHERE chartno = '{OraText(fjR.chartNo)}' "
        q += $" AND enterseq = '{OraText(fjR.enterSeq)}' "
        q += $" AND orderdate = '{OraText(fjR.orderDate)}' "
        q += $" AND deptcode = '{OraText(fjR.deptCode)}' "
        q += $" AND delflag IS NULL "

        orDt = or_Select(orCon, q)
        If orDt.Rows.Count < 1 Then
            jrStructureSetting = False
        Else
            If adm200tRead(orCon, fjR, Section) = False Then
                jrStructureSetting = False
            Else
                jrR.Initialize()

                jrR.Auto = 0
                jrR.Saup = Trim(selR.Saup)
                jrR.Weibgu = Trim(Weibgu)
                jrR.Chart = fjR.Chart
                jrR.Gongsang = "0"
                jrR.Jongbl = ""
                jrR.Jy = ""
                jrR.Jinchal = fjR.deptCode
                jrR.Ymd = Trim(fjR.orderDate)
                ' Dd is characters 7-8 of the order date, the day part of an eight-character
                ' year-month-day string.
                jrR.Dd = Mid(jrR.Ymd, 7, 2)
                jrR.Gongje = "0"
                jrR.Chojae = "1"
                jrR.Yewe = $"*"
                jrR.Chong = 0
                jrR.Chung = 0
                jrR.Bon = 0
                jrR.Bigub = 0
                jrR.Time = "1200"
                jrR.Toyak = 0
                jrR.Gyobu = 0
                jrR.Chongto = 0
                jrR.Gigan = 0
                jrR.ChkTime = 0
                jrR.Username = ""

                ' Yuhyung is derived from the admission section and must be set before InjukSeek
                ' and jrAutoSeek, which both take it as a key.
                jrR.Yuhyung = friposYuhyungSeek(Section, jrR.Jongbl, jrR.Gongsang, jrR.sjHuhyu)

                jrR.Etc9 = jrR.Jinchal

                jrR.Kwamok = doctorKwamokSeek(jrR.Jinchal, jrR.Ymd)

                jrR.Jungno = ""
                jrR.Piboname = ""
                jrR.SisulKiho = ""
                jrR.sjGubun = "0"
                jrR.Stat = "0"
                jrR.Simsa = "0"
                jrR.Gongdong = "0"

                jrR.Caltext = ""

                ' Jungno and Piboname are cleared just before this call, which receives them along
                ' with the other patient fields.
                InjukSeek(jrR.Chart, jrR.Yuhyung, jrR.Ymd, jrR.SaupKiho, jrR.Suname, jrR.Jumin, jrR.Jungno, jrR.Piboname, jrR.Jongbl, jrR.Sex, jrR.birthDay)

                docMeonheoSeek(jrR.Jinchal, jrR.Ymd, jrR.Etc10, jrR.Etc11)

                ' Only the first three characters of AgeCalculate's result are passed to Val to
                ' form Age.
                jrR.Age = Val(Microsoft.VisualBasic.Left(AgeCalculate(jrR.Ymd, jrR.birthDay), 3))

                jrR.encType = WSREC.Setup237

                ' Auto is looked up before the insert and again afterwards if it is still 0. The
                ' ByRef jrR therefore hands this value back for use as jrAuto in the jc and js
                ' rows.
                jrR.Auto = jrAutoSeek(msR.jinryoDbName, msR.jrTable, jrR.Saup, jrR.Weibgu, jrR.Chart, jrR.Yuhyung, jrR.Jinchal, jrR.Ymd)

                jrTableInsert(msR.jinryoDbName, msR.jrTable, jrR)

                If jrR.Auto = 0 Then
                    '실패
                    jrR.Auto = jrAutoSeek(msR.jinryoDbName, msR.jrTable, jrR.Saup, jrR.Weibgu, jrR.Chart, jrR.Yuhyung, jrR.Jinchal, jrR.Ymd)
                End If

                jrStructureSetting = True
            End If
        End If

    End Function

    ''' <summary>
    ''' Inserts one jc row per matching adm215t row, each with spCode MX999 and the row's remark as
    ''' Chamgo. Dup numbers the rows from 0 in the order the query returns them. It returns False
    ''' with nothing inserted when no rows match.
    ''' </summary>
    Private Function ibwonJcConv(orCon As OracleConnection, msR As monthSelectRecord, fjR As friposJinryoRecord, jrR As jrRecord) As Boolean
        Dim orDt As DataTable
        Dim q As String
        Dim jcR As jcRecord
        Dim Loop1 As Integer

        jcR = New jcRecord

        q = $" SELECT * FROM adm215t "
        q += $" WHERE chartno = '{OraText(fjR.chartNo)}' "
        q += $" AND enterseq = '{OraText(fjR.enterSeq)}' "
        q += $" AND orderdate = '{OraText(fjR.orderDate)}' "
        q += $" AND deptcode = '{OraText(fjR.deptCode)}' "

        orDt = or_Select(orCon, q)
        If orDt.Rows.Count < 1 Then
            orDt = Nothing

            ibwonJcConv = False
        Else
            Loop1 = 0
            For Each dr As DataRow In orDt.Rows
                jcR.Initialize()

                jcR.jrAuto = jrR.Auto
                jcR.Saup = jrR.Saup
                jcR.Weibgu = jrR.Weibgu
                jcR.Chart = jrR.Chart
                jcR.Yuhyung = jrR.Yuhyung
                jcR.Jinchal = jrR.Jinchal

                jcR.Dd = Trim(jrR.Dd)
                jcR.Ymd = Trim(jrR.Ymd)

                jcR.Dup = Loop1
                Loop1 = Loop1 + 1

                jcR.chGubun = $"1"
                jcR.spGubun = $"1"
                jcR.spCode = $"MX999"
                jcR.ysCode = ""
                jcR.jyDup = 0
                jcR.Chamgo = GetStr(Trim(dr("remark") & ""), 0)

                jcR.Username = ""

                jcTableInsert(msR.jinryoDbName, msR.jcTable, jcR)
            Next dr
            orDt = Nothing


            ibwonJcConv = True
        End If
    End Function

    ''' <summary>
    ''' Inserts one js row per diagnosis group (disecode, diseseq) ordered in the same month as
    ''' fjR.orderDate. Dup numbers the rows from 1, unlike the jc rows, which start at 0.
    ''' </summary>
    Private Function ibwonJsConv(orCon As OracleConnection, msR As monthSelectRecord, fjR As friposJinryoRecord, jrR As jrRecord) As Boolean
        Dim orDt As DataTable
        Dim q As String
        Dim jsR As jsRecord
        Dim Loop1 As Integer

        jsR = New jsRecord

        Loop1 = 0
        q = " SELECT a.chartno, a.enterseq, a.deptcode, a.disecode, a.diseseq, b.enterdate, min(a.orderdate) as ymd  FROM  adm210t a, adm200t b "
        q += $" WHERE a.CHARTNO = b.CHARTNO  "
        q += $" AND a.ENTERSEQ = b.ENTERSEQ  "
        q += $" AND a.chartno = '{OraText(fjR.chartNo)}' "
        q += $" AND a.enterseq = '{OraText(fjR.enterSeq)}' "
        ' The LIKE on the first six characters of orderDate limits rows to that year-month.
        ' min(orderdate) then gives each diagnosis its first order date in the month.
        q += $" AND a.orderdate LIKE '{OraText(Microsoft.VisualBasic.Left(fjR.orderDate, 6))}%' "
        q += $" AND a.deptcode = '{OraText(fjR.deptCode)}' "
        q += $" AND b.delflag  IS NULL"
        q += $" GROUP BY a.chartno, a.enterseq, a.deptcode, a.disecode, a.diseseq, b.enterdate "


        orDt = or_Select(orCon, q)

        If orDt.Rows.Count < 1 Then
            orDt = Nothing

            ibwonJsConv = False
        Else
            For Each dr As DataRow In orDt.Rows
                Loop1 = Loop1 + 1

                jsR.Initialize()

                jsR.jrAuto = jrR.Auto
                jsR.Saup = Trim(jrR.Saup)
                jsR.Weibgu = Trim(jrR.Weibgu)
                jsR.Chart = Trim(jrR.Chart)
                jsR.Yuhyung = Trim(jrR.Yuhyung)
                jsR.Jinchal = Trim(jrR.Jinchal)

                ' If the first order falls in the admission month, the admission date is used. If
                ' it falls in a later month, the 1st of that month is used, e.g. prefix "YYYYMM"
                ' becomes "YYYYMM01". If it falls in an earlier month, neither branch runs and Ymd
                ' keeps the value set by Initialize.
                If Microsoft.VisualBasic.Left(dr.Item("ymd"), 6) = Microsoft.VisualBasic.Left(dr.Item("enterdate"), 6) Then
                    jsR.Ymd = dr.Item("enterdate")
                ElseIf Microsoft.VisualBasic.Left(dr.Item("ymd"), 6) > Microsoft.VisualBasic.Left(dr.Item("enterdate"), 6) Then
                    jsR.Ymd = Microsoft.VisualBasic.Left(dr.Item("ymd"), 6) & "01"

                End If


                jsR.Dd = Microsoft.VisualBasic.Right(jsR.Ymd, 2)

                jsR.Dup = Loop1

                ' Dots are stripped from the diagnosis code, so "A01.2" is stored as "A012".
                jsR.skCode = Replace(Trim(dr("disecode") & ""), ".", "")
                jsR.Symd = jsR.Ymd

                jsR.Kwamok = jrR.Kwamok

                jsR.Sanghae = ""
                jsR.SpecialCode = ""
                jsR.Result = "1"

                jsR.Username = ""

                jsR.Part = ""
                jsR.Js1 = ""
                jsR.Js2 = ""
                jsR.Js3 = ""

                ' Doctor kind and licence come from Etc10 and Etc11, which docMeonheoSeek filled
                ' in jrStructureSetting.
                jsR.docKind = jrR.Etc10
                jsR.docMeonheo = jrR.Etc11

                jsTableInsert(msR.jinryoDbName, msR.jsTable, jsR)
            Next dr

            orDt = Nothing

            ibwonJsConv = True
        End If

    End Function
#End Region

#End Region


End Class
