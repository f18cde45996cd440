' Declares private record structures and the captureConv function. Each structure's Initialize
' sets its strings to empty and its numbers to zero, and some also size a child array. captureConv
' reads capture rows for a date range from SQL Server. For each row whose image file exists, it
' makes sure a per-year table is in place, writes one header through caTableInsert for each
' chart-and-date pair, and writes one image record through capTableInsert. It reports progress on
' motherForm as it goes, and its grouping depends on the query's sort order.
Imports System.Data.SqlClient
Imports MySql.Data.MySqlClient
Imports System.IO
Imports pelnodexModCommon

Partial Public Class frmOtherType13
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Holds a month key, two date strings, and several table and database name strings. Initialize
    ''' sets every field to an empty string, so the fields can be joined into text or compared
    ''' before they are filled in.
    ''' </summary>
    Private Structure monthSelectRecord
        Public Ym As String
        Public Fymd As String
        Public Lymd As String
        Public jrTable As String
        Public jcTable As String
        Public jnTable As String
        Public jsTable As String
        Public jyTable As String
        Public kbTable As String
        Public syTable As String
        Public jinryoDbName As String
        Public jinryoGu As String
        Public nixJDbName As String
        Public nixLstTbl As String
        Public nixChHedTbl As String
        Public nixChLicTbl As String
        Public nixChMemTbl As String
        Public nixChSlpTbl As String
        Public nixChDisTbl As String
        Public nixChDdyTbl As String
        Public nixChPreTbl As String
        Public nixPsHedTbl As String
        Public nixPsSlpTbl As String
        Public nixPsMemTbl As String
        Public nixLabEtcTbl As String
        ''' <summary>
        ''' A new structure's String fields start as Nothing. This method resets every field to "",
        ''' and calling it again on a record that was already used clears all of its earlier values.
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

    Private Structure dasomInjukRecord
        Public Chart As String
        Public Suname As String
        Public Jumin As String
        Public piboName As String
        Public Yuhyung As String
        Public Fymd As String
        Public Lymd As String
        Public Tel As String
        Public hpTel As String
        Public Juso As String
        Public Email As String
        Public Chamgo As String

        Public Sub Initialize()
            Chart = ""
            Suname = ""
            Jumin = ""
            piboName = ""
            Yuhyung = ""
            Fymd = ""
            Lymd = ""
            Tel = ""
            hpTel = ""
            Juso = ""
            Email = ""
            Chamgo = ""
        End Sub
    End Structure

    Private Structure dasomIbwonRecord
        Public Chart As String
        Public Suname As String
        Public Jumin As String
        Public Yuhyung As String
        Public Ibymd As String
        Public Teymd As String
        Public kwaMyung As String
        Public Memo As String
        Public saupKiho As String

        Public Sub Initialize()
            Chart = ""
            Suname = ""
            Jumin = ""
            Yuhyung = ""
            Ibymd = ""
            Teymd = ""
            kwaMyung = ""
            Memo = ""
            saupKiho = ""
        End Sub
    End Structure

    Private Structure nixInjukRecord
        Public Chymd As String
        Public Yuhyung As String
        Public saupKiho As String
        Public Jungno As String
        Public Piboname As String
        Public Pibojumin As String
        Public Kwange As String
        Public Jongbl As String
        Public Upchemyung As String
        Public Sungkiho As String
        Public Sagoymd As String
        Public Okymd As String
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
    ''' Price1 to Price5 are Doubles, and durAge, durAgeSw, Br1 to Br7, Surgical, Thoracic and RTLP
    ''' are Integers. Initialize sets all of these to 0 and sets every String field to "".
    ''' </summary>
    Private Structure nixTalmeroSubRecord
        Public pCode As String
        Public Dcode As String
        Public Age As String
        Public Dos As String
        Public Day As String
        Public Jg As String
        Public Jk As String
        Public Price1 As Double
        Public Price2 As Double
        Public Price3 As Double
        Public Price4 As Double
        Public Price5 As Double
        Public nmK As String
        Public nmE As String
        Public yCode As String
        Public Tt As String
        Public Comp As String
        Public Sungbun As String
        Public durSw As String
        Public durAge As Integer
        Public durAgeSw As Integer
        Public Br1 As Integer
        Public Br2 As Integer
        Public Br3 As Integer
        Public Br4 As Integer
        Public Br5 As Integer
        Public Br6 As Integer
        Public Br7 As Integer
        Public Surgical As Integer
        Public Thoracic As Integer
        Public RTLP As Integer
        Public AskUnit As String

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
    ''' Each record carries a child array nmsR of nixTalmeroSubRecord, and Initialize rebuilds that
    ''' array as well as clearing the scalar fields.
    ''' </summary>
    Private Structure nixTalmeroRecord
        Public Code As String
        Public No As Integer
        Public Unit As String
        Public Br1 As Integer
        Public Br2 As Integer
        Public Br3 As Integer
        Public Br4 As Integer
        Public Br5 As Integer
        Public Br6 As Integer
        Public Br7 As Integer
        Public Nc As Integer
        Public Fixs As Integer
        Public Tn1 As Integer
        Public Tn2 As Integer
        Public Deche As String
        Public Junmun As String
        Public sw_Sigan As String
        Public sw_Nai As String
        Public sw_Hengwi As String
        Public sw_Wonwe As String
        Public sw_Chonggu As String
        Public sw_Etc As String
        Public sw_Cdate As String
        Public Adrg As Integer
        Public Dementia As Integer
        Public JTMemo As Integer
        Public nmsR() As nixTalmeroSubRecord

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
            ' ReDim nmsR(5) creates indexes 0 to 5 and throws away any earlier array contents. The
            ' loop clears only indexes 1 to 5, so the array is used from index 1 and slot 0 keeps
            ' its default values.
            ReDim nmsR(5)
            For ii As Integer = 1 To 5
                nmsR(ii).Initialize()
            Next ii
        End Sub
    End Structure

    Private Structure nixGroupSubRecord
        Public Code As String
        Public Nm As String
        Public Dos As Double
        Public Day As Integer
        Public Yb As String
        Public Sw As Integer
        Public Bun As Integer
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

    ''' <summary>
    ''' ngsR holds the child rows. Its element type, nixGroupSubRecord, has its own Initialize,
    ''' which this record does not call for each element.
    ''' </summary>
    Private Structure nixGroupRecord
        Public Key As String
        Public Code As String
        Public Ymd As String
        Public No As String
        Public Gb1 As Integer
        Public Gb2 As Integer
        Public Gb3 As Integer
        Public Gb4 As Integer
        Public Gb5 As Integer
        Public Tn1 As Integer
        Public Tn2 As Integer
        Public Tt1 As String
        Public Tt2 As String
        Public DefDay As String
        Public ngsR() As nixGroupSubRecord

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
            ' ReDim ngsR(30) gives 31 slots, 0 to 30. The elements are not cleared one by one, so
            ' their String fields stay Nothing and their numbers stay 0 until they are set.
            ReDim ngsR(30)
        End Sub
    End Structure

    ''' <summary>
    ''' Gb2 is a String, while Gb1 and Gb3 to Gb6 are Integers. Initialize therefore resets Gb2 to
    ''' "" and the other Gb fields to 0.
    ''' </summary>
    Private Structure nixListRecord
        Public Key As String
        Public Code As String
        Public Ymd As String
        Public ID As String
        Public Nm As String
        Public Gb1 As Integer
        Public Gb2 As String
        Public Gb3 As Integer
        Public Gb4 As Integer
        Public Gb5 As Integer
        Public Gb6 As Integer
        Public Nw As Integer
        Public Tme As String
        Public Sw1 As Integer
        Public Sw2 As Integer
        Public Sw3 As Integer
        Public Sw4 As Integer
        Public Sw5 As Integer
        Public Tn1 As Integer
        Public Tn2 As Integer
        Public Tn3 As Integer
        Public Tn4 As Integer
        Public Tn5 As Integer
        Public Tt1 As String
        Public Tt2 As String
        Public Tt3 As String
        Public Tt4 As String
        Public Tt5 As String
        Public FIbymd As String
        Public Ibymd As String
        Public Teymd As String
        Public Startymd As String
        Public Endymd As String
        Public Jabo As String
        Public bsCode As String
        Public bonGubun As String
        Public admNumber As String
        Public Jinchal As String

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

	'환자내역 및 명세서 상세 
	Private Structure nixDisSubRecord
        Dim Code As String '(약품 코드)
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
        Dim Daye As String '(처방:1, 재진:7, 측정:5)
        Dim Ro As String
        Dim disID As String '(disSeek용)

		Sub Initialize()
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

	'환자내역 및 명세서 
	Private Structure nixDisRecord
        ''' <summary>
        ''' Inside a Structure, members declared with Dim are Public by default. The Dim and Public
        ''' fields here are therefore all reachable in the same way.
        ''' </summary>
        Public Key As String
        Dim Code As String '(진찰코드)
        Dim Sw As String
        Dim No As Integer
        Public Tn1 As Integer
        Public Tn2 As Integer
        Public Tt1 As String
        Public Tt2 As String
        Dim License As String
        Dim ndsR() As nixDisSubRecord

        Sub Initialize()
            Key = ""
            Code = ""
            Sw = ""
            No = 0
            Tn1 = 0
            Tn2 = 0
            Tt1 = ""
            Tt2 = ""
            License = ""
            ' Like nmsR, ndsR is built with 13 slots, 0 to 12, and only slots 1 to 12 are set to
            ' empty. The sub-records are used from index 1.
            ReDim ndsR(12)
            For ii As Integer = 1 To 12
                ndsR(ii).Initialize()
            Next ii
        End Sub
    End Structure

    Private Structure nixSlipSubRecord
        Public Code As String
        Public Nm As String
        Public Dos As Double
        Public Day As Integer
        Public Yb As String
        Public Sw As Integer
        Public Bun As Integer
        Public Sw_a As String

        Sub Initialize()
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


    Private Structure nixSlipRecord
        Public Key As String
        Public Code As String
        Public Ymd As String
        Public No As String
        Public Gb1 As Integer
        Public Gb2 As Integer
        Public Gb3 As Integer
        Public Gb4 As Integer
        Public Gb5 As Integer
        Public Tn1 As Integer
        Public Tn2 As Integer
        Public Tt1 As String
        Public Tt2 As String
        Public joHap_Bun As Integer
        Public Johap As String
        Public kwanGe As String
        Public boho_Sung As String
        Public Jumin As String
        Public Yulyek As String
        Public Nm As String
        Public pNm As String
        Public Gb6 As Integer
        Public nssR() As nixSlipSubRecord

        Sub Initialize()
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
            ' As with ngsR, the 31 nssR slots are allocated without calling
            ' nixSlipSubRecord.Initialize. Their String fields, including Sw_a, stay Nothing until
            ' they are assigned.
            ReDim nssR(30)
        End Sub
    End Structure


    ''' <summary>
    ''' Returns False as soon as the query finds no rows, without showing a message. Otherwise it
    ''' processes every row, shows a completion message box and returns True. Rows that are skipped
    ''' still count toward the progress figures.
    ''' </summary>
    Private Function captureConv(ByVal msCon As SqlConnection, ByVal Symd As String, ByVal Eymd As String) As Boolean
        Dim mssql As String
        Dim jrTbl As DataTable

        Dim caR As modOtherStructure.caRecord = New modOtherStructure.caRecord
        Dim capR As modOtherStructure.capRecord = New modOtherStructure.capRecord
        Dim Chart As String
        Dim Ymd As String
        Dim Picno As Integer
        Dim PicName As String
        Dim dirName As String
        Dim fullPath As String
        Dim loopCnt As Integer = 0

        Dim baseChart As String = ""
        Dim basePath As String = ""
        Dim capTable As String = "", baseTable As String = ""

        ' Resets the progress bar and both labels on motherForm, so an earlier run's values do not
        ' show while the query runs.
        motherForm.barsub.value = 0
        motherForm.lblinfomain.text = ""
        motherForm.lblinfosub.text = ""
        ' Both dates are compared as strings, and both bounds are inclusive. Each single quote is
        ' doubled so the date can sit inside the SQL literal, and appending "" turns a Nothing
        ' argument into an empty string. The sort order by date descending, then chart code, then
        ' picture number keeps each chart-and-date pair's pictures next to each other.
        mssql = " SELECT * FROM capture "
        mssql &= " WHERE ymd >= '" & Replace(Symd & "", "'", "''") & "' "
        mssql &= " AND ymd <= '" & Replace(Eymd & "", "'", "''") & "' "
        mssql &= " ORDER BY ymd DESC, code ASC, picno ASC "
        jrTbl = MSSQL_SELECT(msCon, mssql, "")
        ' With no matching rows, nothing is inserted and the caller receives False.
        If jrTbl.Rows.Count < 1 Then
            jrTbl = Nothing
            captureConv = False
            Exit Function
        End If
        Dim totCnt As Integer = jrTbl.Rows.Count
        For Each jrRow As DataRow In jrTbl.Rows
            ' DoEvents lets the form repaint and respond to input between rows, which keeps the
            ' progress bar and labels moving during a long loop.
            Application.DoEvents()
            loopCnt += 1
            Dim Key As String = Trim(jrRow.Item("key") & "")
            Chart = Trim(jrRow.Item("code") & "")
            Ymd = Trim(jrRow.Item("ymd") & "")
            Picno = jrRow.Item("picno")
            PicName = jrRow.Item("picnm") & ""
            dirName = Trim(jrRow.Item("tt2") & "")

            ' A row with a blank date or blank picture name jumps straight to the progress update,
            ' so it gets no header and no image record.
            If Trim(Ymd) = "" Then GoTo skipRtn
            If Trim(PicName) = "" Then GoTo skipRtn

            ' Val turns the date text into a number, and the format splits its digits with year,
            ' month and day labels. For example, 20230115 is shown as 2023년 01월 15일.
            motherForm.lblinfosub.text = "캡쳐 변환 (" & loopCnt & "/" & totCnt & ") - 진료일자 : " & Format(Val(Ymd), "0000년 00월 00일")

            ' The path is imageDir, then the row's tt2 folder, then the chart code, a dot and the
            ' picture name. For example, folder A, chart 123 and picture name 1.jpg give
            ' imageDir\A\123.1.jpg.
            fullPath = selR.imageDir & "\" & dirName & "\" & Chart & "." & PicName
            If File.Exists(fullPath) = False Then GoTo skipRtn

            ' baseTable remembers the last year handled, so TableExist is called only when the
            ' year changes. Rows are sorted by date, so each year's rows arrive together. A date
            ' of 20230115 selects capTable cap2023.
            If Trim(baseTable) <> Microsoft.VisualBasic.Left(Ymd, 4) Then
                capTable = "cap" & Microsoft.VisualBasic.Left(Ymd, 4)
                TableExist(myCon, "cap", WSREC.DBDir, capTable, True)
                baseTable = Microsoft.VisualBasic.Left(Ymd, 4)
            End If

            ' The key is the chart code followed by the date. For example, chart 123 on 20230115
            ' gives 12320230115.
            baseChart = Chart & Ymd

            ' A new header record is written only when the chart-and-date key differs from the
            ' previous one that was written. basePath is set only here, after a row whose file
            ' exists, so skipped rows do not change the current header.
            If Trim(basePath) <> Trim(baseChart) Then
                caR.Initialize()
                caR.Auto = 0
                caR.Chart = otherChartSeek(Chart, 0, True)
                caR.Yuhyung = ""
                caR.Ymd = Ymd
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
                caTableInsert(caR)
                basePath = Trim(baseChart)
            End If

            ' The image record copies the chart, Yuhyung, date and Etc from the current header in
            ' caR. Every picture of one chart and date is therefore tied to the same header
            ' values.
            capR.Initialize()
            capR.Auto = 0
            capR.caAuto = caR.Auto
            capR.Chart = caR.Chart
            capR.Yuhyung = caR.Yuhyung
            capR.Ymd = caR.Ymd
            capR.Gubun = "S"
            capR.Etc = caR.Etc
            capR.No = Picno
            capR.Path = fullPath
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
            ' imgBuffer receives CompressByte's result for the image file. The path is also
            ' stored, in capR.Path.
            capR.imgBuffer = CompressByte(fullPath)
            ' The image record is inserted into capTable, the per-year table chosen for this row's
            ' date.
            capTableInsert(capTable, capR)

' Each row, whether kept or skipped, lands here. Progress is loopCnt divided by totCnt, times 100,
' and CLng rounds it. For example, row 1 of 3 gives 33.33, which shows as 33 %.
skipRtn:
            motherForm.barsub.value = CLng((loopCnt / totCnt) * 100)
            motherForm.barsub.text = motherForm.barsub.value & " %"
        Next

        ' The whole table was read into memory before the loop, so it is disposed only after every
        ' row has been processed.
        jrTbl.Dispose()
        jrTbl = Nothing

        MsgBox("캡쳐 변환이 완료되었습니다.!!", vbInformation, "예 시 정 보 (주)")
        captureConv = True
    End Function

End Class
