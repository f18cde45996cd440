' Builds a nixTalmeroRecord for frmOtherType12 from one DataRow by copying columns by name into
' the record's fields. The row is only read, and the filled record is returned to whichever form
' code calls nixTalmeroReadFromDr. The record is reset through Initialize before anything is
' copied. It is then filled in a fixed order: the shared fields first, then slot blocks 1 through
' 5, each block reading the same column names with its slot number appended. Text columns pass
' through a null-tolerant trim, while the other columns are copied as stored.
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread.Model
Imports FarPoint.Win.Spread
Partial Public Class frmOtherType12
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Copies one medicine master row into a nixTalmeroRecord: the shared fields first, then five
    ''' per-slot entries in nmsR(1) to nmsR(5). The row must hold every column named below,
    ''' including all five slots even when a medicine uses fewer, because DataRow.Item throws an
    ''' ArgumentException for an unknown column name and the whole read fails.
    ''' </summary>
    Private Function nixTalmeroReadFromDr(dR As DataRow) As nixTalmeroRecord

        ' The result is built in the function's implicit return variable, which VB names after the
        ' function, so there is no Return statement. Initialize runs first because every later
        ' line writes into that variable, and the nmsR(1) to nmsR(5) assignments depend on the
        ' state it leaves.
        nixTalmeroReadFromDr.Initialize()

        ' Text columns use Trim(x & ""). VB's & operator turns DBNull into an empty string, so a
        ' null column yields "" instead of raising an exception. Trim then drops padding, so "A01
        ' " becomes "A01".
        nixTalmeroReadFromDr.Code = Trim(dR.Item("Code") & "")
        ' No, Br1 to Br7, Nc, Fixs, Tn1 and Tn2 are copied without the & "" guard, so a DBNull in
        ' these columns is not turned into text. The assignment then depends on the target field's
        ' type accepting the raw value, so the row should carry real values here.
        nixTalmeroReadFromDr.No = dR.Item("No")
        nixTalmeroReadFromDr.Unit = Trim(dR.Item("Unit") & "")
        nixTalmeroReadFromDr.Br1 = dR.Item("Br1")
        nixTalmeroReadFromDr.Br2 = dR.Item("Br2")
        nixTalmeroReadFromDr.Br3 = dR.Item("Br3")
        nixTalmeroReadFromDr.Br4 = dR.Item("Br4")
        nixTalmeroReadFromDr.Br5 = dR.Item("Br5")
        nixTalmeroReadFromDr.Br6 = dR.Item("Br6")
        nixTalmeroReadFromDr.Br7 = dR.Item("Br7")
        nixTalmeroReadFromDr.Nc = dR.Item("Nc")
        nixTalmeroReadFromDr.Fixs = dR.Item("Fixs")
        nixTalmeroReadFromDr.Tn1 = dR.Item("Tn1")
        nixTalmeroReadFromDr.Tn2 = dR.Item("Tn2")
        nixTalmeroReadFromDr.Deche = Trim(dR.Item("Deche") & "")
        nixTalmeroReadFromDr.Junmun = Trim(dR.Item("Junmun") & "")
        nixTalmeroReadFromDr.sw_Sigan = Trim(dR.Item("sw_Sigan") & "")
        nixTalmeroReadFromDr.sw_Nai = Trim(dR.Item("sw_Nai") & "")
        nixTalmeroReadFromDr.sw_Hengwi = Trim(dR.Item("sw_Hengwi") & "")
        nixTalmeroReadFromDr.sw_Wonwe = Trim(dR.Item("sw_Wonwe") & "")
        nixTalmeroReadFromDr.sw_Chonggu = Trim(dR.Item("sw_Chonggu") & "")
        nixTalmeroReadFromDr.sw_Etc = Trim(dR.Item("sw_Etc") & "")
        ' sw_Cdate is kept as trimmed text rather than parsed, so whatever format the column
        ' stores passes through unchanged.
        nixTalmeroReadFromDr.sw_Cdate = Trim(dR.Item("sw_Cdate") & "")
        ' Adrg, Dementia and JTMemo are likewise copied as stored, with no trimming or null
        ' handling.
        nixTalmeroReadFromDr.Adrg = dR.Item("Adrg")
        nixTalmeroReadFromDr.Dementia = dR.Item("Dementia")
        nixTalmeroReadFromDr.JTMemo = dR.Item("JTMemo")

        ' Slot 1 begins here. Each per-slot column name is the field name with the slot digit
        ' appended, so pCode1 feeds nmsR(1).pCode. The record's fields keep their own spelling:
        ' Dcode is read from dCode1, and DataRow.Item matches either spelling.
        nixTalmeroReadFromDr.nmsR(1).pCode = Trim(dR.Item("pCode1") & "")
        nixTalmeroReadFromDr.nmsR(1).Dcode = Trim(dR.Item("dCode1") & "")
        nixTalmeroReadFromDr.nmsR(1).Age = Trim(dR.Item("Age1") & "")
        nixTalmeroReadFromDr.nmsR(1).Dos = Trim(dR.Item("Dos1") & "")
        nixTalmeroReadFromDr.nmsR(1).Day = Trim(dR.Item("Day1") & "")
        nixTalmeroReadFromDr.nmsR(1).Jg = Trim(dR.Item("Jg1") & "")
        nixTalmeroReadFromDr.nmsR(1).Jk = Trim(dR.Item("Jk1") & "")
        ' Where the field name already ends in a digit, the slot digit goes after it. Price11 is
        ' Price1 of slot 1 and Price21 is Price2 of slot 1, while Price12 further down is Price1
        ' of slot 2. These prices are copied untrimmed and without the null guard.
        nixTalmeroReadFromDr.nmsR(1).Price1 = dR.Item("Price11")
        nixTalmeroReadFromDr.nmsR(1).Price2 = dR.Item("Price21")
        nixTalmeroReadFromDr.nmsR(1).Price3 = dR.Item("Price31")
        nixTalmeroReadFromDr.nmsR(1).Price4 = dR.Item("Price41")
        nixTalmeroReadFromDr.nmsR(1).Price5 = dR.Item("Price51")
        nixTalmeroReadFromDr.nmsR(1).nmK = Trim(dR.Item("nmK1") & "")
        nixTalmeroReadFromDr.nmsR(1).nmE = Trim(dR.Item("nmE1") & "")
        nixTalmeroReadFromDr.nmsR(1).yCode = Trim(dR.Item("Ycode1") & "")
        nixTalmeroReadFromDr.nmsR(1).Tt = Trim(dR.Item("Tt1") & "")
        nixTalmeroReadFromDr.nmsR(1).Comp = Trim(dR.Item("Comp1") & "")
        nixTalmeroReadFromDr.nmsR(1).Sungbun = Trim(dR.Item("Sungbun1") & "")
        nixTalmeroReadFromDr.nmsR(1).durSw = Trim(dR.Item("durSw1") & "")
        ' durAge and durAgeSw are copied as stored, unlike durSw just above, which goes through
        ' the trimming guard.
        nixTalmeroReadFromDr.nmsR(1).durAge = dR.Item("durAge1")
        nixTalmeroReadFromDr.nmsR(1).durAgeSw = dR.Item("durAgeSw1")
        ' Br11 to Br71 are the slot's own Br1 to Br7, separate from the shared Br1 to Br7 columns
        ' read near the top. For example, Br11 is Br1 of slot 1, not an eleventh column.
        nixTalmeroReadFromDr.nmsR(1).Br1 = dR.Item("Br11")
        nixTalmeroReadFromDr.nmsR(1).Br2 = dR.Item("Br21")
        nixTalmeroReadFromDr.nmsR(1).Br3 = dR.Item("Br31")
        nixTalmeroReadFromDr.nmsR(1).Br4 = dR.Item("Br41")
        nixTalmeroReadFromDr.nmsR(1).Br5 = dR.Item("Br51")
        nixTalmeroReadFromDr.nmsR(1).Br6 = dR.Item("Br61")
        nixTalmeroReadFromDr.nmsR(1).Br7 = dR.Item("Br71")
        nixTalmeroReadFromDr.nmsR(1).Surgical = dR.Item("Surgical1")
        nixTalmeroReadFromDr.nmsR(1).Thoracic = dR.Item("Thoracic1")
        nixTalmeroReadFromDr.nmsR(1).RTLP = dR.Item("RTLP1")

        ' AskUnit is read last in each slot block, and every block follows the same column order.
        ' A new per-slot field must therefore be added to all five blocks, with the matching
        ' digits 1 to 5.
        nixTalmeroReadFromDr.nmsR(1).AskUnit = Trim(dR.Item("AskUnit1") & "")

        ' Slot 2 repeats slot 1's mapping with suffix 2; for example, Price3 of slot 2 comes from
        ' Price32 and Br7 of slot 2 from Br72.
        nixTalmeroReadFromDr.nmsR(2).pCode = Trim(dR.Item("pCode2") & "")
        nixTalmeroReadFromDr.nmsR(2).Dcode = Trim(dR.Item("dCode2") & "")
        nixTalmeroReadFromDr.nmsR(2).Age = Trim(dR.Item("Age2") & "")
        nixTalmeroReadFromDr.nmsR(2).Dos = Trim(dR.Item("Dos2") & "")
        nixTalmeroReadFromDr.nmsR(2).Day = Trim(dR.Item("Day2") & "")
        nixTalmeroReadFromDr.nmsR(2).Jg = Trim(dR.Item("Jg2") & "")
        nixTalmeroReadFromDr.nmsR(2).Jk = Trim(dR.Item("Jk2") & "")
        nixTalmeroReadFromDr.nmsR(2).Price1 = dR.Item("Price12")
        nixTalmeroReadFromDr.nmsR(2).Price2 = dR.Item("Price22")
        nixTalmeroReadFromDr.nmsR(2).Price3 = dR.Item("Price32")
        nixTalmeroReadFromDr.nmsR(2).Price4 = dR.Item("Price42")
        nixTalmeroReadFromDr.nmsR(2).Price5 = dR.Item("Price52")
        nixTalmeroReadFromDr.nmsR(2).nmK = Trim(dR.Item("nmK2") & "")
        nixTalmeroReadFromDr.nmsR(2).nmE = Trim(dR.Item("nmE2") & "")
        nixTalmeroReadFromDr.nmsR(2).yCode = Trim(dR.Item("Ycode2") & "")
        nixTalmeroReadFromDr.nmsR(2).Tt = Trim(dR.Item("Tt2") & "")
        nixTalmeroReadFromDr.nmsR(2).Comp = Trim(dR.Item("Comp2") & "")
        nixTalmeroReadFromDr.nmsR(2).Sungbun = Trim(dR.Item("Sungbun2") & "")
        nixTalmeroReadFromDr.nmsR(2).durSw = Trim(dR.Item("durSw2") & "")
        nixTalmeroReadFromDr.nmsR(2).durAge = dR.Item("durAge2")
        nixTalmeroReadFromDr.nmsR(2).durAgeSw = dR.Item("durAgeSw2")
        nixTalmeroReadFromDr.nmsR(2).Br1 = dR.Item("Br12")
        nixTalmeroReadFromDr.nmsR(2).Br2 = dR.Item("Br22")
        nixTalmeroReadFromDr.nmsR(2).Br3 = dR.Item("Br32")
        nixTalmeroReadFromDr.nmsR(2).Br4 = dR.Item("Br42")
        nixTalmeroReadFromDr.nmsR(2).Br5 = dR.Item("Br52")
        nixTalmeroReadFromDr.nmsR(2).Br6 = dR.Item("Br62")
        nixTalmeroReadFromDr.nmsR(2).Br7 = dR.Item("Br72")
        nixTalmeroReadFromDr.nmsR(2).Surgical = dR.Item("Surgical2")
        nixTalmeroReadFromDr.nmsR(2).Thoracic = dR.Item("Thoracic2")
        nixTalmeroReadFromDr.nmsR(2).RTLP = dR.Item("RTLP2")

        nixTalmeroReadFromDr.nmsR(2).AskUnit = Trim(dR.Item("AskUnit2") & "")

        ' Slot 3 follows the same pattern with suffix 3; Br53 is Br5 of slot 3, and Price13 is
        ' Price1 of slot 3.
        nixTalmeroReadFromDr.nmsR(3).pCode = Trim(dR.Item("pCode3") & "")
        nixTalmeroReadFromDr.nmsR(3).Dcode = Trim(dR.Item("dCode3") & "")
        nixTalmeroReadFromDr.nmsR(3).Age = Trim(dR.Item("Age3") & "")
        nixTalmeroReadFromDr.nmsR(3).Dos = Trim(dR.Item("Dos3") & "")
        nixTalmeroReadFromDr.nmsR(3).Day = Trim(dR.Item("Day3") & "")
        nixTalmeroReadFromDr.nmsR(3).Jg = Trim(dR.Item("Jg3") & "")
        nixTalmeroReadFromDr.nmsR(3).Jk = Trim(dR.Item("Jk3") & "")
        nixTalmeroReadFromDr.nmsR(3).Price1 = dR.Item("Price13")
        nixTalmeroReadFromDr.nmsR(3).Price2 = dR.Item("Price23")
        nixTalmeroReadFromDr.nmsR(3).Price3 = dR.Item("Price33")
        nixTalmeroReadFromDr.nmsR(3).Price4 = dR.Item("Price43")
        nixTalmeroReadFromDr.nmsR(3).Price5 = dR.Item("Price53")
        nixTalmeroReadFromDr.nmsR(3).nmK = Trim(dR.Item("nmK3") & "")
        nixTalmeroReadFromDr.nmsR(3).nmE = Trim(dR.Item("nmE3") & "")
        nixTalmeroReadFromDr.nmsR(3).yCode = Trim(dR.Item("Ycode3") & "")
        nixTalmeroReadFromDr.nmsR(3).Tt = Trim(dR.Item("Tt3") & "")
        nixTalmeroReadFromDr.nmsR(3).Comp = Trim(dR.Item("Comp3") & "")
        nixTalmeroReadFromDr.nmsR(3).Sungbun = Trim(dR.Item("Sungbun3") & "")
        nixTalmeroReadFromDr.nmsR(3).durSw = Trim(dR.Item("durSw3") & "")
        nixTalmeroReadFromDr.nmsR(3).durAge = dR.Item("durAge3")
        nixTalmeroReadFromDr.nmsR(3).durAgeSw = dR.Item("durAgeSw3")
        nixTalmeroReadFromDr.nmsR(3).Br1 = dR.Item("Br13")
        nixTalmeroReadFromDr.nmsR(3).Br2 = dR.Item("Br23")
        nixTalmeroReadFromDr.nmsR(3).Br3 = dR.Item("Br33")
        nixTalmeroReadFromDr.nmsR(3).Br4 = dR.Item("Br43")
        nixTalmeroReadFromDr.nmsR(3).Br5 = dR.Item("Br53")
        nixTalmeroReadFromDr.nmsR(3).Br6 = dR.Item("Br63")
        nixTalmeroReadFromDr.nmsR(3).Br7 = dR.Item("Br73")
        nixTalmeroReadFromDr.nmsR(3).Surgical = dR.Item("Surgical3")
        nixTalmeroReadFromDr.nmsR(3).Thoracic = dR.Item("Thoracic3")
        nixTalmeroReadFromDr.nmsR(3).RTLP = dR.Item("RTLP3")

        nixTalmeroReadFromDr.nmsR(3).AskUnit = Trim(dR.Item("AskUnit3") & "")

        ' Slot 4 follows the same pattern with suffix 4; Price44 is Price4 of slot 4.
        nixTalmeroReadFromDr.nmsR(4).pCode = Trim(dR.Item("pCode4") & "")
        nixTalmeroReadFromDr.nmsR(4).Dcode = Trim(dR.Item("dCode4") & "")
        nixTalmeroReadFromDr.nmsR(4).Age = Trim(dR.Item("Age4") & "")
        nixTalmeroReadFromDr.nmsR(4).Dos = Trim(dR.Item("Dos4") & "")
        nixTalmeroReadFromDr.nmsR(4).Day = Trim(dR.Item("Day4") & "")
        nixTalmeroReadFromDr.nmsR(4).Jg = Trim(dR.Item("Jg4") & "")
        nixTalmeroReadFromDr.nmsR(4).Jk = Trim(dR.Item("Jk4") & "")
        nixTalmeroReadFromDr.nmsR(4).Price1 = dR.Item("Price14")
        nixTalmeroReadFromDr.nmsR(4).Price2 = dR.Item("Price24")
        nixTalmeroReadFromDr.nmsR(4).Price3 = dR.Item("Price34")
        nixTalmeroReadFromDr.nmsR(4).Price4 = dR.Item("Price44")
        nixTalmeroReadFromDr.nmsR(4).Price5 = dR.Item("Price54")
        nixTalmeroReadFromDr.nmsR(4).nmK = Trim(dR.Item("nmK4") & "")
        nixTalmeroReadFromDr.nmsR(4).nmE = Trim(dR.Item("nmE4") & "")
        nixTalmeroReadFromDr.nmsR(4).yCode = Trim(dR.Item("Ycode4") & "")
        nixTalmeroReadFromDr.nmsR(4).Tt = Trim(dR.Item("Tt4") & "")
        nixTalmeroReadFromDr.nmsR(4).Comp = Trim(dR.Item("Comp4") & "")
        nixTalmeroReadFromDr.nmsR(4).Sungbun = Trim(dR.Item("Sungbun4") & "")
        nixTalmeroReadFromDr.nmsR(4).durSw = Trim(dR.Item("durSw4") & "")
        nixTalmeroReadFromDr.nmsR(4).durAge = dR.Item("durAge4")
        nixTalmeroReadFromDr.nmsR(4).durAgeSw = dR.Item("durAgeSw4")
        nixTalmeroReadFromDr.nmsR(4).Br1 = dR.Item("Br14")
        nixTalmeroReadFromDr.nmsR(4).Br2 = dR.Item("Br24")
        nixTalmeroReadFromDr.nmsR(4).Br3 = dR.Item("Br34")
        nixTalmeroReadFromDr.nmsR(4).Br4 = dR.Item("Br44")
        nixTalmeroReadFromDr.nmsR(4).Br5 = dR.Item("Br54")
        nixTalmeroReadFromDr.nmsR(4).Br6 = dR.Item("Br64")
        nixTalmeroReadFromDr.nmsR(4).Br7 = dR.Item("Br74")
        nixTalmeroReadFromDr.nmsR(4).Surgical = dR.Item("Surgical4")
        nixTalmeroReadFromDr.nmsR(4).Thoracic = dR.Item("Thoracic4")
        nixTalmeroReadFromDr.nmsR(4).RTLP = dR.Item("RTLP4")

        nixTalmeroReadFromDr.nmsR(4).AskUnit = Trim(dR.Item("AskUnit4") & "")

        ' Slot 5 is the last block. Only indices 1 to 5 of nmsR are written, so index 0, which
        ' every VB array has, keeps whatever Initialize left in it.
        nixTalmeroReadFromDr.nmsR(5).pCode = Trim(dR.Item("pCode5") & "")
        nixTalmeroReadFromDr.nmsR(5).Dcode = Trim(dR.Item("dCode5") & "")
        nixTalmeroReadFromDr.nmsR(5).Age = Trim(dR.Item("Age5") & "")
        nixTalmeroReadFromDr.nmsR(5).Dos = Trim(dR.Item("Dos5") & "")
        nixTalmeroReadFromDr.nmsR(5).Day = Trim(dR.Item("Day5") & "")
        nixTalmeroReadFromDr.nmsR(5).Jg = Trim(dR.Item("Jg5") & "")
        nixTalmeroReadFromDr.nmsR(5).Jk = Trim(dR.Item("Jk5") & "")
        nixTalmeroReadFromDr.nmsR(5).Price1 = dR.Item("Price15")
        nixTalmeroReadFromDr.nmsR(5).Price2 = dR.Item("Price25")
        nixTalmeroReadFromDr.nmsR(5).Price3 = dR.Item("Price35")
        nixTalmeroReadFromDr.nmsR(5).Price4 = dR.Item("Price45")
        nixTalmeroReadFromDr.nmsR(5).Price5 = dR.Item("Price55")
        nixTalmeroReadFromDr.nmsR(5).nmK = Trim(dR.Item("nmK5") & "")
        nixTalmeroReadFromDr.nmsR(5).nmE = Trim(dR.Item("nmE5") & "")
        ' This name is spelled ycode5 in lower case, while the other slots use Ycode. DataRow.Item
        ' looks columns up case-insensitively when no two columns differ only by case, so it still
        ' matches a column spelled Ycode5.
        nixTalmeroReadFromDr.nmsR(5).yCode = Trim(dR.Item("ycode5") & "")
        nixTalmeroReadFromDr.nmsR(5).Tt = Trim(dR.Item("Tt5") & "")
        nixTalmeroReadFromDr.nmsR(5).Comp = Trim(dR.Item("Comp5") & "")
        nixTalmeroReadFromDr.nmsR(5).Sungbun = Trim(dR.Item("Sungbun5") & "")
        nixTalmeroReadFromDr.nmsR(5).durSw = Trim(dR.Item("durSw5") & "")
        nixTalmeroReadFromDr.nmsR(5).durAge = dR.Item("durAge5")
        nixTalmeroReadFromDr.nmsR(5).durAgeSw = dR.Item("durAgeSw5")
        nixTalmeroReadFromDr.nmsR(5).Br1 = dR.Item("Br15")
        nixTalmeroReadFromDr.nmsR(5).Br2 = dR.Item("Br25")
        nixTalmeroReadFromDr.nmsR(5).Br3 = dR.Item("Br35")
        nixTalmeroReadFromDr.nmsR(5).Br4 = dR.Item("Br45")
        nixTalmeroReadFromDr.nmsR(5).Br5 = dR.Item("Br55")
        nixTalmeroReadFromDr.nmsR(5).Br6 = dR.Item("Br65")
        nixTalmeroReadFromDr.nmsR(5).Br7 = dR.Item("Br75")
        nixTalmeroReadFromDr.nmsR(5).Surgical = dR.Item("Surgical5")
        nixTalmeroReadFromDr.nmsR(5).Thoracic = dR.Item("Thoracic5")
        nixTalmeroReadFromDr.nmsR(5).RTLP = dR.Item("RTLP5")

        ' After this last assignment the function ends, and the filled record is handed back
        ' through the implicit return variable.
        nixTalmeroReadFromDr.nmsR(5).AskUnit = Trim(dR.Item("AskUnit5") & "")
    End Function

End Class
