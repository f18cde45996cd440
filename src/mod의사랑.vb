Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports MySql.Data.MySqlClient
Imports pelnodexModCommon
Imports pelnodexModCommon.modCommon
Module mod의사랑
    ''' <summary>
    ''' Rebuilds one table in the "test" database on myCon. Any table of that name is dropped first,
    ''' so every row it held is lost. One of the Create methods below then issues the matching
    ''' CREATE TABLE. ReplaceTable uses the same dispatch, so a table built here is filled by the
    ''' Save with the same prefix or name. A name that matches neither a prefix nor a listed name is
    ''' still dropped, but nothing is created in its place.
    ''' </summary>
    Public Sub TableCheck(uFile As String)
        Dim SQL As String
        Dim aTable As String
        '해당테이블이 존재하는지 확인
        If TableExist(myCon, "", "test", uFile, False) = True Then
            ' The DROP must come before the CREATE. Every Create method issues a plain CREATE
            ' TABLE without IF NOT EXISTS, and the server rejects that when the table is already
            ' there. uFile goes into the statement unquoted, so it has to be a bare table
            ' identifier.
            SQL = " DROP TABLE " & uFile & " "
            My_EXECUTE(myCon, SQL, "test")

        End If

        ' The prefix tests run before the exact-name Select Case, and in this order. Matching is
        ' case-insensitive on the first 4, 3 or 7 characters. For example, "diso_01" upper-cases
        ' its first four characters to "DISO" and goes to DISOCreate. Any new exact name that
        ' begins with one of these prefixes would be caught here and would never reach the Select
        ' Case below.
        If VB.UCase(VB.Left(uFile, 4)) = "DISO" Then
            ' The Create receives uFile exactly as given, so the new table carries the caller's
            ' spelling, not the upper-cased form used for matching.
            DISOCreate(uFile)
        ElseIf VB.UCase(VB.Left(uFile, 4)) = "DISI" Then
            DISICreate(uFile)
        ElseIf VB.UCase(VB.Left(uFile, 3)) = "JSO" Then
            JSOCreate(uFile)
        ElseIf VB.UCase(VB.Left(uFile, 3)) = "JSI" Then
            JSICreate(uFile)
        ElseIf VB.UCase(VB.Left(uFile, 3)) = "TRO" Then
            TROCreate(uFile)
        ElseIf VB.UCase(VB.Left(uFile, 3)) = "TRI" Then
            TRICreate(uFile)
        ElseIf VB.UCase(VB.Left(uFile, 7)) = "TSUNABI" Then
            TSUNABICreate(uFile)
        ElseIf VB.UCase(VB.Left(uFile, 7)) = "TSUNABO" Then
            TSUNABOCreate(uFile)
        Else
            ' Trimming and upper-casing are used only for matching. A name like " patient "
            ' selects PatCreate, but the untrimmed uFile is still what the CREATE statement
            ' receives.
            aTable = VB.UCase(VB.Trim(uFile))
            ' Each Case here pairs with the Case of the same label in ReplaceTable. Adding a table
            ' means adding it in both places, with a Save whose value order matches the Create's
            ' column order.
            Select Case aTable
                Case "PATIENT"
                    PatCreate(uFile)
                Case "PATIENT1"
                    Pat1Create(uFile)
                Case "ADM"
                    ADMCreate(uFile)
                Case "EXAMCODE"
                    ExamCreate(uFile)
                Case "MUKKEUMMAIN"
                    mcMainCreate(uFile)
                Case "MUKKEUMSUB"
                    mSubCreate(uFile)
                Case "SUGACODE"
                    sugaCreate(uFile)
                Case "SYMPTOMCODE"
                    sympCreate(uFile)
                Case "PATIENTESTIMATE"
                    patientestimateCreate(uFile)
                Case "HOSINFO"
                    hosinfoCreate(uFile)
                Case "USERINFO"
                    userinfoCreate(uFile)
                Case "WARDINFO"
                    wardinfoCreate(uFile)
                Case "PATIENT_DE"
                    patient_deCreate(uFile)
                Case "MMAIN"
                    mmainCreate(uFile)
                Case "MIMG"
                    mimgCreate(uFile)

            End Select

        End If

    End Sub

    ''' <summary>
    ''' Creates a four-column table of non-null VARCHAR(255) keyed on 필드2 alone. Because of that
    ''' key, sympSave's REPLACE overwrites any earlier row that has the same second value. None of
    ''' the Save methods name their columns, so each must supply its values in exactly the column
    ''' order of its Create.
    ''' </summary>
    Public Sub sympCreate(uTable As String)
        Dim SQL As String
        SQL = " CREATE TABLE " & uTable & " ( "
        SQL = SQL & " 필드1 VARCHAR(255) NOT NULL, "
        SQL = SQL & " 필드2 VARCHAR(255) NOT NULL, "
        SQL = SQL & " 필드3 VARCHAR(255) NOT NULL, "
        SQL = SQL & " 필드4 VARCHAR(255) NOT NULL, "
        SQL = SQL & " PRIMARY KEY ( 필드2 )) "
        ' ENGINE=Aria with Row_Format=Page and Transactional=0 is MariaDB table syntax, and every
        ' Create here repeats it, so these statements need a MariaDB server. Transactional=0
        ' leaves the table without Aria's crash-safe mode.
        SQL = SQL & " ENGINE=Aria, Row_Format=Page, Transactional=0;"
        My_EXECUTE(myCon, SQL, "test")

    End Sub
    ''' <summary>
    ''' Holds twenty-two non-null VARCHAR(255) columns with 필드1 as the only key. hosinfoSave writes
    ''' them with plain INSERT, so a second row with the same 필드1 is refused by the server instead
    ''' of replacing the first.
    ''' </summary>
    Public Sub hosinfoCreate(uTable As String)
        Dim SQL As String

        SQL = " CREATE TABLE " & uTable & " ( "
        SQL = SQL + " 필드1 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드2 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드3 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드4 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드5 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드6 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드7 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드8 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드9 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드10 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드11 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드12 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드13 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드14 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드15 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드16 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드17 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드18 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드19 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드20 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드21 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드22 VARCHAR(255) NOT NULL, "
        SQL = SQL + " PRIMARY KEY ( 필드1 )) "
        SQL = SQL + " ENGINE=Aria, Row_Format=Page, Transactional=0;"
        My_EXECUTE(myCon, SQL, "test")

    End Sub
    ''' <summary>
    ''' Holds eighteen VARCHAR(255) columns keyed on 필드1. userinfoSave fills all eighteen
    ''' positionally with INSERT, so the column count here and the value count there must stay
    ''' equal.
    ''' </summary>
    Public Sub userinfoCreate(uTable As String)
        Dim SQL As String

        SQL = " CREATE TABLE " & uTable & " ( "
        SQL = SQL + " 필드1 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드2 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드3 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드4 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드5 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드6 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드7 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드8 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드9 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드10 VARCHAR(255) NOT NULL, "

        SQL = SQL + " 필드11 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드12 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드13 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드14 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드15 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드16 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드17 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드18 VARCHAR(255) NOT NULL, "

        SQL = SQL + " PRIMARY KEY ( 필드1 )) "
        SQL = SQL + " ENGINE=Aria, Row_Format=Page, Transactional=0;"
        My_EXECUTE(myCon, SQL, "test")

    End Sub
    ''' <summary>
    ''' Has five columns keyed on the first three together, so one row exists per distinct (필드1,
    ''' 필드2, 필드3). The key columns are VARCHAR(20), narrower than most columns in this module.
    ''' wardinfoSave always writes 필드5 as an empty string rather than from its input.
    ''' </summary>
    Public Sub wardinfoCreate(uTable As String)
        Dim SQL As String

        SQL = " CREATE TABLE " & uTable & " ( "
        SQL = SQL + " 필드1 VARCHAR(20) NOT NULL, "
        SQL = SQL + " 필드2 VARCHAR(20) NOT NULL, "
        SQL = SQL + " 필드3 VARCHAR(20) NOT NULL, "
        SQL = SQL + " 필드4 VARCHAR(100) NOT NULL, "
        SQL = SQL + " 필드5 VARCHAR(100) NOT NULL, "

        SQL = SQL + " PRIMARY KEY ( 필드1, 필드2, 필드3 )) "
        SQL = SQL + " ENGINE=Aria, Row_Format=Page, Transactional=0;"
        My_EXECUTE(myCon, SQL, "test")

    End Sub
    ''' <summary>
    ''' The composite key combines the INT 필드1, the VARCHAR 필드2 and the INT 필드3. 필드5 is TEXT and,
    ''' unlike every other column here, may be NULL. The INT columns 필드1, 3, 6, 7 and 8 match the
    ''' positions that patientestimateSave converts with VB.Val.
    ''' </summary>
    Public Sub patientestimateCreate(uTable As String)
        Dim SQL As String

        SQL = " CREATE TABLE " & uTable & " ( "
        SQL = SQL + " 필드1 INT NOT NULL, "
        SQL = SQL + " 필드2 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드3 INT NOT NULL, "

        SQL = SQL + " 필드4 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드5 TEXT, "
        SQL = SQL + " 필드6 INT NOT NULL, "
        SQL = SQL + " 필드7 INT NOT NULL, "
        SQL = SQL + " 필드8 INT NOT NULL, "


        SQL = SQL + " PRIMARY KEY ( 필드1, 필드2, 필드3 )) "
        SQL = SQL + " ENGINE=Aria, Row_Format=Page, Transactional=0;"
        My_EXECUTE(myCon, SQL, "test")

    End Sub
    ''' <summary>
    ''' Holds twenty-eight columns keyed on (필드1, 필드11), where 필드11 is INT. The INT columns are
    ''' 필드11, 15, 23, 24 and 28. PatSave converts exactly the matching zero-based positions with
    ''' VB.Val, so those values are written as unquoted numbers. 필드10 is a nullable TEXT.
    ''' </summary>
    Public Sub PatCreate(uTable As String)
        Dim SQL As String

        SQL = " CREATE TABLE " & uTable & " ( "
        SQL = SQL + " 필드1 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드2 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드3 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드4 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드5 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드6 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드7 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드8 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드9 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드10 TEXT, "
        SQL = SQL + " 필드11 INT NOT NULL, "
        SQL = SQL + " 필드12 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드13 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드14 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드15 INT NOT NULL, "
        SQL = SQL + " 필드16 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드17 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드18 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드19 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드20 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드21 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드22 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드23 INT NOT NULL, "
        SQL = SQL + " 필드24 INT NOT NULL, "
        SQL = SQL + " 필드25 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드26 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드27 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드28 INT NOT NULL, "
        SQL = SQL + " PRIMARY KEY ( 필드1, 필드11 )) "
        SQL = SQL + " ENGINE=Aria, Row_Format=Page, Transactional=0;"
        My_EXECUTE(myCon, SQL, "test")
    End Sub
    ''' <summary>
    ''' Holds twenty-four columns keyed on 필드1 only. The INT columns are 필드6, 7 and 12, and 필드17 is
    ''' a nullable TEXT. Being Private, this method is reached only through the "PATIENT1" case of
    ''' TableCheck.
    ''' </summary>
    Private Sub Pat1Create(uTable As String)
        Dim SQL As String

        SQL = " CREATE TABLE " & uTable & " ( "
        SQL = SQL + " 필드1 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드2 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드3 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드4 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드5 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드6 INT NOT NULL, "
        SQL = SQL + " 필드7 INT NOT NULL, "
        SQL = SQL + " 필드8 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드9 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드10 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드11 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드12 INT NOT NULL, "
        SQL = SQL + " 필드13 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드14 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드15 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드16 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드17 TEXT, "
        SQL = SQL + " 필드18 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드19 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드20 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드21 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드22 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드23 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드24 VARCHAR(255) NOT NULL, "
        SQL = SQL + " PRIMARY KEY ( 필드1 )) "
        SQL = SQL + " ENGINE=Aria, Row_Format=Page, Transactional=0;"
        My_EXECUTE(myCon, SQL, "test")
    End Sub
    ''' <summary>
    ''' Holds thirty-one VARCHAR(255) columns keyed on 필드1. Because every column is text,
    ''' patient_deSave quotes all 31 values and does no numeric conversion.
    ''' </summary>
    Public Sub patient_deCreate(uTable As String)
        Dim SQL As String

        SQL = " CREATE TABLE " & uTable & " ( "
        SQL = SQL + " 필드1 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드2 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드3 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드4 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드5 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드6 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드7 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드8 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드9 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드10 VARCHAR(255) NOT NULL, "

        SQL = SQL + " 필드11 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드12 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드13 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드14 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드15 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드16 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드17 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드18 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드19 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드20 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드21 VARCHAR(255) NOT NULL, "

        SQL = SQL + " 필드22 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드23 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드24 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드25 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드26 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드27 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드28 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드29 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드30 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드31 VARCHAR(255) NOT NULL, "

        SQL = SQL + " PRIMARY KEY ( 필드1 )) "
        SQL = SQL + " ENGINE=Aria, Row_Format=Page, Transactional=0;"
        My_EXECUTE(myCon, SQL, "test")
    End Sub
    ''' <summary>
    ''' Holds forty columns keyed on the INT 필드1, mixing INT and VARCHAR(255) columns. ADMSave
    ''' applies VB.Val at each zero-based index that is one less than an INT column number here; for
    ''' example, 필드8 is INT, so index 7 is converted. Changing a column's type here needs the
    ''' matching change in ADMSave.
    ''' </summary>
    Private Sub ADMCreate(uTable As String)
        Dim SQL As String
        SQL = " CREATE TABLE " & uTable & " ( "
        SQL = SQL + " 필드1 INT NOT NULL, "
        SQL = SQL + " 필드2 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드3 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드4 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드5 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드6 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드7 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드8 INT NOT NULL, "
        SQL = SQL + " 필드9 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드10 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드11 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드12 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드13 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드14 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드15 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드16 INT NOT NULL, "
        SQL = SQL + " 필드17 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드18 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드19 INT NOT NULL, "
        SQL = SQL + " 필드20 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드21 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드22 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드23 INT NOT NULL, "
        SQL = SQL + " 필드24 INT NOT NULL, "
        SQL = SQL + " 필드25 INT NOT NULL, "
        SQL = SQL + " 필드26 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드27 INT NOT NULL, "
        SQL = SQL + " 필드28 INT NOT NULL, "
        SQL = SQL + " 필드29 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드30 INT NOT NULL, "
        SQL = SQL + " 필드31 INT NOT NULL, "
        SQL = SQL + " 필드32 INT NOT NULL, "
        SQL = SQL + " 필드33 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드34 INT NOT NULL, "
        SQL = SQL + " 필드35 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드36 INT NOT NULL, "
        SQL = SQL + " 필드37 INT NOT NULL, "
        SQL = SQL + " 필드38 INT NOT NULL, "
        SQL = SQL + " 필드39 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드40 INT NOT NULL, "

        SQL = SQL + " PRIMARY KEY ( 필드1 )) "
        SQL = SQL + " ENGINE=Aria, Row_Format=Page, Transactional=0;"
        My_EXECUTE(myCon, SQL, "test")
    End Sub
    ''' <summary>
    ''' Holds fifty-five columns keyed on the VARCHAR 필드2. ExamSave's REPLACE therefore decides
    ''' which row to overwrite by the value at index 1 of its input, not index 0.
    ''' </summary>
    Private Sub ExamCreate(uTable As String)
        Dim SQL As String
        SQL = " CREATE TABLE " & uTable & " ( "
        SQL = SQL + " 필드1 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드2 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드3 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드4 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드5 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드6 INT NOT NULL, "
        SQL = SQL + " 필드7 INT NOT NULL, "
        SQL = SQL + " 필드8 INT NOT NULL, "
        SQL = SQL + " 필드9 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드10 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드11 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드12 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드13 INT NOT NULL, "
        SQL = SQL + " 필드14 INT NOT NULL, "
        SQL = SQL + " 필드15 INT NOT NULL, "
        SQL = SQL + " 필드16 INT NOT NULL, "
        SQL = SQL + " 필드17 INT NOT NULL, "
        SQL = SQL + " 필드18 INT NOT NULL, "
        SQL = SQL + " 필드19 INT NOT NULL, "
        SQL = SQL + " 필드20 INT NOT NULL, "
        SQL = SQL + " 필드21 INT NOT NULL, "
        SQL = SQL + " 필드22 INT NOT NULL, "
        SQL = SQL + " 필드23 INT NOT NULL, "
        SQL = SQL + " 필드24 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드25 INT NOT NULL, "
        SQL = SQL + " 필드26 INT NOT NULL, "
        SQL = SQL + " 필드27 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드28 INT NOT NULL, "
        SQL = SQL + " 필드29 INT NOT NULL, "
        SQL = SQL + " 필드30 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드31 INT NOT NULL, "
        SQL = SQL + " 필드32 INT NOT NULL, "
        SQL = SQL + " 필드33 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드34 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드35 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드36 INT NOT NULL, "
        SQL = SQL + " 필드37 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드38 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드39 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드40 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드41 INT NOT NULL, "
        SQL = SQL + " 필드42 INT NOT NULL, "
        SQL = SQL + " 필드43 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드44 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드45 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드46 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드47 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드48 VARCHAR(255) NOT NULL, "

        SQL = SQL + " 필드49 INT NOT NULL, "
        SQL = SQL + " 필드50 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드51 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드52 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드53 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드54 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드55 VARCHAR(255) NOT NULL, "


        SQL = SQL + " PRIMARY KEY ( 필드2 )) "
        SQL = SQL + " ENGINE=Aria, Row_Format=Page, Transactional=0;"
        My_EXECUTE(myCon, SQL, "test")
    End Sub
    ''' <summary>
    ''' Holds fourteen columns keyed on 필드2 alone; the INT columns are 필드3, 6, 7 and 8. mSubCreate
    ''' keys its table on 필드2 plus 필드11, so several rows there may share one 필드2 value, while that
    ''' value is unique here.
    ''' </summary>
    Private Sub mcMainCreate(uTable As String)
        Dim SQL As String
        SQL = " CREATE TABLE " & uTable & " ( "
        SQL = SQL + " 필드1 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드2 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드3 INT NOT NULL, "
        SQL = SQL + " 필드4 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드5 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드6 INT NOT NULL, "
        SQL = SQL + " 필드7 INT NOT NULL, "
        SQL = SQL + " 필드8 INT NOT NULL, "
        SQL = SQL + " 필드9 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드10 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드11 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드12 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드13 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드14 VARCHAR(255) NOT NULL, "
        SQL = SQL + " PRIMARY KEY ( 필드2 )) "
        SQL = SQL + " ENGINE=Aria, Row_Format=Page, Transactional=0;"
        My_EXECUTE(myCon, SQL, "test")
    End Sub
    ''' <summary>
    ''' Holds fourteen columns keyed on (필드2, 필드11). 필드7 is DOUBLE, the only floating-point column
    ''' outside the TRI and TRO tables. mSubSave feeds it from VB.Val, which returns a Double, so
    ''' fractional input keeps its fraction.
    ''' </summary>
    Private Sub mSubCreate(uTable As String)
        Dim SQL As String
        SQL = " CREATE TABLE " & uTable & " ( "
        SQL = SQL + " 필드1 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드2 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드3 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드4 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드5 INT NOT NULL, "
        SQL = SQL + " 필드6 INT NOT NULL, "
        SQL = SQL + " 필드7 DOUBLE NOT NULL, "
        SQL = SQL + " 필드8 INT NOT NULL, "
        SQL = SQL + " 필드9 INT NOT NULL, "
        SQL = SQL + " 필드10 INT NOT NULL, "
        SQL = SQL + " 필드11 INT NOT NULL, "
        SQL = SQL + " 필드12 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드13 INT NOT NULL, "
        SQL = SQL + " 필드14 INT NOT NULL, "
        SQL = SQL + " PRIMARY KEY ( 필드2, 필드11 )) "
        SQL = SQL + " ENGINE=Aria, Row_Format=Page, Transactional=0;"
        My_EXECUTE(myCon, SQL, "test")
    End Sub
    ''' <summary>
    ''' Holds sixty-four columns keyed on (필드1, 필드2), both VARCHAR(50). 필드3 is VARCHAR(100) and is
    ''' the only VARCHAR column in this module that allows NULL. Even so, sugaSave always quotes a
    ''' value for it.
    ''' </summary>
    Private Sub sugaCreate(uTable As String)
        Dim SQL As String
        SQL = " CREATE TABLE " & uTable & " ( "
        SQL = SQL + " 필드1 VARCHAR(50) NOT NULL, "
        SQL = SQL + " 필드2 VARCHAR(50) NOT NULL, "
        SQL = SQL + " 필드3 VARCHAR(100), "
        SQL = SQL + " 필드4 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드5 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드6 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드7 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드8 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드9 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드10 INT NOT NULL, "
        SQL = SQL + " 필드11 INT NOT NULL, "
        SQL = SQL + " 필드12 INT NOT NULL, "
        SQL = SQL + " 필드13 INT NOT NULL, "
        SQL = SQL + " 필드14 INT NOT NULL, "
        SQL = SQL + " 필드15 INT NOT NULL, "
        SQL = SQL + " 필드16 INT NOT NULL, "
        SQL = SQL + " 필드17 INT NOT NULL, "
        SQL = SQL + " 필드18 INT NOT NULL, "
        SQL = SQL + " 필드19 INT NOT NULL, "
        SQL = SQL + " 필드20 INT NOT NULL, "
        SQL = SQL + " 필드21 INT NOT NULL, "
        SQL = SQL + " 필드22 INT NOT NULL, "
        SQL = SQL + " 필드23 INT NOT NULL, "
        SQL = SQL + " 필드24 INT NOT NULL, "
        SQL = SQL + " 필드25 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드26 INT NOT NULL, "
        SQL = SQL + " 필드27 INT NOT NULL, "
        SQL = SQL + " 필드28 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드29 INT NOT NULL, "
        SQL = SQL + " 필드30 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드31 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드32 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드33 INT NOT NULL, "
        SQL = SQL + " 필드34 INT NOT NULL, "
        SQL = SQL + " 필드35 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드36 INT NOT NULL, "
        SQL = SQL + " 필드37 INT NOT NULL, "
        SQL = SQL + " 필드38 INT NOT NULL, "
        SQL = SQL + " 필드39 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드40 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드41 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드42 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드43 INT NOT NULL, "
        SQL = SQL + " 필드44 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드45 INT NOT NULL, "
        SQL = SQL + " 필드46 INT NOT NULL, "
        SQL = SQL + " 필드47 INT NOT NULL, "
        SQL = SQL + " 필드48 INT NOT NULL, "
        SQL = SQL + " 필드49 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드50 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드51 INT NOT NULL, "
        SQL = SQL + " 필드52 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드53 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드54 INT NOT NULL, "
        SQL = SQL + " 필드55 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드56 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드57 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드58 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드59 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드60 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드61 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드62 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드63 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드64 VARCHAR(255) NOT NULL, "
        SQL = SQL + " PRIMARY KEY ( 필드1, 필드2)) "
        SQL = SQL + " ENGINE=Aria, Row_Format=Page, Transactional=0;"
        My_EXECUTE(myCon, SQL, "test")
    End Sub
    ''' <summary>
    ''' Holds eighteen columns keyed on the INT pair (필드1, 필드2). The first sixteen columns have the
    ''' same names and types as DISOCreate's, and this table adds the VARCHAR columns 필드17 and 필드18.
    ''' </summary>
    Private Sub DISICreate(uTable As String)
        Dim SQL As String
        SQL = " CREATE TABLE " & uTable & " ( "
        SQL = SQL + " 필드1 INT NOT NULL, "
        SQL = SQL + " 필드2 INT NOT NULL, "
        SQL = SQL + " 필드3 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드4 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드5 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드6 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드7 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드8 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드9 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드10 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드11 INT NOT NULL, "
        SQL = SQL + " 필드12 INT NOT NULL, "
        SQL = SQL + " 필드13 INT NOT NULL, "
        SQL = SQL + " 필드14 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드15 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드16 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드17 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드18 VARCHAR(255) NOT NULL, "
        SQL = SQL + " PRIMARY KEY ( 필드1, 필드2)) "
        SQL = SQL + " ENGINE=Aria, Row_Format=Page, Transactional=0;"
        My_EXECUTE(myCon, SQL, "test")
    End Sub
    ''' <summary>
    ''' Holds sixteen columns keyed on (필드1, 필드2): two INTs, eight VARCHARs, three INTs and three
    ''' VARCHARs. DISOSave pads a short input array out to these sixteen positions before writing.
    ''' </summary>
    Private Sub DISOCreate(uTable As String)
        Dim SQL As String
        SQL = " CREATE TABLE " & uTable & " ( "
        SQL = SQL + " 필드1 INT NOT NULL, "
        SQL = SQL + " 필드2 INT NOT NULL, "
        SQL = SQL + " 필드3 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드4 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드5 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드6 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드7 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드8 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드9 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드10 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드11 INT NOT NULL, "
        SQL = SQL + " 필드12 INT NOT NULL, "
        SQL = SQL + " 필드13 INT NOT NULL, "
        SQL = SQL + " 필드14 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드15 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드16 VARCHAR(255) NOT NULL, "
        SQL = SQL + " PRIMARY KEY ( 필드1, 필드2)) "
        SQL = SQL + " ENGINE=Aria, Row_Format=Page, Transactional=0;"
        My_EXECUTE(myCon, SQL, "test")
    End Sub
    ''' <summary>
    ''' Holds forty-five columns with the INT 필드1 as primary key, plus a secondary index jsindex on
    ''' (필드2, 필드4). 필드29 is a nullable TEXT. Index names are scoped to their table, so the same name
    ''' jsindex in JSOCreate does not clash.
    ''' </summary>
    Private Sub JSICreate(uTable As String)
        Dim SQL As String
        SQL = " CREATE TABLE " & uTable & " ( "
        SQL = SQL + " 필드1 INT NOT NULL, "
        SQL = SQL + " 필드2 INT NOT NULL, "
        SQL = SQL + " 필드3 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드4 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드5 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드6 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드7 INT NOT NULL, "
        SQL = SQL + " 필드8 INT NOT NULL, "
        SQL = SQL + " 필드9 INT NOT NULL, "
        SQL = SQL + " 필드10 INT NOT NULL, "
        SQL = SQL + " 필드11 INT NOT NULL, "
        SQL = SQL + " 필드12 INT NOT NULL, "
        SQL = SQL + " 필드13 INT NOT NULL, "
        SQL = SQL + " 필드14 INT NOT NULL, "
        SQL = SQL + " 필드15 INT NOT NULL, "
        SQL = SQL + " 필드16 INT NOT NULL, "
        SQL = SQL + " 필드17 INT NOT NULL, "
        SQL = SQL + " 필드18 INT NOT NULL, "
        SQL = SQL + " 필드19 INT NOT NULL, "
        SQL = SQL + " 필드20 INT NOT NULL, "
        SQL = SQL + " 필드21 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드22 INT NOT NULL, "
        SQL = SQL + " 필드23 INT NOT NULL, "
        SQL = SQL + " 필드24 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드25 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드26 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드27 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드28 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드29 TEXT, "
        SQL = SQL + " 필드30 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드31 INT NOT NULL, "
        SQL = SQL + " 필드32 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드33 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드34 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드35 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드36 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드37 INT NOT NULL, "
        SQL = SQL + " 필드38 INT NOT NULL, "
        SQL = SQL + " 필드39 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드40 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드41 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드42 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드43 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드44 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드45 VARCHAR(255) NOT NULL, "
        SQL = SQL + " PRIMARY KEY ( 필드1 ), "
        SQL = SQL + " INDEX jsindex ( 필드2, 필드4 )) "
        SQL = SQL + " ENGINE=Aria, Row_Format=Page, Transactional=0;"
        My_EXECUTE(myCon, SQL, "test")
    End Sub
    ''' <summary>
    ''' Holds seventy columns, the widest table created in this module. It is keyed on the INT 필드1
    ''' and has the index jsindex on the VARCHAR 필드5. 필드38 is a nullable TEXT, and JSOSave pads its
    ''' input to seventy elements to match.
    ''' </summary>
    Private Sub JSOCreate(uTable As String)
        Dim SQL As String
        SQL = " CREATE TABLE " & uTable & " ( "
        SQL = SQL + " 필드1 INT NOT NULL, "
        SQL = SQL + " 필드2 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드3 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드4 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드5 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드6 INT NOT NULL, "
        SQL = SQL + " 필드7 INT NOT NULL, "
        SQL = SQL + " 필드8 INT NOT NULL, "
        SQL = SQL + " 필드9 INT NOT NULL, "
        SQL = SQL + " 필드10 INT NOT NULL, "
        SQL = SQL + " 필드11 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드12 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드13 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드14 INT NOT NULL, "
        SQL = SQL + " 필드15 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드16 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드17 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드18 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드19 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드20 INT NOT NULL, "
        SQL = SQL + " 필드21 INT NOT NULL, "
        SQL = SQL + " 필드22 INT NOT NULL, "
        SQL = SQL + " 필드23 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드24 INT NOT NULL, "
        SQL = SQL + " 필드25 INT NOT NULL, "
        SQL = SQL + " 필드26 INT NOT NULL, "
        SQL = SQL + " 필드27 INT NOT NULL, "
        SQL = SQL + " 필드28 INT NOT NULL, "
        SQL = SQL + " 필드29 INT NOT NULL, "
        SQL = SQL + " 필드30 INT NOT NULL, "
        SQL = SQL + " 필드31 INT NOT NULL, "
        SQL = SQL + " 필드32 INT NOT NULL, "
        SQL = SQL + " 필드33 INT NOT NULL, "
        SQL = SQL + " 필드34 INT NOT NULL, "
        SQL = SQL + " 필드35 INT NOT NULL, "
        SQL = SQL + " 필드36 INT NOT NULL, "
        SQL = SQL + " 필드37 INT NOT NULL, "
        SQL = SQL + " 필드38 TEXT, "
        SQL = SQL + " 필드39 INT NOT NULL, "
        SQL = SQL + " 필드40 INT NOT NULL, "
        SQL = SQL + " 필드41 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드42 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드43 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드44 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드45 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드46 INT NOT NULL, "
        SQL = SQL + " 필드47 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드48 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드49 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드50 INT NOT NULL, "

        SQL = SQL + " 필드51 INT NOT NULL, "
        SQL = SQL + " 필드52 INT NOT NULL, "
        SQL = SQL + " 필드53 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드54 INT NOT NULL, "
        SQL = SQL + " 필드55 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드56 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드57 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드58 INT NOT NULL, "

        SQL = SQL + " 필드59 INT NOT NULL, "
        SQL = SQL + " 필드60 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드61 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드62 INT NOT NULL, "
        SQL = SQL + " 필드63 INT NOT NULL, "
        SQL = SQL + " 필드64 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드65 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드66 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드67 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드68 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드69 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드70 VARCHAR(255) NOT NULL, "

        SQL = SQL + " PRIMARY KEY ( 필드1 ), "
        SQL = SQL + " INDEX jsindex ( 필드5 )) "
        SQL = SQL + " ENGINE=Aria, Row_Format=Page, Transactional=0;"
        My_EXECUTE(myCon, SQL, "test")
    End Sub
    ''' <summary>
    ''' Holds forty-eight columns keyed on (필드1, 필드2), with the index triindex on 필드4. 필드17 is a
    ''' nullable FLOAT. TROCreate has the same column count and key, but its INT and VARCHAR pattern
    ''' differs between 필드28 and 필드41. For that reason TRISave and TROSave are not interchangeable.
    ''' </summary>
    Private Sub TRICreate(uTable As String)
        Dim SQL As String
        SQL = " CREATE TABLE " & uTable & " ( "
        SQL = SQL + " 필드1 INT NOT NULL, "
        SQL = SQL + " 필드2 INT NOT NULL, "
        SQL = SQL + " 필드3 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드4 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드5 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드6 INT NOT NULL, "
        SQL = SQL + " 필드7 INT NOT NULL, "
        SQL = SQL + " 필드8 INT NOT NULL, "
        SQL = SQL + " 필드9 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드10 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드11 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드12 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드13 INT NOT NULL, "
        SQL = SQL + " 필드14 INT NOT NULL, "
        SQL = SQL + " 필드15 INT NOT NULL, "
        SQL = SQL + " 필드16 INT NOT NULL, "
        SQL = SQL + " 필드17 FLOAT, "
        SQL = SQL + " 필드18 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드19 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드20 INT NOT NULL, "
        SQL = SQL + " 필드21 INT NOT NULL, "
        SQL = SQL + " 필드22 INT NOT NULL, "
        SQL = SQL + " 필드23 INT NOT NULL, "
        SQL = SQL + " 필드24 INT NOT NULL, "
        SQL = SQL + " 필드25 INT NOT NULL, "
        SQL = SQL + " 필드26 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드27 VARCHAR(255) NOT NULL, "

        SQL = SQL + " 필드28 INT NOT NULL, "
        SQL = SQL + " 필드29 INT NOT NULL, "
        SQL = SQL + " 필드30 INT NOT NULL, "
        SQL = SQL + " 필드31 INT NOT NULL, "
        SQL = SQL + " 필드32 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드33 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드34 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드35 INT NOT NULL, "
        SQL = SQL + " 필드36 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드37 VARCHAR(255) NOT NULL, "

        SQL = SQL + " 필드38 INT NOT NULL, "
        SQL = SQL + " 필드39 INT NOT NULL, "
        SQL = SQL + " 필드40 INT NOT NULL, "
        SQL = SQL + " 필드41 INT NOT NULL, "
        SQL = SQL + " 필드42 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드43 INT NOT NULL, "
        SQL = SQL + " 필드44 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드45 INT NOT NULL, "
        SQL = SQL + " 필드46 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드47 INT NOT NULL, "
        SQL = SQL + " 필드48 VARCHAR(255) NOT NULL, "

        SQL = SQL + " PRIMARY KEY ( 필드1, 필드2), "
        SQL = SQL + " INDEX triindex ( 필드4 )) "
        SQL = SQL + " ENGINE=Aria, Row_Format=Page, Transactional=0;"
        My_EXECUTE(myCon, SQL, "test")
    End Sub
    ''' <summary>
    ''' Has the same shape as TRICreate: forty-eight columns, the key (필드1, 필드2), and an index on
    ''' 필드4, here named troindex. The types from 필드28 to 필드41 follow their own order, and TROSave's
    ''' numeric and quoted positions are built to match it.
    ''' </summary>
    Private Sub TROCreate(uTable As String)
        Dim SQL As String
        SQL = " CREATE TABLE " & uTable & " ( "
        SQL = SQL + " 필드1 INT NOT NULL, "
        SQL = SQL + " 필드2 INT NOT NULL, "
        SQL = SQL + " 필드3 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드4 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드5 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드6 INT NOT NULL, "
        SQL = SQL + " 필드7 INT NOT NULL, "
        SQL = SQL + " 필드8 INT NOT NULL, "
        SQL = SQL + " 필드9 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드10 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드11 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드12 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드13 INT NOT NULL, "
        SQL = SQL + " 필드14 INT NOT NULL, "
        SQL = SQL + " 필드15 INT NOT NULL, "
        SQL = SQL + " 필드16 INT NOT NULL, "
        SQL = SQL + " 필드17 FLOAT, "
        SQL = SQL + " 필드18 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드19 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드20 INT NOT NULL, "
        SQL = SQL + " 필드21 INT NOT NULL, "
        SQL = SQL + " 필드22 INT NOT NULL, "
        SQL = SQL + " 필드23 INT NOT NULL, "
        SQL = SQL + " 필드24 INT NOT NULL, "
        SQL = SQL + " 필드25 INT NOT NULL, "
        SQL = SQL + " 필드26 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드27 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드28 INT NOT NULL, "
        SQL = SQL + " 필드29 INT NOT NULL, "
        SQL = SQL + " 필드30 INT NOT NULL, "
        SQL = SQL + " 필드31 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드32 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드33 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드34 INT NOT NULL, "
        SQL = SQL + " 필드35 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드36 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드37 INT NOT NULL, "
        SQL = SQL + " 필드38 INT NOT NULL, "
        SQL = SQL + " 필드39 INT NOT NULL, "
        SQL = SQL + " 필드40 INT NOT NULL, "
        SQL = SQL + " 필드41 INT NOT NULL, "
        SQL = SQL + " 필드42 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드43 INT NOT NULL, "
        SQL = SQL + " 필드44 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드45 INT NOT NULL, "
        SQL = SQL + " 필드46 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드47 INT NOT NULL, "
        SQL = SQL + " 필드48 VARCHAR(255) NOT NULL, "
        SQL = SQL + " PRIMARY KEY ( 필드1, 필드2), "
        SQL = SQL + " INDEX troindex ( 필드4 )) "
        SQL = SQL + " ENGINE=Aria, Row_Format=Page, Transactional=0;"
        My_EXECUTE(myCon, SQL, "test")
    End Sub
    ''' <summary>
    ''' Holds eighteen columns: fourteen leading INTs, two VARCHARs, then two INTs. The key (필드1,
    ''' 필드16) pairs the first INT with the second text column, so one number can appear in many rows
    ''' as long as 필드16 differs.
    ''' </summary>
    Private Sub TSUNABICreate(uTable As String)
        Dim SQL As String
        SQL = " CREATE TABLE " & uTable & " ( "
        SQL = SQL + " 필드1 INT NOT NULL, "
        SQL = SQL + " 필드2 INT NOT NULL, "
        SQL = SQL + " 필드3 INT NOT NULL, "
        SQL = SQL + " 필드4 INT NOT NULL, "
        SQL = SQL + " 필드5 INT NOT NULL, "
        SQL = SQL + " 필드6 INT NOT NULL, "
        SQL = SQL + " 필드7 INT NOT NULL, "
        SQL = SQL + " 필드8 INT NOT NULL, "
        SQL = SQL + " 필드9 INT NOT NULL, "
        SQL = SQL + " 필드10 INT NOT NULL, "
        SQL = SQL + " 필드11 INT NOT NULL, "
        SQL = SQL + " 필드12 INT NOT NULL, "
        SQL = SQL + " 필드13 INT NOT NULL, "
        SQL = SQL + " 필드14 INT NOT NULL, "
        SQL = SQL + " 필드15 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드16 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드17 INT NOT NULL, "
        SQL = SQL + " 필드18 INT NOT NULL, "
        SQL = SQL + " PRIMARY KEY ( 필드1, 필드16 )) "
        SQL = SQL + " ENGINE=Aria, Row_Format=Page, Transactional=0;"
        My_EXECUTE(myCon, SQL, "test")
    End Sub
    ''' <summary>
    ''' Holds twenty-two columns keyed on 필드1 alone. Unlike the TSUNABI table, a REPLACE with an
    ''' existing 필드1 overwrites that row whatever the other values are.
    ''' </summary>
    Private Sub TSUNABOCreate(uTable As String)
        Dim SQL As String
        SQL = " CREATE TABLE " & uTable & " ( "
        SQL = SQL + " 필드1 INT NOT NULL, "
        SQL = SQL + " 필드2 INT NOT NULL, "
        SQL = SQL + " 필드3 INT NOT NULL, "
        SQL = SQL + " 필드4 INT NOT NULL, "
        SQL = SQL + " 필드5 INT NOT NULL, "
        SQL = SQL + " 필드6 INT NOT NULL, "
        SQL = SQL + " 필드7 INT NOT NULL, "
        SQL = SQL + " 필드8 INT NOT NULL, "
        SQL = SQL + " 필드9 INT NOT NULL, "
        SQL = SQL + " 필드10 INT NOT NULL, "
        SQL = SQL + " 필드11 INT NOT NULL, "
        SQL = SQL + " 필드12 INT NOT NULL, "
        SQL = SQL + " 필드13 INT NOT NULL, "
        SQL = SQL + " 필드14 INT NOT NULL, "
        SQL = SQL + " 필드15 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드16 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드17 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드18 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드19 INT NOT NULL, "
        SQL = SQL + " 필드20 INT NOT NULL, "
        SQL = SQL + " 필드21 VARCHAR(255) NOT NULL, "
        SQL = SQL + " 필드22 INT NOT NULL, "

        SQL = SQL + " PRIMARY KEY ( 필드1 )) "
        SQL = SQL + " ENGINE=Aria, Row_Format=Page, Transactional=0;"
        My_EXECUTE(myCon, SQL, "test")
    End Sub
    ''' <summary>
    ''' Unlike the other tables, these columns carry their own names instead of numbered 필드 names.
    ''' Rows are keyed on (CNO, ONO), IMGNO is stored as INT, and MMEMO is a nullable TEXT.
    ''' </summary>
    Private Sub mmainCreate(uTable As String)
        Dim SQL As String
        SQL = " CREATE TABLE " & uTable & " ( "
        SQL = SQL + " CNO VARCHAR(10) NOT NULL, "
        SQL = SQL + " ONO INT NOT NULL, "
        SQL = SQL + " MDATE VARCHAR(30) NOT NULL, "
        SQL = SQL + " IMGNO INT NOT NULL, "
        SQL = SQL + " TITLE VARCHAR(20) NOT NULL, "
        SQL = SQL + " SUBJECT VARCHAR(10) NOT NULL, "
        SQL = SQL + " MMEMO TEXT, "
        SQL = SQL + " PRIMARY KEY ( CNO, ONO )) "
        SQL = SQL + " ENGINE=Aria, Row_Format=Page, Transactional=0;"
        My_EXECUTE(myCon, SQL, "test")
    End Sub
    ''' <summary>
    ''' Holds nine columns keyed on IMGNO alone. CNO and ONO repeat the mmain table's key columns
    ''' with the same types, but no foreign key is declared, so the server does not check that a
    ''' matching mmain row exists. INFO is the only nullable column.
    ''' </summary>
    Private Sub mimgCreate(uTable As String)
        Dim SQL As String
        SQL = " CREATE TABLE " & uTable & " ( "
        SQL = SQL + " IMGNO INT NOT NULL, "
        SQL = SQL + " CNO VARCHAR(10) NOT NULL, "
        SQL = SQL + " ONO INT NOT NULL, "
        SQL = SQL + " IMGTYPE INT NOT NULL, "
        SQL = SQL + " IMGFORMAT INT NOT NULL, "
        SQL = SQL + " IMGNAME VARCHAR(20) NOT NULL, "
        SQL = SQL + " CLR INT NOT NULL, "
        SQL = SQL + " DOCTYPE INT NOT NULL, "
        SQL = SQL + " INFO TEXT, "
        SQL = SQL + " PRIMARY KEY ( IMGNO )) "
        SQL = SQL + " ENGINE=Aria, Row_Format=Page, Transactional=0;"
        My_EXECUTE(myCon, SQL, "test")
    End Sub

    ''' <summary>
    ''' Writes one row into the table named by uFile. The row is given as an array of column texts
    ''' in table column order. The dispatch is the same as TableCheck's, so each row reaches the
    ''' Save whose value layout matches that table's Create. A name matching neither a prefix nor a
    ''' listed name is ignored without error. The target table must already exist with the layout
    ''' TableCheck gives it.
    ''' </summary>
    Public Sub ReplaceTable(uFile As String, Col() As String)
        ' These tests mirror TableCheck exactly, in the same order. If one side changes and the
        ' other does not, a table could be created with one layout and then filled with another.
        If VB.UCase(VB.Left(uFile, 4)) = "DISO" Then
            DISOSave(uFile, Col)
        ElseIf VB.UCase(VB.Left(uFile, 4)) = "DISI" Then
            DISISave(uFile, Col)
        ElseIf VB.UCase(VB.Left(uFile, 3)) = "JSO" Then
            JSOSave(uFile, Col)
        ElseIf VB.UCase(VB.Left(uFile, 3)) = "JSI" Then
            JSISave(uFile, Col)
        ElseIf VB.UCase(VB.Left(uFile, 3)) = "TRO" Then
            TROSave(uFile, Col)
        ElseIf VB.UCase(VB.Left(uFile, 3)) = "TRI" Then
            TRISave(uFile, Col)
        ElseIf VB.UCase(VB.Left(uFile, 7)) = "TSUNABI" Then
            TSUNABISave(uFile, Col)
        ElseIf VB.UCase(VB.Left(uFile, 7)) = "TSUNABO" Then
            TSUNABOSave(uFile, Col)
        Else


            ' Matching here uses the same trimmed, upper-cased form as TableCheck, while the Save
            ' still receives uFile unchanged.
            Select Case VB.UCase(VB.Trim(uFile))
                Case "PATIENT"
                    PatSave(uFile, Col)
                Case "PATIENT1"
                    Pat1Save(uFile, Col)
                Case "ADM"
                    ADMSave(uFile, Col)
                Case "EXAMCODE"
                    ExamSave(uFile, Col)
                Case "MUKKEUMMAIN"
                    mcMainSave(uFile, Col)
                Case "MUKKEUMSUB"
                    mSubSave(uFile, Col)
                Case "SUGACODE"
                    sugaSave(uFile, Col)
                Case "SYMPTOMCODE"
                    sympSave(uFile, Col)
                Case "PATIENTESTIMATE"
                    patientestimateSave(uFile, Col)
                Case "HOSINFO"
                    hosinfoSave(uFile, Col)
                Case "USERINFO"
                    userinfoSave(uFile, Col)
                Case "WARDINFO"
                    wardinfoSave(uFile, Col)
                Case "PATIENT_DE"
                    patient_deSave(uFile, Col)
                Case "MMAIN"
                    mmainSave(uFile, Col)
                Case "MIMG"
                    mimgSave(uFile, Col)
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Uses REPLACE INTO, which deletes any existing row with the same key, here 필드1, and inserts
    ''' the new one. Columns are therefore overwritten, not merged. The input is first forced to
    ''' exactly 31 elements. For example, a 26-element array (UBound 25) grows to UBound 30 with
    ''' Nothing in slots 26 to 30, and those are stored as ''. A longer array is cut back, so
    ''' surplus values are dropped.
    ''' </summary>
    Public Sub patient_deSave(uTable As String, Col() As String)
        Dim SQL As String
        If UBound(Col) <> 30 Then
            ' ReDim Preserve builds a new array and assigns it to the local parameter only.
            ' Parameters are passed ByVal here, so the caller's array keeps its original length.
            ReDim Preserve Col(30)
        End If
        ' EscapeCols returns a new escaped array, and the caller's values stay as they were. Every
        ' value below sits between single quotes and depends on this escaping so that quotes
        ' inside the data do not end the literal early.
        Col = EscapeCols(Col)
        ' No column list is given, so the 31 values must follow patient_deCreate's column order
        ' exactly.
        SQL = " REPLACE INTO " & uTable & " VALUES ( "
        SQL = SQL & " '" & Col(0) & "', '" & Col(1) & "', '" & Col(2) & "', '" & Col(3) & "', '" + Col(4) + "', '" + Col(5) + "', '" + Col(6) + "', '" + Col(7) + "', '" + Col(8) + "', '" + Col(9) + "', "
        SQL = SQL & " '" & Col(10) & "', '" & Col(11) & "', '" & Col(12) & "', '" & Col(13) & "', '" + Col(14) + "', '" + Col(15) + "', '" + Col(16) + "', '" + Col(17) + "', '" + Col(18) + "', '" + Col(19) + "', "
        SQL = SQL & " '" & Col(20) & "', '" & Col(21) & "', '" & Col(22) & "', '" & Col(23) & "', '" + Col(24) + "', '" + Col(25) + "', '" + Col(26) + "', '" + Col(27) + "', '" + Col(28) + "', '" + Col(29) + "', "
        SQL = SQL & " '" & Col(30) & "' ) "
        modCommon.My_EXECUTE(myCon, SQL, "test")

    End Sub
    ''' <summary>
    ''' Inserts one row built from the first four elements and writes an empty string for the fifth
    ''' column; elements after index 3 are not read. There is no length check, so an array with
    ''' fewer than four elements raises IndexOutOfRangeException. Because this is INSERT rather than
    ''' REPLACE, a repeated (필드1, 필드2, 필드3) key is rejected by the server.
    ''' </summary>
    Public Sub wardinfoSave(uTable As String, Col() As String)
        Dim SQL As String

        Col = EscapeCols(Col)
        SQL = " INSERT INTO " & uTable & " VALUES ( "
        SQL = SQL & " '" & Col(0) & "', '" & Col(1) & "', '" & Col(2) & "', '" & Col(3) & "', " & "''" & " ) "
        modCommon.My_EXECUTE(myCon, SQL, "test")
    End Sub
    ''' <summary>
    ''' Inserts eighteen quoted values from indices 0 to 17, with no length check. A shorter array
    ''' raises IndexOutOfRangeException before any SQL is sent. A repeated 필드1 is refused, because
    ''' plain INSERT does not overwrite.
    ''' </summary>
    Public Sub userinfoSave(uTable As String, Col() As String)
        Dim SQL As String

        Col = EscapeCols(Col)
        SQL = " INSERT INTO " & uTable & " VALUES ( "
        ' & and + both concatenate here because every operand is a String, so mixing them does not
        ' change the result.
        SQL = SQL & " '" & Col(0) & "', '" & Col(1) & "', '" & Col(2) & "', '" & Col(3) & "', '" & Col(4) & "', '" & Col(5) & "', '" + Col(6) + "', '" + Col(7) + "', '" + Col(8) + "', "
        SQL = SQL & " '" & Col(9) & "', '" & Col(10) & "','" & Col(11) & "', '" & Col(12) & "', '" + Col(13) + "', '" + Col(14) + "', '" + Col(15) + "', '" + Col(16) + "', '" + Col(17) & "' ) "
        modCommon.My_EXECUTE(myCon, SQL, "test")
    End Sub
    ''' <summary>
    ''' Follows the same pattern as userinfoSave, with twenty-two quoted values at indices 0 to 21.
    ''' It uses INSERT, so an existing 필드1 causes the statement to fail instead of replacing the
    ''' row.
    ''' </summary>
    Public Sub hosinfoSave(uTable As String, Col() As String)
        Dim SQL As String

        Col = EscapeCols(Col)
        SQL = " INSERT INTO " & uTable & " VALUES ( "
        SQL = SQL & " '" & Col(0) & "', '" & Col(1) & "', '" & Col(2) & "', '" & Col(3) & "', '" & Col(4) & "', '" & Col(5) & "', '" + Col(6) + "', '" + Col(7) + "', '" + Col(8) + "', "
        SQL = SQL & " '" & Col(9) & "', '" & Col(10) & "','" & Col(11) & "', '" & Col(12) & "', '" + Col(13) + "', '" + Col(14) + "', '" + Col(15) + "', '" + Col(16) + "', '" + Col(17) + "', "
        SQL = SQL & " '" & Col(18) & "', '" & Col(19) & "', '" & Col(20) & "','" & Col(21) & "' ) "
        modCommon.My_EXECUTE(myCon, SQL, "test")
    End Sub
    ''' <summary>
    ''' REPLACE is keyed on 필드2, so the value at index 1 decides which earlier row, if any, is
    ''' replaced. Indices 0 to 3 must all exist.
    ''' </summary>
    Public Sub sympSave(uTable As String, Col() As String)
        Dim SQL As String

        Col = EscapeCols(Col)
        SQL = " REPLACE INTO " & uTable & " VALUES ( "
        SQL = SQL & " '" & Col(0) & "', '" & Col(1) & "', '" & Col(2) & "', '" & Col(3) & "' ) "
        modCommon.My_EXECUTE(myCon, SQL, "test")
    End Sub
    ''' <summary>
    ''' Inserts eight values. Indices 0, 2, 5, 6 and 7 pass through VB.Val and go unquoted into the
    ''' INT columns; the rest are quoted. VB.Val reads only the leading number and gives 0 when
    ''' there is none. For example, "12kg" becomes 12 and "" becomes 0.
    ''' </summary>
    Public Sub patientestimateSave(uTable As String, Col() As String)
        Dim SQL As String

        Col = EscapeCols(Col)
        SQL = " INSERT INTO " & uTable & " VALUES ( "
        ' Col(4) fills the nullable TEXT column 필드5. Since it is always quoted, an empty or
        ' Nothing value is stored as '' rather than NULL.
        SQL = SQL & " " & VB.Val(Col(0)) & ", '" & Col(1) & "', " & VB.Val(Col(2)) & ", '" & Col(3) & "', '" & Col(4) & "', " & VB.Val(Col(5)) & ", " & VB.Val(Col(6)) & ", " & VB.Val(Col(7)) & " ) "
        modCommon.My_EXECUTE(myCon, SQL, "test")
    End Sub
    ''' <summary>
    ''' Needs at least 28 elements (UBound 27) and silently writes nothing otherwise; extra elements
    ''' are ignored. The INT columns 필드11, 15, 23, 24 and 28 receive VB.Val results from indices 10,
    ''' 14, 22, 23 and 27. REPLACE on (필드1, 필드11) overwrites any row with the same index-0 text and
    ''' the same number from index 10.
    ''' </summary>
    Public Sub PatSave(uTable As String, Col() As String)
        Dim SQL As String

        ' The check runs before escaping. For example, a 27-element array has UBound 26 and is
        ' skipped without any statement being built.
        If UBound(Col) < 27 Then Exit Sub

        ' Raw keeps a reference to the original, unescaped array. Because EscapeCols builds a new
        ' array, Col and Raw point to different arrays after the next step.
        Dim Raw() As String = Col
        Col = EscapeCols(Col)
        SQL = " REPLACE INTO " & uTable & " VALUES ( "
        SQL = SQL & " '" & Col(0) & "', '" & Col(1) & "', '" & Col(2) & "', '" & Col(3) & "', "
        SQL = SQL & " '" & Col(4) & "', '" & Col(5) & "', '" & Col(6) & "', '" & Col(7) & "', "
        ' Indices 9, 10, 13 and 14 are taken from Raw and formed by modCommon.SqlStr with argument
        ' 0, instead of from the EscapeCols result. Indices 10 and 14 are then reduced to numbers
        ' by VB.Val for the INT columns 필드11 and 필드15.
        SQL = SQL & " '" & Col(8) & "', '" & modCommon.SqlStr(Raw(9), 0) & "', " & VB.Val(modCommon.SqlStr(Raw(10), 0)) & ", '" & Col(11) & "', "
        SQL = SQL & " '" & Col(12) & "', '" & modCommon.SqlStr(Raw(13), 0) & "', " & VB.Val(modCommon.SqlStr(Raw(14), 0)) & ", '" & Col(15) & "', "
        SQL = SQL & " '" & Col(16) & "', '" & Col(17) & "', '" & Col(18) & "', '" & Col(19) & "', "
        SQL = SQL & " '" & Col(20) & "', '" & Col(21) & "', " & VB.Val(Col(22)) & ", " & VB.Val(Col(23)) & ", "
        SQL = SQL & " '" & Col(24) & "', '" & Col(25) & "', '" & Col(26) & "', " & VB.Val(Col(27)) & " ) "
        modCommon.My_EXECUTE(myCon, SQL, "test")
    End Sub
    ''' <summary>
    ''' Requires 24 elements (UBound 23) and returns without writing otherwise. Indices 5, 6 and 11
    ''' go through VB.Val into the INT columns 필드6, 필드7 and 필드12. Everything else is quoted,
    ''' including index 16 for the nullable TEXT 필드17, which therefore receives '' rather than NULL
    ''' when empty.
    ''' </summary>
    Private Sub Pat1Save(uTable As String, Col() As String)
        Dim SQL As String

        If UBound(Col) < 23 Then Exit Sub

        Col = EscapeCols(Col)
        SQL = " REPLACE INTO " & uTable & " VALUES ( "
        SQL = SQL & " '" & Col(0) & "', '" & Col(1) & "', '" & Col(2) & "', '" & Col(3) & "', "
        SQL = SQL & " '" & Col(4) & "', " & VB.Val(Col(5)) & ", " & VB.Val(Col(6)) & ", '" & Col(7) & "', "
        SQL = SQL & " '" & Col(8) & "', '" & Col(9) & "', '" & Col(10) & "', " & VB.Val(Col(11)) & ", "
        SQL = SQL & " '" & Col(12) & "', '" & Col(13) & "', '" & Col(14) & "', '" & Col(15) & "', "
        SQL = SQL & " '" & Col(16) & "', '" & Col(17) & "', '" & Col(18) & "', '" & Col(19) & "', "
        SQL = SQL & " '" & Col(20) & "', '" & Col(21) & "', '" & Col(22) & "', '" & Col(23) & "' ) "
        modCommon.My_EXECUTE(myCon, SQL, "test")
    End Sub
    ''' <summary>
    ''' Writes forty values by REPLACE on the INT key 필드1, taken as VB.Val of index 0. For example,
    ''' an index-0 value of "0105" becomes 105, so inputs that differ only by leading zeros replace
    ''' the same row. There is no length guard: fewer than 40 elements raises
    ''' IndexOutOfRangeException.
    ''' </summary>
    Private Sub ADMSave(uTable As String, Col() As String)
        Dim SQL As String

        Col = EscapeCols(Col)
        SQL = " REPLACE INTO " & uTable & " VALUES ( "
        ' Each index converted with VB.Val is one less than an INT column number in ADMCreate.
        ' Keep the two in step when changing a column's type.
        SQL = SQL & " " & VB.Val(Col(0)) & ", '" & Col(1) & "', '" & Col(2) & "', '" & Col(3) & "', "
        SQL = SQL & " '" & Col(4) & "', '" & Col(5) & "', '" & Col(6) & "', " & VB.Val(Col(7)) & ", "
        SQL = SQL & " '" & Col(8) & "', '" & Col(9) & "', '" & Col(10) & "', '" & Col(11) & "', "
        SQL = SQL & " '" & Col(12) & "', '" & Col(13) & "', '" & Col(14) & "', " & VB.Val(Col(15)) & ", "
        SQL = SQL & " '" & Col(16) & "', '" & Col(17) & "', " & VB.Val(Col(18)) & ", '" & Col(19) & "', "
        SQL = SQL & " '" & Col(20) & "', '" & Col(21) & "', " & VB.Val(Col(22)) & ", " & VB.Val(Col(23)) & ", "
        SQL = SQL & " " & VB.Val(Col(24)) & ", '" & Col(25) & "', " & VB.Val(Col(26)) & ", " & VB.Val(Col(27)) & ", "
        SQL = SQL & " '" & Col(28) & "', " & VB.Val(Col(29)) & ", " & VB.Val(Col(30)) & ", " & VB.Val(Col(31)) & ", "
        SQL = SQL & " '" & Col(32) & "', " & VB.Val(Col(33)) & ", '" & Col(34) & "', " & VB.Val(Col(35)) & ", "
        SQL = SQL & " " & VB.Val(Col(36)) & ", " & VB.Val(Col(37)) & ", '" & Col(38) & "', " & VB.Val(Col(39)) & " ) "
        modCommon.My_EXECUTE(myCon, SQL, "test")
    End Sub
    ''' <summary>
    ''' Writes fifty-five values by REPLACE keyed on 필드2, taken from index 1. There is no length
    ''' guard, so an array shorter than 55 raises IndexOutOfRangeException. The VB.Val positions are
    ''' the zero-based indices of ExamCreate's INT columns; for example, indices 5, 6 and 7 feed
    ''' 필드6, 필드7 and 필드8.
    ''' </summary>
    Private Sub ExamSave(uTable As String, Col() As String)
        Dim SQL As String

        Col = EscapeCols(Col)
        SQL = " REPLACE INTO " & uTable & " VALUES ( "
        SQL = SQL & " '" & Col(0) & "', '" & Col(1) & "', '" & Col(2) & "', '" & Col(3) & "', '" & Col(4) & "', " & VB.Val(Col(5)) & ", " & VB.Val(Col(6)) & ", " & VB.Val(Col(7)) & ", '" & Col(8) & "', '" & Col(9) & "', "
        SQL = SQL & " '" & Col(10) & "', '" & Col(11) & "', " & VB.Val(Col(12)) & ", " & VB.Val(Col(13)) & ", " & VB.Val(Col(14)) & ", " & VB.Val(Col(15)) & ", " & VB.Val(Col(16)) & ", " & VB.Val(Col(17)) & ", " & VB.Val(Col(18)) & ", "
        SQL = SQL & " " & VB.Val(Col(19)) & ", " & VB.Val(Col(20)) & ", " & VB.Val(Col(21)) & ", " & VB.Val(Col(22)) & ", '" + Col(23) & "', " & VB.Val(Col(24)) & ", " & VB.Val(Col(25)) & ", '" + Col(26) & "', " & VB.Val(Col(27)) & ", "
        SQL = SQL & " " & VB.Val(Col(28)) & ", '" & Col(29) & "', " & VB.Val(Col(30)) & ", " & VB.Val(Col(31)) & ", '" + Col(32) & "', '" + Col(33) & "', '" + Col(34) & "', " & VB.Val(Col(35)) & ", '" + Col(36) & "', "
        SQL = SQL & " '" & Col(37) & "', '" & Col(38) & "', '" & Col(39) & "', " & VB.Val(Col(40)) & ", " & VB.Val(Col(41)) & ", '" & Col(42) & "', '" & Col(43) & "', '" + Col(44) & "', '" + Col(45) & "', '" + Col(46) & "', "
        SQL = SQL & " '" & Col(47) & "', " & VB.Val(Col(48)) & ", '" + Col(49) & "', '" + Col(50) & "', '" + Col(51) & "', '" + Col(52) & "', '" + Col(53) & "', '" + Col(54) + "' ) "
        modCommon.My_EXECUTE(myCon, SQL, "test")
    End Sub
    ''' <summary>
    ''' Writes fourteen values by REPLACE on 필드2 from index 1. Indices 2, 5, 6 and 7 are converted
    ''' with VB.Val for the INT columns 필드3, 6, 7 and 8.
    ''' </summary>
    Private Sub mcMainSave(uTable As String, Col() As String)
        Dim SQL As String

        Col = EscapeCols(Col)
        SQL = " REPLACE INTO " & uTable & " VALUES ( "
        SQL = SQL & " '" & Col(0) & "', '" & Col(1) & "', " & VB.Val(Col(2)) & ", '" & Col(3) & "', "
        SQL = SQL & " '" & Col(4) & "', " & VB.Val(Col(5)) & ", " & VB.Val(Col(6)) & ", " & VB.Val(Col(7)) & ", "
        SQL = SQL & " '" & Col(8) & "', '" & Col(9) & "', '" & Col(10) & "', '" + Col(11) + "', "
        SQL = SQL & " '" & Col(12) & "', '" & Col(13) & "' ) "
        modCommon.My_EXECUTE(myCon, SQL, "test")
    End Sub
    ''' <summary>
    ''' Writes fourteen values by REPLACE on (필드2, 필드11), using the index-1 text and VB.Val of index
    ''' 10. Index 6 feeds the DOUBLE 필드7, and VB.Val keeps the fraction of the leading number; for
    ''' example, "1.5mg" yields 1.5.
    ''' </summary>
    Private Sub mSubSave(uTable As String, Col() As String)
        Dim SQL As String

        Col = EscapeCols(Col)
        SQL = " REPLACE INTO " & uTable & " VALUES ( "
        SQL = SQL & " '" & Col(0) & "', '" & Col(1) & "', '" & Col(2) & "', '" & Col(3) & "', "
        SQL = SQL & " " & VB.Val(Col(4)) & ", " & VB.Val(Col(5)) & ", " & VB.Val(Col(6)) & ", " & VB.Val(Col(7)) & ", "
        SQL = SQL & " " & VB.Val(Col(8)) & ", " & VB.Val(Col(9)) & ", " & VB.Val(Col(10)) & ", '" & Col(11) & "', "
        SQL = SQL & " " & VB.Val(Col(12)) & ", " & VB.Val(Col(13)) & " ) "
        modCommon.My_EXECUTE(myCon, SQL, "test")
    End Sub
    ''' <summary>
    ''' Writes sixty-four values by REPLACE on (필드1, 필드2), taken from indices 0 and 1, with no
    ''' length guard. Index 2 fills the nullable VARCHAR(100) 필드3 but is always quoted, so an empty
    ''' input is stored as '' and never as NULL.
    ''' </summary>
    Private Sub sugaSave(uTable As String, Col() As String)
        Dim SQL As String
        Col = EscapeCols(Col)
        SQL = " REPLACE INTO " & uTable & " VALUES ( "
        SQL = SQL & " '" & Col(0) & "', '" & Col(1) & "', '" & Col(2) & "', '" & Col(3) & "', '" & Col(4) & "', '" & Col(5) & "', '" & Col(6) & "', '" & Col(7) & "', '" & Col(8) & "', " & VB.Val(Col(9)) & ", "
        SQL = SQL & " " & VB.Val(Col(10)) & ", " & VB.Val(Col(11)) & ", " & VB.Val(Col(12)) & ", " & VB.Val(Col(13)) & ", " & VB.Val(Col(14)) & ", " & VB.Val(Col(15)) & ", " & VB.Val(Col(16)) & ", " & VB.Val(Col(17)) & ", "
        SQL = SQL & " " & VB.Val(Col(18)) & ", " & VB.Val(Col(19)) & ", " & VB.Val(Col(20)) & ", " & VB.Val(Col(21)) & ", " & VB.Val(Col(22)) & ", " & VB.Val(Col(23)) & ", '" + Col(24) & "', " & VB.Val(Col(25)) & ", " & VB.Val(Col(26)) & ", "
        SQL = SQL & " '" & Col(27) & "', " & VB.Val(Col(28)) & ", '" + Col(29) & "', '" + Col(30) & "', '" + Col(31) & "', " & VB.Val(Col(32)) & ", " & VB.Val(Col(33)) & ", '" + Col(34) & "', " & VB.Val(Col(35)) & ", "
        SQL = SQL & " " & VB.Val(Col(36)) & ", " & VB.Val(Col(37)) & ", '" + Col(38) & "', '" + Col(39) & "', '" + Col(40) & "', '" + Col(41) & "', " & VB.Val(Col(42)) & ", '" + Col(43) & "', " & VB.Val(Col(44)) & ", "
        SQL = SQL & " " & VB.Val(Col(45)) & ", " & VB.Val(Col(46)) & ", " & VB.Val(Col(47)) & ", '" + Col(48) & "', '" + Col(49) & "', " & VB.Val(Col(50)) & ", '" + Col(51) & "', '" + Col(52) & "', " & VB.Val(Col(53)) & ", "
        SQL = SQL & " '" & Col(54) & "', '" + Col(55) & "', '" + Col(56) & "', '" + Col(57) & "', '" + Col(58) & "', '" + Col(59) & "', '" + Col(60) & "', '" + Col(61) & "', '" + Col(62) & "', '" + Col(63) & "' ) "
        modCommon.My_EXECUTE(myCon, SQL, "test")
    End Sub
    ''' <summary>
    ''' Pads a short input to 18 elements (UBound 17) with Nothing, which concatenates as an empty
    ''' string. Unlike patient_deSave, a longer array is left as it is, and only indices 0 to 17 are
    ''' read. REPLACE on (필드1, 필드2) uses VB.Val of indices 0 and 1.
    ''' </summary>
    Private Sub DISISave(uTable As String, Col() As String)
        Dim SQL As String


        ' For example, a 16-element row (UBound 15) becomes 18 elements. Its last two slots, which
        ' feed 필드17 and 필드18, are written as ''.
        If UBound(Col) < 17 Then ReDim Preserve Col(17)
        Col = EscapeCols(Col)
        SQL = " REPLACE INTO " & uTable & " VALUES ( "
        SQL = SQL & " " & VB.Val(Col(0)) & ", " & VB.Val(Col(1)) & ", '" & Col(2) & "', '" + Col(3) & "', "
        SQL = SQL & " '" & Col(4) & "', '" & Col(5) & "', '" + Col(6) & "', '" + Col(7) & "', "
        SQL = SQL & " '" & Col(8) & "', '" & Col(9) & "', " & VB.Val(Col(10)) & ", " & VB.Val(Col(11)) & ", "
        SQL = SQL & " " & VB.Val(Col(12)) & ", '" & Col(13) & "', '" + Col(14) & "', '" + Col(15) & "', "
        SQL = SQL & " '" & Col(16) & "', '" + Col(17) & "' ) "
        modCommon.My_EXECUTE(myCon, SQL, "test")

    End Sub
    ''' <summary>
    ''' Uses the same value layout as the first sixteen positions of DISISave and pads to UBound 15.
    ''' An array longer than sixteen elements is accepted, and its indices from 16 on are simply not
    ''' read.
    ''' </summary>
    Private Sub DISOSave(uTable As String, Col() As String)
        Dim SQL As String

        If UBound(Col) < 15 Then ReDim Preserve Col(15)
        Col = EscapeCols(Col)
        SQL = " REPLACE INTO " & uTable & " VALUES ( "
        SQL = SQL & " " & VB.Val(Col(0)) & ", " & VB.Val(Col(1)) & ", '" & Col(2) & "', '" + Col(3) & "', "
        SQL = SQL & " '" & Col(4) & "', '" & Col(5) & "', '" + Col(6) & "', '" + Col(7) & "', "
        SQL = SQL & " '" & Col(8) & "', '" & Col(9) & "', " & VB.Val(Col(10)) & ", " & VB.Val(Col(11)) & ", "
        SQL = SQL & " " & VB.Val(Col(12)) & ", '" & Col(13) & "', '" + Col(14) & "', '" + Col(15) & "' ) "
        modCommon.My_EXECUTE(myCon, SQL, "test")
    End Sub
    ''' <summary>
    ''' Pads to 45 elements and writes by REPLACE on 필드1, taken as VB.Val of index 0. Index 28 goes
    ''' quoted into the nullable TEXT 필드29, so an empty value is stored as ''.
    ''' </summary>
    Private Sub JSISave(uTable As String, Col() As String)
        Dim SQL As String

        If UBound(Col) < 44 Then ReDim Preserve Col(44)
        Col = EscapeCols(Col)
        SQL = " REPLACE INTO " & uTable & " VALUES ( "
        SQL = SQL & " " & VB.Val(Col(0)) & ", " & VB.Val(Col(1)) & ", '" & Col(2) & "', '" + Col(3) & "', "
        SQL = SQL & " '" & Col(4) & "', '" & Col(5) & "', " & VB.Val(Col(6)) & ", " & VB.Val(Col(7)) & ", "
        SQL = SQL & " " & VB.Val(Col(8)) & ", " & VB.Val(Col(9)) & ", " & VB.Val(Col(10)) & ", " & VB.Val(Col(11)) & ", "
        SQL = SQL & " " & VB.Val(Col(12)) & ", " & VB.Val(Col(13)) & ", " & VB.Val(Col(14)) & ", " & VB.Val(Col(15)) & ", "
        SQL = SQL & " " & VB.Val(Col(16)) & ", " & VB.Val(Col(17)) & ", " & VB.Val(Col(18)) & ", " & VB.Val(Col(19)) & ", "
        SQL = SQL & " '" & Col(20) & "', " & VB.Val(Col(21)) & ", " & VB.Val(Col(22)) & ", '" + Col(23) & "', "
        SQL = SQL & " '" & Col(24) & "', '" & Col(25) & "', '" & Col(26) & "', '" + Col(27) & "', "
        SQL = SQL & " '" & Col(28) & "', '" & Col(29) & "', " & VB.Val(Col(30)) & ", '" + Col(31) & "', "
        SQL = SQL & " '" & Col(32) & "', '" & Col(33) & "', '" & Col(34) & "', '" + Col(35) & "', "
        SQL = SQL & " " & VB.Val(Col(36)) & ", " & VB.Val(Col(37)) & ", '" + Col(38) & "', '" + Col(39) & "', "
        SQL = SQL & " '" & Col(40) & "', '" & Col(41) & "', '" + Col(42) & "', '" + Col(43) & "', "
        SQL = SQL & " '" & Col(44) & "' ) "
        modCommon.My_EXECUTE(myCon, SQL, "test")
    End Sub
    ''' <summary>
    ''' Pads to 70 elements and writes by REPLACE on 필드1, taken as VB.Val of index 0. Index 37 is
    ''' quoted into the nullable TEXT 필드38; every other position is either quoted text or a VB.Val
    ''' number, as listed.
    ''' </summary>
    Private Sub JSOSave(uTable As String, Col() As String)
        Dim SQL As String

        If UBound(Col) < 69 Then ReDim Preserve Col(69)
        Col = EscapeCols(Col)
        SQL = " REPLACE INTO " & uTable & " VALUES ( "
        SQL = SQL & " " & VB.Val(Col(0)) & ", '" & Col(1) & "', '" & Col(2) & "', '" + Col(3) & "', "
        SQL = SQL & " '" & Col(4) & "', " & VB.Val(Col(5)) & ", " & VB.Val(Col(6)) & ", " & VB.Val(Col(7)) & ", "
        SQL = SQL & " " & VB.Val(Col(8)) & ", " & VB.Val(Col(9)) & ", '" & Col(10) & "', '" + Col(11) & "', "
        SQL = SQL & " '" & Col(12) & "', " & VB.Val(Col(13)) & ", '" & Col(14) & "', '" + Col(15) & "', "
        SQL = SQL & " '" & Col(16) & "', '" & Col(17) & "', '" & Col(18) & "', " & VB.Val(Col(19)) & ", "
        SQL = SQL & " " & VB.Val(Col(20)) & ", " & VB.Val(Col(21)) & ", '" + Col(22) & "', " & VB.Val(Col(23)) & ", "
        SQL = SQL & " " & VB.Val(Col(24)) & ", " & VB.Val(Col(25)) & ", " & VB.Val(Col(26)) & ", " & VB.Val(Col(27)) & ", "
        SQL = SQL & " " & VB.Val(Col(28)) & ", " & VB.Val(Col(29)) & ", " & VB.Val(Col(30)) & ", " & VB.Val(Col(31)) & ", "
        SQL = SQL & " " & VB.Val(Col(32)) & ", " & VB.Val(Col(33)) & ", " & VB.Val(Col(34)) & ", " & VB.Val(Col(35)) & ", "
        SQL = SQL & " " & VB.Val(Col(36)) & ", '" & Col(37) & "', " & VB.Val(Col(38)) & ", " & VB.Val(Col(39)) & ", "
        SQL = SQL & " '" & Col(40) & "', '" & Col(41) & "', '" & Col(42) & "', '" + Col(43) & "', "
        SQL = SQL & " '" & Col(44) & "', " & VB.Val(Col(45)) & ", '" + Col(46) & "', '" + Col(47) & "', "
        SQL = SQL & " '" & Col(48) & "', " & VB.Val(Col(49)) & ", " & VB.Val(Col(50)) & ", " & VB.Val(Col(51)) & ", "
        SQL = SQL & " '" & Col(52) & "', " & VB.Val(Col(53)) & ", '" + Col(54) & "', '" + Col(55) & "', "
        SQL = SQL & " '" & Col(56) & "', " & VB.Val(Col(57)) & ", " & VB.Val(Col(58)) & ", '" + Col(59) & "', "
        SQL = SQL & " '" & Col(60) & "', " & VB.Val(Col(61)) & ", " & VB.Val(Col(62)) & ", '" + Col(63) & "', "
        SQL = SQL & " '" & Col(64) & "', '" & Col(65) & "', '" & Col(66) & "', '" + Col(67) & "', "
        SQL = SQL & " '" & Col(68) & "', '" & Col(69) & "' ) "
        modCommon.My_EXECUTE(myCon, SQL, "test")
    End Sub
    ''' <summary>
    ''' Pads to 48 elements and writes by REPLACE on (필드1, 필드2), from VB.Val of indices 0 and 1.
    ''' Index 16 goes through VB.Val into the nullable FLOAT 필드17, so an empty string there is
    ''' stored as 0 rather than NULL.
    ''' </summary>
    Private Sub TRISave(uTable As String, Col() As String)
        Dim SQL As String

        If UBound(Col) < 47 Then ReDim Preserve Col(47)
        Col = EscapeCols(Col)
        SQL = " REPLACE INTO " & uTable & " VALUES ( "
        SQL = SQL & " " & VB.Val(Col(0)) & ", " & VB.Val(Col(1)) & ", '" & Col(2) & "', '" + Col(3) & "', '" + Col(4) & "', " & VB.Val(Col(5)) & ", " & VB.Val(Col(6)) & ", " & VB.Val(Col(7)) & ", '" + Col(8) & "', '" + Col(9) & "', '" + Col(10) & "', "
        SQL = SQL & " '" & Col(11) & "', " & VB.Val(Col(12)) & ", " & VB.Val(Col(13)) & ", " & VB.Val(Col(14)) & ", " & VB.Val(Col(15)) & ", " & VB.Val(Col(16)) & ", '" + Col(17) & "', '" + Col(18) & "', " & VB.Val(Col(19)) & ", " & VB.Val(Col(20)) & ", " & VB.Val(Col(21)) & ","
        SQL = SQL & " " & VB.Val(Col(22)) & ", " & VB.Val(Col(23)) & ", " & VB.Val(Col(24)) & ", '" + Col(25) & "', '" + Col(26) & "', " & VB.Val(Col(27)) & ", " & VB.Val(Col(28)) & ", " & VB.Val(Col(29)) & ", " & VB.Val(Col(30)) & ", '" + Col(31) & "', '" + Col(32) & "', "
        SQL = SQL & " '" & Col(33) & "', '" + Col(34) & "', '" + Col(35) & "', '" + Col(36) & "', " & VB.Val(Col(37)) & ", " & VB.Val(Col(38)) & ", " & VB.Val(Col(39)) & ", " & VB.Val(Col(40)) & ", '" + Col(41) & "', " & VB.Val(Col(42)) & ", "
        SQL = SQL & " '" & Col(43) & "', " & VB.Val(Col(44)) & ", '" + Col(45) & "', " & VB.Val(Col(46)) & ", '" + Col(47) & "' ) "
        modCommon.My_EXECUTE(myCon, SQL, "test")
    End Sub
    ''' <summary>
    ''' Uses the same padding and key as TRISave, but its numeric and quoted positions follow
    ''' TROCreate, whose column types differ from TRICreate's between 필드28 and 필드41. For example,
    ''' index 33 is numeric here for the INT 필드34.
    ''' </summary>
    Private Sub TROSave(uTable As String, Col() As String)
        Dim SQL As String

        If UBound(Col) < 47 Then ReDim Preserve Col(47)
        Col = EscapeCols(Col)
        SQL = " REPLACE INTO " & uTable & " VALUES ( "
        SQL = SQL & " " & VB.Val(Col(0)) & ", " & VB.Val(Col(1)) & ", '" & Col(2) & "', '" + Col(3) & "', '" + Col(4) & "', " & VB.Val(Col(5)) & ", " & VB.Val(Col(6)) & ", " & VB.Val(Col(7)) & ", '" + Col(8) & "', '" + Col(9) & "', "
        SQL = SQL & " '" & Col(10) & "', '" & Col(11) & "', " & VB.Val(Col(12)) & ", " & VB.Val(Col(13)) & ", " & VB.Val(Col(14)) & ", " & VB.Val(Col(15)) & ", " & VB.Val(Col(16)) & " , '" + Col(17) & "', '" + Col(18) & "', " & VB.Val(Col(19)) & ", "
        SQL = SQL & " " & VB.Val(Col(20)) & ", " & VB.Val(Col(21)) & ", " & VB.Val(Col(22)) & ", " & VB.Val(Col(23)) & ", " & VB.Val(Col(24)) & ", '" + Col(25) & "', '" + Col(26) & "', " & VB.Val(Col(27)) & ", " & VB.Val(Col(28)) & ", " & VB.Val(Col(29)) & ", '" + Col(30) & "', "
        SQL = SQL & " '" & Col(31) & "', '" + Col(32) & "', " & VB.Val(Col(33)) & ", '" + Col(34) & "', '" + Col(35) & "', " & VB.Val(Col(36)) & ", " & VB.Val(Col(37)) & ", " & VB.Val(Col(38)) & ", " & VB.Val(Col(39)) & ", " & VB.Val(Col(40)) & ", "
        SQL = SQL & " '" + Col(41) & "', " & VB.Val(Col(42)) & ", '" + Col(43) & "', " & VB.Val(Col(44)) & ", '" + Col(45) & "', " & VB.Val(Col(46)) & ", '" + Col(47) & "' ) "
        modCommon.My_EXECUTE(myCon, SQL, "test")
    End Sub


    Private Sub ttADMSave(uTable As String, Col() As String)
        Dim SQL As String

        If UBound(Col) < 69 Then ReDim Preserve Col(69)
        Col = EscapeCols(Col)
        SQL = " REPLACE INTO " & uTable & " ( "
        SQL = SQL & " '" & Col(0) & "', '" & Col(1) & "', '" & Col(2) & "', '" & Col(3) & "', "
        SQL = SQL & " '" & Col(4) & "', '" & Col(5) & "', '" & Col(6) & "', '" & Col(7) & "', "
        SQL = SQL & " '" & Col(8) & "', '" & Col(9) & "', '" & Col(10) & "', '" + Col(11) & "', "
        SQL = SQL & " '" & Col(12) & "', '" & Col(13) & "', '" & Col(14) & "', '" & Col(15) & "', "
        SQL = SQL & " '" & Col(16) & "', '" & Col(17) & "', '" & Col(18) & "', '" + Col(19) & "', "
        SQL = SQL & " '" & Col(20) & "', '" & Col(21) & "', '" & Col(22) & "', '" + Col(23) & "', "
        SQL = SQL & " '" & Col(24) & "', '" & Col(25) & "', '" & Col(26) & "', '" & Col(27) & "', "
        SQL = SQL & " '" & Col(28) & "', '" & Col(29) & "', '" & Col(30) & "', '" + Col(31) & "', "
        SQL = SQL & " '" & Col(32) & "', '" & Col(33) & "', '" & Col(34) & "', '" + Col(35) & "', "
        SQL = SQL & " '" & Col(36) & "', '" & Col(37) & "', '" & Col(38) & "', '" + Col(39) & "', "
        SQL = SQL & " '" & Col(40) & "', '" & Col(41) & "', '" & Col(42) & "', '" + Col(43) & "', "
        SQL = SQL & " '" & Col(44) & "', '" & Col(45) & "', '" & Col(46) & "', '" + Col(47) & "', "
        SQL = SQL & " '" & Col(48) & "', '" & Col(49) & "', '" & Col(50) & "', '" + Col(51) & "', "
        SQL = SQL & " '" & Col(52) & "', '" & Col(53) & "', '" & Col(54) & "', '" + Col(55) & "', "
        SQL = SQL & " '" & Col(56) & "', '" & Col(57) & "', '" & Col(58) & "', '" + Col(59) & "', "
        SQL = SQL & " '" & Col(60) & "', '" & Col(61) & "', '" & Col(62) & "', '" + Col(63) & "', "
        SQL = SQL & " '" & Col(64) & "', '" & Col(65) & "', '" & Col(66) & "', '" + Col(67) & "', "
        SQL = SQL & " '" & Col(68) & "', '" & Col(69) & "' ) "
        modCommon.My_EXECUTE(myCon, SQL, "test")
    End Sub
    ''' <summary>
    ''' Writes eighteen values with no padding and no length guard; only indices 14 and 15 are
    ''' quoted. REPLACE on (필드1, 필드16) combines VB.Val of index 0 with the text at index 15.
    ''' </summary>
    Private Sub TSUNABISave(uTable As String, Col() As String)
        Dim SQL As String

        Col = EscapeCols(Col)
        SQL = " REPLACE INTO " & uTable & " VALUES ( "
        SQL = SQL & " " & VB.Val(Col(0)) & ", " & VB.Val(Col(1)) & ", " & VB.Val(Col(2)) & ", " & VB.Val(Col(3)) & ", "
        SQL = SQL & " " & VB.Val(Col(4)) & ", " & VB.Val(Col(5)) & ", " & VB.Val(Col(6)) & ", " & VB.Val(Col(7)) & ", "
        SQL = SQL & " " & VB.Val(Col(8)) & ", " & VB.Val(Col(9)) & ", " & VB.Val(Col(10)) & ", " & VB.Val(Col(11)) & ", "
        SQL = SQL & " " & VB.Val(Col(12)) & ", " & VB.Val(Col(13)) & ", '" & Col(14) & "', '" & Col(15) & "', "
        SQL = SQL & " " & VB.Val(Col(16)) & ", " & VB.Val(Col(17)) & " ) "
        modCommon.My_EXECUTE(myCon, SQL, "test")
    End Sub
    ''' <summary>
    ''' Writes twenty-two values, quoted at indices 14 to 17 and 20 and numeric everywhere else.
    ''' REPLACE on 필드1 uses VB.Val of index 0. There is no length guard, so fewer than 22 elements
    ''' raises IndexOutOfRangeException.
    ''' </summary>
    Private Sub TSUNABOSave(uTable As String, Col() As String)
        Dim SQL As String

        Col = EscapeCols(Col)
        SQL = " REPLACE INTO " & uTable & " VALUES ( "
        SQL = SQL & " " & VB.Val(Col(0)) & ", " & VB.Val(Col(1)) & ", " & VB.Val(Col(2)) & ", " & VB.Val(Col(3)) & ", "
        SQL = SQL & " " & VB.Val(Col(4)) & ", " & VB.Val(Col(5)) & ", " & VB.Val(Col(6)) & ", " & VB.Val(Col(7)) & ", "
        SQL = SQL & " " & VB.Val(Col(8)) & ", " & VB.Val(Col(9)) & ", " & VB.Val(Col(10)) & ", " & VB.Val(Col(11)) & ", "
        SQL = SQL & " " & VB.Val(Col(12)) & ", " & VB.Val(Col(13)) & ", '" & Col(14) & "', '" & Col(15) & "', "
        SQL = SQL & " '" & Col(16) & "', '" & Col(17) & "', " & VB.Val(Col(18)) & ", " & VB.Val(Col(19)) & ", "
        SQL = SQL & " '" & Col(20) & "', " & VB.Val(Col(21)) & " ) "
        modCommon.My_EXECUTE(myCon, SQL, "test")
    End Sub


    ''' <summary>
    ''' Writes seven values by REPLACE on (CNO, ONO), from the index-0 text and VB.Val of index 1.
    ''' The nullable TEXT MMEMO receives index 6 quoted, so an empty memo is stored as ''.
    ''' </summary>
    Public Sub mmainSave(uTable As String, Col() As String)
        Dim SQL As String

        Col = EscapeCols(Col)
        SQL = " REPLACE INTO " & uTable & " VALUES ( "
        SQL = SQL & " '" & Col(0) & "', " & VB.Val(Col(1)) & ", '" & Col(2) & "', " & VB.Val(Col(3)) & ", '" & Col(4) & "', '" & Col(5) & "', '" & Col(6) & "' ) "
        modCommon.My_EXECUTE(myCon, SQL, "test")
    End Sub
    ''' <summary>
    ''' Writes nine values by REPLACE on IMGNO, taken as VB.Val of index 0. For example, "7" and
    ''' "007" both become 7, so they overwrite the same row.
    ''' </summary>
    Public Sub mimgSave(uTable As String, Col() As String)
        Dim SQL As String

        Col = EscapeCols(Col)
        SQL = " REPLACE INTO " & uTable & " VALUES ( "
        SQL = SQL & " " & VB.Val(Col(0)) & ", '" & Col(1) & "', " & VB.Val(Col(2)) & ", " & VB.Val(Col(3)) & ", " & VB.Val(Col(4)) & ", '" & Col(5) & "', " & VB.Val(Col(6)) & ", "
        SQL = SQL & " " & VB.Val(Col(7)) & ", '" & Col(8) & "' ) "
        modCommon.My_EXECUTE(myCon, SQL, "test")

    End Sub
    ''' <summary>
    ''' Returns a new array with the same bounds, in which each non-Nothing value has passed through
    ''' MySqlHelper.EscapeString. That call backslash-escapes quotes and backslashes so the text can
    ''' sit inside a single-quoted MySQL literal. Nothing entries stay Nothing, which is why slots
    ''' padded by ReDim survive this step and then concatenate as ''. The input array itself is not
    ''' modified.
    ''' </summary>
    Private Function EscapeCols(Col() As String) As String()
        ' Res gets the same upper bound as Col. For an empty array UBound is -1, so Res is empty
        ' too and the loop below does not run.
        Dim Res(UBound(Col)) As String
        For i As Integer = 0 To UBound(Col)
            ' Nothing is kept as Nothing and is never handed to EscapeString.
            If Col(i) Is Nothing Then
                Res(i) = Nothing
            Else
                Res(i) = MySqlHelper.EscapeString(Col(i))
            End If
        Next
        Return Res
    End Function
    ''' <summary>
    ''' Copies the first StrSize characters of Myung, removing NUL (code 0), tab (code 9),
    ''' apostrophes and commas, and doubling each backslash. For example, "a'b,c\d" becomes "abc\\d"
    ''' with two backslashes, and with StrSize 3 the same input yields "ab". StrSize 0, the default,
    ''' means the whole string.
    ''' </summary>
    Public Function getStr2(Myung As String, Optional StrSize As Integer = 0) As String
        Dim i As Integer
        Dim sTmp As String
        Dim sRes As String

        ' StrSize must not exceed the length of Myung. Mid past the end returns an empty string,
        ' and Asc of an empty string raises ArgumentException.
        If StrSize = 0 Then StrSize = Len(Myung)
        If Myung = "" Then getStr2 = ""

        ' For an empty Myung, StrSize is 0, so the loop never runs and this empty sRes is what the
        ' function returns.
        sRes = ""
        ' Mid is 1-based, so i runs from 1 to StrSize inclusive.
        For i = 1 To StrSize
            sTmp = Mid(Myung, i, 1)
            ' Characters matched by this test are dropped outright rather than escaped, so the
            ' result can be shorter than StrSize.
            If Asc(sTmp) = 0 Or Asc(sTmp) = 9 Or sTmp = "'" Or sTmp = "," Then
                sTmp = ""
            ElseIf sTmp = "'" Then
                sTmp = "\'"
            ElseIf sTmp = "\" Then
                ' A backslash is doubled so that MySQL reads it as one literal backslash inside a
                ' quoted string.
                sTmp = "\\"
            End If
            sRes = sRes & sTmp
        Next i
        getStr2 = sRes
    End Function


End Module
