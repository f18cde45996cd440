' Reads the visit rows of one date range from the dbinfor..내원정보 table, either inpatient or
' outpatient, and hands each distinct registration-number-and-date pair to progConvOne while
' reporting progress on motherForm. For each row, progressConvStart fills an emrProJinryoRecord
' from the columns, adds chart and, for inpatients, admission lookups, and builds a jrRecord
' through jrStructureSetting before the conversion call. monthSelectRecord supplies the range and
' is passed on unchanged. emrProADRGRecord and ijamRecord are flat value records whose Initialize
' methods put every field back to a known empty state.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic
Imports VB = Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports MySql.Data.MySqlClient
Imports DevComponents.DotNetBar


Imports pelnodexModCommon.modCommon

Partial Public Class frmOtherType9
    Inherits DevComponents.DotNetBar.OfficeForm


    ''' <summary>
    ''' Returns False only when the query finds no rows, and True otherwise. A Weibgu of "1" selects
    ''' 'I' rows and runs the admission lookups, and any other value selects 'O' rows. oHanbang
    ''' changes the progress label and is passed through to jrStructureSetting and ichStartYmdSeek.
    ''' </summary>
    Private Function progressConvStart(ByVal msCon As SqlConnection, ByVal msR As monthSelectRecord, ByVal Weibgu As String, Optional ByVal oHanbang As Boolean = False) As Boolean
        Dim SQL As String
        Dim oDr As DataTable
        Dim emrR As New emrProJinryoRecord
        Dim jrStructR As New pelnodexCalculateStructure.clsCalculateStructure.jrRecord
        Dim idx As Integer
        Dim viewCnt As Integer

        Dim wrLine As String = ""

        Dim oldEnd As String = ""

        motherForm.barSub.Value = 0
        motherForm.lblInfoSub.Text = ""
        SQL = " SELECT * FROM dbinfor..내원정보 "
        ' Val strips the value to a number and the "0000-00-00" format inserts dashes, so
        ' "12345678" becomes "1234-56-78" to match how 내원일 is compared.
        SQL = SQL & vbLf & " WHERE 내원일 >= '" & VB.Format(Val(msR.Fymd), "0000-00-00") & "' "
        SQL = SQL & vbLf & " AND 내원일 <= '" & VB.Format(Val(msR.Lymd), "0000-00-00") & "' "
        If Trim(Weibgu) = "1" Then
            SQL = SQL & vbLf & " AND 외래입원 = 'I' "
        Else
            SQL = SQL & vbLf & " AND 외래입원 = 'O' "
        End If
        SQL = SQL & vbLf & " AND 삭제 = '' "
        ' Rows with the same 등록번호 and 내원일 must be adjacent, because the duplicate check in the
        ' loop only compares each row with the one before it.
        SQL = SQL & vbLf & " ORDER BY 등록번호 ASC, 내원일 ASC, 보험유형 ASC, 진료의 ASC "

        oDr = pelnodexModCommon.modCommon.MSSQL_SELECT(msCon, SQL, "")

        If oDr.Rows.Count < 1 Then
            oDr = Nothing
            Return False
        End If

        ' The result is set to True before the loop, and nothing in the loop changes it.
        progressConvStart = True

        viewCnt = oDr.Rows.Count
        idx = 0

        For Each d1 As DataRow In oDr.Rows
            ' Lets the form repaint the label and bar between rows during a long conversion.
            Application.DoEvents()

            idx = idx + 1

            ' emrR is reused for every row, so the reset stops values from the previous row
            ' carrying over. Outpatient rows never set Ibymd, Startymd or bsCode, so these stay
            ' empty for them.
            emrR.Initialize()
            ' These two Integer columns are assigned without the & "" guard used below, so a
            ' DBNull here fails the conversion instead of becoming zero.
            emrR.연번 = d1.Item("연번")
            emrR.입원연번 = d1.Item("입원연번")
            ' Appending "" turns a DBNull into an empty string before Trim, so null text columns
            ' become "".
            emrR.등록번호 = Trim(d1.Item("등록번호") & "")
            emrR.외래입원 = Trim(d1.Item("외래입원") & "")
            emrR.내원일 = Trim(d1.Item("내원일") & "")
            emrR.주야 = Trim(d1.Item("주야") & "")
            emrR.보험유형 = Trim(d1.Item("보험유형") & "")
            emrR.조합기호 = Trim(d1.Item("조합기호") & "")
            emrR.증번호 = Trim(d1.Item("증번호") & "")
            emrR.차상위구분 = Trim(d1.Item("차상위구분") & "")
            emrR.대상구분 = Trim(d1.Item("대상구분") & "")
            emrR.산정특례 = Trim(d1.Item("산정특례") & "")
            emrR.산정특례미적용 = Trim(d1.Item("산정특례미적용") & "")
            emrR.진료과 = Trim(d1.Item("진료과") & "")
            emrR.진료의 = Trim(d1.Item("진료의") & "")
            emrR.내원구분 = Trim(d1.Item("내원구분") & "")
            emrR.내원시각 = Trim(d1.Item("내원시각") & "")
            emrR.수납시각 = Trim(d1.Item("수납시각") & "")
            emrR.전달내용 = Trim(d1.Item("전달내용") & "")
            emrR.원무전달내용 = Trim(d1.Item("원무전달내용") & "")
            emrR.FU참고사항 = Trim(d1.Item("FU참고사항") & "")
            emrR.진행현황 = Trim(d1.Item("진행현황") & "")
            emrR.의약분업예외 = Trim(d1.Item("의약분업예외") & "")
            emrR.본인부담여부 = Trim(d1.Item("본인부담여부") & "")
            emrR.진료확인번호 = Trim(d1.Item("진료확인번호") & "")
            emrR.장기요양정액 = Trim(d1.Item("장기요양정액") & "")
            emrR.성명 = Trim(d1.Item("성명") & "")
            emrR.임부여부 = Trim(d1.Item("임부여부") & "")
            emrR.병실 = Trim(d1.Item("병실") & "")
            emrR.퇴원약조제일수 = d1.Item("퇴원약조제일수")

            ' Removes the dashes from 내원일, giving the eight-digit form that the lookup helpers and
            ' the duplicate key use.
            emrR.Ymd = Replace(emrR.내원일, "-", "")
            emrR.Chart = epChartSeek(emrR.등록번호)

            If Trim(Weibgu) = "1" Then
                ' The admission date is looked up from the chart and visit date. FIbymd and Teymd
                ' come straight from the reset record.
                emrR.Ibymd = ibymdSeekFromDate(emrR.Chart, emrR.Ymd, emrR.FIbymd, 0, emrR.Teymd)
            End If

            ' Must run before the next two lookups, which read Chart, Yuhyung and Ymd from
            ' jrStructR rather than from emrR.
            jrStructureSetting(jrStructR, msR, emrR, d1, Weibgu, oHanbang)
            If Trim(Weibgu) = "1" Then
                emrR.Startymd = ichStartYmdSeek(jrStructR.Chart, emrR.Ibymd, jrStructR.Yuhyung, jrStructR.Ymd, emrR.Endymd, emrR.Jabo, oHanbang)
                ' This lookup queries through myCon, not the msCon connection that the visit rows
                ' came from.
                emrR.bsCode = bsCodeSeek(myCon, jrStructR.Chart, emrR.Ibymd, jrStructR.Ymd, "")
            End If
            ' The key joins the registration number and the visit date, so "A1" with "12345678"
            ' gives "A112345678".
            wrLine = emrR.등록번호 & emrR.Ymd

            ' Only the first row of each key is converted. Later rows with the same key, which
            ' differ only in 보험유형 or 진료의 because of the sort, are skipped. A row whose key is
            ' empty matches the initial oldEnd and is skipped as well.
            If Trim(oldEnd) <> Trim(wrLine) Then
                progConvOne(msCon, emrR, jrStructR, True)
                oldEnd = Trim(wrLine)
            End If

            ' The label shows the 한방/양방 and 입원/외래 mode, the converted month, and the chart, name
            ' and date of the current row.
            motherForm.lblinfosub.Text = IIf(oHanbang = True, "한방 : ", "양방 : ") & IIf(Trim(jrStructR.Weibgu) = "1", "입원", "외래") & "경과기록변환 => " & " 변환년월 : " & VB.Format(Val(msR.Ym), "0000년 00월") & " 차트번호:" & jrStructR.Chart & " 수진자명:" & jrStructR.Suname & " 진료일자:" & VB.Format(Val(jrStructR.Ymd), "0000년 00월 00일") & " 자료 변환중..."
            With motherForm.barSub
                ' Floating-point division gives a share of the rows processed. With 3 rows, the
                ' first gives 33.33…, which CLng rounds to 33, and the last gives exactly 100.
                .Value = CLng((idx / viewCnt) * 100)
                .Text = .Value & " %"
            End With
        Next
        oDr = Nothing

    End Function

    ''' <summary>
    ''' Fymd and Lymd bound the visit query and Ym appears in the progress label. The whole record
    ''' is also handed to jrStructureSetting.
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
        Dim jsiTable As String
        Dim disiTable As String
        Dim triTable As String
        Dim jsoTable As String
        Dim disoTable As String
        Dim troTable As String
        ''' <summary>
        ''' String fields of a Structure start as Nothing. Initialize sets each one to "" so that
        ''' concatenation and comparison behave the same for every field.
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
            jsiTable = ""
            disiTable = ""
            triTable = ""
            jsoTable = ""
            disoTable = ""
            troTable = ""
        End Sub
    End Structure

    ''' <summary>
    ''' The first block mirrors the columns copied from each 내원정보 row. The block after 퇴원약조제일수 holds
    ''' values derived or looked up during the conversion loop.
    ''' </summary>
    Private Structure emrProJinryoRecord
        Dim 연번 As Integer
        Dim 입원연번 As Integer
        Dim 등록번호 As String
        Dim 외래입원 As String
        Dim 내원일 As String
        Dim 주야 As String
        Dim 보험유형 As String
        Dim 조합기호 As String
        Dim 증번호 As String
        Dim 차상위구분 As String
        Dim 대상구분 As String
        Dim 산정특례 As String
        Dim 산정특례미적용 As String
        Dim 진료과 As String
        Dim 진료의 As String
        Dim 내원구분 As String
        Dim 내원시각 As String
        Dim 수납시각 As String
        Dim 전달내용 As String
        Dim 원무전달내용 As String
        Dim FU참고사항 As String
        Dim 진행현황 As String
        Dim 의약분업예외 As String
        Dim 본인부담여부 As String
        Dim 진료확인번호 As String
        Dim 장기요양정액 As String
        Dim 성명 As String
        Dim 임부여부 As String
        Dim 병실 As String
        Dim 퇴원약조제일수 As Integer

        ''' <summary>
        ''' Ymd, Chart, Ibymd, Startymd and bsCode are filled in progressConvStart, and the other
        ''' derived fields keep their reset values there.
        ''' </summary>
        Dim Ymd As String
        Dim Chart As String
        Dim Yuhyung As String
        Dim Jinchal As String
        Dim Kwamok As String
        Dim Jongbl As String
        Dim FIbymd As String
        Dim Ibymd As String
        Dim Teymd As String
        Dim teChongto As Integer
        Dim Startymd As String
        Dim Endymd As String
        Dim bsCode As String
        Dim Jabo As String
        Dim kbChongto As Integer

        Public Sub Initialize()
            연번 = 0
            입원연번 = 0
            등록번호 = ""
            외래입원 = ""
            내원일 = ""
            주야 = ""
            보험유형 = ""
            조합기호 = ""
            증번호 = ""
            차상위구분 = ""
            대상구분 = ""
            산정특례 = ""
            산정특례미적용 = ""
            진료과 = ""
            진료의 = ""
            내원구분 = ""
            내원시각 = ""
            수납시각 = ""
            전달내용 = ""
            원무전달내용 = ""
            FU참고사항 = ""
            진행현황 = ""
            의약분업예외 = ""
            본인부담여부 = ""
            진료확인번호 = ""
            장기요양정액 = ""
            성명 = ""
            임부여부 = ""
            병실 = ""
            퇴원약조제일수 = 0

            Ymd = ""
            Chart = ""
            Yuhyung = ""
            Jinchal = ""
            Kwamok = ""
            Jongbl = ""
            FIbymd = ""
            Ibymd = ""
            Teymd = ""
            teChongto = 0
            Startymd = ""
            Endymd = ""
            bsCode = ""
            Jabo = ""
            kbChongto = 0
        End Sub
    End Structure

    ''' <summary>
    ''' Flat record with a string array for 평가표자료. Its Initialize keeps that array allocated rather
    ''' than leaving it Nothing.
    ''' </summary>
    Private Structure emrProADRGRecord
        Dim 순번 As Integer
        Dim 입원연번 As Integer
        Dim 등록번호 As String
        Dim 구분 As String
        Dim 개시일 As String
        Dim 종료일 As String
        Dim 작성자 As String
        Dim 산정코드 As String
        Dim 상태 As String
        Dim 단가 As Double
        Dim 버전 As String
        Dim 치매평가점수 As String
        Dim 심사완료 As String
        Dim 청구일련번호 As Integer
        Dim 등록 As String
        Dim 등록일시 As String
        Dim 수정 As String
        Dim 수정일시 As String
        Dim 삭제 As String
        Dim 삭제일시 As String
        Dim IP As String
        Dim 평가표자료() As String
        Dim 작성자이름 As String

        Public Sub Initialize()
            순번 = 0
            입원연번 = 0
            등록번호 = ""
            구분 = ""
            개시일 = ""
            종료일 = ""
            작성자 = ""
            산정코드 = ""
            상태 = ""
            단가 = 0
            버전 = ""
            치매평가점수 = ""
            심사완료 = ""
            청구일련번호 = 0
            등록 = ""
            등록일시 = ""
            수정 = ""
            수정일시 = ""
            삭제 = ""
            삭제일시 = ""
            IP = ""
            ' Erase drops the old array, and ReDim Preserve on Nothing then creates a one-element
            ' array. This leaves 평가표자료(0) indexable with UBound 0, with that element still
            ' Nothing.
            Erase 평가표자료
            ReDim Preserve 평가표자료(0)
            작성자이름 = ""
        End Sub
    End Structure

    ''' <summary>
    ''' Flat value record of text, Integer and Double fields. Initialize clears every field to "" or
    ''' 0.
    ''' </summary>
    Private Structure ijamRecord
        Dim Cham As String
        Dim in_Date As String
        Dim nDate As String
        Dim tPrt As String
        Dim Dctr As String
        Dim Cnt As Integer
        Dim Dept As String
        Dim Gubun As String
        Dim Code As String
        Dim Dosaage As Double
        Dim Times As Integer
        Dim Day As Integer
        Dim Bigub As String
        Dim Usag As String
        Dim Remark As String
        Dim Act As String
        Dim actDosage As Double
        Dim actUser As String
        Dim orderDate As String
        Dim dctrDay As Integer
        Dim leftDay As Integer
        Dim Sign As String
        Dim Time As String
        Dim User As String
        Dim yakJusa As String
        Dim actTime As String
        Dim addDept As String
        Dim dcDosage As Double
        Dim inOut As String
        Dim dcRemark As String
        Dim dept_cDateTime As String
        Dim orderCnt As Integer
        Dim eatBigubCode As String
        Dim ysMyung As String
        Dim lastIlto As Double

        Public Sub Initialize()
            Cham = ""
            in_Date = ""
            nDate = ""
            tPrt = ""
            Dctr = ""
            Cnt = 0
            Dept = ""
            Gubun = ""
            Code = ""
            Dosaage = 0
            Times = 0
            Day = 0
            Bigub = ""
            Usag = ""
            Remark = ""
            Act = ""
            actDosage = 0
            actUser = ""
            orderDate = ""
            dctrDay = 0
            leftDay = 0
            Sign = ""
            Time = ""
            User = ""
            yakJusa = ""
            actTime = ""
            addDept = ""
            dcDosage = 0
            inOut = ""
            dcRemark = ""
            dept_cDateTime = ""
            orderCnt = 0
            eatBigubCode = ""
            ysMyung = ""
            lastIlto = 0
        End Sub
    End Structure

End Class
