Imports System.Data.SqlClient
Imports pelnodexModCommon.modCommon
Imports pelnodexCalculateStructure.clsCalculateStructure
Partial Public Class frmOtherType4
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Appends one medication line, built from an order line, after the last used slot of jyR (slot
    ''' 0 stays unused). A code found in ys (hys for hanbang) is kept as it is, as the bundle
    ''' components from mce are; any other code is a brain item key and becomes the ys code that
    ''' yakSugaConv stored for it (brainYscodeSeek). A bundle main line (ysMyung set) keeps the
    ''' bundle code and name, and a Gubun "8" line is a note (code ".").
    ''' </summary>
    Private Sub jyRecordSetting(ByRef jyR() As jyRecord, ByVal ijR As ijamRecord, ByVal msR As monthSelectRecord, ByVal bjR As brainJinryoRecord,
                                ByVal jrR As jrRecord, ByVal clsCalculate As Object, Optional ByVal oHanbang As Boolean = False)
        Dim newjyR As New jyRecord
        Dim wysR As New wysRecord
        Dim nextSlot As Integer

        newjyR.Initialize()
        newjyR.Auto = 0
        newjyR.jrAuto = jrR.Auto
        newjyR.Saup = jrR.Saup
        newjyR.Weibgu = jrR.Weibgu
        newjyR.Chart = jrR.Chart
        newjyR.Yuhyung = jrR.Yuhyung
        newjyR.Jinchal = jrR.Jinchal
        newjyR.Dd = Trim(jrR.Dd)
        newjyR.Ymd = Trim(jrR.Ymd)

        newjyR.ysCode = Trim(ijR.Code)
        newjyR.yCode = Trim(ijR.Code)
        If Trim(ijR.Gubun) = "8" Then
            newjyR.ysCode = "."
            newjyR.Myung = ijR.Remark
        ElseIf Trim(ijR.ysMyung) <> "" Then
            newjyR.Myung = ijR.ysMyung
            newjyR.mcCode = newjyR.ysCode
        Else
            wysR = ysRead(clsCalculate, newjyR.ysCode, jrR, oHanbang)
            If Trim(wysR.hCode) = "" Then
                newjyR.ysCode = brainYscodeSeek(newjyR.ysCode)
                wysR = ysRead(clsCalculate, newjyR.ysCode, jrR, oHanbang)
            End If
            newjyR.Myung = wysR.korMyung
            newjyR.hCode = wysR.hCode
            newjyR.mCode = wysR.mCode
            newjyR.Sutakgu = wysR.Sutakgu
            newjyR.Yakgu = wysR.Yakgu
            newjyR.Wecode = wysR.Yewe
        End If
        ' A line without an exception code of its own: inpatient "*", outpatient "" (kbConv gives
        ' the outpatient drugs their prescription number).
        If Trim(newjyR.Wecode) = "" Or Trim(newjyR.Wecode) = "00" Then
            newjyR.Wecode = IIf(Trim(jrR.Weibgu) = "1", "*", "")
        End If
        newjyR.Gu = Trim(ijR.Bigub)

        ' Zero amounts are stored as 1, as the bundle conversions store them.
        newjyR.Ilto = IIf(ijR.Dosaage > 0, ijR.Dosaage, 1)
        newjyR.Haesu = IIf(ijR.Times > 0, ijR.Times, 1)
        newjyR.Chongto = IIf(ijR.Day > 0, ijR.Day, 1)
        newjyR.Htoyak = newjyR.Ilto / newjyR.Haesu
        newjyR.pIlto = ijR.lastIlto
        ' Usage codes were converted with the prefix "04" (inpatient) or "13" (outpatient).
        If Trim(ijR.Usag) <> "" Then newjyR.Yongbup = IIf(Trim(jrR.Weibgu) = "1", "04", "13") & Trim(ijR.Usag)
        newjyR.Chamgo = GetStr(ijR.Remark, 0)

        ' A commissioned test goes to its lab (dp "01") with the dose 1.1.
        If Trim(newjyR.hCode) = "09" And Trim(newjyR.Sutakgu) > "00" Then
            newjyR.dpGubun = "01"
            newjyR.dpCode = Format(Val(newjyR.Sutakgu), "00")
            newjyR.SutakKiho = dpYoyangkihoSeek(newjyR.dpGubun, newjyR.dpCode)
            newjyR.Gumsaymd = newjyR.Ymd
            newjyR.Ilto = 1.1
        End If

        newjyR.OrderDay = newjyR.Ymd
        newjyR.OrderChongto = newjyR.Chongto
        newjyR.TewonYak = "0"
        newjyR.Etc8 = newjyR.Jinchal
        newjyR.Etc9 = jrR.Etc10
        newjyR.Etc10 = jrR.Etc11

        nextSlot = UBound(jyR) + 1
        ReDim Preserve jyR(nextSlot)
        jyR(nextSlot) = newjyR
    End Sub

    ''' <summary>The ys (hanbang: hys) code with its price row in force on the visit day, through clsCalculate.</summary>
    Private Function ysRead(ByVal clsCalculate As Object, ByVal ysCode As String, ByVal jrR As jrRecord, ByVal oHanbang As Boolean) As wysRecord
        If oHanbang Then
            Return clsCalculate.ysReadFromCodeH(ysCode, jrR.Ymd, jrR.Yuhyung, "")
        End If
        Return clsCalculate.ysReadFromCode(ysCode, jrR.Ymd, jrR.Yuhyung, "")
    End Function

    ''' <summary>
    ''' Converts one inpatient day's order lines of widam (brwonmu) into jy. The day's lines are
    ''' removed first, so a rerun replaces them; a discharge dispensing fee comes first when the
    ''' stay has discharge days. Dup counts the stored lines and Maxil returns the longest days of
    ''' a drug line (hCode 03, 04), which kbConv stores; 0 when there is none.
    ''' </summary>
    Private Function ibwonJyConv(ByVal msCon As SqlConnection, ByVal msR As monthSelectRecord, ByVal bjR As brainJinryoRecord, ByVal jrR As jrRecord,
                                 ByRef Dup As Integer, ByRef Maxil As Integer, Optional ByVal oHanbang As Boolean = False) As Boolean
        Maxil = 0
        jyDateDelete(msR.jinryoDbName, msR.jyTable, jrR)
        If jrR.teChongto > 0 Then
            tewonTalmeroInsert(msR, jrR, Dup)
        End If
        Return damJyConv(msCon, msR, bjR, jrR, tblR.idamTbl, "idam", bjR.Ibymd, Dup, Maxil, oHanbang)
    End Function

    ''' <summary>
    ''' Converts one outpatient visit's order lines of wodam (brwonmu) into jy, replacing the
    ''' visit's earlier lines. Dup counts the stored lines and Maxil returns the longest days of a
    ''' drug line, as ibwonJyConv.
    ''' </summary>
    Private Function wereJyConv(ByVal msCon As SqlConnection, ByVal msR As monthSelectRecord, ByVal bjR As brainJinryoRecord, ByVal jrR As jrRecord,
                                ByRef Dup As Integer, ByRef Maxil As Integer, Optional ByVal oHanbang As Boolean = False) As Boolean
        Dup = 0
        Maxil = 0
        jyDateDelete(msR.jinryoDbName, msR.jyTable, jrR)
        Return damJyConv(msCon, msR, bjR, jrR, tblR.odamTbl, "odam", "", Dup, Maxil, oHanbang)
    End Function

    ''' <summary>
    ''' Reads the order lines of one visit (patient, admission date for inpatients, date, part,
    ''' doctor) from a brain order table laid out as screen 3's (columns prefix_cham, _in_date,
    ''' _date, _tprt, _dctr, _cnt, _gubun, _code, _dosage, _times, _day, _bigub, _usag, _remark),
    ''' sets them up through jyRecordSetting (bundles, Gubun 3-5, through their mce components) and
    ''' stores them numbered after Dup. Returns False when there are none.
    ''' </summary>
    Private Function damJyConv(ByVal msCon As SqlConnection, ByVal msR As monthSelectRecord, ByVal bjR As brainJinryoRecord, ByVal jrR As jrRecord,
                               ByVal damTbl As String, ByVal prefix As String, ByVal inDate As String,
                               ByRef Dup As Integer, ByRef Maxil As Integer, ByVal oHanbang As Boolean) As Boolean
        Dim dt As DataTable
        Dim sqlstr As String
        Dim jyR() As jyRecord = Nothing
        Dim ijR As New ijamRecord
        Dim clsCalculate As Object

        sqlstr = " SELECT * FROM " & damTbl & " "
        sqlstr += vbLf & " WHERE " & prefix & "_cham = @p0 "
        sqlstr += vbLf & " AND " & prefix & "_date = @p1 "
        sqlstr += vbLf & " AND " & prefix & "_dctr = @p2 "
        sqlstr += vbLf & " AND " & prefix & "_tprt = @p3 "
        If inDate <> "" Then sqlstr += vbLf & " AND " & prefix & "_in_date = @p4 "
        sqlstr += vbLf & " ORDER BY " & prefix & "_cnt ASC "
        dt = msSelect(msCon, sqlstr, bjR.Cham, bjR.Yymmdd, bjR.ID, bjR.Part, inDate)
        If dt.Rows.Count < 1 Then
            dt = Nothing
            Return False
        End If

        ReDim jyR(0)
        clsCalculate = DllReflection("pelnodexCalculate.dll", "clsCalculate")
        For Each dRow As DataRow In dt.Rows
            ijR.Initialize()
            ijR.Cham = bjR.Cham
            ijR.nDate = bjR.Yymmdd
            ijR.Dctr = bjR.ID
            ijR.Gubun = Trim(dRow.Item(prefix & "_gubun") & "")
            ijR.Code = Trim(dRow.Item(prefix & "_code") & "")
            ijR.Dosaage = Val(dRow.Item(prefix & "_dosage") & "")
            ijR.Times = Val(dRow.Item(prefix & "_times") & "")
            ijR.Day = Val(dRow.Item(prefix & "_day") & "")
            ' The pay class as the bundle conversions store it: bigub 1 => 2, 2 => 3.
            Select Case Trim(dRow.Item(prefix & "_bigub") & "")
                Case "1" : ijR.Bigub = "2"
                Case "2" : ijR.Bigub = "3"
            End Select
            ijR.Usag = Trim(dRow.Item(prefix & "_usag") & "")
            ijR.Remark = Trim(dRow.Item(prefix & "_remark") & "")
            Select Case ijR.Gubun
                Case "3", "4", "5"
                    jyRecordSettingFromMc(jyR, ijR, msR, bjR, jrR, clsCalculate, oHanbang)
                Case Else
                    jyRecordSetting(jyR, ijR, msR, bjR, jrR, clsCalculate, oHanbang)
            End Select
        Next
        dt = Nothing
        clsCalculate = Nothing

        For i As Integer = 1 To UBound(jyR)
            Dup = Dup + 1
            jyR(i).Dup = Dup
            jyR(i).mIlto = Dup
            If (Trim(jyR(i).hCode) = "03" Or Trim(jyR(i).hCode) = "04") And jyR(i).Chongto > Maxil Then Maxil = jyR(i).Chongto
            If Not oHanbang Then
                jyTableInsert(msR.jinryoDbName, msR.jyTable, jyR(i))
            Else
                hjyTableInsert(msR.jinryoDbName, msR.jyTable, jyR(i))
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Stores the patient's own medication (wself rows whose period covers the visit day) as note
    ''' lines of that day: no fee code, Gu "8", one day each, numbered after Dup and Seq; they
    ''' replace the day's earlier ones.
    ''' </summary>
    Private Function brainSelfTalmeroConv(ByVal msCon As SqlConnection, ByVal msR As monthSelectRecord, ByVal bjR As brainJinryoRecord, ByVal jrR As jrRecord,
                                          ByVal Dup As Integer, ByVal Seq As Integer) As Boolean
        Dim dt As DataTable
        Dim sqlstr As String
        Dim jyR As New jyRecord

        sqlstr = " SELECT * FROM wself "
        sqlstr += vbLf & " WHERE self_cham = @p0 "
        sqlstr += vbLf & " AND self_in_date = @p1 "
        sqlstr += vbLf & " AND self_s_date <= @p2 "
        sqlstr += vbLf & " AND self_e_date >= @p2 "
        sqlstr += vbLf & " ORDER BY self_cnt ASC "
        dt = msSelect(msCon, sqlstr, bjR.Cham, bjR.Ibymd, jrR.Ymd)
        If dt.Rows.Count < 1 Then
            dt = Nothing
            Return False
        End If

        ' The day's earlier own-medication lines are replaced.
        myExecute(" DELETE FROM " & msR.jyTable & " WHERE jy_jrauto = @p0 AND jy_gu = '8' AND jy_yscode = '' ", msR.jinryoDbName, jrR.Auto)

        For Each dRow As DataRow In dt.Rows
            jyR.Initialize()
            jyR.Auto = 0
            jyR.jrAuto = jrR.Auto
            jyR.Saup = jrR.Saup
            jyR.Weibgu = jrR.Weibgu
            jyR.Chart = jrR.Chart
            jyR.Yuhyung = jrR.Yuhyung
            jyR.Jinchal = jrR.Jinchal
            jyR.Dd = Trim(jrR.Dd)
            jyR.Ymd = Trim(jrR.Ymd)
            jyR.ysCode = ""
            jyR.Myung = Trim(dRow.Item("self_name") & "")
            jyR.Gu = "8"
            jyR.Wecode = "*"
            jyR.Ilto = Val(dRow.Item("self_dosage") & "")
            jyR.Haesu = Val(dRow.Item("self_times") & "")
            jyR.Chongto = 1
            If jyR.Haesu > 0 Then jyR.Htoyak = jyR.Ilto / jyR.Haesu
            jyR.Chamgo = GetStr(Trim(dRow.Item("self_usag") & ""), 0)
            jyR.OrderDay = jyR.Ymd
            jyR.OrderChongto = 1
            jyR.Etc8 = jrR.Jinchal
            jyR.Etc9 = jrR.Etc10
            jyR.Etc10 = jrR.Etc11

            Dup = Dup + 1
            Seq = Seq + 1
            jyR.Dup = Dup
            jyR.mIlto = Seq
            jyTableInsert(msR.jinryoDbName, msR.jyTable, jyR)
        Next
        dt = Nothing
        Return True
    End Function

    ''' <summary>A query on the source SQL Server with the values as parameters @p0, @p1, ...</summary>
    Private Function msSelect(ByVal msCon As SqlConnection, ByVal sqlstr As String, ByVal ParamArray values() As Object) As DataTable
        Dim dt As New DataTable
        Using cmd As New SqlCommand(sqlstr, msCon)
            For i As Integer = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, values(i) & "")
            Next
            Call New SqlDataAdapter(cmd).Fill(dt)
        End Using
        Return dt
    End Function

    ''' <summary>A statement on database dbName of the target with the values as parameters @p0, @p1, ...</summary>
    Private Sub myExecute(ByVal sqlstr As String, ByVal dbName As String, ByVal ParamArray values() As Object)
        If UCase(myCon.Database) <> UCase(dbName) Then myCon.ChangeDatabase(dbName)
        Using cmd As New MySql.Data.MySqlClient.MySqlCommand(sqlstr, myCon)
            For i As Integer = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, values(i))
            Next
            cmd.ExecuteNonQuery()
        End Using
    End Sub

End Class
