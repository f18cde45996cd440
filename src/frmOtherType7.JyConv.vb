' Reads the prescription rows for one chart and date through an OleDb connection, turns each into
' a jyRecord and writes it with jyTableInsert; note-type rows go to ChamgoConv instead.
' YsConvCodeSeek maps a prescription code to a ys_code through the ys table on myCon. The caller's
' Dup counter is passed ByRef and numbers every inserted row across calls. When KBInsert is set,
' values taken from the row with 순번 "1" are handed to GyobuConv after the loop.
Option Strict Off
Option Explicit On

Imports pelnodexModComRecord.modComRecord
Imports pelnodexCalculateStructure
Imports System.Data.OleDb
Imports pelnodexModCommon.modCommon
Partial Public Class frmOtherType7
		Inherits DevComponents.DotNetBar.OfficeForm
    ''' <summary>
    ''' Returns False when the query throws or finds no rows, True otherwise. KBInsert matches on
    ''' 발행일자 instead of 진료일자 and forces bGyobu "03", Yakgu 3 and an empty Gu for every row.
    ''' </summary>
    Private Function JyConv(ByVal msR As monthSelectRecord, ByVal tmbCon As OleDbConnection, ByVal bChart As String, ByVal KBInsert As Boolean, ByVal jrR As clsCalculateStructure.jrRecord, ByVal kbR As clsCalculateStructure.kbRecord, ByRef Dup As Integer, Optional ByVal inDelete As Boolean = False) As Boolean
        Dim ItoChongto As Integer, ChongChongto As Integer
        Dim jyCds As DataTable = Nothing
        Dim SubQuery As String = ""
        Dim jyR As clsCalculateStructure.jyRecord = New clsCalculateStructure.jyRecord
        Dim ysCode As String = ""
        Dim bGyobu As String
        Dim Cnt As Integer = 0
        Dim tmpYsCode As String

        Try
            SubQuery = " SELECT * FROM 처방 "
            SubQuery = SubQuery & " WHERE 챠트번호 = '" & Replace(bChart, "'", "''") & "' "
            ' Val drops any separators, so an eight-digit Ymd such as 12345678 is matched as
            ' '1234-56-78'.
            SubQuery = SubQuery & " AND " & IIf(KBInsert, "발행일자", "진료일자") & " = '" & Format(Val(jrR.Ymd), "0000-00-00") & "' "

            SubQuery = SubQuery & " AND 자동가산 = 0 "
            ' This order fixes the Cnt index each note row gets and the order in which Dup numbers
            ' the inserted rows.
            SubQuery = SubQuery & " ORDER BY 증상 DESC, 순번 ASC "

            jyCds = mbSelect(tmbCon, SubQuery)
            If jyCds.Rows.Count < 1 Then
                jyCds = Nothing
                JyConv = False
                Exit Function
            End If
        Catch ex As Exception
            ErrLog2(ex.Message & vbLf & SubQuery, False)
            JyConv = False
            Exit Function
        End Try

        For Each jyRow1 As DataRow In jyCds.Rows
            ' Note rows and rows coded M or R only go to ChamgoConv and are never inserted. Cnt
            ' counts just these rows.
            If Trim(jyRow1("증상") & "") = "1" Then
                ChamgoConv(msR, jrR, Trim(jyRow1("처방명칭") & ""), Cnt)
                Cnt = Cnt + 1
                Continue For
            ElseIf Trim(jyRow1("처방코드") & "").ToUpper = "M" Or Trim(jyRow1("처방코드") & "").ToUpper = "R" Then
                ChamgoConv(msR, jrR, Trim(jyRow1("처방명칭") & ""), Cnt)
                Cnt = Cnt + 1
                Continue For
            End If

            ysCode = Trim(jyRow1("처방코드") & "")

            ' Returns an empty string when no ys row matches.
            tmpYsCode = YsConvCodeSeek(ysCode)

            Dim bCode As String = Trim(jyRow1("사용분류") & "")

            If KBInsert Then
                bGyobu = "03"
            Else
                bGyobu = Trim(jyRow1("항") & "")
            End If

            jyR.jrAuto = jrR.Auto
            jyR.Saup = Trim(jrR.Saup)
            jyR.Weibgu = Trim(jrR.Weibgu)
            jyR.Chart = Trim(jrR.Chart)
            jyR.Yuhyung = Trim(jrR.Yuhyung)
            jyR.Jinchal = Trim(jrR.Jinchal)
            jyR.Dd = Trim(jrR.Dd)
            jyR.Ymd = Trim(jrR.Ymd)

            ' bCode picks where ysCode comes from. Because KBInsert sets bGyobu to "03", rows with
            ' class "35" are skipped whenever KBInsert is on. Unlisted classes are kept under
            ' KBInsert, and otherwise only when 행위가산 is 7.
            Select Case bCode
                Case "1", "2", "3", "4", "5", "6", "7", "8", "9", "10", "21", "24"
                    jyR.ysCode = tmpYsCode
                Case "11", "12", "13", "14", "15", "16", "17", "18", "19", "20", "22", "23", "25"
                    jyR.ysCode = Trim(jyRow1("청구코드") & "")
                Case "35"
                    If Trim(bGyobu) <> "01" Then Continue For
                    jyR.ysCode = Trim(jyRow1("청구코드") & "")
                Case Else
                    If KBInsert Then
                        jyR.ysCode = tmpYsCode
                    Else
                        If Val(Trim(jyRow1("행위가산") & "")) = 7 Then
                            jyR.ysCode = tmpYsCode
                        Else
                            Continue For
                        End If
                    End If
            End Select

            ' Numeric codes are zero-padded to eight digits, so "123" becomes "00000123".
            If IsNumeric(jyR.ysCode) Then jyR.ysCode = Format(Val(jyR.ysCode), "00000000")
            jyR.Myung = GetStr(Trim(jyRow1("처방명칭") & ""), 0)

            jyR.yCode = Trim(jyRow1("청구코드") & "")

            If KBInsert Then
                jyR.Gu = ""
            Else
                Dim tmpGbn As String
                tmpGbn = Trim(jyRow1("행위가산") & "")
                ' 행위가산 7 is stored as Gu "2". Any other value is copied unchanged.
                If tmpGbn = "7" Then
                    jyR.Gu = "2"
                Else
                    jyR.Gu = Trim(jyRow1("행위가산") & "")
                End If
            End If

            If KBInsert Then
                jyR.Yakgu = 3
            Else
                jyR.Yakgu = Trim(jyRow1("코드구분") & "")
            End If
            jyR.Chongto = Val(jyRow1("일수") & "")
            jyR.Ilto = Trim(jyRow1("일투") & "")
            jyR.Haesu = Val(Trim(jyRow1("횟수") & ""))
            jyR.Yongbup = Trim(jyRow1("용법") & "")
            jyR.Htoyak = Trim(jyRow1("용량") & "")
            jyR.hCode = ""
            jyR.mCode = ""
            jyR.Wecode = ""
            jyR.Danga = 0

            ' Danga is reset to 0 just before this call, so Jumsu and Kumak stay 0 unless ysSeek
            ' sets it.
            ysSeek(jyR.ysCode, jyR.Ymd, jyR.Yuhyung, jrR, jyR)

            jyR.Jumsu = jyR.Danga
            ' For example, Ilto 2, Chongto 3 and Danga 100 give Kumak 600.
            jyR.Kumak = jyR.Ilto * jyR.Chongto * jyR.Danga

            ' When Weibgu is "1", a non-numeric Yewe is replaced by "*".
            If Trim(jyR.Weibgu) = "1" Then
                If IsNumeric(jyR.Yewe) Then
                    jyR.Wecode = jyR.Yewe
                Else
                    jyR.Wecode = "*"
                End If
            Else
                jyR.Wecode = jyR.Yewe
            End If

            jyR.Extendcode = ""
            jyR.gsChk = ""
            jyR.Gumsaymd = ""
            jyR.Changeymd = ""
            jyR.dpGubun = ""
            jyR.dpCode = ""
            jyR.SutakKiho = ""

            ' Sutakgu is compared as text against "00". The Ilto of 1.1 set here comes after
            ' Kumak, so the amount already computed does not change.
            If Trim(jyR.hCode) = "09" And Trim(jyR.Sutakgu) > "00" Then
                jyR.dpGubun = "01"
                jyR.dpCode = Format(Val(jyR.Sutakgu), "00")
                jyR.SutakKiho = jyR.Yoyangno
                jyR.Gumsaymd = Trim(jrR.Ymd)
                jyR.Ilto = 1.1
            End If

            jyR.Username = ""
            jyR.Simya = ""
            jyR.Giwang = 0
            jyR.Send = ""
            jyR.bCode = ""
            jyR.jCode = ""
            jyR.Chamgo = ""
            jyR.Bs = 0
            jyR.rIlto = 0
            jyR.mIlto = 0
            jyR.lIlto = 0
            jyR.dIlto = 0
            jyR.bIlto = 0
            jyR.ybChasu = ""
            jyR.OrderDay = jrR.Ymd
            jyR.OrderChongto = jyR.Chongto
            jyR.TewonYak = 0
            jyR.mcAuto = 0
            jyR.mcCode = ""

            ' Dup is increased before it is used, so the first inserted row gets the caller's
            ' value plus one. Dup is also copied into mIlto, replacing the 0 set above.
            Dup = Dup + 1
            jyR.Dup = Dup
            jyR.mIlto = Dup 'dup 복제
            jyR.Etc8 = jrR.Etc9
            jyR.Etc9 = jrR.Etc10
            jyR.Etc10 = jrR.Etc11
            jyR.Auto = 0
            Call jyTableInsert(msR.jinryoDbName, msR.jyTable, jyR)

            If KBInsert Then
                ' If no inserted row has 순번 "1", both values reach GyobuConv as 0. 연번호 is
                ' converted implicitly because Option Strict is off.
                If Trim(jyRow1("순번") & "") = "1" Then
                    ItoChongto = Trim(jyRow1("연번호") & "")
                    ChongChongto = Val(Trim(jyRow1("일수") & ""))
                End If
            End If

            jyR = Nothing
        Next jyRow1

        If KBInsert Then GyobuConv(msR, jrR, tmbCon, bChart, ItoChongto, ChongChongto, kbR)
        jyCds = Nothing

        JyConv = True
    End Function
    ''' <summary>
    ''' Backslashes and quotes are escaped before the code is embedded in the query. Returns the
    ''' ys_code of the first matching row, or an empty string when there is none.
    ''' </summary>
    Private Function YsConvCodeSeek(ByVal bYsCode As String) As String
        Dim YsConvCode As String = ""
        Dim SubQuery As String = " SELECT * FROm ys "
        SubQuery = SubQuery & vbLf & "WHERE ys_etc15 = '" & Replace(Replace(bYsCode, "\", "\\"), "'", "''") & "' "
        Dim mDataTable As DataTable = My_SELECT(myCon, SubQuery, "")

        If mDataTable.Rows.Count > 0 Then
            YsConvCode = mDataTable.Rows(0).Item("ys_code")
        End If

        mDataTable = Nothing

        Return YsConvCode
    End Function
End Class
