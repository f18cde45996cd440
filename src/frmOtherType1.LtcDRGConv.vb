Option Strict Off
Option Explicit On

Imports MySql.Data.MySqlClient
Imports pelnodexCalculateStructure
Imports pelnodexModCommon.modCommon

Partial Public Class frmOtherType1
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Reads one fixed-position text record for a patient and period from patientestimate, slices
    ''' it into a ltcDrgListRecord, and writes that record to ltcdrglist. itR gives the admission
    ''' and patient details, ichR gives the period start, site and type, and uChart with uSeq pick
    ''' the source row. The method ends without writing anything when no source row is found or when
    ''' 필드5 is blank.
    ''' </summary>
    Private Sub ltcDRGConv(ByVal itR As clsCalculateStructure.itRecord, ByVal ichR As clsCalculateStructure.ichRecord, ByVal uSeq As Long, ByVal uChart As String)

        Dim dt As DataTable
        Dim sSql As String

        Dim strTmp As String

        Dim uLDLRec As modOtherStructure.ltcDrgListRecord

        ' One record is built per call. Initialize runs inside the With block below before any
        ' field is set, so fields this method never assigns (Etc1, Etc3 to Etc15, inCert) keep
        ' their Initialize values when they are written out.
        uLDLRec = New modOtherStructure.ltcDrgListRecord


        ' The first lookup keys on the month of the period start: 필드1 holds a yyyymm value, so
        ' Left(Startymd, 6) turns a yyyymmdd start into its month.
        sSql = " SELECT * FROM patientestimate "
        sSql = sSql & " WHERE 필드1 = '" & Strings.Left(ichR.Startymd, 6) & "' "
        ' The chart is passed through MySqlHelper.EscapeString and a Nothing chart becomes "" via
        ' the & "" before escaping.
        sSql = sSql & " AND 필드2 = '" & MySqlHelper.EscapeString(uChart & "") & "' "
        ' uSeq is a Long and goes into the SQL unquoted, so 필드3 is compared as a number.
        sSql = sSql & " AND 필드3 = " & uSeq & " "
        ' Only rows whose 필드6 is '2' qualify, in both this query and the next-month query below.
        sSql = sSql & " AND 필드6 = '2' "

        dt = My_SELECT(myCon, sSql, "test")

        ' With no row for the start month, a second try is made against the following month, but
        ' only under the condition tested next.
        If dt.Rows.Count < 1 Then
            ' The next-month fallback applies only when the admission date and the period start
            ' fall in the same yyyymm. Otherwise the method returns with nothing written.
            If Strings.Left(itR.Ibymd, 6) <> Strings.Left(ichR.Startymd, 6) Then
                dt = Nothing
                Exit Sub
            End If

            Dim strNextYm As String

            ' Val drops any non-digits at the end of the yyyymmdd start and Format "0000-00-00"
            ' reshapes the eight digits as yyyy-mm-dd so DateAdd can parse it. Adding one month
            ' keeps the day number where the next month has it and clamps to that month's last day
            ' where it does not; December rolls into January of the next year. Only the first six
            ' characters, the yyyymm, are used afterwards.
            strNextYm = Format(DateAdd("m", 1, Format(Val(ichR.Startymd), "0000-00-00")), "yyyyMMdd")

            ' Same filters as the first query, with only the month in 필드1 changed to the following
            ' month.
            sSql = " SELECT * FROM patientestimate "
            sSql = sSql & " WHERE 필드1 = '" & Strings.Left(strNextYm, 6) & "' "
            sSql = sSql & " AND 필드2 = '" & MySqlHelper.EscapeString(uChart & "") & "' "
            sSql = sSql & " AND 필드3 = " & uSeq & " "
            sSql = sSql & " AND 필드6 = '2' "

            dt = My_SELECT(myCon, sSql, "test")
            ' A miss here also ends the method, so at most two months are tried.
            If dt.Rows.Count < 1 Then
                dt = Nothing
                Exit Sub
            End If
        End If

        ' When several rows match, only the first returned row is read, with no ORDER BY, so which
        ' row that is depends on the database. 필드5 carries the whole fixed-position record that is
        ' sliced below.
        strTmp = Trim(dt.Rows(0)("필드5") & "")

        ' A blank record means nothing to convert, so nothing is written.
        If Trim(strTmp) = "" Then
            dt = Nothing
            Exit Sub
        End If

        Dim l As Long
        Dim a As Long

        ' The length returned by HLen chooses between the two layouts below, so it must be
        ' measured on the same trimmed text that HMid slices.
        l = HLen(strTmp)

        With uLDLRec
            .Initialize()

            ' The visit date comes from 필드4 with dashes removed, so a yyyy-mm-dd value becomes
            ' yyyymmdd. It must be set before Nai, which is computed from it.
            .Ymd = Replace(Trim((dt.Rows(0)("필드4") & "")), "-", "")
            .Saup = Trim(ichR.Saup)
            .Chart = Trim(itR.Chart)
            .Yuhyung = Trim(ichR.Yuhyung)
            .Ibymd = Trim(itR.Ibymd)
            .Startymd = Trim(ichR.Startymd)
            .Suname = Trim(itR.Suname)
            .Sex = Trim(itR.Sex)
            ' Age is computed at the visit date just set, not at admission, from itR.birthDay.
            .Nai = AgeCalculate(.Ymd, itR.birthDay)
            .Jumin = Trim(itR.Jumin)
            .Byungsil = Trim(itR.bsCode)

            ' a is the base offset for every HMid position below. For example, Gubun is read at
            ' position a + 9 = 50, and BPHigh at a + 20 = 61 for three characters, with BPLow
            ' directly after it at 64.
            a = 41
            ' A length of exactly 265 selects the first layout. Any other length, shorter or
            ' longer, falls to the second.
            If l = 265 Then
                ' YoyangKiho always takes the first eight characters, independent of a.
                .YoyangKiho = HLeft(strTmp, 8)

                .Gubun = HMid(strTmp, a + 9, 1)
                .Stay = HMid(strTmp, a + 18, 1)
                .Career = HMid(strTmp, a + 19, 1)
                .BPHigh = HMid(strTmp, a + 20, 3)
                .BPLow = HMid(strTmp, a + 23, 3)
                .B1 = HMid(strTmp, a + 26, 1)
                .B2 = HMid(strTmp, a + 27, 1)
                .C1 = HMid(strTmp, a + 28, 1)
                .C2 = HMid(strTmp, a + 29, 1)
                .C3 = HMid(strTmp, a + 30, 1)
                .C4 = HMid(strTmp, a + 31, 1)
                ' The fourteen C5 items are one character each, at positions 73 through 86, and
                ' are stored in C5(1) to C5(14).
                .C5(1) = HMid(strTmp, a + 32, 1)
                .C5(2) = HMid(strTmp, a + 33, 1)
                .C5(3) = HMid(strTmp, a + 34, 1)
                .C5(4) = HMid(strTmp, a + 35, 1)
                .C5(5) = HMid(strTmp, a + 36, 1)
                .C5(6) = HMid(strTmp, a + 37, 1)
                .C5(7) = HMid(strTmp, a + 38, 1)
                .C5(8) = HMid(strTmp, a + 39, 1)
                .C5(9) = HMid(strTmp, a + 40, 1)
                .C5(10) = HMid(strTmp, a + 41, 1)
                .C5(11) = HMid(strTmp, a + 42, 1)
                .C5(12) = HMid(strTmp, a + 43, 1)
                .C5(13) = HMid(strTmp, a + 44, 1)
                .C5(14) = HMid(strTmp, a + 45, 1)
                .C6_a = HMid(strTmp, a + 46, 1)
                .C6_b1 = HMid(strTmp, a + 47, 2)
                ' C6_b2 is an 8-character field at positions 90 to 97, and D(1) begins directly
                ' after it at 98.
                .C6_b2 = HMid(strTmp, a + 49, 8)
                .D(1) = HMid(strTmp, a + 57, 1)
                .D(2) = HMid(strTmp, a + 58, 1)
                .D(3) = HMid(strTmp, a + 59, 1)
                .D(4) = HMid(strTmp, a + 60, 1)
                .D(5) = HMid(strTmp, a + 61, 1)
                .D(6) = HMid(strTmp, a + 62, 1)
                .D(7) = HMid(strTmp, a + 63, 1)
                .D(8) = HMid(strTmp, a + 64, 1)
                .D(9) = HMid(strTmp, a + 65, 1)
                .D(10) = HMid(strTmp, a + 66, 1)
                .D11 = HMid(strTmp, a + 67, 1)
                .D12_a = HMid(strTmp, a + 68, 1)
                .D12_b = HMid(strTmp, a + 69, 1)
                .D12_c = HMid(strTmp, a + 70, 1)
                .E1 = HMid(strTmp, a + 71, 1)
                .E2 = HMid(strTmp, a + 72, 1)
                .E3(1) = HMid(strTmp, a + 73, 1)
                .E3(2) = HMid(strTmp, a + 74, 1)
                .E3(3) = HMid(strTmp, a + 75, 1)
                .E3(4) = HMid(strTmp, a + 76, 1)
                .E3(5) = HMid(strTmp, a + 77, 1)
                .E3(6) = HMid(strTmp, a + 78, 1)
                .E3(7) = HMid(strTmp, a + 79, 1)
                .E3(8) = HMid(strTmp, a + 80, 1)
                .F1(1) = HMid(strTmp, a + 81, 1)
                ' F1(1) and the F1_a1/F1_a2 subfields sit between F1(1) and F1(2), so F1(2) starts
                ' at a + 101 = 142 rather than right after F1(1).
                .F1_a1_a = HMid(strTmp, a + 82, 1)
                .F1_a1_b1 = HMid(strTmp, a + 83, 3)
                .F1_a1_b2 = HMid(strTmp, a + 86, 3)
                .F1_a2_a = HMid(strTmp, a + 89, 1)
                .F1_a2_b1 = HMid(strTmp, a + 90, 3)
                .F1_a2_b2 = HMid(strTmp, a + 93, 8)
                .F1(2) = HMid(strTmp, a + 101, 1)
                .F1(3) = HMid(strTmp, a + 102, 1)
                .F1(4) = HMid(strTmp, a + 103, 1)
                .F1(5) = HMid(strTmp, a + 104, 1)
                .F1(6) = HMid(strTmp, a + 105, 1)
                .F1(7) = HMid(strTmp, a + 106, 1)
                .F1(8) = HMid(strTmp, a + 107, 1)
                .F1(9) = HMid(strTmp, a + 108, 1)
                .F1(10) = HMid(strTmp, a + 109, 1)
                .F1(11) = HMid(strTmp, a + 110, 1)
                .F1(12) = HMid(strTmp, a + 111, 1)
                .F1(13) = HMid(strTmp, a + 112, 1)
                .F1(14) = HMid(strTmp, a + 113, 1)
                .F1(15) = HMid(strTmp, a + 114, 1)
                .F1(16) = HMid(strTmp, a + 115, 1)
                .F1(17) = HMid(strTmp, a + 116, 1)
                .F1(18) = HMid(strTmp, a + 117, 1)
                .F1(19) = HMid(strTmp, a + 118, 1)
                .F1(20) = HMid(strTmp, a + 119, 1)
                .F1(21) = HMid(strTmp, a + 120, 1)
                ' In this layout the text has no slot for F1(22); it is set to 0 and F1(23) takes
                ' the next position, a + 121. Every field from here on therefore reads one
                ' position earlier than in the other layout.
                .F1(22) = 0
                .F1(23) = HMid(strTmp, a + 121, 1)
                .F2(1) = HMid(strTmp, a + 122, 1)
                .F2(2) = HMid(strTmp, a + 123, 1)
                .F2(3) = HMid(strTmp, a + 124, 1)
                .F2(4) = HMid(strTmp, a + 125, 1)
                .F2(5) = HMid(strTmp, a + 126, 1)
                .F2(6) = HMid(strTmp, a + 127, 1)
                .F2(7) = HMid(strTmp, a + 128, 1)
                .F2(8) = HMid(strTmp, a + 129, 1)
                .G1(1) = HMid(strTmp, a + 130, 1)
                .G1(2) = HMid(strTmp, a + 131, 1)
                .G1(3) = HMid(strTmp, a + 132, 1)
                .G1(4) = HMid(strTmp, a + 133, 1)
                .G1(5) = HMid(strTmp, a + 134, 1)
                .G2(1) = HMid(strTmp, a + 135, 1)
                .G2(2) = HMid(strTmp, a + 136, 1)
                .G2(3) = HMid(strTmp, a + 137, 1)
                .G3_a = HMid(strTmp, a + 138, 1)
                .G3_b = HMid(strTmp, a + 139, 1)
                .G4 = HMid(strTmp, a + 140, 1)
                .H1 = HMid(strTmp, a + 141, 1)
                .H21_a = HMid(strTmp, a + 142, 1)
                .H21_b1 = HMid(strTmp, a + 143, 4)
                .H21_b2 = HMid(strTmp, a + 147, 8)
                .H22 = HMid(strTmp, a + 155, 1)
                .H3_a = HMid(strTmp, a + 156, 1)
                .H3_b = HMid(strTmp, a + 157, 1)
                .H4_a = HMid(strTmp, a + 158, 1)
                .H4_b = HMid(strTmp, a + 159, 1)
                ' I1_a and I1_b are four two-character items each, eight in a row from a + 160 to
                ' a + 175.
                .I1_a(1) = HMid(strTmp, a + 160, 2)
                .I1_a(2) = HMid(strTmp, a + 162, 2)
                .I1_a(3) = HMid(strTmp, a + 164, 2)
                .I1_a(4) = HMid(strTmp, a + 166, 2)
                .I1_b(1) = HMid(strTmp, a + 168, 2)
                .I1_b(2) = HMid(strTmp, a + 170, 2)
                .I1_b(3) = HMid(strTmp, a + 172, 2)
                .I1_b(4) = HMid(strTmp, a + 174, 2)
                .I2_a = HMid(strTmp, a + 176, 1)
                .I2_b = HMid(strTmp, a + 177, 8)
                .I3 = HMid(strTmp, a + 185, 1)
                .I4(1) = HMid(strTmp, a + 186, 1)
                .I4(2) = HMid(strTmp, a + 187, 1)
                .I4_b1 = HMid(strTmp, a + 188, 1)
                .I4_b2 = HMid(strTmp, a + 189, 1)
                .I4(3) = HMid(strTmp, a + 190, 1)
                .I4(4) = HMid(strTmp, a + 191, 1)
                .I4(5) = HMid(strTmp, a + 192, 1)
                .I5(1) = HMid(strTmp, a + 193, 1)
                .I5(2) = HMid(strTmp, a + 194, 1)
                .I5(3) = HMid(strTmp, a + 195, 1)
                .I5(4) = HMid(strTmp, a + 196, 1)
                .I5_d1 = HMid(strTmp, a + 197, 1)
                .I5_d2 = HMid(strTmp, a + 198, 1)
                .I5(5) = HMid(strTmp, a + 199, 1)
                .I5_e1 = HMid(strTmp, a + 200, 1)
                .I5_e2 = HMid(strTmp, a + 201, 1)
                .I5(6) = HMid(strTmp, a + 202, 1)
                .I5(7) = HMid(strTmp, a + 203, 1)
                .J1 = HMid(strTmp, a + 204, 1)
                .K1(1) = HMid(strTmp, a + 205, 1)
                .K1(2) = HMid(strTmp, a + 206, 1)
                .K1(3) = HMid(strTmp, a + 207, 1)
                .K1(4) = HMid(strTmp, a + 208, 1)
                .K1(5) = HMid(strTmp, a + 209, 1)
                .K1(6) = HMid(strTmp, a + 210, 1)
                .K1(7) = HMid(strTmp, a + 211, 1)
                .K1(8) = HMid(strTmp, a + 212, 1)
                .K1(9) = HMid(strTmp, a + 213, 1)
                .K1(10) = HMid(strTmp, a + 214, 1)
                .K1(11) = HMid(strTmp, a + 215, 1)
                .K1(12) = HMid(strTmp, a + 216, 1)
                ' K2 is the last one-character item, at a + 217 = 258.
                .K2 = HMid(strTmp, a + 217, 1)

                ' Tester is read at a + 219 = 260 for twenty characters; position a + 218 is not
                ' read in this layout.
                .Tester = HMid(strTmp, a + 219, 20)

            Else
                ' The second layout repeats the first position by position up to F1(21), at a +
                ' 120 = 161.
                .YoyangKiho = HLeft(strTmp, 8)

                .Gubun = HMid(strTmp, a + 9, 1)
                .Stay = HMid(strTmp, a + 18, 1)
                .Career = HMid(strTmp, a + 19, 1)
                .BPHigh = HMid(strTmp, a + 20, 3)
                .BPLow = HMid(strTmp, a + 23, 3)
                .B1 = HMid(strTmp, a + 26, 1)
                .B2 = HMid(strTmp, a + 27, 1)
                .C1 = HMid(strTmp, a + 28, 1)
                .C2 = HMid(strTmp, a + 29, 1)
                .C3 = HMid(strTmp, a + 30, 1)
                .C4 = HMid(strTmp, a + 31, 1)
                .C5(1) = HMid(strTmp, a + 32, 1)
                .C5(2) = HMid(strTmp, a + 33, 1)
                .C5(3) = HMid(strTmp, a + 34, 1)
                .C5(4) = HMid(strTmp, a + 35, 1)
                .C5(5) = HMid(strTmp, a + 36, 1)
                .C5(6) = HMid(strTmp, a + 37, 1)
                .C5(7) = HMid(strTmp, a + 38, 1)
                .C5(8) = HMid(strTmp, a + 39, 1)
                .C5(9) = HMid(strTmp, a + 40, 1)
                .C5(10) = HMid(strTmp, a + 41, 1)
                .C5(11) = HMid(strTmp, a + 42, 1)
                .C5(12) = HMid(strTmp, a + 43, 1)
                .C5(13) = HMid(strTmp, a + 44, 1)
                .C5(14) = HMid(strTmp, a + 45, 1)
                .C6_a = HMid(strTmp, a + 46, 1)
                .C6_b1 = HMid(strTmp, a + 47, 2)
                .C6_b2 = HMid(strTmp, a + 49, 8)
                .D(1) = HMid(strTmp, a + 57, 1)
                .D(2) = HMid(strTmp, a + 58, 1)
                .D(3) = HMid(strTmp, a + 59, 1)
                .D(4) = HMid(strTmp, a + 60, 1)
                .D(5) = HMid(strTmp, a + 61, 1)
                .D(6) = HMid(strTmp, a + 62, 1)
                .D(7) = HMid(strTmp, a + 63, 1)
                .D(8) = HMid(strTmp, a + 64, 1)
                .D(9) = HMid(strTmp, a + 65, 1)
                .D(10) = HMid(strTmp, a + 66, 1)
                .D11 = HMid(strTmp, a + 67, 1)
                .D12_a = HMid(strTmp, a + 68, 1)
                .D12_b = HMid(strTmp, a + 69, 1)
                .D12_c = HMid(strTmp, a + 70, 1)
                .E1 = HMid(strTmp, a + 71, 1)
                .E2 = HMid(strTmp, a + 72, 1)
                .E3(1) = HMid(strTmp, a + 73, 1)
                .E3(2) = HMid(strTmp, a + 74, 1)
                .E3(3) = HMid(strTmp, a + 75, 1)
                .E3(4) = HMid(strTmp, a + 76, 1)
                .E3(5) = HMid(strTmp, a + 77, 1)
                .E3(6) = HMid(strTmp, a + 78, 1)
                .E3(7) = HMid(strTmp, a + 79, 1)
                .E3(8) = HMid(strTmp, a + 80, 1)
                .F1(1) = HMid(strTmp, a + 81, 1)
                .F1_a1_a = HMid(strTmp, a + 82, 1)
                .F1_a1_b1 = HMid(strTmp, a + 83, 3)
                .F1_a1_b2 = HMid(strTmp, a + 86, 3)
                .F1_a2_a = HMid(strTmp, a + 89, 1)
                .F1_a2_b1 = HMid(strTmp, a + 90, 3)
                .F1_a2_b2 = HMid(strTmp, a + 93, 8)
                .F1(2) = HMid(strTmp, a + 101, 1)
                .F1(3) = HMid(strTmp, a + 102, 1)
                .F1(4) = HMid(strTmp, a + 103, 1)
                .F1(5) = HMid(strTmp, a + 104, 1)
                .F1(6) = HMid(strTmp, a + 105, 1)
                .F1(7) = HMid(strTmp, a + 106, 1)
                .F1(8) = HMid(strTmp, a + 107, 1)
                .F1(9) = HMid(strTmp, a + 108, 1)
                .F1(10) = HMid(strTmp, a + 109, 1)
                .F1(11) = HMid(strTmp, a + 110, 1)
                .F1(12) = HMid(strTmp, a + 111, 1)
                .F1(13) = HMid(strTmp, a + 112, 1)
                .F1(14) = HMid(strTmp, a + 113, 1)
                .F1(15) = HMid(strTmp, a + 114, 1)
                .F1(16) = HMid(strTmp, a + 115, 1)
                .F1(17) = HMid(strTmp, a + 116, 1)
                .F1(18) = HMid(strTmp, a + 117, 1)
                .F1(19) = HMid(strTmp, a + 118, 1)
                .F1(20) = HMid(strTmp, a + 119, 1)
                .F1(21) = HMid(strTmp, a + 120, 1)
                ' Here F1(22) has its own slot at a + 121, which shifts every later field one
                ' position to the right compared with the 265-character layout.
                .F1(22) = HMid(strTmp, a + 121, 1)
                .F1(23) = HMid(strTmp, a + 122, 1)
                .F2(1) = HMid(strTmp, a + 123, 1)
                .F2(2) = HMid(strTmp, a + 124, 1)
                .F2(3) = HMid(strTmp, a + 125, 1)
                .F2(4) = HMid(strTmp, a + 126, 1)
                .F2(5) = HMid(strTmp, a + 127, 1)
                .F2(6) = HMid(strTmp, a + 128, 1)
                .F2(7) = HMid(strTmp, a + 129, 1)
                .F2(8) = HMid(strTmp, a + 130, 1)
                .G1(1) = HMid(strTmp, a + 131, 1)
                .G1(2) = HMid(strTmp, a + 132, 1)
                .G1(3) = HMid(strTmp, a + 133, 1)
                .G1(4) = HMid(strTmp, a + 134, 1)
                .G1(5) = HMid(strTmp, a + 135, 1)
                .G2(1) = HMid(strTmp, a + 136, 1)
                .G2(2) = HMid(strTmp, a + 137, 1)
                .G2(3) = HMid(strTmp, a + 138, 1)
                .G3_a = HMid(strTmp, a + 139, 1)
                .G3_b = HMid(strTmp, a + 140, 1)
                .G4 = HMid(strTmp, a + 141, 1)
                .H1 = HMid(strTmp, a + 142, 1)
                .H21_a = HMid(strTmp, a + 143, 1)
                .H21_b1 = HMid(strTmp, a + 144, 4)
                .H21_b2 = HMid(strTmp, a + 148, 8)
                .H22 = HMid(strTmp, a + 156, 1)
                .H3_a = HMid(strTmp, a + 157, 1)
                ' In this layout H3_b goes through Val, so a non-numeric character becomes 0
                ' instead of being kept as text.
                .H3_b = Val(HMid(strTmp, a + 158, 1))
                .H4_a = HMid(strTmp, a + 159, 1)
                .H4_b = HMid(strTmp, a + 160, 1)
                .I1_a(1) = HMid(strTmp, a + 161, 2)
                .I1_a(2) = HMid(strTmp, a + 163, 2)
                .I1_a(3) = HMid(strTmp, a + 165, 2)
                .I1_a(4) = HMid(strTmp, a + 167, 2)
                .I1_b(1) = HMid(strTmp, a + 169, 2)
                .I1_b(2) = HMid(strTmp, a + 171, 2)
                .I1_b(3) = HMid(strTmp, a + 173, 2)
                .I1_b(4) = HMid(strTmp, a + 175, 2)
                .I2_a = HMid(strTmp, a + 177, 1)
                .I2_b = HMid(strTmp, a + 178, 8)
                .I3 = HMid(strTmp, a + 186, 1)
                .I4(1) = HMid(strTmp, a + 187, 1)
                .I4(2) = HMid(strTmp, a + 188, 1)
                .I4_b1 = HMid(strTmp, a + 189, 1)
                .I4_b2 = HMid(strTmp, a + 190, 1)
                .I4(3) = HMid(strTmp, a + 191, 1)
                .I4(4) = HMid(strTmp, a + 192, 1)
                .I4(5) = HMid(strTmp, a + 193, 1)
                .I5(1) = HMid(strTmp, a + 194, 1)
                .I5(2) = HMid(strTmp, a + 195, 1)
                .I5(3) = HMid(strTmp, a + 196, 1)
                .I5(4) = HMid(strTmp, a + 197, 1)
                .I5_d1 = HMid(strTmp, a + 198, 1)
                .I5_d2 = HMid(strTmp, a + 199, 1)
                .I5(5) = HMid(strTmp, a + 200, 1)
                .I5_e1 = HMid(strTmp, a + 201, 1)
                .I5_e2 = HMid(strTmp, a + 202, 1)
                .I5(6) = HMid(strTmp, a + 203, 1)
                .I5(7) = HMid(strTmp, a + 204, 1)
                .J1 = HMid(strTmp, a + 205, 1)
                .K1(1) = HMid(strTmp, a + 206, 1)
                .K1(2) = HMid(strTmp, a + 207, 1)
                .K1(3) = HMid(strTmp, a + 208, 1)
                .K1(4) = HMid(strTmp, a + 209, 1)
                .K1(5) = HMid(strTmp, a + 210, 1)
                .K1(6) = HMid(strTmp, a + 211, 1)
                .K1(7) = HMid(strTmp, a + 212, 1)
                .K1(8) = HMid(strTmp, a + 213, 1)
                .K1(9) = HMid(strTmp, a + 214, 1)
                .K1(10) = HMid(strTmp, a + 215, 1)
                .K1(11) = HMid(strTmp, a + 216, 1)
                .K1(12) = HMid(strTmp, a + 217, 1)
                ' K2 also goes through Val here, so a blank or non-numeric character stores 0.
                .K2 = Val(HMid(strTmp, a + 218, 1))

                ' Tester starts at a + 220 = 261 in this layout, one position later than in the
                ' 265-character layout.
                .Tester = HMid(strTmp, a + 220, 20)
            End If

            ' Etc2 carries the first date from itR; it is the only Etc field this method fills.
            .Etc2 = Trim(itR.Fymd)
            ' The key is looked up only after Saup, Chart, Yuhyung, Ibymd and Startymd are final,
            ' since ldlAutoSeek receives them. The same values then decide which existing row the
            ' REPLACE below overwrites.
            .Auto = ldlAutoSeek(.Saup, .Chart, .Yuhyung, .Ibymd, .Startymd, "0")
        End With


        ' MySQL's REPLACE INTO deletes any existing row with the same primary or unique key before
        ' inserting, so running the conversion again for the same key rewrites the row instead of
        ' adding a second one.
        strTmp = " REPLACE INTO ltcdrglist "
        strTmp = strTmp & " ( ldl_auto, ldl_ymd, ldl_saup, ldl_chart, ldl_yuhyung, ldl_ibymd, ldl_startymd, ldl_yoyangkiho, ldl_suname, ldl_sex, ldl_nai, ldl_jumin, ldl_byungsil, ldl_gubun, "
        strTmp = strTmp & " ldl_stay, ldl_career, ldl_bphigh, ldl_bplow, ldl_b1, ldl_b2, ldl_c1, ldl_c2, ldl_c3, ldl_c4, ldl_c5_a, ldl_c5_b, ldl_c5_c, ldl_c5_d, ldl_c5_e, ldl_c5_f, ldl_c5_g, "
        strTmp = strTmp & " ldl_c5_h, ldl_c5_i, ldl_c5_j, ldl_c5_k, ldl_c5_l, ldl_c5_m, ldl_c5_n, ldl_c6_a, ldl_c6_b1, ldl_c6_b2, ldl_d1, ldl_d2, ldl_d3, ldl_d4, ldl_d5, ldl_d6, ldl_d7, ldl_d8, "
        strTmp = strTmp & " ldl_d9, ldl_d10, ldl_d11, ldl_d12_a, ldl_d12_b, ldl_d12_c, ldl_e1, ldl_e2, ldl_e3_a, ldl_e3_b, ldl_e3_c, ldl_e3_d, ldl_e3_e, ldl_e3_f, ldl_e3_g, ldl_e3_h, ldl_f1_a, "
        strTmp = strTmp & " ldl_f1_a1_a, ldl_f1_a1_b1, ldl_f1_a1_b2, ldl_f1_a2_a, ldl_f1_a2_b1, ldl_f1_a2_b2, ldl_f1_b, ldl_f1_c, ldl_f1_d, ldl_f1_e, ldl_f1_f, ldl_f1_g, ldl_f1_h, ldl_f1_i, "
        strTmp = strTmp & " ldl_f1_j, ldl_f1_k, ldl_f1_l, ldl_f1_m, ldl_f1_n, ldl_f1_o, ldl_f1_p, ldl_f1_q, ldl_f1_r, ldl_f1_s, ldl_f1_t, ldl_f1_u, ldl_f1_v, ldl_f1_w, ldl_f2_a, ldl_f2_b, ldl_f2_c, "
        strTmp = strTmp & " ldl_f2_d, ldl_f2_e, ldl_f2_f, ldl_f2_g, ldl_f2_h, ldl_g1_a, ldl_g1_b, ldl_g1_c, ldl_g1_d, ldl_g1_e, ldl_g2_a, ldl_g2_b, ldl_g2_c, ldl_g3_a, ldl_g3_b, ldl_g4, ldl_h1, "
        strTmp = strTmp & " ldl_h21_a, ldl_h21_b1, ldl_h21_b2, ldl_h22, ldl_h3_a, ldl_h3_b, ldl_h4_a, ldl_h4_b, ldl_i1_a1, ldl_i1_a2, ldl_i1_a3, ldl_i1_a4, ldl_i1_b1, ldl_i1_b2, ldl_i1_b3, "
        strTmp = strTmp & " ldl_i1_b4, ldl_i2_a, ldl_i2_b, ldl_i3, ldl_i4_a, ldl_i4_b, ldl_i4_b1, ldl_i4_b2, ldl_i4_c, ldl_i4_d, ldl_i4_e, ldl_i5_a, ldl_i5_b, ldl_i5_c, ldl_i5_d, ldl_i5_d1, "
        strTmp = strTmp & " ldl_i5_d2, ldl_i5_e, ldl_i5_e1, ldl_i5_e2, ldl_i5_f, ldl_i5_g, ldl_j1, ldl_k1_a, ldl_k1_b, ldl_k1_c, ldl_k1_d, ldl_k1_e, ldl_k1_f, ldl_k1_g, ldl_k1_h, ldl_k1_i, "
        strTmp = strTmp & " ldl_k1_j, ldl_k1_k, ldl_k1_l, ldl_k2, ldl_tester, ldl_username, ldl_insertdate, ldl_updateuser, ldl_updatedate, ldl_etc1, ldl_etc2, ldl_etc3, ldl_etc4, ldl_etc5, "
        strTmp = strTmp & " ldl_etc6, ldl_etc7, ldl_etc8, ldl_etc9, ldl_etc10, ldl_dc, ldl_dcdate, ldl_dcuser, ldl_insign, ldl_upsign, ldl_dcsign, ldl_incert, ldl_upcert, ldl_dccert, ldl_etc11, "
        strTmp = strTmp & " ldl_etc12, ldl_etc13, ldl_etc14, ldl_etc15, ldl_enctype )"

        ' The text values go in as parameters: Param adds one to the list and returns its name.
        Dim values As New List(Of Object)
        ' Param stores its argument in values and returns a placeholder named after its index, so
        ' the first call gives @p0, the second @p1 and so on. Names match list positions whatever
        ' order the calls are made in.
        Dim Param = Function(value As Object) As String
                        ' The & "" turns Nothing into an empty string, so every stored parameter
                        ' is a string.
                        values.Add(value & "")
                        Return "@p" & (values.Count - 1)
                    End Function

        strTmp = strTmp & " VALUES ( "
        ' Auto is written as a bare number, not a parameter.
        strTmp = strTmp & " " & uLDLRec.Auto & ", " & Param(uLDLRec.Ymd) & ", " & Param(uLDLRec.Saup) & ", " & Param(uLDLRec.Chart) & ", " & Param(uLDLRec.Yuhyung) & ", " & Param(uLDLRec.Ibymd) & ", " & Param(uLDLRec.Startymd) & ", "
        ' Jumin is not parameterized: the text returned by Encryptsql is placed directly in the
        ' statement.
        strTmp = strTmp & " " & Param(uLDLRec.YoyangKiho) & ", " & Param(uLDLRec.Suname) & ", " & Param(uLDLRec.Sex) & ", " & Param(uLDLRec.Nai) & ", " & Encryptsql(uLDLRec.Jumin) & ", " & Param(uLDLRec.Byungsil) & ", "
        ' BPHigh, BPLow and B1, like most single-character items below, are written as bare
        ' literals rather than parameters, so each must hold numeric text for the VALUES list to
        ' stay valid.
        strTmp = strTmp & " " & Param(uLDLRec.Gubun) & ", " & Param(uLDLRec.Stay) & ", " & Param(uLDLRec.Career) & ", " & uLDLRec.BPHigh & ", " & uLDLRec.BPLow & ", " & uLDLRec.B1 & ", " & Param(uLDLRec.B2) & ", " & Param(uLDLRec.C1) & ", " & Param(uLDLRec.C2) & ", "
        ' C5(1) to C5(14) go to ldl_c5_a to ldl_c5_n in order. Lettered columns follow array
        ' indexes the same way for D, E3, F1, F2, G1, G2, I4, I5 and K1.
        strTmp = strTmp & " " & Param(uLDLRec.C3) & ", " & Param(uLDLRec.C4) & ", " & Param(uLDLRec.C5(1)) & ", " & Param(uLDLRec.C5(2)) & ", " & Param(uLDLRec.C5(3)) & ", " & Param(uLDLRec.C5(4)) & ", " & Param(uLDLRec.C5(5)) & ", " & Param(uLDLRec.C5(6)) & ", " & Param(uLDLRec.C5(7)) & ", "
        ' C6_b1 is a two-character slice written as a bare literal, while C6_b2 goes through
        ' Param.
        strTmp = strTmp & " " & Param(uLDLRec.C5(8)) & ", " & Param(uLDLRec.C5(9)) & ", " & Param(uLDLRec.C5(10)) & ", " & Param(uLDLRec.C5(11)) & ", " & Param(uLDLRec.C5(12)) & ", " & Param(uLDLRec.C5(13)) & ", " & Param(uLDLRec.C5(14)) & ", " & Param(uLDLRec.C6_a) & ", " & uLDLRec.C6_b1 & ", "
        strTmp = strTmp & " " & Param(uLDLRec.C6_b2) & ", " & uLDLRec.D(1) & ", " & uLDLRec.D(2) & ", " & uLDLRec.D(3) & ", " & uLDLRec.D(4) & ", " & uLDLRec.D(5) & ", " & uLDLRec.D(6) & ", " & uLDLRec.D(7) & ", " & uLDLRec.D(8) & ", " & uLDLRec.D(9) & ", "
        strTmp = strTmp & " " & uLDLRec.D(10) & ", " & uLDLRec.D11 & ", " & uLDLRec.D12_a & ", " & uLDLRec.D12_b & ", " & uLDLRec.D12_c & ", " & uLDLRec.E1 & ", " & uLDLRec.E2 & ", " & uLDLRec.E3(1) & ", " & uLDLRec.E3(2) & ", " & uLDLRec.E3(3) & ", "
        strTmp = strTmp & " " & uLDLRec.E3(4) & ", " & uLDLRec.E3(5) & ", " & uLDLRec.E3(6) & ", " & uLDLRec.E3(7) & ", " & uLDLRec.E3(8) & ", " & uLDLRec.F1(1) & ", " & Param(uLDLRec.F1_a1_a) & ", " & uLDLRec.F1_a1_b1 & ", " & uLDLRec.F1_a1_b2 & ", "
        ' F1(1) maps to ldl_f1_a and F1(2) to F1(23) map to ldl_f1_b through ldl_f1_w. The F1_a1
        ' and F1_a2 subfields sit between them in the column list.
        strTmp = strTmp & " " & Param(uLDLRec.F1_a2_a) & ", " & uLDLRec.F1_a2_b1 & ", " & Param(uLDLRec.F1_a2_b2) & ", " & uLDLRec.F1(2) & ", " & uLDLRec.F1(3) & ", " & uLDLRec.F1(4) & ", " & uLDLRec.F1(5) & ", " & uLDLRec.F1(6) & ", " & uLDLRec.F1(7) & ", "
        strTmp = strTmp & " " & uLDLRec.F1(8) & ", " & uLDLRec.F1(9) & ", " & uLDLRec.F1(10) & ", " & uLDLRec.F1(11) & ", " & uLDLRec.F1(12) & ", " & uLDLRec.F1(13) & ", " & uLDLRec.F1(14) & ", " & uLDLRec.F1(15) & ", " & uLDLRec.F1(16) & ", "
        strTmp = strTmp & " " & uLDLRec.F1(17) & ", " & uLDLRec.F1(18) & ", " & uLDLRec.F1(19) & ", " & uLDLRec.F1(20) & ", " & uLDLRec.F1(21) & ", " & uLDLRec.F1(22) & ", " & uLDLRec.F1(23) & ", " & uLDLRec.F2(1) & ", " & uLDLRec.F2(2) & ", " & uLDLRec.F2(3) & ", "
        strTmp = strTmp & " " & uLDLRec.F2(4) & ", " & uLDLRec.F2(5) & ", " & uLDLRec.F2(6) & ", " & uLDLRec.F2(7) & ", " & uLDLRec.F2(8) & ", " & uLDLRec.G1(1) & ", " & uLDLRec.G1(2) & ", " & uLDLRec.G1(3) & ", " & uLDLRec.G1(4) & ", " & uLDLRec.G1(5) & ", "
        ' Of the H21 group, H21_a and H21_b1 are written as bare literals and only the 8-character
        ' H21_b2 is parameterized.
        strTmp = strTmp & " " & uLDLRec.G2(1) & ", " & uLDLRec.G2(2) & ", " & uLDLRec.G2(3) & ", " & uLDLRec.G3_a & ", " & uLDLRec.G3_b & ", " & uLDLRec.G4 & ", " & uLDLRec.H1 & ", " & uLDLRec.H21_a & ", " & uLDLRec.H21_b1 & ", " & Param(uLDLRec.H21_b2) & ", "
        ' H4_a and H4_b are parameterized while the H1 to H3 items are not.
        strTmp = strTmp & " " & uLDLRec.H22 & ", " & uLDLRec.H3_a & ", " & uLDLRec.H3_b & ", " & Param(uLDLRec.H4_a) & ", " & Param(uLDLRec.H4_b) & ", " & uLDLRec.I1_a(1) & ", " & uLDLRec.I1_a(2) & ", " & uLDLRec.I1_a(3) & ", " & uLDLRec.I1_a(4) & ", "
        strTmp = strTmp & " " & uLDLRec.I1_b(1) & ", " & uLDLRec.I1_b(2) & ", " & uLDLRec.I1_b(3) & ", " & uLDLRec.I1_b(4) & ", " & uLDLRec.I2_a & ", " & Param(uLDLRec.I2_b) & ", " & uLDLRec.I3 & ", " & uLDLRec.I4(1) & ", " & uLDLRec.I4(2) & ", " & uLDLRec.I4_b1 & ", "
        strTmp = strTmp & " " & uLDLRec.I4_b2 & ", " & uLDLRec.I4(3) & ", " & uLDLRec.I4(4) & ", " & uLDLRec.I4(5) & ", " & uLDLRec.I5(1) & ", " & uLDLRec.I5(2) & ", " & uLDLRec.I5(3) & ", " & uLDLRec.I5(4) & ", " & uLDLRec.I5_d1 & ", " & uLDLRec.I5_d2 & ", "
        strTmp = strTmp & " " & uLDLRec.I5(5) & ", " & uLDLRec.I5_e1 & ", " & uLDLRec.I5_e2 & ", " & uLDLRec.I5(6) & ", " & uLDLRec.I5(7) & ", " & uLDLRec.J1 & ", " & uLDLRec.K1(1) & ", " & uLDLRec.K1(2) & ", " & uLDLRec.K1(3) & ", " & uLDLRec.K1(4) & ", "
        strTmp = strTmp & " " & uLDLRec.K1(5) & ", " & uLDLRec.K1(6) & ", " & uLDLRec.K1(7) & ", " & uLDLRec.K1(8) & ", " & uLDLRec.K1(9) & ", " & uLDLRec.K1(10) & ", " & uLDLRec.K1(11) & ", " & uLDLRec.K1(12) & ", " & uLDLRec.K2 & ", "
        ' Tester is written twice, to ldl_tester and ldl_username, which creates two separate
        ' parameters. The insert time comes from the server clock as a 14-digit yyyymmddhhmmss
        ' string, and the update user and date start empty.
        strTmp = strTmp & " " & Param(uLDLRec.Tester) & ", " & Param(uLDLRec.Tester) & ", DATE_FORMAT(now(),'%Y%m%d%H%i%s'), '', '', " & Param(uLDLRec.Etc1) & ", " & Param(uLDLRec.Etc2) & ", " & Param(uLDLRec.Etc3) & ", "
        ' The discharge flag starts as '0' with its date and user empty. The three sign columns
        ' are written as SQL NULL rather than empty strings.
        strTmp = strTmp & " " & Param(uLDLRec.Etc4) & ", " & Param(uLDLRec.Etc5) & ", " & Param(uLDLRec.Etc6) & ", " & Param(uLDLRec.Etc7) & ", " & Param(uLDLRec.Etc8) & ", " & Param(uLDLRec.Etc9) & ", " & Param(uLDLRec.Etc10) & ", '0', '', '', NULL, NULL, NULL, "
        ' Only the insert certificate comes from the record. The update and discharge certificates
        ' start empty, and ldl_enctype takes the shared WSREC.Setup237 setting.
        strTmp = strTmp & " " & Param(uLDLRec.inCert) & ", '', '', " & Param(uLDLRec.Etc11) & ", " & Param(uLDLRec.Etc12) & ", " & Param(uLDLRec.Etc13) & ", " & Param(uLDLRec.Etc14) & ", " & Param(uLDLRec.Etc15) & ", " & Param(WSREC.Setup237) & " ) "

        ' The parameter array is passed with the SQL, so each @pN placeholder is bound to
        ' values(N) when the statement runs.
        My_EXECUTE(myCon, strTmp, WSREC.DBDir, values.ToArray())
        dt = Nothing
    End Sub
End Class
