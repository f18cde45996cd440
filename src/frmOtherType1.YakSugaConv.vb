' Converts rows of the sugacode table into drug records in the ys table, dated price records in
' the jk table and, for the first dated price of each drug, a record in the yj table, while
' showing progress on the parent form. yakSugaConv reads the qualifying sugacode rows in 필드2 order
' and builds one YsRecord per row. It then writes up to three JkRecords, one for each date and
' price column group. Rows whose item already has a matching jk entry are passed to sugaAdd and
' get no new ys, jk or yj records. sugaConv runs once after the loop, and dpAdd inserts a dp row
' only when dpExist finds no row with the same gubun and code.
Option Strict Off
Option Explicit On
Imports MySql.Data.MySqlClient
Imports pelnodexModComRecord.modComRecord
Imports pelnodexModCommon.modCommon
Imports pelnodexCalculateStructure
Imports milaVia.modOtherStructure
Imports milaVia.modOtherConversion

Partial Public Class frmOtherType1
    Inherits DevComponents.DotNetBar.OfficeForm
    Private Sub yakSugaConv()
        Dim mySql As String
        Dim myDataTable As DataTable
        Dim myRow As DataRow

        ' rowSeq counts rows visited and pctRow holds the total, and together they drive the
        ' progress bar.
        Dim rowSeq As Int64
        Dim pctRow As Int64

        Dim yakRec As YsRecord
        yakRec = New YsRecord()
        Dim jkRec As JkRecord
        jkRec = New JkRecord()

        ' Slots 1 to 3 hold the three dated price sets read from each row, and only those indices
        ' are used below.
        Dim saveDangaData(3) As usrDangaRecord

        Dim newCode, oldCode As String
        newCode = "" : oldCode = ""

        Dim newName, junOldName As String
        newName = "" : junOldName = ""

        Dim item, hmCodeFirst2, hmCodeLast2, basicGubun, jb, kor, naeBogamYn, xray As String

        Call ysAlter()

        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""


        ' TableExist is called for all four tables that this conversion or dpAdd writes to, before
        ' any source row is read.
        Call TableExist(pelnodexModCommon.modCommon.myCon, "", pelnodexModCommon.modCommon.WSREC.DBDir, "ys", True)
        Call TableExist(pelnodexModCommon.modCommon.myCon, "", pelnodexModCommon.modCommon.WSREC.DBDir, "jk", True)
        Call TableExist(pelnodexModCommon.modCommon.myCon, "", pelnodexModCommon.modCommon.WSREC.DBDir, "yj", True)
        Call TableExist(pelnodexModCommon.modCommon.myCon, "", pelnodexModCommon.modCommon.WSREC.DBDir, "dp", True)

        ' The filter drops rows whose 필드61 starts with #, $, @, ~ or *, so every row in the loop
        ' has a 필드61 outside those markers.
        mySql = " SELECT * FROM sugacode "
        mySql = mySql & " WHERE LEFT(필드61, 1) <> '#' "
        mySql = mySql & " AND LEFT(필드61, 1) <> '$' "
        mySql = mySql & " AND LEFT(필드61, 1) <> '@' "
        mySql = mySql & " AND LEFT(필드61, 1) <> '~' "
        mySql = mySql & " AND LEFT(필드61, 1) <> '*' "
        mySql = mySql & " ORDER BY 필드2 ASC "
        myDataTable = My_SELECT(pelnodexModCommon.modCommon.myCon, mySql, "test")
        ' With no qualifying rows the user is told to run the base data copy first, and the method
        ' returns without calling sugaConv.
        If myDataTable.Rows.Count < 1 Then
            MsgBox("변환할 약수가가 없습니다.!!" & vbCrLf & "기초자료 복사작업을 수행하세요.!!", MsgBoxStyle.Information, "샘 플 시 스 템 (주)")
            myDataTable = Nothing
            Exit Sub
        End If
        pctRow = myDataTable.Rows.Count : rowSeq = 0

        For Each myRow In myDataTable.Rows
            ' DoEvents lets the form repaint the labels and the bar during the long loop.
            System.Windows.Forms.Application.DoEvents()
            rowSeq = rowSeq + 1

            ' A 필드2 starting with "?" is skipped unless it starts with "?AS", so "?AS01" is
            ' converted and "?B12" is not. A skipped row still advances the progress bar because
            ' nextLine sits outside this If.
            If Microsoft.VisualBasic.Left(Trim(myRow("필드2") & ""), 1) <> "?" OrElse Microsoft.VisualBasic.Left(Trim(myRow("필드2") & ""), 3) = "?AS" Then

                ' The slots are reset for each row so dates or prices from the previous row never
                ' carry over.
                For i As Integer = 1 To 3
                    Call saveDangaData(i).Initialize()
                Next

                ' Slot 1 takes its date from 필드7 with hyphens removed and its three prices from
                ' 필드10, 13 and 16, so "2020-01-01" becomes "20200101". A non-numeric price stays
                ' 0, and slots 2 and 3 follow the same pattern with the next columns.
                With saveDangaData(1)
                    .Ymd = Replace(Trim(myRow("필드7") & ""), "-", "")
                    .boDanga = 0
                    If IsNumeric(Trim(myRow("필드10") & "")) Then .boDanga = Trim(myRow("필드10") & "")
                    .jbDanga = 0
                    If IsNumeric(Trim(myRow("필드13") & "")) Then .jbDanga = Trim(myRow("필드13") & "")
                    .ilDanga = 0
                    If IsNumeric(Trim(myRow("필드16") & "")) Then .ilDanga = Trim(myRow("필드16") & "")
                End With

                With saveDangaData(2)
                    .Ymd = Replace(Trim(myRow("필드8") & ""), "-", "")
                    .boDanga = 0
                    If IsNumeric(Trim(myRow("필드11") & "")) Then .boDanga = Trim(myRow("필드11") & "")
                    .jbDanga = 0
                    If IsNumeric(Trim(myRow("필드14") & "")) Then .jbDanga = Trim(myRow("필드14") & "")
                    .ilDanga = 0
                    If IsNumeric(Trim(myRow("필드17") & "")) Then .ilDanga = Trim(myRow("필드17") & "")
                End With

                With saveDangaData(3)
                    .Ymd = Replace(Trim(myRow("필드9") & ""), "-", "")
                    .boDanga = 0
                    If IsNumeric(Trim(myRow("필드12") & "")) Then .boDanga = Trim(myRow("필드12") & "")
                    .jbDanga = 0
                    If IsNumeric(Trim(myRow("필드15") & "")) Then .jbDanga = Trim(myRow("필드15") & "")
                    .ilDanga = 0
                    If IsNumeric(Trim(myRow("필드18") & "")) Then .ilDanga = Trim(myRow("필드18") & "")
                End With

                newCode = Trim(myRow("필드61") & "")
                item = Trim(myRow("필드3") & "")
                basicGubun = Trim(myRow("필드22") & "")
                Dim yangang As String = Trim(myRow("필드24") & "")

                oldCode = Microsoft.VisualBasic.Left(Trim(myRow("필드28") & ""), 5)
                kor = GetStr(Trim(myRow("필드5") & ""), 0)
                jb = "0"
                ' jb is "0" only when 필드22 is "1" or "3" and "3" otherwise, and it fills all three
                ' gubun fields of each jk record and is also passed to sugaAdd.
                If Trim(basicGubun) <> "1" And Trim(basicGubun) <> "3" Then jb = "3"

                junOldName = yangang

                Call yakRec.Initialize()

                ' The stored code comes from usrCodeSeek, while the raw 필드61 value is kept in
                ' Etc15.
                yakRec.Code = usrCodeSeek(newCode)
                yakRec.hmCode = Trim(myRow("필드25") & "")

                ' The two halves of hmCode are passed to hmCodeSeek together with the name and old
                ' code, and are joined again afterwards.
                hmCodeFirst2 = Microsoft.VisualBasic.Left(yakRec.hmCode, 2)
                hmCodeLast2 = Mid(yakRec.hmCode, 3, 2)

                yakRec.Yakgu = Trim(myRow("필드23") & "")
                ' A Yakgu of "7" is stored as "8".
                If Trim(yakRec.Yakgu) = "7" Then yakRec.Yakgu = "8"

                yakRec.Sutakgu = ""
                yakRec.Yoyangno = ""
                yakRec.Bunryu = modCommon.GetStr(Trim(myRow("필드32") & ""), 0)
                yakRec.Danwi = Trim(myRow("필드4") & "")
                yakRec.DCode = ""
                yakRec.Haesu = 1
                yakRec.Ilto = Trim(myRow("필드26") & "")
                ' Val gives 0 for an empty or non-numeric 필드26, so such rows get an Ilto of 1.
                If Val(yakRec.Ilto) = 0 Then yakRec.Ilto = 1
                yakRec.Chongto = 1
                yakRec.buCode = ""
                yakRec.skCode = Trim(myRow("필드44") & "")
                yakRec.Jungji = ""
                yakRec.Yewe = Trim(myRow("필드50") & "")
                ' Yewe is cleared when NumericString rejects it or when it equals "99".
                If Not NumericString(yakRec.Yewe) Or Trim(yakRec.Yewe) = "99" Then yakRec.Yewe = ""
                yakRec.gmCode = ""
                yakRec.Amp = ""
                yakRec.DayCheck = ""
                yakRec.HaesuCheck = ""
                yakRec.Yongbup = ""
                yakRec.Jobang = ""
                yakRec.Chamgo = ""
                yakRec.Sungbun = ""
                yakRec.Minwg = ""
                yakRec.Maxwg = ""
                yakRec.Addwg = ""
                yakRec.MinIlto = ""
                yakRec.AddIlto = ""
                yakRec.WeChk = ""
                yakRec.Jinchal = ""
                yakRec.MaxIlto = ""

                yakRec.Etc1 = ""  ' 향약코드
                yakRec.Etc2 = ""  ' 표준코드
                yakRec.Etc3 = ""  ' 보험항 - 복지부 고시코드
                yakRec.Etc4 = ""  ' 홀수 월 사용유무
                yakRec.Etc5 = ""  ' 식약처 변경코드
                yakRec.Etc6 = ""  ' 변경일자
                yakRec.Etc7 = ""
                yakRec.Etc8 = ""
                yakRec.Etc9 = ""
                yakRec.Etc10 = ""
                yakRec.Etc11 = ""
                yakRec.Etc12 = ""
                yakRec.Etc13 = ""
                yakRec.Etc14 = ""
                yakRec.Etc15 = newCode

                yakRec.AcctDept = ""  ' 회계부서
                yakRec.AcctMyung = ""  ' 계정과목
                yakRec.ProductCode = ""  ' 제품코드
                yakRec.Special = ""  ' 특수코드
                yakRec.Day = ""  ' 입력일자
                yakRec.UserName = ""  ' 입력사용자
                xray = ""
                naeBogamYn = ""
                ' For a Yakgu "1" item of eight characters, the suffix "000" cuts it to five
                ' characters, and so does "006", which also sets the X-ray flag, so "12345006"
                ' becomes "12345". A sixth character of "3" sets the naeBogamYn flag and keeps all
                ' eight characters.
                If Trim(yakRec.Yakgu) = "1" And Len(item) = 8 Then
                    If Mid(item, 6, 3) = "000" Then
                        item = Microsoft.VisualBasic.Left(item, 5)
                    ElseIf Mid(item, 6, 3) = "006" Then
                        item = Microsoft.VisualBasic.Left(item, 5)
                        xray = "Y"
                    ElseIf Mid(item, 6, 1) = "3" Then
                        naeBogamYn = "Y"
                    End If
                End If
                Call hmCodeSeek(hmCodeFirst2, hmCodeLast2, junOldName, oldCode, yakRec.buCode)
                yakRec.hmCode = hmCodeFirst2 & hmCodeLast2

                ' This is a string comparison, so "3" and "8" qualify but "10" does not.
                If Trim(yakRec.Yakgu) >= "3" Then Call yakgaSeekFromYs(item, yakRec.Bunryu, yakRec.Sungbun, yakRec.gmCode)

                yakRec.Etc4 = "0"
                ' When jk already holds a row whose code equals its ycode and that ycode equals
                ' the item, the row goes to sugaAdd and jumps to nextLine, so no ys, jk or yj
                ' record is written for it.
                If Trim(yakRec.Yakgu) = "1" And Trim(basicGubun) <> "0" Then
                    mySql = " SELECT jk_code FROM jk "
                    mySql = mySql & " WHERE jk_code = jk_ycode "
                    mySql = mySql & " AND jk_ycode = '" & MySqlHelper.EscapeString(item) & "'"
                    If My_SELECT(myCon, mySql, WSREC.DBDir).Rows.Count > 0 Then
                        Call sugaAdd(yakRec.Code, item, "", "", jb, junOldName, yakRec.Ilto, yakRec.Haesu, yakRec.Chongto)
                        GoTo nextLine
                    End If
                End If

                ' Etc4 stays "0" except for Yakgu "1" rows that reach the insert.
                If Trim(yakRec.Yakgu) = "1" Then yakRec.Etc4 = "1"
                Call ysTableInsert(yakRec)

                motherForm.lblInfoSub.Text = "약수가변환 => 코드:" & yakRec.Code & " 명칭:" & kor

                For i As Integer = 1 To 3
                    ' A blank first date is replaced with "20000101", so every inserted ys row
                    ' gets at least one jk row. Slots 2 and 3 are written only when they carry a
                    ' date.
                    If i = 1 And saveDangaData(i).Ymd = "" Then saveDangaData(i).Ymd = "20000101"

                    If Trim(saveDangaData(i).Ymd) <> "" Then
                        Call jkRec.Initialize()
                        jkRec.Code = yakRec.Code
                        jkRec.Ymd = saveDangaData(i).Ymd
                        jkRec.yCode = item
                        jkRec.KorMyung = kor
                        jkRec.EngMyung = jkRec.EngMyung
                        jkRec.boGu = jb
                        jkRec.BoGasan = junOldName
                        jkRec.jbGu = jb
                        jkRec.JbGasan = junOldName
                        jkRec.sjGu = jb
                        jkRec.SjGasan = junOldName
                        jkRec.BoDanga = saveDangaData(i).boDanga
                        jkRec.jbDanga = saveDangaData(i).jbDanga
                        ' A positive insurance price fills a zero price here and on the next such
                        ' check, so boDanga 1500 with jbDanga 0 stores 1500 for both.
                        If saveDangaData(i).boDanga > 0 And saveDangaData(i).jbDanga = 0 Then jkRec.jbDanga = jkRec.BoDanga
                        jkRec.ilDanga = saveDangaData(i).ilDanga
                        If saveDangaData(i).boDanga > 0 And saveDangaData(i).ilDanga = 0 Then jkRec.ilDanga = jkRec.BoDanga
                        jkRec.Tejang = "0"
                        jkRec.Dur = ""
                        jkRec.Nai = ""
                        jkRec.NaiGu = ""
                        jkRec.Daeche = ""
                        jkRec.Wonrow = 0
                        jkRec.BoKDanga = ""
                        jkRec.Gasan = ""
                        jkRec.Gamsan = ""
                        jkRec.GhCheck = ""
                        jkRec.Smcheck = ""
                        jkRec.NaiCheck = naeBogamYn
                        jkRec.NoinCheck = ""
                        jkRec.Xraycheck = xray
                        jkRec.MaCheck = ""
                        jkRec.yCodeCheck = ""
                        jkRec.Extend = ""
                        jkRec.Sung = ""
                        jkRec.Emer = ""
                        jkRec.Age = ""
                        jkRec.AgeDanwi = ""
                        jkRec.AddPct = ""
                        jkRec.MinusPct = ""
                        jkRec.Etc1 = "" : jkRec.Etc2 = "" : jkRec.Etc3 = "" : jkRec.Etc4 = ""
                        jkRec.Etc5 = "" : jkRec.Etc6 = ""
                        jkRec.UserName = ""
                        jkRec.Multiple = ""
                        jkRec.Bosdanga = ""
                        jkRec.Jbkdanga = ""
                        jkRec.Jbsdanga = ""
                        jkRec.Etc7 = "" : jkRec.Etc8 = "" : jkRec.Etc9 = "" : jkRec.Etc10 = ""
                        ' This string test lets Yakgu values above "2" with a non-empty yCode pass
                        ' their jk fields to yakgaSeekFromJk before the insert, so any values it
                        ' sets are the ones stored.
                        If Trim(yakRec.Yakgu) > "2" And Trim(jkRec.yCode) <> "" Then
                            Call yakgaSeekFromJk(jkRec.yCode, jkRec.Ymd, jkRec.Tejang, jkRec.Dur, jkRec.Age, jkRec.AgeDanwi, jkRec.BoKDanga)
                        End If
                        Call jkTableInsert(jkRec)
                        ' Only the first dated price set is linked into yj.
                        If i = 1 Then Call yjTableInsert(yakRec, jkRec)
                    End If
                Next

            End If
nextLine:
            With motherForm.barSub
                ' The percentage is rounded by CLng, so row 37 of 200 gives 18.5, which shows as
                ' 18 because CLng rounds halves to the even number.
                .Value = CLng(rowSeq / pctRow * 100)
                .Text = .Value & " %"
            End With
        Next
        myDataTable = Nothing

        ' sugaConv runs only after every row has been handled, and the completion message follows
        ' it.
        Call sugaConv()
        MsgBox("약수가코드변환이 완료되었습니다.!!!", MsgBoxStyle.Information, "샘 플 시 스 템 (주)")

    End Sub

    '주사코드 체크
    Private Sub dpAdd(dpGubun As String, dpCode As String, Yoyangkiho As String, Optional dpMyung As String = "")
        ' Chamgo is always "00" and Myung defaults to an empty string. The insert is skipped when
        ' dpExist already finds the same Gubun and Code, so repeated calls with one pair add at
        ' most one row.
        Dim dpRec As New dpRecord
        Call dpRec.Initialize()
        dpRec.Gubun = dpGubun
        dpRec.Code = dpCode
        dpRec.Yoyangkiho = Yoyangkiho
        dpRec.Myung = dpMyung
        dpRec.Chamgo = "00"
        If Not dpExist(dpRec.Gubun, dpRec.Code) Then Call dpTableInsert(dpRec)
    End Sub
End Class
