' Resets a mu진료기본Record value to blank defaults, so every field assigned here starts empty before
' the record is filled or reused.
Imports System.Data.OracleClient
Imports cspModComRecord.mu진료기본
Imports cspVarSetup.cspGlobal

Imports cspModCommon.clsComFunc
Imports cspModCommon.clsComRes
Imports cspModCommon.clsComSupport
Imports cspModCommon.clsQuery

Partial Public Class frmOtherType14
    Inherits DevComponents.DotNetBar.OfficeForm

    Private Partial Structure mu진료기본Record


        ''' <summary>
        ''' Most fields become empty strings, while 처방전기간 and kbChongto become 0 and gyobuExist
        ''' becomes False; calling it again on a filled record clears the same fields.
        ''' </summary>
        Public Sub Initialize()
            일련번호 = ""
            년 = ""
            월 = ""
            일 = ""
            챠트번호 = ""
            진료번호 = ""

            진료구분 = ""
            초재진구분 = ""
            IO구분 = ""
            증상 = ""

            처방전교부번호 = ""
            처방전용법 = ""
            처방전조제참고 = ""
            처방전기간 = 0

            심사참고사항 = ""
            조제구분 = ""
            조제예외구분 = ""

            진료지원 = ""
            의사아이디 = ""
            진료과목 = ""
            진료시간 = ""

            접수자 = ""
            접수시간 = ""

            전달사항 = ""
            진료상태 = ""
            입원정보 = ""
            수정아이디 = ""
            수정일시 = ""

            본인부담코드 = ""
            선택기관본인부담코드 = ""
            진료확인번호 = ""

            Chart = ""
            Ymd = ""
            FIbymd = ""
            Ibymd = ""
            Teymd = ""
            Startymd = ""
            Endymd = ""
            ' Jabo is set to the text "0" instead of empty, unlike the fields around it, so a
            ' check for "" will not find it blank.
            Jabo = "0"

            bsCode = ""
            Weibgu = ""
            bonGubun = ""
            admNumber = ""
            ' gyobuExist and kbChongto get the non-text defaults False and 0.
            gyobuExist = False
            kbChongto = 0
        End Sub
    End Structure

End Class
