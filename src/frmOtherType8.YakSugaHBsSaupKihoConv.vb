' Copies three kinds of reference data from a SQL Server source connection into the tables reached
' through myCon: herbal prescription codes with their dated prices, wards and rooms, and workplace
' codes. Each routine clears the progress bar and labels on motherForm, calls TableExist on its
' target tables and reads the whole source table with MSSQL_SELECT. It then walks the rows,
' filling one reused record per row and handing it to a table-insert helper. Application.DoEvents
' runs on every row so the form stays responsive while the bar shows the share of rows handled.
Imports pelnodexModCommon

Partial Public Class frmOtherType8
    Inherits DevComponents.DotNetBar.OfficeForm

#Region "한방약수가 변환"

    ''' <summary>
    ''' Builds one hys record per row of tb_h_처방코드 and, unless the row is routed to sugaAddH, one
    ''' hjk record per dated price row, followed by an hyj entry.
    ''' </summary>
    Private Sub yakSugaConvH(ByVal msCon As SqlClient.SqlConnection)
        Dim sql As String
        Dim msDt As DataTable
        Dim yDt As DataTable
        Dim msRow As DataRow
        Dim yRow As DataRow
        ' Both records are created once and reused; Initialize at the top of each pass clears what
        ' the previous row left behind.
        Dim yhysRecord As New pelnodexModComRecord.modComRecord.hysRecord
        Dim yhjkRecord As New pelnodexModComRecord.modComRecord.hjkRecord
        Dim Code As String
        Dim yGasan As String = ""
        Dim wsEymd As String
        Dim wsSymd As String

        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        Call TableExist(myCon, "", WSREC.DBDir, "hys", True)
        Call TableExist(myCon, "", WSREC.DBDir, "hjk", True)
        Call TableExist(myCon, "", WSREC.DBDir, "hyj", True)

        sql = " SELECT * From tb_h_처방코드 "
        msDt = MSSQL_SELECT(msCon, sql, "")
        ' An empty source table ends the routine with no message box, unlike the other two
        ' conversions.
        If msDt.Rows.Count < 1 Then
            msDt = Nothing
            Exit Sub
        End If
        Dim ac As Integer = msDt.Rows.Count
        Dim acRecord As Integer = 0
        For Each msRow In msDt.Rows
            Application.DoEvents()
            acRecord += 1
            Code = Trim(msRow.Item("처방코드") & "")
            wsSymd = Trim(msRow.Item("청구코드") & "")
            yGasan = Trim(msRow.Item("행위구분") & "")
            With yhysRecord
                .Initialize()
                .Code = neoYscodeSeek(Code) ' pkey
                .Yakgu = Trim(msRow.Item("코드구분") & "")

                .hmCode = neoHmcodeSeekH(Trim(msRow.Item("항목구분") & ""), .Yakgu)
                ' A blank mapped item code skips the row entirely, so nothing is inserted and the
                ' progress bar is not advanced for it.
                If Trim(.hmCode) = "" Then GoTo hysConvert_Next
                .sutakGu = ""
                .Yoyangno = "" ' 요양번호는 건별로 등록
                .Bunryu = Trim(msRow.Item("약품분류") & "")
                .Danwi = ""
                .DCode = ""
                ' Only item code "0310" gets 3 for Ilto and Haesu; every other code gets 1, and
                ' Day is always 1.
                If Trim(.hmCode) = "0310" Then
                    .Ilto = 3
                    .Haesu = 3
                    .Day = 1
                Else
                    .Ilto = 1
                    .Haesu = 1
                    .Day = 1
                End If
                ' The first two characters of hmCode choose buCode: "03" gives "01", "05" gives
                ' "02" and "06" gives "03". Any other prefix leaves buCode as Initialize set it.
                Select Case Microsoft.VisualBasic.Left(.hmCode, 2)
                    Case "03" : .buCode = "01"
                    Case "05" : .buCode = "02"
                    Case "06" : .buCode = "03"
                End Select
                .skCode = Trim(msRow.Item("상병코드") & "")
                .Yewe = "*"
                .gmCode = ""
                .Amp = ""
                .DayCheck = 0
                .HaesuCheck = 0
                .Yongbup = Trim(msRow.Item("복약법") & "")
                .Jobang = ""
                .Chamgo = ""
                .Sungbun = ""
                .Username = ""
                .Minwg = 0
                .Maxwg = 0
                .Addwg = 0
                .MinIlto = 0
                .AddIlto = 0
                .WeChk = ""
                .Etc1 = ""
                .Etc2 = ""
                .Etc3 = "000"
                .Jinchal = ""
                .MaxIlto = 0
                .Etc4 = ""
                .Etc5 = ""
                .Jungji = Trim(msRow.Item("처방금지일자") & "")

                .notJumsu = "0"
                If Trim(.Yakgu) = "1" Then
                    sql = " SELECT jk_code FROM hjk "
                    ' For a numeric claim code the match also requires jk_code to be that value
                    ' padded to eight digits, so "123" looks for "00000123"; otherwise jk_code
                    ' must equal jk_ycode.
                    If IsNumeric(wsSymd) Then
                        sql = sql & " WHERE jk_code = '" & Format(Val(wsSymd), "00000000") & "' "
                    Else
                        sql = sql & " WHERE jk_code = jk_ycode "
                    End If
                    sql = sql & " AND jk_ycode = '" & Replace(Replace(wsSymd, "\", "\\"), "'", "''") & "'"
                    yDt = My_SELECT(myCon, sql, WSREC.DBDir)
                    If yDt.Rows.Count > 0 Then
                        yDt = Nothing
                        ' When a matching hjk row already exists, sugaAddH receives the code and
                        ' the hys record is not inserted. No prices are read for this row and the
                        ' progress bar is not advanced.
                        Call sugaAddH(.Code, wsSymd, .sutakGu, .Yoyangno, "", yGasan, .Ilto, .Haesu, .Day)
                        GoTo hysConvert_Next
                    Else
                        yDt = Nothing
                        ' Marks the record so the price loop below reads the 단가 columns instead of
                        ' the 점수 columns.
                        .notJumsu = "1"
                    End If
                End If
                Call hysTableInsert(yhysRecord)

                motherForm.lblInfoSub.Text = "한방약수가 변환 => 약수가코드:" & .Code & " 약수가명칭:" & Trim(msRow.Item("한글명칭") & "")

                '금액
                sql = " SELECT * FROM tb_h_처방코드_단가 "
                sql = sql & " WHERE 처방코드  = '" & Replace(Code, "'", "''") & "' "
                ' Ascending order by 적용일자 makes the last row read the latest one, which matters
                ' for the hyj insert after the loop.
                sql = sql & " ORDER BY 적용일자  ASC"

                yDt = MSSQL_SELECT(msCon, sql, "")
                If yDt.Rows.Count > 0 Then
                    For Each yRow In yDt.Rows
                        ' Dashes are stripped, so a value shaped like YYYY-MM-DD is stored as
                        ' YYYYMMDD.
                        wsEymd = Replace(Trim(yRow.Item("적용일자") & ""), "-", "")
                        Dim Bodanga As Double
                        Dim Jbdanga As Double
                        Dim Ildanga As Double
                        ' This is a string comparison, so it follows character order rather than
                        ' numeric value. Codes below "3" without the notJumsu flag take the 점수
                        ' columns, and the general price then also comes from 보험점수.
                        If Trim(.Yakgu) < "3" Then
                            If Trim(.notJumsu) = "1" Then
                                Bodanga = yRow.Item("보험단가")
                                Jbdanga = yRow.Item("자보단가")
                                Ildanga = yRow.Item("일반단가")
                            Else
                                Bodanga = yRow.Item("보험점수")
                                Jbdanga = yRow.Item("자보점수")
                                Ildanga = yRow.Item("보험점수")
                            End If
                        Else
                            Bodanga = yRow.Item("보험단가")
                            Jbdanga = yRow.Item("자보단가")
                            Ildanga = yRow.Item("일반단가")
                        End If

                        With yhjkRecord
                            .Initialize()
                            .Code = Trim(yhysRecord.Code)
                            .Ymd = wsEymd
                            .yCode = wsSymd
                            .korMyung = GetStr(Trim(msRow.Item("한글명칭") & ""), 0)
                            ' The English name is simply a copy of the Korean name.
                            .engMyung = Trim(.korMyung)
                            .boGu = neoGuSeek(Trim(yRow.Item("급여구분") & ""))
                            .jbGu = neoGuSeek(Trim(yRow.Item("자보급여") & ""))
                            .sjGu = neoGuSeek(Trim(yRow.Item("산재급여") & ""))
                            ' The single 행위구분 value from the prescription row is used for all
                            ' three insurance types.
                            .boGasan = yGasan
                            .jbGasan = yGasan
                            .sjGasan = yGasan
                            .GhCheck = ""
                            .SmCheck = ""
                            .NaiCheck = ""
                            .XrayCheck = ""
                            .MaCheck = ""
                            .yCodeCheck = ""
                            .BoDanga = Bodanga
                            .BoKDanga = 0
                            .BoSDanga = 0
                            .jbDanga = Jbdanga
                            .JbKDanga = 0
                            .JbSDanga = 0
                            .IlDanga = Ildanga
                            .NoinCheck = ""
                            .Extend = ""
                            .Daeche = ""
                            .Username = ""
                            .AddPct = "0"
                            .MinusPct = "0"
                            .Etc1 = ""
                            .Etc2 = ""
                            .Etc3 = ""
                            .Dur = ""
                            .Age = ""
                            .ageDanwi = ""
                            .Tejang = 0
                        End With

                        ' One hjk row is written per price row, each keyed by the same code and
                        ' its own date.
                        Call hjkTableInsert(yhjkRecord)

                    Next
                    ' The hyj insert runs once, with the hjk record still holding the values of
                    ' the last, latest-dated price row.
                    Call hyjTableInsert(yhysRecord, yhjkRecord)
                End If
                yDt = Nothing
            End With
            With motherForm.barSub
                ' The ratio is rounded by CLng, so 3 of 8 rows gives 37.5, which shows as 38.
                .Value = CLng(acRecord / ac * 100)
                .Text = .Value & " %"
            End With
hysConvert_Next:
        Next

        msDt = Nothing

        MsgBox("한방약수가코드 변환이 완료되었습니다.!!!", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "가 람 시 스 템 (주)")

    End Sub
#End Region

#Region "병동,병실 변환"
    ''' <summary>
    ''' Writes a station-level bsbase row with an empty ward. The default name is the first
    ''' character of Dong followed by "병동", replaced by dongName when that is not blank.
    ''' </summary>
    Private Sub bsBaseAdd(ByVal Dong As String, Optional dongName As String = "")
        Dim yRec As New modOtherStructure.bsBaseRecord

        yRec.Index = "0"
        yRec.Station = Dong
        yRec.Dup = 0
        yRec.Ward = ""
        yRec.stationName = Microsoft.VisualBasic.Left(Dong, 1) & "병동"
        If Trim(dongName) <> "" Then yRec.stationName = dongName
        yRec.wardName = ""
        yRec.Etc1 = ""
        yRec.Etc2 = ""
        yRec.Etc3 = ""

        Call bsBaseTableInsert(yRec)
    End Sub

    ''' <summary>
    ''' Replaces the bs table with one row per record of tb_병동정보. It adds a bsbase row each time the
    ''' derived station code changes from the previous row.
    ''' </summary>
    Private Sub bsConv(ByVal msCon As SqlClient.SqlConnection)
        Dim msDt As DataTable
        Dim sql As String
        Dim acLimit As Integer
        Dim acRecord As Integer
        Dim msRow As DataRow
        Dim wsStation As String = ""
        Dim wsWard As String = ""
        Dim yRec As New modOtherStructure.bsRecord
        Dim yStation As String = ""
        Dim wsSilNo As Integer = 0
        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        Call TableExist(myCon, "", WSREC.DBDir, "bs", True)
        Call TableExist(myCon, "", WSREC.DBDir, "bsbase", True)

        sql = " SELECT * FROM tb_병동정보 "
        ' Sorting by 병동명 groups each station's rooms together, which the change test on yStation
        ' depends on.
        sql = sql & " ORDER BY 병동명 ASC, 병실명 ASC "
        msDt = MSSQL_SELECT(msCon, sql, "")
        If msDt.Rows.Count < 1 Then
            MsgBox("병실 자료가 없습니다.!!", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "가 람 시 스 템 (주)")
            msDt = Nothing
            Exit Sub
        End If

        ' Existing bs rows are deleted only after the source has been confirmed non-empty; bsbase
        ' is not cleared.
        sql = " DELETE FROM bs "
        Call My_EXECUTE(myCon, sql, WSREC.DBDir)

        acLimit = msDt.Rows.Count
        acRecord = 0

        For Each msRow In msDt.Rows
            Application.DoEvents()
            acRecord += 1

            wsStation = Trim(msRow.Item("병동명") & "")
            wsWard = Trim(msRow.Item("병실명") & "")
            With yRec
                .Initialize()

                ' Only the first character of the station name counts. "3병동" becomes "300", and a
                ' non-digit first character gives Val 0 and so "000".
                .Dong = Val(Microsoft.VisualBasic.Left(wsStation, 1)) & "00"
                ' Consecutive rows with the same derived code share one bsbase row named after the
                ' first of them, and the room counter restarts for each new station.
                If Trim(yStation) <> Trim(.Dong) Then
                    Call bsBaseAdd(.Dong, wsStation)
                    wsSilNo = 0
                    yStation = .Dong
                End If
                .Sil = wsWard
                ' Numeric room names are padded to four digits, so "12" becomes "0012".
                ' Non-numeric names are numbered in sequence within the station as "0001", "0002"
                ' and so on.
                If Not IsNumeric(.Sil) Then
                    wsSilNo += 1
                    .Sil = Format(wsSilNo, "0000")
                Else
                    .Sil = Format(Val(.Sil), "0000")
                End If
                .Bed = Val(Trim(msRow.Item("침대수") & ""))
                .Symd = "19950101"
                .Eymd = "99991231"
                .Sex = ""
                .Chamgo = ""
                .Username = ""
                .Gubun = ""
                .Yewe = ""
                .ysCode = ""
                .Etc1 = ""
                ' The raw station and room names are kept in Etc2 and Etc3 alongside the derived
                ' codes.
                .Etc2 = wsStation
                .Etc3 = wsWard

                motherForm.lblInfoSub.Text = "병실자료 변환 (" & acRecord & "/" & acLimit & ") => 병동:" & .Dong & " 병실:" & .Sil

                Call bsTableInsert(yRec)

            End With
            With motherForm.barSub
                .Value = CLng(acRecord / acLimit * 100)
                .Text = .Value & " %"
            End With
        Next
        msDt = Nothing

        MsgBox("병실변환이 완료되었습니다.!!", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "가 람 시 스 템 (주)")

    End Sub
#End Region

#Region "사업장기호 변환"
    ''' <summary>
    ''' Loads worgm into jh, one record per orgm_key in ascending key order. A row is inserted only
    ''' if its type code can be mapped.
    ''' </summary>
    Private Sub saupKihoConv(ByVal msCon As SqlClient.SqlConnection)
        Dim msDt As DataTable
        Dim sql As String
        Dim acLimit As Integer
        Dim acRecord As Integer
        Dim msRow As DataRow
        Dim yRec As New modOtherStructure.jhRecord

        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        Call TableExist(myCon, "", WSREC.DBDir, "jh", True)
        sql = " SELECT * FROM worgm "
        sql = sql & " ORDER BY orgm_key ASC "
        msDt = MSSQL_SELECT(msCon, sql, "")
        If msDt.Rows.Count < 1 Then
            MsgBox("사업장기호 자료가 없습니다.!!", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "가 람 시 스 템 (주)")
            msDt = Nothing
            Exit Sub
        End If

        acLimit = msDt.Rows.Count
        acRecord = 0

        For Each msRow In msDt.Rows
            Application.DoEvents()
            acRecord += 1

            With yRec
                .Initialize()

                .saupKiho = Trim(msRow.Item("orgm_key") & "")
                .saupMyung = modCommon.SqlStr(Trim(msRow.Item("orgm_name") & ""), 0)
                ' neoYuhyungSeek maps orgm_part to a type code; a blank result means the row is
                ' not written.
                .Yuhyung = neoYuhyungSeek(Trim(msRow.Item("orgm_part") & ""), "")
                .Hal = ""
                .Username = ""
                .Fax = ""
                .Etc1 = ""
                .Etc2 = ""
                .Etc3 = ""

                motherForm.lblInfoSub.Text = "사업장기호 자료변환 (" & acRecord & "/" & acLimit & ") => 사업기호:" & .saupKiho & " 사업명칭:" & .saupMyung

                If Trim(.Yuhyung) <> "" Then
                    ' Type "05" is accepted only when the key is exactly seven characters long;
                    ' any other length falls into the empty branch and the row is skipped. Other
                    ' non-blank types are always inserted.
                    If Trim(.Yuhyung) = "05" And .saupKiho.Length <> 7 Then
                    Else
                        Call jhTableInsert(yRec)
                    End If
                End If

            End With
            With motherForm.barSub
                ' Skipped rows still advance the bar here, so it reaches 100 % on the last row.
                .Value = CLng(acRecord / acLimit * 100)
                .Text = .Value & " %"
            End With
        Next
        msDt = Nothing

        MsgBox("변환이 완료되었습니다.!!", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "가 람 시 스 템 (주)")

    End Sub
#End Region
End Class
