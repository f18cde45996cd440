' Reads one data row that holds thirty numbered sets of columns and returns them as a 1-based
' array of thirty nixGroupSubRecord values for the op12 form. The single function loops i from 1
' to 30. A Select Case on i picks the column names that end in i, copies seven fields into one
' reused working record, and stores that record at nG(i). The three text columns are made
' null-tolerant by appending an empty string and then trimmed, while the other four are assigned
' from the row as they are. The row must hold all 210 suffixed columns, because each pass reads
' its seven columns by name.
Partial Public Class frmOtherType12
    Inherits DevComponents.DotNetBar.OfficeForm

    '6군 작부체계(op12)
    '취사와 약탕은 남/녀별로 범위가 틀림 
    '(해당되면 성별 조건으로 범위가 2개로나뉜다)
    Private Function nixGroupSubReadFromDr(ByVal dR As DataRow) As nixGroupSubRecord()
        ' Declared with upper bound 30, so the array has 31 slots, 0 to 30. The loop fills only 1
        ' through 30, and slot 0 keeps the default value of nixGroupSubRecord, so readers of the
        ' result must start at index 1.
        Dim nG(30) As nixGroupSubRecord
        ' One working record serves every pass; it is reset and then fully repopulated before each
        ' store into nG.
        Dim Tmp_nixGroupSub As nixGroupSubRecord

        ' The range 1 to 30 matches the Case labels exactly, so every pass lands in one branch and
        ' none needs a Case Else. Widening the loop without adding cases would store the record as
        ' Initialize leaves it, with no row data.
        For i As Integer = 1 To 30
            ' Called before the Select so that each pass starts from the state Initialize sets
            ' rather than from the values left by the previous index.
            Tmp_nixGroupSub.Initialize()
            '적용 48개월
            Select Case i
                Case 1 '식사
                    ' Appending an empty string before Trim turns a DBNull cell into an empty
                    ' string instead of an error. Trim then strips leading and trailing spaces, so
                    ' a stored value of ' X1 ' becomes 'X1'.
                    Tmp_nixGroupSub.Code = Trim(dR("Code1") & "")
                    Tmp_nixGroupSub.Nm = Trim(dR("nm1") & "")
                    ' Dos, Day, Sw and Bun take the cell value directly, without the empty-string
                    ' guard used for the text fields, so their conversion depends on the record's
                    ' field types and on the cell holding a usable value.
                    Tmp_nixGroupSub.Dos = dR("Dos1")
                    Tmp_nixGroupSub.Day = dR("Day1")
                    ' Yb gets the same null-to-empty and trim treatment as Code and Nm; these
                    ' three are the only fields treated this way.
                    Tmp_nixGroupSub.Yb = Trim(dR("yb1") & "")
                    Tmp_nixGroupSub.Sw = dR("sw1")
                    Tmp_nixGroupSub.Bun = dR("bun1")
                Case 2 '상시위생
                    Tmp_nixGroupSub.Code = Trim(dR("Code2") & "")
                    Tmp_nixGroupSub.Nm = Trim(dR("nm2") & "")
                    Tmp_nixGroupSub.Dos = dR("Dos2")
                    Tmp_nixGroupSub.Day = dR("Day2")
                    Tmp_nixGroupSub.Yb = Trim(dR("yb2") & "")
                    Tmp_nixGroupSub.Sw = dR("sw2")
                    Tmp_nixGroupSub.Bun = dR("bun2")
                Case 3 '취사
                    ' Index 3 is one of the sets the header note ties to a sex-based split. The
                    ' function itself applies no sex condition here and reads Code3 through bun3
                    ' like any other index.
                    Tmp_nixGroupSub.Code = Trim(dR("Code3") & "")
                    Tmp_nixGroupSub.Nm = Trim(dR("nm3") & "")
                    Tmp_nixGroupSub.Dos = dR("Dos3")
                    Tmp_nixGroupSub.Day = dR("Day3")
                    Tmp_nixGroupSub.Yb = Trim(dR("yb3") & "")
                    Tmp_nixGroupSub.Sw = dR("sw3")
                    Tmp_nixGroupSub.Bun = dR("bun3")
                Case 4 '약탕
                    Tmp_nixGroupSub.Code = Trim(dR("Code4") & "")
                    Tmp_nixGroupSub.Nm = Trim(dR("nm4") & "")
                    Tmp_nixGroupSub.Dos = dR("Dos4")
                    Tmp_nixGroupSub.Day = dR("Day4")
                    Tmp_nixGroupSub.Yb = Trim(dR("yb4") & "")
                    Tmp_nixGroupSub.Sw = dR("sw4")
                    Tmp_nixGroupSub.Bun = dR("bun4")
                Case 5 '몸단장
                    Tmp_nixGroupSub.Code = Trim(dR("Code5") & "")
                    Tmp_nixGroupSub.Nm = Trim(dR("nm5") & "")
                    Tmp_nixGroupSub.Dos = dR("Dos5")
                    Tmp_nixGroupSub.Day = dR("Day5")
                    Tmp_nixGroupSub.Yb = Trim(dR("yb5") & "")
                    Tmp_nixGroupSub.Sw = dR("sw5")
                    Tmp_nixGroupSub.Bun = dR("bun5")
                Case 6 '정리정돈
                    Tmp_nixGroupSub.Code = Trim(dR("Code6") & "")
                    Tmp_nixGroupSub.Nm = Trim(dR("nm6") & "")
                    Tmp_nixGroupSub.Dos = dR("Dos6")
                    Tmp_nixGroupSub.Day = dR("Day6")
                    Tmp_nixGroupSub.Yb = Trim(dR("yb6") & "")
                    Tmp_nixGroupSub.Sw = dR("sw6")
                    Tmp_nixGroupSub.Bun = dR("bun6")
                Case 7 '여가활용
                    Tmp_nixGroupSub.Code = Trim(dR("Code7") & "")
                    Tmp_nixGroupSub.Nm = Trim(dR("nm7") & "")
                    Tmp_nixGroupSub.Dos = dR("Dos7")
                    Tmp_nixGroupSub.Day = dR("Day7")
                    Tmp_nixGroupSub.Yb = Trim(dR("yb7") & "")
                    Tmp_nixGroupSub.Sw = dR("sw7")
                    Tmp_nixGroupSub.Bun = dR("bun7")
                Case 8 '주거환경
                    Tmp_nixGroupSub.Code = Trim(dR("Code8") & "")
                    Tmp_nixGroupSub.Nm = Trim(dR("nm8") & "")
                    Tmp_nixGroupSub.Dos = dR("Dos8")
                    Tmp_nixGroupSub.Day = dR("Day8")
                    Tmp_nixGroupSub.Yb = Trim(dR("yb8") & "")
                    Tmp_nixGroupSub.Sw = dR("sw8")
                    Tmp_nixGroupSub.Bun = dR("bun8")
                Case 9 '사회정서
                    Tmp_nixGroupSub.Code = Trim(dR("Code9") & "")
                    Tmp_nixGroupSub.Nm = Trim(dR("nm9") & "")
                    Tmp_nixGroupSub.Dos = dR("Dos9")
                    Tmp_nixGroupSub.Day = dR("Day9")
                    Tmp_nixGroupSub.Yb = Trim(dR("yb9") & "")
                    Tmp_nixGroupSub.Sw = dR("sw9")
                    Tmp_nixGroupSub.Bun = dR("bun9")
                Case 10 '도구사용
                    Tmp_nixGroupSub.Code = Trim(dR("Code10") & "")
                    Tmp_nixGroupSub.Nm = Trim(dR("nm10") & "")
                    Tmp_nixGroupSub.Dos = dR("Dos10")
                    Tmp_nixGroupSub.Day = dR("Day10")
                    Tmp_nixGroupSub.Yb = Trim(dR("yb10") & "")
                    Tmp_nixGroupSub.Sw = dR("sw10")
                    Tmp_nixGroupSub.Bun = dR("bun10")
                Case 11 '도구사용(음식조리)
                    ' Cases 10, 11 and 12 share the tool-use label with different qualifiers, yet
                    ' each reads its own suffixed columns, so they remain three separate records.
                    Tmp_nixGroupSub.Code = Trim(dR("Code11") & "")
                    Tmp_nixGroupSub.Nm = Trim(dR("nm11") & "")
                    Tmp_nixGroupSub.Dos = dR("Dos11")
                    Tmp_nixGroupSub.Day = dR("Day11")
                    Tmp_nixGroupSub.Yb = Trim(dR("yb11") & "")
                    Tmp_nixGroupSub.Sw = dR("sw11")
                    Tmp_nixGroupSub.Bun = dR("bun11")
                Case 12 '도구사용(정리정돈)
                    Tmp_nixGroupSub.Code = Trim(dR("Code12") & "")
                    Tmp_nixGroupSub.Nm = Trim(dR("nm12") & "")
                    Tmp_nixGroupSub.Dos = dR("Dos12")
                    Tmp_nixGroupSub.Day = dR("Day12")
                    Tmp_nixGroupSub.Yb = Trim(dR("yb12") & "")
                    Tmp_nixGroupSub.Sw = dR("sw12")
                    Tmp_nixGroupSub.Bun = dR("bun12")
                '적용 48개월이상
                Case 13 '식사(암호4)
                    ' Cases 13 to 24 repeat the labels of cases 1 to 12 in the same order, so the
                    ' record at index k + 12 is the counterpart of index k. Reordering these cases
                    ' or their columns would break that fixed offset of twelve.
                    Tmp_nixGroupSub.Code = Trim(dR("Code13") & "")
                    Tmp_nixGroupSub.Nm = Trim(dR("nm13") & "")
                    Tmp_nixGroupSub.Dos = dR("Dos13")
                    Tmp_nixGroupSub.Day = dR("Day13")
                    Tmp_nixGroupSub.Yb = Trim(dR("yb13") & "")
                    Tmp_nixGroupSub.Sw = dR("sw13")
                    Tmp_nixGroupSub.Bun = dR("bun13")
                Case 14 '상시위생(암호4)
                    Tmp_nixGroupSub.Code = Trim(dR("Code14") & "")
                    Tmp_nixGroupSub.Nm = Trim(dR("nm14") & "")
                    Tmp_nixGroupSub.Dos = dR("Dos14")
                    Tmp_nixGroupSub.Day = dR("Day14")
                    Tmp_nixGroupSub.Yb = Trim(dR("yb14") & "")
                    Tmp_nixGroupSub.Sw = dR("sw14")
                    Tmp_nixGroupSub.Bun = dR("bun14")
                Case 15 '취사(암호4)
                    Tmp_nixGroupSub.Code = Trim(dR("Code15") & "")
                    Tmp_nixGroupSub.Nm = Trim(dR("nm15") & "")
                    Tmp_nixGroupSub.Dos = dR("Dos15")
                    Tmp_nixGroupSub.Day = dR("Day15")
                    Tmp_nixGroupSub.Yb = Trim(dR("yb15") & "")
                    Tmp_nixGroupSub.Sw = dR("sw15")
                    Tmp_nixGroupSub.Bun = dR("bun15")
                Case 16 '약탕(암호4)
                    Tmp_nixGroupSub.Code = Trim(dR("Code16") & "")
                    Tmp_nixGroupSub.Nm = Trim(dR("nm16") & "")
                    Tmp_nixGroupSub.Dos = dR("Dos16")
                    Tmp_nixGroupSub.Day = dR("Day16")
                    Tmp_nixGroupSub.Yb = Trim(dR("yb16") & "")
                    Tmp_nixGroupSub.Sw = dR("sw16")
                    Tmp_nixGroupSub.Bun = dR("bun16")
                Case 17 '몸단장(암호4)
                    Tmp_nixGroupSub.Code = Trim(dR("Code17") & "")
                    Tmp_nixGroupSub.Nm = Trim(dR("nm17") & "")
                    Tmp_nixGroupSub.Dos = dR("Dos17")
                    Tmp_nixGroupSub.Day = dR("Day17")
                    Tmp_nixGroupSub.Yb = Trim(dR("yb17") & "")
                    Tmp_nixGroupSub.Sw = dR("sw17")
                    Tmp_nixGroupSub.Bun = dR("bun17")
                Case 18 '정리정돈(암호4)
                    Tmp_nixGroupSub.Code = Trim(dR("Code18") & "")
                    Tmp_nixGroupSub.Nm = Trim(dR("nm18") & "")
                    Tmp_nixGroupSub.Dos = dR("Dos18")
                    Tmp_nixGroupSub.Day = dR("Day18")
                    Tmp_nixGroupSub.Yb = Trim(dR("yb18") & "")
                    Tmp_nixGroupSub.Sw = dR("sw18")
                    Tmp_nixGroupSub.Bun = dR("bun18")
                Case 19 '여가활용(암호4)
                    Tmp_nixGroupSub.Code = Trim(dR("Code19") & "")
                    Tmp_nixGroupSub.Nm = Trim(dR("nm19") & "")
                    Tmp_nixGroupSub.Dos = dR("Dos19")
                    Tmp_nixGroupSub.Day = dR("Day19")
                    Tmp_nixGroupSub.Yb = Trim(dR("yb19") & "")
                    Tmp_nixGroupSub.Sw = dR("sw19")
                    Tmp_nixGroupSub.Bun = dR("bun19")
                Case 20 '주거환경(암호4)
                    Tmp_nixGroupSub.Code = Trim(dR("Code20") & "")
                    Tmp_nixGroupSub.Nm = Trim(dR("nm20") & "")
                    Tmp_nixGroupSub.Dos = dR("Dos20")
                    Tmp_nixGroupSub.Day = dR("Day20")
                    Tmp_nixGroupSub.Yb = Trim(dR("yb20") & "")
                    Tmp_nixGroupSub.Sw = dR("sw20")
                    Tmp_nixGroupSub.Bun = dR("bun20")
                Case 21 '사회정서(암호4)
                    Tmp_nixGroupSub.Code = Trim(dR("Code21") & "")
                    Tmp_nixGroupSub.Nm = Trim(dR("nm21") & "")
                    Tmp_nixGroupSub.Dos = dR("Dos21")
                    Tmp_nixGroupSub.Day = dR("Day21")
                    Tmp_nixGroupSub.Yb = Trim(dR("yb21") & "")
                    Tmp_nixGroupSub.Sw = dR("sw21")
                    Tmp_nixGroupSub.Bun = dR("bun21")
                Case 22 '도구사용(암호4)
                    Tmp_nixGroupSub.Code = Trim(dR("Code22") & "")
                    Tmp_nixGroupSub.Nm = Trim(dR("nm22") & "")
                    Tmp_nixGroupSub.Dos = dR("Dos22")
                    Tmp_nixGroupSub.Day = dR("Day22")
                    Tmp_nixGroupSub.Yb = Trim(dR("yb22") & "")
                    Tmp_nixGroupSub.Sw = dR("sw22")
                    Tmp_nixGroupSub.Bun = dR("bun22")
                Case 23 '도구사용(음식조리)
                    Tmp_nixGroupSub.Code = Trim(dR("Code23") & "")
                    Tmp_nixGroupSub.Nm = Trim(dR("nm23") & "")
                    Tmp_nixGroupSub.Dos = dR("Dos23")
                    Tmp_nixGroupSub.Day = dR("Day23")
                    Tmp_nixGroupSub.Yb = Trim(dR("yb23") & "")
                    Tmp_nixGroupSub.Sw = dR("sw23")
                    Tmp_nixGroupSub.Bun = dR("bun23")
                Case 24 '도구사용(정리정돈)
                    Tmp_nixGroupSub.Code = Trim(dR("Code24") & "")
                    Tmp_nixGroupSub.Nm = Trim(dR("nm24") & "")
                    Tmp_nixGroupSub.Dos = dR("Dos24")
                    Tmp_nixGroupSub.Day = dR("Day24")
                    Tmp_nixGroupSub.Yb = Trim(dR("yb24") & "")
                    Tmp_nixGroupSub.Sw = dR("sw24")
                    Tmp_nixGroupSub.Bun = dR("bun24")

                ' Cases 25 to 30 form a third block whose six labels match cases 1 to 6 in order,
                ' so index k + 24 repeats the label of index k for k from 1 to 6.
                Case 25 '식사
                    Tmp_nixGroupSub.Code = Trim(dR("Code25") & "")
                    Tmp_nixGroupSub.Nm = Trim(dR("nm25") & "")
                    Tmp_nixGroupSub.Dos = dR("Dos25")
                    Tmp_nixGroupSub.Day = dR("Day25")
                    Tmp_nixGroupSub.Yb = Trim(dR("yb25") & "")
                    Tmp_nixGroupSub.Sw = dR("sw25")
                    Tmp_nixGroupSub.Bun = dR("bun25")
                Case 26 '상시위생
                    Tmp_nixGroupSub.Code = Trim(dR("Code26") & "")
                    Tmp_nixGroupSub.Nm = Trim(dR("nm26") & "")
                    Tmp_nixGroupSub.Dos = dR("Dos26")
                    Tmp_nixGroupSub.Day = dR("Day26")
                    Tmp_nixGroupSub.Yb = Trim(dR("yb26") & "")
                    Tmp_nixGroupSub.Sw = dR("sw26")
                    Tmp_nixGroupSub.Bun = dR("bun26")
                Case 27 '취사
                    Tmp_nixGroupSub.Code = Trim(dR("Code27") & "")
                    Tmp_nixGroupSub.Nm = Trim(dR("nm27") & "")
                    Tmp_nixGroupSub.Dos = dR("Dos27")
                    Tmp_nixGroupSub.Day = dR("Day27")
                    Tmp_nixGroupSub.Yb = Trim(dR("yb27") & "")
                    Tmp_nixGroupSub.Sw = dR("sw27")
                    Tmp_nixGroupSub.Bun = dR("bun27")
                Case 28 '약탕
                    Tmp_nixGroupSub.Code = Trim(dR("Code28") & "")
                    Tmp_nixGroupSub.Nm = Trim(dR("nm28") & "")
                    Tmp_nixGroupSub.Dos = dR("Dos28")
                    Tmp_nixGroupSub.Day = dR("Day28")
                    Tmp_nixGroupSub.Yb = Trim(dR("yb28") & "")
                    Tmp_nixGroupSub.Sw = dR("sw28")
                    Tmp_nixGroupSub.Bun = dR("bun28")
                Case 29 '몸단장
                    Tmp_nixGroupSub.Code = Trim(dR("Code29") & "")
                    Tmp_nixGroupSub.Nm = Trim(dR("nm29") & "")
                    Tmp_nixGroupSub.Dos = dR("Dos29")
                    Tmp_nixGroupSub.Day = dR("Day29")
                    Tmp_nixGroupSub.Yb = Trim(dR("yb29") & "")
                    Tmp_nixGroupSub.Sw = dR("sw29")
                    Tmp_nixGroupSub.Bun = dR("bun29")
                Case 30 '정리정돈
                    Tmp_nixGroupSub.Code = Trim(dR("Code30") & "")
                    Tmp_nixGroupSub.Nm = Trim(dR("nm30") & "")
                    Tmp_nixGroupSub.Dos = dR("Dos30")
                    Tmp_nixGroupSub.Day = dR("Day30")
                    Tmp_nixGroupSub.Yb = Trim(dR("yb30") & "")
                    Tmp_nixGroupSub.Sw = dR("sw30")
                    ' As in every branch, bun30 is the last of the seven columns read. If the row
                    ' lacks any of them, the DataRow indexer throws ArgumentException before the
                    ' record is stored, and the function returns nothing.
                    Tmp_nixGroupSub.Bun = dR("bun30")
            End Select
            ' Stores the filled record at the position equal to its column suffix, which keeps the
            ' array index and the column number in step.
            nG(i) = Tmp_nixGroupSub  '잠시 기억시킨다
        Next

        ' Assigning to the function name sets the return value, so the whole array, including the
        ' unused slot 0, goes back to the caller.
        nixGroupSubReadFromDr = nG
    End Function

End Class
