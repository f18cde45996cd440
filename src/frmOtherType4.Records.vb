' Declares four private structures nested in the frmOtherType4 form class, each grouping related
' fields into one record: a month selection with its date range and table names, and three larger
' record layouts made of string, integer and double fields. Because every field is declared with
' Dim inside a Structure, each is public, and assigning a record to another variable copies all of
' its fields rather than sharing them. Each structure has an Initialize method that puts its
' fields back to empty text or zero. Option Strict Off lets code assign between these field types
' through implicit narrowing conversions.
Option Strict Off
Option Explicit On

Imports CmCspLib.CmModProgress
Imports CmCspLib.ComFunction
Imports CmCspLib.ComEnum
Imports DevComponents.DotNetBar.Controls
Imports FarPoint.Win.Spread.CellType
Imports GrapeCity.Spreadsheet
Imports System.Drawing
Imports cspModCommon.cmModIF1_2_3_4.SISIK_IO
Imports System.IO.File
Imports System.Data.OleDb
Imports Common

Partial Public Class frmOtherType4
    Inherits DevComponents.DotNetBar.OfficeForm

#Region "함수 모음"

    ''' <summary>
    ''' Holds one month's selection: the year-month key, its first and last dates, a database name,
    ''' a gu value and a set of table names, all as text.
    ''' </summary>
    Private Structure monthSelectRecord

        ''' <summary>
        ''' Ym, Fymd and Lymd are strings, so any comparison on them is a text comparison. The
        ''' fixed-width digit form in the comments keeps text order equal to date order, for example
        ''' "20140101" &lt; "20140430".
        ''' </summary>
        Dim Ym As String     'ex) 201401
        Dim Fymd As String   ' 20140101
        Dim Lymd As String   ' 20140430

        ''' <summary>
        ''' Table-name fields hold names as plain strings.
        ''' </summary>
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
        ''' In a new structure, String fields start as Nothing. Initialize replaces them with "", so
        ''' later concatenation or .Length calls get empty text instead of a null value. A VB
        ''' Structure cannot declare a parameterless Sub New, so this method does that reset.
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
    ''' Record of mostly string fields; teChongto is its only numeric field.
    ''' </summary>
    Private Structure brainJinryoRecord

        Dim hid As String

        Dim Cham As String
        Dim Yymmdd As String
        Dim ID As String
        Dim Orgm As String
        Dim Jeung As String
        Dim Dae As String
        Dim Part As String
        Dim Bohoja As String
        Dim Chojae As String
        Dim Juya As String
        Dim Time As String
        Dim Bunup As String
        Dim Vcode As String
        Dim mCode As String
        Dim Selindex As String
        Dim Preg As String
        Dim Ibymd As String
        ''' <summary>
        ''' Integer field, so it resets to 0 where the string fields reset to "".
        ''' </summary>
        Dim teChongto As Integer
        Dim Chart As String
        Dim Yuhyung As String '유형
        Dim Jinchal As String '진찰사유
        Dim Kwamok As String '의과과목
        Dim Jongbl As String '직업여부
        Dim bPart As String


        ''' <summary>
        ''' Start and end dates are kept as strings, like the other date fields in these records.
        ''' </summary>
        Dim Startymd As String
        Dim Endymd As String       '퇴실일자
        Dim bsCode As String

        ''' <summary>
        ''' Sets each listed field to "" and teChongto to 0, so one variable can be cleared and
        ''' reused.
        ''' </summary>
        Public Sub Initialize()
            Cham = ""
            Yymmdd = ""
            ID = ""
            Orgm = ""
            Jeung = ""
            Dae = ""
            Part = ""
            Bohoja = ""
            Chojae = ""
            Juya = ""
            Time = ""
            Bunup = ""
            Vcode = ""
            mCode = ""
            Selindex = ""
            Preg = ""
            Ibymd = ""
            teChongto = 0
            Chart = ""
            Yuhyung = ""
            Jinchal = ""
            Kwamok = ""
            Jongbl = ""
            bPart = ""


            Startymd = ""
            Endymd = ""
            bsCode = ""


        End Sub

    End Structure

    ''' <summary>
    ''' Wide record of text fields. Dates, flags and descriptions are all held as strings; adl_Sum
    ''' is the only numeric field.
    ''' </summary>
    Private Structure brainADRRecord

        Dim Cham As String
        Dim in_Date As String
        Dim tPrt As String
        Dim mDate As String
        Dim Kind As String
        Dim Ver As String
        Dim Content As String
        Dim cons_Dctr As String
        Dim cons_Name As String
        Dim User As String
        Dim write_Date As String
        ''' <summary>
        ''' Integer field; Initialize sets it to 0 rather than "".
        ''' </summary>
        Dim adl_Sum As Integer
        Dim aCode As String
        Dim edit_Date As String
        Dim trans_Date As String
        Dim orig_inDate As String
        Dim close_Date As String
        Dim close_User As String
        Dim fCode As String
        Dim Desc As String
        Dim Desc1 As String
        Dim Desc2 As String
        Dim Desc3 As String
        Dim mmse_Yn As String
        Dim h_Foley As String
        Dim l_Foley As String
        Dim hbA1c As String
        Dim d_Adl As String
        Dim n_Adl As String
        Dim l_Urine As String
        Dim h_New_Bedsore As String
        Dim l_New_Bedsore As String
        Dim h_Bad_Bedsore As String
        Dim Weight As String
        Dim d_OutRoom As String
        Dim n_OutRoom As String
        Dim h_Good_Bedsore As String
        Dim cons_ID As String
        Dim low_Pain As String
        Dim good_Adl As String
        Dim same_Adl As String
        Dim long_Patient As String
        Dim eDate As String
        Dim wdctr_Name As String
        Dim wdctr_Id As String

        ''' <summary>
        ''' Clears every field of the record: strings to "" and adl_Sum to 0.
        ''' </summary>
        Public Sub Initialize()

            Cham = ""
            in_Date = ""
            tPrt = ""
            mDate = ""
            Kind = ""
            Ver = ""
            Content = ""
            cons_Dctr = ""
            cons_Name = ""
            User = ""
            write_Date = ""
            adl_Sum = 0
            aCode = ""
            edit_Date = ""
            trans_Date = ""
            orig_inDate = ""
            close_Date = ""
            close_User = ""
            fCode = ""
            Desc = ""
            Desc1 = ""
            Desc2 = ""
            Desc3 = ""
            mmse_Yn = ""
            h_Foley = ""
            l_Foley = ""
            hbA1c = ""
            d_Adl = ""
            n_Adl = ""
            l_Urine = ""
            h_New_Bedsore = ""
            l_New_Bedsore = ""
            h_Bad_Bedsore = ""
            Weight = ""
            d_OutRoom = ""
            n_OutRoom = ""
            h_Good_Bedsore = ""
            cons_ID = ""
            low_Pain = ""
            good_Adl = ""
            same_Adl = ""
            long_Patient = ""
            eDate = ""
            wdctr_Name = ""
            wdctr_Id = ""

        End Sub
    End Structure

    ''' <summary>
    ''' Record that mixes strings with Integer counts (Cnt, Times, Day, dctrDay, leftDay, orderCnt)
    ''' and Double amounts (Dosaage, actDosage, dcDosage, lastIlto).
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
        ''' <summary>
        ''' Double, so fractional amounts are kept. Under Option Strict Off, assigning one of these
        ''' Doubles to an Integer field rounds implicitly with banker's rounding: 2.5 becomes 2 and
        ''' 3.5 becomes 4.
        ''' </summary>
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


        ''' <summary>
        ''' Sets the strings to "" and the Integer and Double fields to 0.
        ''' </summary>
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


#End Region

End Class
