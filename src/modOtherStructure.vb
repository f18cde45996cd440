''' <summary>
''' Every structure in this module is a value type. Assigning one to another variable copies all its
''' fields. Calling Initialize on a copy, such as an item read through a List indexer or a property
''' getter, resets only that copy and leaves the stored one unchanged.
''' </summary>
Module modOtherStructure
    ''' <summary>
    ''' Settings record. Before Initialize runs, its String fields hold Nothing rather than "", and
    ''' its Boolean fields hold False.
    ''' </summary>
    Public Structure selectRecord
        ''' <summary>
        ''' Dim inside a Structure declares a Public field. Server, Database, ID, Password and every
        ''' other field in this module can therefore be read and written directly by any code that
        ''' holds the record, with no property or check in between.
        ''' </summary>
        Dim Server As String
        Dim Database As String
        Dim ID As String
        ''' <summary>
        ''' Password is an ordinary String field. Initialize only overwrites it with "". Nothing in
        ''' this structure masks or transforms the value, so every copy of the record carries the
        ''' same text.
        ''' </summary>
        Dim Password As String
        Dim dataDir As String
        Dim hosGubun As String

        ''' <summary>
        ''' A new record already has False in every Boolean field. For this group and the later
        ''' Boolean groups, Initialize changes nothing on a fresh record. It matters only when a
        ''' record that was already filled is being reset.
        ''' </summary>
        Dim charChart As Boolean
        Dim chartToIlyun As Boolean
        Dim chartNotReConv As Boolean
        Dim patientInfoInsert As Boolean
        Dim brainEMR As Boolean
        Dim brainASP As Boolean

        ''' <summary>
        ''' replaceChar and limitChart are held as text. Code that converts them to another type
        ''' must handle the "" that Initialize leaves, because CInt("") throws InvalidCastException.
        ''' </summary>
        Dim replaceChar As String
        Dim limitChart As String

        Dim hanGubun As String

        Dim Saup As String
        Dim Weibgu As String

        ''' <summary>
        ''' Symd and Eymd are Strings, so comparing them with &lt; or &gt; works character by
        ''' character. As text, "9" sorts after "10", so the two values only order as numbers when
        ''' both have the same fixed width.
        ''' </summary>
        Dim Symd As String
        Dim Eymd As String

        ''' <summary>
        ''' Like the other Booleans here, jinryoDelete and jinryoAddConv have only two states. An
        ''' option that was never set and one that was explicitly turned off look the same.
        ''' </summary>
        Dim jinryoDelete As Boolean
        Dim jinryoAddConv As Boolean

        Dim autoSugaNotInsert As Boolean
        Dim yeweRegion As Boolean
        Dim notEat As Boolean
        Dim onlyJinryo As Boolean

        ''' <summary>
        ''' maxChart and encryptExcel are Strings, not numbers or Booleans. A test such as maxChart
        ''' = "" is true both after Initialize and for a stored empty value.
        ''' </summary>
        Dim maxChart As String
        Dim encryptExcel As String
        Dim imageDir As String

        ''' <summary>
        ''' Sets Server, Database, ID, Password and the other listed strings to "", and all twelve
        ''' Boolean options to False. Because the strings become "" rather than Nothing, Trim,
        ''' Length and similar calls on them are safe afterwards.
        ''' </summary>
        Public Sub Initialize()
            ' Initialize assigns every field by name. A field added to the structure but not
            ' listed here keeps its old value when a filled record is reset, and stays Nothing on
            ' a new record.
            Server = ""
            Database = ""
            ID = ""
            Password = ""
            dataDir = ""
            hosGubun = ""

            ' These Boolean assignments only matter when a record is reused. Without them, a
            ' record that was already filled would keep its earlier True values after a reset.
            charChart = False
            chartToIlyun = False
            chartNotReConv = False
            patientInfoInsert = False

            brainEMR = False
            brainASP = False

            replaceChar = ""
            limitChart = ""

            hanGubun = ""

            Saup = ""
            Weibgu = ""

            Symd = ""
            Eymd = ""
            jinryoDelete = False
            jinryoAddConv = False
            autoSugaNotInsert = False
            yeweRegion = False
            notEat = False
            onlyJinryo = False
            ' maxChart, encryptExcel and imageDir finish the reset. After this point no String
            ' field of the record is Nothing. All 16 strings hold "" and all 12 Booleans hold
            ' False.
            maxChart = ""
            encryptExcel = ""
            imageDir = ""
        End Sub
    End Structure
    ''' <summary>
    ''' Every field here is a String, so codes, dates and phone numbers are all carried as text
    ''' without numeric checks.
    ''' </summary>
    Public Structure doctorRecord
        ''' <summary>
        ''' Like every field of doctorRecord, Code is text, so codes compare as strings. For
        ''' example, "010" and "10" are different values and sort differently.
        ''' </summary>
        Dim Code As String
        Dim Ymd As String
        Dim Saup As String
        Dim Jungji As String
        Dim Myung As String
        Dim Name As String
        Dim Meonheo As String
        Dim Kwamok As String
        Dim Jong As String
        Dim Jinryogye As String
        Dim Tel As String
        Dim hpTel As String
        Dim Email As String
        Dim Post As String
        Dim Bunji As String
        Dim University As String
        Dim Hakbun As String
        ''' <summary>
        ''' Etc1 to Etc10 are separate String fields declared in three runs: Etc1 to Etc3 come here,
        ''' Etc4 to Etc6 follow Sign, and Etc7 to Etc10 come last. None of them can be reached by
        ''' index in a loop.
        ''' </summary>
        Dim Etc1 As String
        Dim Etc2 As String
        Dim Etc3 As String
        Dim User As String
        ''' <summary>
        ''' Sign is stored as a String. Initialize sets it to "", and nothing in this structure
        ''' checks its format or length.
        ''' </summary>
        Dim Sign As String
        Dim Etc4 As String
        Dim Etc5 As String
        Dim Etc6 As String
        Dim Kind As String
        Dim skKwamok As String
        Dim Etc7 As String
        Dim Etc8 As String
        Dim Etc9 As String
        Dim Etc10 As String

        ''' <summary>
        ''' Every field becomes "" except Etc3, which becomes "0". A test for Etc3 = "" therefore
        ''' does not treat a freshly reset record as empty.
        ''' </summary>
        Public Sub Initialize()
            ' Initialize writes each of the 31 fields in declaration order. Afterwards no field is
            ' Nothing, so string methods such as .Length or .Trim() can be called on any of them.
            Code = ""
            Ymd = ""
            Saup = ""
            Jungji = ""
            Myung = ""
            Name = ""
            Meonheo = ""
            Kwamok = ""
            Jong = ""
            Jinryogye = ""
            Tel = ""
            hpTel = ""
            Email = ""
            Post = ""
            Bunji = ""
            University = ""
            Hakbun = ""
            Etc1 = ""
            Etc2 = ""
            ' Because Etc3 becomes "0", a reset doctorRecord is not all blanks. Code that checks
            ' whether the record holds data has to compare Etc3 with "0" rather than with "".
            Etc3 = "0"
            User = ""
            Sign = ""
            Etc4 = ""
            Etc5 = ""
            Etc6 = ""
            Kind = ""
            skKwamok = ""
            Etc7 = ""
            Etc8 = ""
            Etc9 = ""
            Etc10 = ""
        End Sub

    End Structure
    ''' <summary>
    ''' All nine fields are Strings, and Initialize sets each one to "".
    ''' </summary>
    Public Structure jhRecord
        ''' <summary>
        ''' saupKiho and saupMyung are text. On a record that was never initialized they hold
        ''' Nothing, so calling .Length or .Trim() on them before Initialize throws
        ''' NullReferenceException.
        ''' </summary>
        Dim saupKiho As String
        Dim saupMyung As String
        Dim Yuhyung As String
        Dim Hal As String
        Dim Username As String
        Dim Fax As String
        Dim Etc1 As String
        Dim Etc2 As String
        Dim Etc3 As String
        ''' <summary>
        ''' There are nine assignments, one for each field. A field added to jhRecord but not added
        ''' here would stay Nothing after a fresh record is reset.
        ''' </summary>
        Public Sub Initialize()
            saupKiho = ""
            saupMyung = ""
            Yuhyung = ""
            Hal = ""
            Username = ""
            Fax = ""
            Etc1 = ""
            Etc2 = ""
            Etc3 = ""
        End Sub
    End Structure

    ''' <summary>
    ''' Mixes scalar fields with fixed-size arrays. The arrays stay Nothing until Initialize runs,
    ''' so indexing any of them on a record that was never initialized throws
    ''' NullReferenceException.
    ''' </summary>
    Public Structure ltcDrgListRecord
        ''' <summary>
        ''' Auto is a Double. Whole numbers up to 9,007,199,254,740,992 (2^53) are stored exactly in
        ''' it, but larger ones can lose their last digits.
        ''' </summary>
        Dim Auto As Double
        Dim Version As String
        Dim Saup As String
        Dim YoyangKiho As String
        Dim Chart As String
        Dim Yuhyung As String
        Dim Fibymd As String
        Dim Ibymd As String
        Dim Startymd As String
        Dim Jinchal As String
        Dim Index As String
        Dim Change As String
        Dim Beginymd As String
        Dim Ymd As String
        Dim Suname As String
        Dim Sex As String
        ''' <summary>
        ''' Nai is a String, not a number. Arithmetic or range tests on it need a conversion first,
        ''' and converting the "" left by Initialize with CInt throws InvalidCastException.
        ''' </summary>
        Dim Nai As String
        Dim Jumin As String
        Dim Byungsil As String
        Dim Gubun As String
        Dim Stay As String
        Dim Career As String
        ''' <summary>
        ''' BPHigh and BPLow are Integers. After Initialize each holds 0, which looks the same as a
        ''' stored 0.
        ''' </summary>
        Dim BPHigh As Integer
        Dim BPLow As Integer
        ''' <summary>
        ''' A10 is declared without bounds, so its length comes only from the ReDim in Initialize.
        ''' Code that walks it can use UBound(A10), which returns 4 after a reset, rather than a
        ''' fixed count.
        ''' </summary>
        Dim A10() As Integer
        Dim A11 As Integer
        Dim A12_a As Integer
        ''' <summary>
        ''' A12_b is an array, while A12_a just above it is a single Integer. The shared prefix does
        ''' not make them one group, and each is reset separately.
        ''' </summary>
        Dim A12_b() As Integer
        Dim A13 As Integer
        Dim A14() As Integer
        Dim B1 As Integer
        Dim B2 As String
        Dim C1 As String
        Dim C2 As String
        Dim C3 As String
        Dim C4 As String
        ''' <summary>
        ''' C5 is the only String array in the structure. All the other array fields hold Integers,
        ''' so their elements start at 0 rather than Nothing.
        ''' </summary>
        Dim C5() As String
        Dim C6_a As String
        Dim C6_b1 As Integer
        Dim C6_b2 As String
        Dim C7_a As Integer
        ''' <summary>
        ''' C7_b1 is a Single, which holds about seven significant digits. For example, 123.456789
        ''' stored here reads back as about 123.4568. The other Single fields (F1_a2_b1, G1_a1,
        ''' H21_b1, H23_b1 and K1_e1) have the same limit.
        ''' </summary>
        Dim C7_b1 As Single
        Dim C7_b2 As String
        Dim C7_c As Integer
        Dim C7_d1 As Integer
        Dim C7_d2 As String
        ''' <summary>
        ''' D gets its size from Initialize. D11, D12_a, D12_b and D12_c are separate scalars, not
        ''' elements of it.
        ''' </summary>
        Dim D() As Integer
        Dim D11 As Integer
        Dim D12_a As Integer
        Dim D12_b As Integer
        Dim D12_c As Integer
        Dim E1 As Integer
        Dim E2 As Integer
        Dim E3() As Integer
        Dim E3_g1 As String
        Dim E4 As Integer
        Dim F1() As Integer
        Dim F1_a1_a As String
        Dim F1_a1_b1 As Integer
        Dim F1_a1_b2 As Integer
        Dim F1_a2_a As String
        Dim F1_a2_b1 As Single
        Dim F1_a2_b2 As String
        Dim F2() As Integer
        Dim G1() As Integer
        Dim G1_a1 As Single
        Dim G1_a2 As Integer
        Dim G2() As Integer
        Dim G2_a As Integer
        Dim G2_b As Integer
        Dim G2_b1 As Integer
        Dim G2_b2 As Integer
        Dim G2_b3 As Integer
        Dim G2_c As Integer
        Dim G3_a As Integer
        Dim G3_b As Integer
        Dim G4 As Integer
        Dim H1 As Integer
        Dim H21_a As Integer
        Dim H21_b1 As Single
        Dim H21_b2 As String
        Dim H22 As Integer
        Dim H23_a As Integer
        Dim H23_b1 As Single
        Dim H23_b2 As String
        Dim H3_a As Integer
        Dim H3_b As Integer
        Dim H4_a As String
        Dim H4_b As String
        ''' <summary>
        ''' I1_a and I1_b are two independent arrays. Nothing in the structure keeps their lengths
        ''' or contents in step once either one is replaced.
        ''' </summary>
        Dim I1_a() As Integer
        Dim I1_b() As Integer
        Dim I2_a As Integer
        Dim I2_b As String
        Dim I3 As Integer
        Dim I4() As Integer
        Dim I4_b1 As Integer
        Dim I4_b2 As Integer
        Dim I5() As Integer
        Dim I5_d1 As Integer
        Dim I5_d2 As Integer
        Dim I5_e1 As Integer
        Dim I5_e2 As Integer
        Dim J1 As Integer
        Dim J2 As Integer
        Dim J3 As Integer
        Dim J4 As Integer
        ''' <summary>
        ''' K1 is the last array field. K1_e1, K1_e2, K1_j1 and K1_j2 after it are separate scalars
        ''' with their own types.
        ''' </summary>
        Dim K1() As Integer
        Dim K1_e1 As Single
        Dim K1_e2 As Integer
        Dim K1_j1 As Integer
        Dim K1_j2 As Integer
        Dim K2 As Integer
        ''' <summary>
        ''' ADL is an Integer that Initialize resets to 0. Nothing in this structure derives it from
        ''' the other fields.
        ''' </summary>
        Dim ADL As Integer
        ''' <summary>
        ''' Doctor and doctorName are separate Strings. Setting one does not update the other.
        ''' </summary>
        Dim Doctor As String
        Dim doctorName As String
        Dim Tester As String
        Dim ysCode As String
        Dim inUser As String
        Dim inDate As String
        Dim upUser As String
        Dim upDate As String
        Dim Etc1 As String
        Dim Etc2 As String
        Dim Etc3 As String
        Dim Etc4 As String
        Dim Etc5 As String
        Dim Etc6 As String
        Dim Etc7 As String
        Dim Etc8 As String
        Dim Etc9 As String
        Dim Etc10 As String
        ''' <summary>
        ''' DC is a String reset to "". VB names are case-insensitive, so record.Dc written in other
        ''' code refers to this same field.
        ''' </summary>
        Dim DC As String
        Dim dcDate As String
        Dim dcUser As String
        ''' <summary>
        ''' The in, up and dc Sign and Cert fields are plain Strings. The structure stores them as
        ''' given, and Initialize only clears them to "".
        ''' </summary>
        Dim inSign As String
        Dim upSign As String
        Dim dcSign As String
        Dim inCert As String
        Dim upCert As String
        Dim dcCert As String
        Dim Etc11 As String
        Dim Etc12 As String
        Dim Etc13 As String
        Dim Etc14 As String
        Dim Etc15 As String
        ''' <summary>
        ''' encType and lineText are text fields with no default other than the "" set by
        ''' Initialize.
        ''' </summary>
        Dim encType As String
        Dim lineText As String
        Dim Etc16 As String
        Dim Etc17 As String
        Dim Etc18 As String
        Dim Etc19 As String
        Dim Etc20 As String
        ''' <summary>
        ''' docDate and nurDate are Strings, so they compare as text unless they are converted
        ''' first.
        ''' </summary>
        Dim docDate As String
        Dim nurDate As String
        Dim docUser As String
        Dim nurUser As String
        Dim docSign As String
        Dim nurSign As String
        ''' <summary>
        ''' Each ReDim here has no Preserve, so it assigns a new zero-filled array and discards
        ''' earlier contents. The structure holds only a reference to each array. A copy taken
        ''' before this call keeps the old arrays. Copies taken afterwards share the new ones, so a
        ''' write through one copy shows in the other.
        ''' </summary>
        Public Sub Initialize()
            ' The literal 0 is an Integer. It widens to Double without loss when assigned to Auto.
            Auto = 0
            Version = ""
            Saup = ""
            YoyangKiho = ""
            Chart = ""
            Yuhyung = ""
            Fibymd = ""
            Ibymd = ""
            Startymd = ""
            Jinchal = ""
            ' Index resets to "0", not "".
            Index = "0"
            Change = ""
            Beginymd = ""
            Ymd = ""
            Suname = ""
            Sex = ""
            Nai = ""
            Jumin = ""
            Byungsil = ""
            Gubun = ""
            Stay = ""
            Career = ""
            ' These lines reset BPHigh and BPLow to 0. Without them, a reused record would keep
            ' the previous values.
            BPHigh = 0
            BPLow = 0
            ' ReDim takes the upper bound, not the count. A10 spans indices 0 to 4, which is five
            ' elements.
            ReDim A10(4)
            ' A11 comes right after the A10 array but is a plain Integer. It is cleared by
            ' assignment, not by ReDim.
            A11 = 0
            A12_a = 0
            ' A12_b spans 0 to 8, nine elements. A12_a is a separate scalar, not part of this
            ' array.
            ReDim A12_b(8)
            A13 = 0
            ' A14 spans 0 to 7, eight elements.
            ReDim A14(7)
            ' B1 is an Integer and B2 a String, so each gets its own type's empty value here.
            B1 = 0
            B2 = ""
            C1 = ""
            C2 = ""
            C3 = ""
            C4 = ""
            ' C5 is a String array, so its 15 slots (0 to 14) start as Nothing. This differs from
            ' the scalar strings in this method, which are set to "".
            ReDim C5(14)
            ' C6_a and C6_b2 are Strings and C6_b1 is an Integer. Each is reset to the empty value
            ' of its own type.
            C6_a = ""
            C6_b1 = 0
            C6_b2 = ""
            C7_a = 0
            ' C7_b1 is a Single, so the Integer literal 0 converts to 0.0 here. C7_d1 and C7_c
            ' stay Integers.
            C7_b1 = 0
            C7_b2 = ""
            C7_c = 0
            C7_d1 = 0
            C7_d2 = ""
            ' D spans 0 to 10, eleven elements. D11 is its own field, and D(11) would be beyond
            ' the upper bound.
            ReDim D(10)
            D11 = 0
            D12_a = 0
            D12_b = 0
            D12_c = 0
            E1 = 0
            E2 = 0
            ' E3 spans 0 to 8, nine elements. E3_g1 is a separate String field.
            ReDim E3(8)
            E3_g1 = ""
            E4 = 0
            ' F1 spans 0 to 28, twenty-nine elements.
            ReDim F1(28)
            F1_a1_a = ""
            F1_a1_b1 = 0
            F1_a1_b2 = 0
            F1_a2_a = ""
            F1_a2_b1 = 0
            F1_a2_b2 = ""
            ' F2 spans 0 to 8, nine elements.
            ReDim F2(8)
            ' G1 spans 0 to 7, eight elements.
            ReDim G1(7)
            ' G1_a1 is a Single and G1_a2 is an Integer. Both reset to 0 after the G1 array has
            ' been recreated.
            G1_a1 = 0
            G1_a2 = 0
            ' G2 spans 0 to 3, four elements. G2_a through G2_c are separate scalars.
            ReDim G2(3)
            G2_a = 0
            G2_b = 0
            G2_b1 = 0
            G2_b2 = 0
            G2_b3 = 0
            G2_c = 0
            G3_a = 0
            G3_b = 0
            G4 = 0
            ' The H group mixes three types. H21_b1 and H23_b1 are Singles; H21_b2, H23_b2, H4_a
            ' and H4_b are Strings; the rest are Integers.
            H1 = 0
            H21_a = 0
            H21_b1 = 0
            H21_b2 = ""
            H22 = 0
            H23_a = 0
            H23_b1 = 0
            H23_b2 = ""
            H3_a = 0
            H3_b = 0
            H4_a = ""
            H4_b = ""
            ' I1_a and I1_b each span 0 to 4. They are sized independently, so their lengths are
            ' only known to match right after Initialize.
            ReDim I1_a(4)
            ReDim I1_b(4)
            I2_a = 0
            I2_b = ""
            I3 = 0
            ' I4 spans 0 to 5, six elements.
            ReDim I4(5)
            I4_b1 = 0
            I4_b2 = 0
            ' I5 spans 0 to 7, eight elements.
            ReDim I5(7)
            I5_d1 = 0
            I5_d2 = 0
            I5_e1 = 0
            I5_e2 = 0
            ' J1 to J4 are four separate Integers, not an array, so they are reset one by one.
            J1 = 0
            J2 = 0
            J3 = 0
            J4 = 0
            ' K1 spans 0 to 12, thirteen elements.
            ReDim K1(12)
            K1_e1 = 0
            K1_e2 = 0
            K1_j1 = 0
            K1_j2 = 0
            K2 = 0
            ' Every Integer scalar is now 0, and the Integer arrays above already hold zeros from
            ' their ReDim. At this point every Integer value in the record is 0.
            ADL = 0
            ' From here to the end every field is a String set to "". After this method, the
            ' elements of C5 are the only Strings in the record that can still be Nothing.
            Doctor = ""
            doctorName = ""
            Tester = ""
            ysCode = ""
            inUser = ""
            inDate = ""
            upUser = ""
            upDate = ""
            Etc1 = ""
            Etc2 = ""
            Etc3 = ""
            Etc4 = ""
            Etc5 = ""
            Etc6 = ""
            Etc7 = ""
            Etc8 = ""
            Etc9 = ""
            Etc10 = ""
            DC = ""
            dcDate = ""
            dcUser = ""
            inSign = ""
            upSign = ""
            dcSign = ""
            inCert = ""
            upCert = ""
            dcCert = ""
            Etc11 = ""
            Etc12 = ""
            Etc13 = ""
            Etc14 = ""
            Etc15 = ""
            ' encType and lineText are cleared along with the surrounding text fields. Initialize
            ' gives them no value other than "".
            encType = ""
            lineText = ""
            Etc16 = ""
            Etc17 = ""
            Etc18 = ""
            Etc19 = ""
            Etc20 = ""
            docDate = ""
            nurDate = ""
            docUser = ""
            nurUser = ""
            docSign = ""
            nurSign = ""

        End Sub
    End Structure

    ''' <summary>
    ''' Q1 to Q6 are Integers reset to 0. After Initialize, a field that was never filled looks the
    ''' same as a stored 0.
    ''' </summary>
    Public Structure pneRecord
        ''' <summary>
        ''' Auto is a Double. Initialize sets it to 0, the same value a new record already holds.
        ''' </summary>
        Dim Auto As Double
        Dim Ymd As String
        Dim Chart As String
        Dim Yuhyung As String
        Dim Ibymd As String
        Dim Startymd As String
        Dim Suname As String
        Dim Sex As String
        Dim Nai As String
        Dim Jumin As String
        Dim Byungsil As String
        ''' <summary>
        ''' Q1 to Q6 are Integers, with a range of -2,147,483,648 to 2,147,483,647. Assigning a
        ''' larger value, such as CInt(3000000000.0), raises OverflowException.
        ''' </summary>
        Dim Q1 As Integer
        Dim Q2 As Integer
        Dim Q3 As Integer
        Dim Q4 As Integer
        Dim Q5 As Integer
        Dim Q6 As Integer
        Dim Doctor As String
        Dim Tester As String
        Dim Etc1 As String
        Dim Etc2 As String
        Dim Etc3 As String
        Dim Etc4 As String
        Dim Etc5 As String
        ''' <summary>
        ''' Dc is a String reset to "". In inputRecord, Dc resets to "0" instead, so a test for "0"
        ''' does not match a reset pneRecord.
        ''' </summary>
        Dim Dc As String
        Dim inDate As String
        Dim upDate As String
        Dim dcDate As String
        Dim inUser As String
        Dim upUser As String
        Dim dcUser As String
        Dim inSign As String
        Dim upSign As String
        Dim dcSign As String
        Dim inCert As String
        Dim upCert As String
        Dim dcCert As String
        Dim Etc6 As String
        Dim Etc7 As String
        Dim Etc8 As String
        Dim Etc9 As String
        Dim Etc10 As String
        Dim encType As String
        ''' <summary>
        ''' Initialize writes every field in declaration order, from Auto through encType, so no
        ''' String is left Nothing.
        ''' </summary>
        Public Sub Initialize()
            Auto = 0
            Ymd = ""
            Chart = ""
            Yuhyung = ""
            Ibymd = ""
            Startymd = ""
            Suname = ""
            Sex = ""
            Nai = ""
            Jumin = ""
            Byungsil = ""
            Q1 = 0
            Q2 = 0
            Q3 = 0
            Q4 = 0
            Q5 = 0
            Q6 = 0
            Doctor = ""
            Tester = ""
            Etc1 = ""
            Etc2 = ""
            Etc3 = ""
            Etc4 = ""
            Etc5 = ""
            Dc = ""
            inDate = ""
            upDate = ""
            dcDate = ""
            inUser = ""
            upUser = ""
            dcUser = ""
            inSign = ""
            upSign = ""
            dcSign = ""
            inCert = ""
            upCert = ""
            dcCert = ""
            Etc6 = ""
            Etc7 = ""
            Etc8 = ""
            Etc9 = ""
            Etc10 = ""
            encType = ""
        End Sub
    End Structure

    ''' <summary>
    ''' Same field layout as pneRecord, except the Integer fields are Q1 and Q21 to Q24 instead of
    ''' Q1 to Q6.
    ''' </summary>
    Public Structure sepRecord
        Dim Auto As Double
        Dim Ymd As String
        Dim Chart As String
        Dim Yuhyung As String
        Dim Ibymd As String
        Dim Startymd As String
        Dim Suname As String
        Dim Sex As String
        Dim Nai As String
        Dim Jumin As String
        Dim Byungsil As String
        ''' <summary>
        ''' Only Q1 is shared with pneRecord. Q21 to Q24 take the place of Q2 to Q6, so code that
        ''' reads Q2 from a pneRecord cannot be pointed at a sepRecord without changes.
        ''' </summary>
        Dim Q1 As Integer
        Dim Q21 As Integer
        Dim Q22 As Integer
        Dim Q23 As Integer
        Dim Q24 As Integer
        Dim Doctor As String
        Dim Tester As String
        Dim Etc1 As String
        Dim Etc2 As String
        Dim Etc3 As String
        Dim Etc4 As String
        Dim Etc5 As String
        ''' <summary>
        ''' As in pneRecord, Dc resets to "" rather than "0".
        ''' </summary>
        Dim Dc As String
        Dim inDate As String
        Dim upDate As String
        Dim dcDate As String
        Dim inUser As String
        Dim upUser As String
        Dim dcUser As String
        Dim inSign As String
        Dim upSign As String
        Dim dcSign As String
        Dim inCert As String
        Dim upCert As String
        Dim dcCert As String
        Dim Etc6 As String
        Dim Etc7 As String
        Dim Etc8 As String
        Dim Etc9 As String
        Dim Etc10 As String
        Dim encType As String
        ''' <summary>
        ''' This reset matches pneRecord.Initialize field for field, except for the Q fields, which
        ''' here are Q1 and Q21 to Q24.
        ''' </summary>
        Public Sub Initialize()
            Auto = 0
            Ymd = ""
            Chart = ""
            Yuhyung = ""
            Ibymd = ""
            Startymd = ""
            Suname = ""
            Sex = ""
            Nai = ""
            Jumin = ""
            Byungsil = ""
            Q1 = 0
            Q21 = 0
            Q22 = 0
            Q23 = 0
            Q24 = 0
            Doctor = ""
            Tester = ""
            Etc1 = ""
            Etc2 = ""
            Etc3 = ""
            Etc4 = ""
            Etc5 = ""
            Dc = ""
            inDate = ""
            upDate = ""
            dcDate = ""
            inUser = ""
            upUser = ""
            dcUser = ""
            inSign = ""
            upSign = ""
            dcSign = ""
            inCert = ""
            upCert = ""
            dcCert = ""
            Etc6 = ""
            Etc7 = ""
            Etc8 = ""
            Etc9 = ""
            Etc10 = ""
            encType = ""
        End Sub
    End Structure

    ''' <summary>
    ''' All twelve fields are Strings, and Initialize sets each one to "".
    ''' </summary>
    Public Structure dpRecord
        Dim Gubun As String
        Dim Code As String
        ''' <summary>
        ''' Yoyangkiho here has a lowercase k, while other records spell it YoyangKiho or
        ''' yoyangKiho. VB ignores case, so all three spellings read the same in code.
        ''' </summary>
        Dim Yoyangkiho As String
        Dim Myung As String
        Dim Chamgo As String
        Dim autoSeek As String
        Dim Homepage As String
        Dim ID As String
        ''' <summary>
        ''' Password is a plain String field that sits beside ID and Homepage. Initialize sets it to
        ''' "", and the structure applies no encoding to it.
        ''' </summary>
        Dim Password As String
        Dim Etc1 As String
        Dim Etc2 As String
        Dim Etc3 As String
        Public Sub Initialize()
            Gubun = ""
            Code = ""
            Yoyangkiho = ""
            Myung = ""
            Chamgo = ""
            autoSeek = ""
            Homepage = ""
            ID = ""
            Password = ""
            Etc1 = ""
            Etc2 = ""
            Etc3 = ""
        End Sub
    End Structure

    ''' <summary>
    ''' All eight fields are Strings, and Initialize sets each one to "".
    ''' </summary>
    Public Structure brRecord
        ''' <summary>
        ''' Code, Myung and mCode are three separate Strings. Nothing in the structure links Code to
        ''' mCode.
        ''' </summary>
        Dim Code As String
        Dim Myung As String
        Dim Username As String
        Dim mCode As String
        Dim Toyak As String
        Dim Etc1 As String
        Dim Etc2 As String
        Dim Etc3 As String
        ''' <summary>
        ''' Eight assignments cover all eight fields, so no field is Nothing afterwards.
        ''' </summary>
        Public Sub Initialize()
            Code = ""
            Myung = ""
            Username = ""
            mCode = ""
            Toyak = ""
            Etc1 = ""
            Etc2 = ""
            Etc3 = ""
        End Sub
    End Structure

    ''' <summary>
    ''' Seq and mcSeq are Int64. Values above 2,147,483,647 fit in them but would overflow if copied
    ''' into an Integer. Dup is an Integer.
    ''' </summary>
    Public Structure ddHistoryRecord
        Dim Saup As String
        Dim Weibgu As String
        Dim Chart As String
        Dim Yuhyung As String
        Dim Jinchal As String
        Dim Ymd As String
        ''' <summary>
        ''' Dup is the only Integer here. Seq and mcSeq are Int64, and every other field is a
        ''' String.
        ''' </summary>
        Dim Dup As Integer
        Dim Chojae As String
        Dim Gubun As String
        Dim Code As String
        Dim Myung As String
        ''' <summary>
        ''' Ilto, Haesu and Chongto are Strings. Multiplying or summing them needs a conversion, and
        ''' CDbl("") throws InvalidCastException.
        ''' </summary>
        Dim Ilto As String
        Dim Haesu As String
        Dim Chongto As String
        Dim Yongbup As String
        Dim Gupyeo As String
        Dim Yewe As String
        Dim Gyobu As String
        Dim Username As String
        Dim Chamgo As String
        Dim hCode As String
        Dim mCode As String
        ''' <summary>
        ''' For example, 3,000,000,000 fits in Seq, but CInt(Seq) on that value throws
        ''' OverflowException.
        ''' </summary>
        Dim Seq As Int64
        Dim mcSeq As Int64
        Dim Etc1 As String
        Dim Etc2 As String
        Dim Etc3 As String
        Dim Etc4 As String
        Dim Etc5 As String
        Dim Basis As String
        Dim seCode As String
        Dim Chim As String
        ''' <summary>
        ''' Hyul1 to Hyul3 are three separate fields, not an array, so each has to be set by name.
        ''' </summary>
        Dim Hyul1 As String
        Dim Hyul2 As String
        Dim Hyul3 As String
        ''' <summary>
        ''' chojaeName, weibName and yuhyungName are set independently of Chojae, Weibgu and
        ''' Yuhyung. The structure does not keep each pair in step.
        ''' </summary>
        Dim chojaeName As String
        Dim weibName As String
        Dim yuhyungName As String
        Dim Tag As String

        ''' <summary>
        ''' Every field gets an explicit value here, including the Int64 pair, so a reset record has
        ''' no Nothing strings.
        ''' </summary>
        Public Sub Initialize()
            Saup = ""
            Weibgu = ""
            Chart = ""
            Yuhyung = ""
            Jinchal = ""
            Ymd = ""
            Dup = 0
            Chojae = ""
            Gubun = ""
            Code = ""
            Myung = ""
            Ilto = ""
            Haesu = ""
            Chongto = ""
            Yongbup = ""
            Gupyeo = ""
            Yewe = ""
            Gyobu = ""
            Username = ""
            Chamgo = ""
            hCode = ""
            mCode = ""
            ' The literal 0 widens from Integer to Int64 without loss.
            Seq = 0
            mcSeq = 0
            Etc1 = ""
            Etc2 = ""
            Etc3 = ""
            Etc4 = ""
            Etc5 = ""
            Basis = ""
            seCode = ""
            Chim = ""
            Hyul1 = ""
            Hyul2 = ""
            Hyul3 = ""
            chojaeName = ""
            weibName = ""
            yuhyungName = ""
            Tag = ""
        End Sub
    End Structure

    ''' <summary>
    ''' Dup is the only numeric field and resets to 0. All other fields reset to "".
    ''' </summary>
    Public Structure bsBaseRecord
        ''' <summary>
        ''' Index is a String reset to "" here. In ltcDrgListRecord, Index resets to "0", so the
        ''' same empty test gives different results on the two records.
        ''' </summary>
        Dim Index As String
        Dim Station As String
        Dim Dup As Integer
        Dim Ward As String
        ''' <summary>
        ''' stationName and wardName sit beside Station and Ward but are separate fields. Changing
        ''' one does not change the other.
        ''' </summary>
        Dim stationName As String
        Dim wardName As String
        Dim Etc1 As String
        Dim Etc2 As String
        Dim Etc3 As String
        Public Sub Initialize()
            Index = ""
            Station = ""
            Dup = 0
            Ward = ""
            stationName = ""
            wardName = ""
            Etc1 = ""
            Etc2 = ""
            Etc3 = ""
        End Sub
    End Structure

    ''' <summary>
    ''' Bed is an Integer reset to 0. Symd and Eymd are Strings, so range comparisons on them are
    ''' text comparisons unless converted first.
    ''' </summary>
    Public Structure bsRecord
        Dim Dong As String
        Dim Sil As String
        Dim Symd As String
        Dim Eymd As String
        ''' <summary>
        ''' Bed is an Integer, while Dong and Sil are Strings. A key combining them has to convert
        ''' Bed to text first.
        ''' </summary>
        Dim Bed As Integer
        Dim Sex As String
        Dim Chamgo As String
        Dim Username As String
        Dim Gubun As String
        Dim Yewe As String
        Dim ysCode As String
        Dim Etc1 As String
        Dim Etc2 As String
        Dim Etc3 As String
        ''' <summary>
        ''' Fourteen assignments, one for each field, leave every String as "" and Bed as 0.
        ''' </summary>
        Public Sub Initialize()
            Dong = ""
            Sil = ""
            Symd = ""
            Eymd = ""
            Bed = 0
            Sex = ""
            Chamgo = ""
            Username = ""
            Gubun = ""
            Yewe = ""
            ysCode = ""
            Etc1 = ""
            Etc2 = ""
            Etc3 = ""
        End Sub
    End Structure

    ''' <summary>
    ''' Jc and Rtf are plain Strings, and Initialize sets both to "".
    ''' </summary>
    Public Structure sjcRecord
        Dim Index As String
        Dim Chart As String
        ''' <summary>
        ''' Jc and Rtf are independent. Setting one leaves the other unchanged.
        ''' </summary>
        Dim Jc As String
        Dim Rtf As String
        Dim Etc1 As String
        Dim Etc2 As String
        Dim Etc3 As String
        Public Sub Initialize()
            Index = ""
            Chart = ""
            Jc = ""
            Rtf = ""
            Etc1 = ""
            Etc2 = ""
            Etc3 = ""
        End Sub
    End Structure

    ''' <summary>
    ''' Kc_1 to Kc_10 are ten separate fields, not an array. Code that fills them must name each
    ''' one, and a loop cannot index them.
    ''' </summary>
    Public Structure kichoRecord
        Dim Chart As String
        Dim Yuhyung As String
        Dim Ymd As String
        ''' <summary>
        ''' kcTime is text, so times compare as strings. For example, "9:00" sorts after "10:00"
        ''' because the character 9 is greater than the character 1.
        ''' </summary>
        Dim kcTime As String
        Dim Kc_1 As String
        Dim Kc_2 As String
        Dim Kc_3 As String
        Dim Kc_4 As String
        Dim Kc_5 As String
        Dim Kc_6 As String
        Dim Kc_7 As String
        Dim Kc_8 As String
        Dim Kc_9 As String
        Dim Kc_10 As String
        Dim Username As String
        ''' <summary>
        ''' Initialize clears Kc_1 to Kc_10 one by one. A record that was never initialized holds
        ''' Nothing in each of them.
        ''' </summary>
        Public Sub Initialize()
            Chart = ""
            Yuhyung = ""
            Ymd = ""
            kcTime = ""
            Kc_1 = ""
            Kc_2 = ""
            Kc_3 = ""
            Kc_4 = ""
            Kc_5 = ""
            Kc_6 = ""
            Kc_7 = ""
            Kc_8 = ""
            Kc_9 = ""
            Kc_10 = ""
            Username = ""
        End Sub
    End Structure

    ''' <summary>
    ''' Dup is an Integer reset to 0, and Auto is a Double reset to 0. All other fields reset to "".
    ''' </summary>
    Public Structure progressNoteRecord
        Dim Auto As Double
        Dim Gubun As String
        Dim Saup As String
        Dim Weibgu As String
        Dim Chart As String
        Dim Yuhyung As String
        Dim Jinchal As String
        Dim Ymd As String
        Dim Dup As Integer
        ''' <summary>
        ''' Time is a String, so its values compare as text rather than as clock times.
        ''' </summary>
        Dim Time As String
        ''' <summary>
        ''' Progess and Rtf are both Strings and are cleared separately. Nothing keeps the two in
        ''' step.
        ''' </summary>
        Dim Progess As String
        Dim Rtf As String
        Dim Username As String
        Dim Etc1 As String
        Dim Etc2 As String
        Dim Etc3 As String
        Dim Etc4 As String
        Dim Etc5 As String
        ''' <summary>
        ''' Dc resets to "", as in pneRecord and sepRecord.
        ''' </summary>
        Dim Dc As String
        Dim inDate As String
        Dim upDate As String
        Dim dcDate As String
        Dim inUser As String
        Dim upUser As String
        Dim dcUser As String
        Dim inSign As String
        Dim upSign As String
        Dim dcSign As String
        Dim inCert As String
        Dim upCert As String
        Dim dcCert As String
        Dim Etc6 As String
        Dim Etc7 As String
        Dim Etc8 As String
        Dim Etc9 As String
        Dim Etc10 As String
        ''' <summary>
        ''' All 36 fields are written. Auto and Dup get 0 and the rest get "".
        ''' </summary>
        Public Sub Initialize()
            Auto = 0
            Gubun = ""
            Saup = ""
            Weibgu = ""
            Chart = ""
            Yuhyung = ""
            Jinchal = ""
            Ymd = ""
            Dup = 0
            Time = ""
            Progess = ""
            Rtf = ""
            Username = ""
            Etc1 = ""
            Etc2 = ""
            Etc3 = ""
            Etc4 = ""
            Etc5 = ""
            Dc = ""
            inDate = ""
            upDate = ""
            dcDate = ""
            inUser = ""
            upUser = ""
            dcUser = ""
            inSign = ""
            upSign = ""
            dcSign = ""
            inCert = ""
            upCert = ""
            dcCert = ""
            Etc6 = ""
            Etc7 = ""
            Etc8 = ""
            Etc9 = ""
            Etc10 = ""
        End Sub
    End Structure

    ''' <summary>
    ''' Auto and ntpsAuto are Doubles reset to 0, and Dup is an Integer reset to 0. Neyong1/Neyong2
    ''' and NeyongRTF1/NeyongRTF2 are separate String fields, and each is cleared on its own.
    ''' </summary>
    Public Structure nsRecord
        Dim Auto As Double
        Dim Saup As String
        Dim Chart As String
        Dim Ibymd As String
        Dim Ymd As String
        ''' <summary>
        ''' Dup is an Integer with a maximum of 2,147,483,647. Auto and ntpsAuto are Doubles.
        ''' </summary>
        Dim Dup As Integer
        Dim Time As String
        Dim Teymd As String
        Dim Yuhyung As String
        Dim bsCode As String
        Dim Jinchal As String
        Dim Suname As String
        Dim Jumin As String
        ''' <summary>
        ''' Nurse is a String reset to "" and is not tied to Username.
        ''' </summary>
        Dim Nurse As String
        Dim Weymd As String
        Dim Neyong1 As String
        Dim Neyong2 As String
        Dim Username As String
        Dim ntpsAuto As Double
        Dim Etc1 As String
        Dim Etc2 As String
        Dim Etc3 As String
        Dim Etc4 As String
        Dim Etc5 As String
        Dim NeyongRTF1 As String
        Dim NeyongRTF2 As String
        ''' <summary>
        ''' Unlike pneRecord, nsRecord declares inDate but has no inUser field. Code that sets
        ''' inUser on other records has nothing to match here.
        ''' </summary>
        Dim inDate As String
        Dim upDate As String
        Dim dcDate As String
        Dim upUser As String
        Dim dcUser As String
        Dim inSign As String
        Dim upSign As String
        Dim dcSign As String
        Dim inCert As String
        Dim upCert As String
        Dim dcCert As String
        Dim Etc6 As String
        Dim Etc7 As String
        Dim Etc8 As String
        Dim Etc9 As String
        Dim Etc10 As String
        ''' <summary>
        ''' Shift is a String reset to "".
        ''' </summary>
        Dim Shift As String
        ''' <summary>
        ''' Initialize writes all 43 fields. Auto, ntpsAuto and Dup get 0 and the Strings get "".
        ''' </summary>
        Public Sub Initialize()
            Auto = 0
            Saup = ""
            Chart = ""
            Ibymd = ""
            Ymd = ""
            Dup = 0
            Time = ""
            Teymd = ""
            Yuhyung = ""
            bsCode = ""
            Jinchal = ""
            Suname = ""
            Jumin = ""
            Nurse = ""
            Weymd = ""
            Neyong1 = ""
            Neyong2 = ""
            Username = ""
            ntpsAuto = 0
            Etc1 = ""
            Etc2 = ""
            Etc3 = ""
            Etc4 = ""
            Etc5 = ""
            NeyongRTF1 = ""
            NeyongRTF2 = ""
            inDate = ""
            upDate = ""
            dcDate = ""
            upUser = ""
            dcUser = ""
            inSign = ""
            upSign = ""
            dcSign = ""
            inCert = ""
            upCert = ""
            dcCert = ""
            Etc6 = ""
            Etc7 = ""
            Etc8 = ""
            Etc9 = ""
            Etc10 = ""
            Shift = ""
        End Sub
    End Structure

    ''' <summary>
    ''' Every measurement field is a String. Blank or non-numeric text passes through unchanged. Any
    ''' arithmetic, such as on Weight, Height or Bmi, needs a conversion first, and CDbl("") throws
    ''' InvalidCastException.
    ''' </summary>
    Public Structure vsRecord
        ''' <summary>
        ''' Auto is a Double, and Initialize resets it to 0.
        ''' </summary>
        Dim Auto As Double
        Dim Saup As String
        Dim Chart As String
        Dim Ibymd As String
        Dim Ymd As String
        Dim Time As String
        Dim Teymd As String
        Dim Yuhyung As String
        Dim bsCode As String
        Dim Jinchal As String
        Dim Suname As String
        Dim Jumin As String
        Dim Nurse As String
        Dim Weymd As String
        ''' <summary>
        ''' Hulap1 and Hulap2 are two separate text fields.
        ''' </summary>
        Dim Hulap1 As String
        Dim Hulap2 As String
        Dim Maekbak As String
        Dim Cheon As String
        Dim Hohup As String
        Dim Weight As String
        Dim Height As String
        ''' <summary>
        ''' Bmi is stored as its own String. Nothing in the structure recomputes it when Weight or
        ''' Height changes.
        ''' </summary>
        Dim Bmi As String
        Dim inTake As String
        Dim Urine As String
        Dim Stools As String
        Dim Fluids As String
        Dim Blood As String
        Dim Aspiration As String
        Dim Drainage As String
        Dim Vomitus As String
        Dim Username As String
        Dim Glucose As String
        Dim SPO2 As String
        Dim Etc1 As String
        Dim Etc2 As String
        Dim Etc3 As String
        Dim Etc4 As String
        Dim Etc5 As String
        Dim Dc As String
        Dim inDate As String
        Dim upDate As String
        Dim dcDate As String
        ''' <summary>
        ''' Like nsRecord, vsRecord has upUser and dcUser but no inUser field.
        ''' </summary>
        Dim upUser As String
        Dim dcUser As String
        Dim inSign As String
        Dim upSign As String
        Dim dcSign As String
        Dim inCert As String
        Dim upCert As String
        Dim dcCert As String
        Dim Etc6 As String
        Dim Etc7 As String
        Dim Etc8 As String
        Dim Etc9 As String
        Dim Etc10 As String
        Dim Shift As String
        ''' <summary>
        ''' Nai and Sex come after Shift, at the end of the field list, and Initialize clears them
        ''' last.
        ''' </summary>
        Dim Nai As String
        Dim Sex As String
        ''' <summary>
        ''' Initialize writes all 58 fields. Auto gets 0 and the other 57 Strings get "".
        ''' </summary>
        Public Sub Initialize()
            Auto = 0
            Saup = ""
            Chart = ""
            Ibymd = ""
            Ymd = ""
            Time = ""
            Teymd = ""
            Yuhyung = ""
            bsCode = ""
            Jinchal = ""
            Suname = ""
            Jumin = ""
            Nurse = ""
            Weymd = ""
            Hulap1 = ""
            Hulap2 = ""
            Maekbak = ""
            Cheon = ""
            Hohup = ""
            Weight = ""
            Height = ""
            Bmi = ""
            inTake = ""
            Urine = ""
            Stools = ""
            Fluids = ""
            Blood = ""
            Aspiration = ""
            Drainage = ""
            Vomitus = ""
            Username = ""
            Glucose = ""
            SPO2 = ""
            Etc1 = ""
            Etc2 = ""
            Etc3 = ""
            Etc4 = ""
            Etc5 = ""
            Dc = ""
            inDate = ""
            upDate = ""
            dcDate = ""
            upUser = ""
            dcUser = ""
            inSign = ""
            upSign = ""
            dcSign = ""
            inCert = ""
            upCert = ""
            dcCert = ""
            Etc6 = ""
            Etc7 = ""
            Etc8 = ""
            Etc9 = ""
            Etc10 = ""
            Shift = ""
            Nai = ""
            Sex = ""
        End Sub
    End Structure

    ''' <summary>
    ''' All thirteen fields are Strings, and Initialize sets each one to "".
    ''' </summary>
    Public Structure groupBaseRecord
        Dim Section As String
        Dim Gubun As String
        Dim Index As String
        ''' <summary>
        ''' Group, lGroup and mGroup are separate Strings, as are groupName, lgroupName and
        ''' mgroupName. The structure does not keep any pair in step.
        ''' </summary>
        Dim Group As String
        Dim lGroup As String
        Dim mGroup As String
        Dim groupName As String
        Dim lgroupName As String
        Dim mgroupName As String
        Dim Username As String
        Dim Etc1 As String
        Dim Etc2 As String
        Dim Etc3 As String
        Public Sub Initialize()
            Section = ""
            Gubun = ""
            Index = ""
            Group = ""
            lGroup = ""
            mGroup = ""
            groupName = ""
            lgroupName = ""
            mgroupName = ""
            Username = ""
            Etc1 = ""
            Etc2 = ""
            Etc3 = ""
        End Sub

    End Structure

    ''' <summary>
    ''' dmdRest and pregRest are the only numeric fields and reset to 0. Everything else, including
    ''' Etc1 to Etc40 and disRegPrson1 to disRegPrson20, is a String reset to "".
    ''' </summary>
    Public Structure message2Record
        Dim yoyangKiho As String
        Dim Ymd As String
        Dim Jumin As String
        Dim Suname As String
        Dim Saup As String
        Dim Jinchal As String
        Dim Yuhyung As String
        Dim Jongbl As String
        Dim Type As String
        Dim Chymd As String
        Dim piboName As String
        Dim saupKiho As String
        Dim sisulKiho As String
        Dim Resymd As String
        Dim specialCode As String
        ''' <summary>
        ''' dmdRest is a Double, and Doubles can carry binary rounding. For example, 0.1 + 0.2 gives
        ''' 0.30000000000000004, so exact equality tests on such values can fail.
        ''' </summary>
        Dim dmdRest As Double
        Dim yKiho1 As String
        Dim yKiho2 As String
        ''' <summary>
        ''' yKiho1 to yKiho4 and yMyung1 to yMyung4 are eight separate fields, not two arrays.
        ''' </summary>
        Dim yKiho3 As String
        Dim yKiho4 As String
        Dim yMyung1 As String
        Dim yMyung2 As String
        Dim yMyung3 As String
        Dim yMyung4 As String
        Dim dprtYn As String
        Dim Obstymd As String
        Dim requestYn As String
        Dim clientInfo As String
        Dim clientJumin As String
        Dim nDate As String
        Dim Etc1 As String
        Dim Etc2 As String
        Dim Etc3 As String
        Dim Etc4 As String
        Dim Etc5 As String
        Dim Baby As String
        Dim motherJumin As String
        Dim Etc6 As String
        Dim Etc7 As String
        Dim Etc8 As String
        Dim Etc9 As String
        Dim Etc10 As String
        Dim pregYn As String
        ''' <summary>
        ''' pregRest is a Double, while pregYn just above it is a String.
        ''' </summary>
        Dim pregRest As Double
        Dim Etc11 As String
        Dim Etc12 As String
        Dim Etc13 As String
        Dim Etc14 As String
        Dim Etc15 As String
        Dim resDate As String
        Dim Etc16 As String
        Dim Etc17 As String
        Dim Etc18 As String
        Dim Etc19 As String
        Dim Etc20 As String
        Dim Etc21 As String
        Dim Etc22 As String
        Dim Etc23 As String
        Dim Etc24 As String
        Dim Etc25 As String
        Dim Etc26 As String
        Dim Etc27 As String
        Dim Etc28 As String
        Dim Etc29 As String
        Dim Etc30 As String
        Dim encType As String
        Dim Etc31 As String
        Dim Etc32 As String
        Dim Etc33 As String
        Dim Etc34 As String
        Dim Etc35 As String
        Dim Etc36 As String
        Dim Etc37 As String
        Dim Etc38 As String
        Dim Etc39 As String
        Dim Etc40 As String
        Dim motherName As String
        ''' <summary>
        ''' disRegPrson1 to disRegPrson20 are twenty separate Strings. A loop cannot index them.
        ''' </summary>
        Dim disRegPrson1 As String
        Dim disRegPrson2 As String
        Dim disRegPrson3 As String
        Dim disRegPrson4 As String
        Dim disRegPrson5 As String
        Dim disRegPrson6 As String
        Dim disRegPrson7 As String
        Dim disRegPrson8 As String
        Dim disRegPrson9 As String
        Dim disRegPrson10 As String
        Dim disRegPrson11 As String
        Dim disRegPrson12 As String
        Dim disRegPrson13 As String
        Dim disRegPrson14 As String
        Dim disRegPrson15 As String
        Dim disRegPrson16 As String
        Dim disRegPrson17 As String
        Dim disRegPrson18 As String
        Dim disRegPrson19 As String
        Dim disRegPrson20 As String
        ''' <summary>
        ''' Initialize writes all 97 fields. dmdRest and pregRest get 0 and the other 95 Strings get
        ''' "".
        ''' </summary>
        Public Sub Initialize()
            yoyangKiho = ""
            Ymd = ""
            Jumin = ""
            Suname = ""
            Saup = ""
            Jinchal = ""
            Yuhyung = ""
            Jongbl = ""
            Type = ""
            Chymd = ""
            piboName = ""
            saupKiho = ""
            sisulKiho = ""
            Resymd = ""
            specialCode = ""
            dmdRest = 0
            yKiho1 = ""
            yKiho2 = ""
            yKiho3 = ""
            yKiho4 = ""
            yMyung1 = ""
            yMyung2 = ""
            yMyung3 = ""
            yMyung4 = ""
            dprtYn = ""
            Obstymd = ""
            requestYn = ""
            clientInfo = ""
            clientJumin = ""
            nDate = ""
            Etc1 = ""
            Etc2 = ""
            Etc3 = ""
            Etc4 = ""
            Etc5 = ""
            Baby = ""
            motherJumin = ""
            Etc6 = ""
            Etc7 = ""
            Etc8 = ""
            Etc9 = ""
            Etc10 = ""
            pregYn = ""
            pregRest = 0
            Etc11 = ""
            Etc12 = ""
            Etc13 = ""
            Etc14 = ""
            Etc15 = ""
            resDate = ""
            Etc16 = ""
            Etc17 = ""
            Etc18 = ""
            Etc19 = ""
            Etc20 = ""
            Etc21 = ""
            Etc22 = ""
            Etc23 = ""
            Etc24 = ""
            Etc25 = ""
            Etc26 = ""
            Etc27 = ""
            Etc28 = ""
            Etc29 = ""
            Etc30 = ""
            encType = ""
            Etc31 = ""
            Etc32 = ""
            Etc33 = ""
            Etc34 = ""
            Etc35 = ""
            Etc36 = ""
            Etc37 = ""
            Etc38 = ""
            Etc39 = ""
            Etc40 = ""
            motherName = ""
            disRegPrson1 = ""
            disRegPrson2 = ""
            disRegPrson3 = ""
            disRegPrson4 = ""
            disRegPrson5 = ""
            disRegPrson6 = ""
            disRegPrson7 = ""
            disRegPrson8 = ""
            disRegPrson9 = ""
            disRegPrson10 = ""
            disRegPrson11 = ""
            disRegPrson12 = ""
            disRegPrson13 = ""
            disRegPrson14 = ""
            disRegPrson15 = ""
            disRegPrson16 = ""
            disRegPrson17 = ""
            disRegPrson18 = ""
            disRegPrson19 = ""
            disRegPrson20 = ""
        End Sub
    End Structure

    ''' <summary>
    ''' Auto, itAuto and jrAuto are Doubles reset to 0. MMSE, CDR and GDS are Strings, so they need
    ''' conversion before any numeric comparison.
    ''' </summary>
    Public Structure dementiaResultList
        ''' <summary>
        ''' Auto, itAuto and jrAuto are three independent Doubles.
        ''' </summary>
        Dim Auto As Double
        Dim itAuto As Double
        Dim jrAuto As Double
        Dim Check As String
        Dim Saup As String
        Dim Weibgu As String
        Dim Chart As String
        Dim Ibymd As String
        Dim Symd As String
        Dim Eymd As String
        Dim Suname As String
        Dim Sex As String
        Dim Age As String
        Dim bsCode As String
        ''' <summary>
        ''' For example, "9" &gt; "27" is True as text. MMSE values therefore only compare correctly
        ''' after conversion.
        ''' </summary>
        Dim MMSE As String
        Dim CDR As String
        Dim GDS As String
        Dim Nurse As String
        Dim Dc As String
        Dim inDate As String
        Dim upDate As String
        Dim dcDate As String
        Dim inUser As String
        Dim upUser As String
        Dim dcUser As String
        Dim inSign As String
        Dim upSign As String
        Dim dcSign As String
        Dim inCert As String
        Dim upCert As String
        Dim dcCert As String
        Dim Etc1 As String
        Dim Etc2 As String
        Dim Etc3 As String
        Dim Etc4 As String
        Dim Etc5 As String
        ''' <summary>
        ''' Every field is written, so after Initialize no String here is Nothing.
        ''' </summary>
        Public Sub Initialize()
            Auto = 0
            itAuto = 0
            jrAuto = 0
            Check = ""
            Saup = ""
            Weibgu = ""
            Chart = ""
            Ibymd = ""
            Symd = ""
            Eymd = ""
            Suname = ""
            Sex = ""
            Age = ""
            bsCode = ""
            MMSE = ""
            CDR = ""
            GDS = ""
            Nurse = ""
            Dc = ""
            inDate = ""
            upDate = ""
            dcDate = ""
            inUser = ""
            upUser = ""
            dcUser = ""
            inSign = ""
            upSign = ""
            dcSign = ""
            inCert = ""
            upCert = ""
            dcCert = ""
            Etc1 = ""
            Etc2 = ""
            Etc3 = ""
            Etc4 = ""
            Etc5 = ""
        End Sub
    End Structure

    ''' <summary>
    ''' Auto is the only numeric field and resets to 0. The signature-related fields eSign,
    ''' eSignKey, eSignPath and SignDate are plain Strings reset to "".
    ''' </summary>
    Public Structure emrChartFormsRecord
        Dim Auto As Double
        Dim Saup As String
        Dim Weibgu As String
        Dim Chart As String
        Dim Yuhyung As String
        Dim Jinchal As String
        Dim Ymd As String
        ''' <summary>
        ''' mrfCode, mrfName and the three class fields are separate Strings, and nothing keeps them
        ''' consistent with each other.
        ''' </summary>
        Dim mrfCode As String
        Dim mrfName As String
        Dim mrfLClass As String
        Dim mrfMClass As String
        Dim mrfSClass As String
        Dim Suname As String
        Dim Sex As String
        Dim Nai As String
        Dim Ibymd As String
        Dim BsCode As String
        Dim Username As String
        Dim insertDate As String
        Dim userSign As String
        Dim updateUser As String
        Dim updateDate As String
        Dim updateSign As String
        Dim eSign As String
        Dim eSignKey As String
        Dim eSignPath As String
        Dim SignDate As String
        Dim Etc1 As String
        Dim Etc2 As String
        Dim Etc3 As String
        Dim Etc4 As String
        Dim Etc5 As String

        ''' <summary>
        ''' Initialize writes all 32 fields. Auto gets 0 and the rest get "".
        ''' </summary>
        Public Sub Initialize()
            Auto = 0
            Saup = ""
            Weibgu = ""
            Chart = ""
            Yuhyung = ""
            Jinchal = ""
            Ymd = ""
            mrfCode = ""
            mrfName = ""
            mrfLClass = ""
            mrfMClass = ""
            mrfSClass = ""
            Suname = ""
            Sex = ""
            Nai = ""
            Ibymd = ""
            BsCode = ""
            Username = ""
            insertDate = ""
            userSign = ""
            updateUser = ""
            updateDate = ""
            updateSign = ""
            eSign = ""
            eSignKey = ""
            eSignPath = ""
            SignDate = ""
            Etc1 = ""
            Etc2 = ""
            Etc3 = ""
            Etc4 = ""
            Etc5 = ""
        End Sub
    End Structure

    ''' <summary>
    ''' imgBuffer is a Byte array. Initialize sets it to Nothing rather than to an empty array, so
    ''' reading its Length without a Nothing check throws.
    ''' </summary>
    Public Structure emrFormRecord
        ''' <summary>
        ''' ecfAuto is a Double and Dup is an Integer, and both reset to 0.
        ''' </summary>
        Dim ecfAuto As Double
        Dim Dup As Integer
        Dim Saup As String
        Dim Chart As String
        Dim Ymd As String
        Dim Status As String
        Dim Image As String
        Dim File As String
        Dim Html As String
        Dim Xml As String
        Dim Username As String
        Dim Sign As String
        Dim insertDate As String
        Dim updateDate As String
        Dim Etc1 As String
        Dim Etc2 As String
        Dim Etc3 As String
        Dim Etc4 As String
        Dim Etc5 As String
        ''' <summary>
        ''' imgBuffer holds a reference. Assigning the record to another variable copies that
        ''' reference, so both copies share one byte array and a change to an element shows in both.
        ''' </summary>
        Dim imgBuffer As Byte()
        Public Sub Initialize()
            ecfAuto = 0
            Dup = 0
            Saup = ""
            Chart = ""
            Ymd = ""
            Status = ""
            Image = ""
            File = ""
            Html = ""
            Xml = ""
            Username = ""
            Sign = ""
            insertDate = ""
            updateDate = ""
            Etc1 = ""
            Etc2 = ""
            Etc3 = ""
            Etc4 = ""
            Etc5 = ""
            ' Setting imgBuffer to Nothing drops only this record's reference. A copy taken
            ' earlier still holds the bytes.
            imgBuffer = Nothing
        End Sub
    End Structure

    ''' <summary>
    ''' The margin fields are Doubles and Zoom and yuhyoValue are Integers, all reset to 0. Every
    ''' other field resets to "".
    ''' </summary>
    Public Structure mrFormRecord
        Dim Code As String
        Dim Name As String
        Dim formName As String
        Dim lClass As String
        Dim mClass As String
        Dim sClass As String
        Dim Kind As String
        Dim Part As String
        Dim eSign As String
        Dim Essentiality As String
        Dim Deficiency As String
        Dim Fidelity As String
        Dim allUse As String
        Dim notInquire As String
        Dim Input As String
        Dim InscribeAuth As String
        Dim InquireAuth As String
        Dim Symd As String
        Dim Eymd As String
        Dim Image As String
        Dim File As String
        Dim Html As String
        Dim Xml As String
        Dim Form As String
        Dim Username As String
        Dim Orientation As String
        Dim Header As String
        Dim Footer As String
        ''' <summary>
        ''' The four margin fields are Doubles, so fractional margins are kept as given.
        ''' </summary>
        Dim marginBottom As Double
        Dim marginLeft As Double
        Dim marginRight As Double
        Dim marginTop As Double
        ''' <summary>
        ''' Zoom is an Integer, so a fractional zoom is rounded when it is assigned from a Double.
        ''' </summary>
        Dim Zoom As Integer
        Dim ToFit As String
        Dim efGubun As String
        Dim OneDayOverLab As String
        Dim yuhyoGubun As String
        ''' <summary>
        ''' yuhyoValue is an Integer, while yuhyoGubun beside it is a String.
        ''' </summary>
        Dim yuhyoValue As Integer
        Dim Etc1 As String
        Dim Etc2 As String
        Dim Etc3 As String
        Dim Etc4 As String
        Dim Etc5 As String
        Public Sub Initialize()
            Code = ""
            Name = ""
            formName = ""
            lClass = ""
            mClass = ""
            sClass = ""
            Kind = ""
            Part = ""
            eSign = ""
            Essentiality = ""
            Deficiency = ""
            Fidelity = ""
            allUse = ""
            notInquire = ""
            Input = ""
            InscribeAuth = ""
            InquireAuth = ""
            Symd = ""
            Eymd = ""
            Image = ""
            File = ""
            Html = ""
            Xml = ""
            Form = ""
            Username = ""
            Orientation = ""
            Header = ""
            Footer = ""
            marginBottom = 0
            marginLeft = 0
            marginRight = 0
            marginTop = 0
            Zoom = 0
            ToFit = ""
            efGubun = ""
            OneDayOverLab = ""
            yuhyoGubun = ""
            yuhyoValue = 0
            Etc1 = ""
            Etc2 = ""
            Etc3 = ""
            Etc4 = ""
            Etc5 = ""
        End Sub
    End Structure

    ''' <summary>
    ''' The amount fields are Doubles reset to 0. Ilsu is an Integer reset to 0.
    ''' </summary>
    Public Structure nhicExcelRecord
        Dim Ymd As String
        ''' <summary>
        ''' Ilsu is an Integer reset to 0.
        ''' </summary>
        Dim Ilsu As Integer
        Dim Suname As String
        Dim Weibgu As String
        Dim nhType As String
        Dim admNumber As String
        ''' <summary>
        ''' dmdKumak, bonKumak and chungKumak are Doubles. Sums of them can show binary rounding,
        ''' such as 0.1 + 0.2 = 0.30000000000000004.
        ''' </summary>
        Dim dmdKumak As Double
        Dim bonKumak As Double
        Dim chungKumak As Double
        Dim canDate As String
        Dim Yoyangkiho As String
        Dim Gyobu As String
        Dim specialCode As String
        Dim Kwamok As String
        Dim pregKumak As Double
        Dim pregBigup As Double
        ''' <summary>
        ''' Hanbang is a String declared like the others. Only Initialize gives it its "0" default.
        ''' </summary>
        Dim Hanbang As String
        Dim Saup As String
        Public Sub Initialize()
            Ymd = ""
            Ilsu = 0
            Suname = ""
            Weibgu = ""
            nhType = ""
            admNumber = ""
            dmdKumak = 0
            bonKumak = 0
            chungKumak = 0
            canDate = ""
            Yoyangkiho = ""
            Gyobu = ""
            specialCode = ""
            Kwamok = ""
            pregKumak = 0
            pregBigup = 0
            ' Hanbang resets to "0", not "", unlike the other String fields in this structure.
            Hanbang = "0"
            Saup = ""
        End Sub
    End Structure

    ''' <summary>
    ''' Every field resets to "" except Jinchal.
    ''' </summary>
    Public Structure ccRecord
        Dim Gubun As String
        Dim Code As String
        Dim Bunryu As String
        Dim Myung As String
        ''' <summary>
        ''' Jinchal is declared like the other Strings. Only Initialize gives it a non-empty
        ''' default.
        ''' </summary>
        Dim Jinchal As String
        Dim Username As String
        Dim Etc1 As String
        Dim Etc2 As String
        Dim Etc3 As String
        Dim Etc4 As String
        Dim Etc5 As String
        Public Sub Initialize()
            Gubun = ""
            Code = ""
            Bunryu = ""
            Myung = ""
            ' Jinchal resets to the two-character string "00". A test for "" or for "0" does not
            ' match it.
            Jinchal = "00"
            Username = ""
            Etc1 = ""
            Etc2 = ""
            Etc3 = ""
            Etc4 = ""
            Etc5 = ""
        End Sub
    End Structure

    ''' <summary>
    ''' All three fields are Strings, and Initialize sets each one to "".
    ''' </summary>
    Public Structure tempCodeRecord
        ''' <summary>
        ''' oCode, yCode and ysCode are three independent Strings.
        ''' </summary>
        Dim oCode As String
        Dim yCode As String
        Dim ysCode As String
        Public Sub Initialize()
            oCode = ""
            yCode = ""
            ysCode = ""
        End Sub
    End Structure

    ''' <summary>
    ''' Dc resets to "0" rather than "". Var is Nothing until Initialize runs.
    ''' </summary>
    Public Structure inputRecord
        Dim Auto As Double
        Dim Gubun As String
        Dim Header As String
        Dim Chart As String
        Dim Ymd As String
        Dim Time As String
        Dim Dup As Integer
        ''' <summary>
        ''' Dc is declared as a String. Its "0" default comes from Initialize.
        ''' </summary>
        Dim Dc As String
        Dim RL As String
        Dim Section As String
        Dim User As String
        ''' <summary>
        ''' Var has no bounds in its declaration, so it stays Nothing until Initialize runs ReDim.
        ''' </summary>
        Dim Var() As String
        Dim inUser As String
        Dim inDate As String
        Dim upUser As String
        Dim upDate As String
        ''' <summary>
        ''' dcuser is spelled in lowercase. VB ignores case, so record.dcUser in other code compiles
        ''' to this field.
        ''' </summary>
        Dim dcuser As String
        Dim dcDate As String
        Dim Etc1 As String
        Dim Etc2 As String
        Dim Etc3 As String
        Dim Etc4 As String
        Dim Etc5 As String
        Dim Etc6 As String
        Dim Etc7 As String
        Dim Etc8 As String
        Dim Etc9 As String
        Dim Etc10 As String
        Public Sub Initialize()
            Auto = 0
            Gubun = ""
            Header = ""
            Chart = ""
            Ymd = ""
            Time = ""
            Dup = 0
            ' Dc becomes "0", so a test for Dc = "" is false on a reset inputRecord.
            Dc = "0"
            RL = ""
            Section = ""
            User = ""
            ' ReDim Var(30) creates 31 slots, 0 to 30. The loop below sets only slots 1 to 30 to
            ' "", so Var(0) stays Nothing.
            ReDim Var(30)
            ' Example: after this loop, Var(1) and Var(30) are "" and Var.Length is 31. A loop
            ' over 0 To UBound(Var) meets Nothing at index 0.
            For ix As Integer = 1 To 30
                Var(ix) = ""
            Next ix
            inUser = ""
            inDate = ""
            upUser = ""
            upDate = ""
            dcuser = ""
            dcDate = ""
            Etc1 = ""
            Etc2 = ""
            Etc3 = ""
            Etc4 = ""
            Etc5 = ""
            Etc6 = ""
            Etc7 = ""
            Etc8 = ""
            Etc9 = ""
            Etc10 = ""
        End Sub
    End Structure

    ''' <summary>
    ''' Auto is the only numeric field and resets to 0. All other fields reset to "".
    ''' </summary>
    Public Structure caRecord
        Dim Auto As Double
        Dim Chart As String
        Dim Yuhyung As String
        Dim Ymd As String
        Dim Gubun As String
        ''' <summary>
        ''' Etc is a separate String field from Etc1 to Etc5.
        ''' </summary>
        Dim Etc As String
        Dim Chamgo As String
        Dim Username As String
        Dim Dc As String
        Dim inDate As String
        Dim upDate As String
        Dim dcDate As String
        Dim inUser As String
        Dim upUser As String
        Dim dcUser As String
        Dim Etc1 As String
        Dim Etc2 As String
        Dim Etc3 As String
        Dim Etc4 As String
        Dim Etc5 As String
        ''' <summary>
        ''' Initialize writes all 20 fields. Auto gets 0 and the rest get "".
        ''' </summary>
        Public Sub Initialize()
            Auto = 0
            Chart = ""
            Yuhyung = ""
            Ymd = ""
            Gubun = ""
            Etc = ""
            Chamgo = ""
            Username = ""
            Dc = ""
            inDate = ""
            upDate = ""
            dcDate = ""
            inUser = ""
            upUser = ""
            dcUser = ""
            Etc1 = ""
            Etc2 = ""
            Etc3 = ""
            Etc4 = ""
            Etc5 = ""
        End Sub
    End Structure

    ''' <summary>
    ''' imgBuffer resets to Nothing, not an empty array, so check it before reading Length. No is an
    ''' Integer, and Auto and caAuto are Doubles, all reset to 0.
    ''' </summary>
    Public Structure capRecord
        Dim Auto As Double
        Dim caAuto As Double
        Dim Chart As String
        Dim Yuhyung As String
        Dim Ymd As String
        Dim Gubun As String
        Dim Etc As String
        ''' <summary>
        ''' No is an Integer reset to 0.
        ''' </summary>
        Dim No As Integer
        ''' <summary>
        ''' Path and Image are Strings kept separate from imgBuffer. Clearing one does not clear the
        ''' others.
        ''' </summary>
        Dim Path As String
        Dim Index As String
        Dim Image As String
        Dim Dc As String
        Dim inDate As String
        Dim upDate As String
        Dim dcDate As String
        Dim inUser As String
        Dim upUser As String
        Dim dcUser As String
        Dim Etc1 As String
        Dim Etc2 As String
        Dim Etc3 As String
        Dim Etc4 As String
        Dim Etc5 As String
        ''' <summary>
        ''' imgBuffer holds a reference. Copying a capRecord shares the same byte array between both
        ''' copies.
        ''' </summary>
        Dim imgBuffer As Byte()
        Public Sub Initialize()
            Auto = 0
            caAuto = 0
            Chart = ""
            Yuhyung = ""
            Ymd = ""
            Gubun = ""
            Etc = ""
            No = 0
            Path = ""
            Index = ""
            Image = ""
            Dc = ""
            inDate = ""
            upDate = ""
            dcDate = ""
            inUser = ""
            upUser = ""
            dcUser = ""
            Etc1 = ""
            Etc2 = ""
            Etc3 = ""
            Etc4 = ""
            Etc5 = ""
            ' Setting imgBuffer to Nothing drops only this record's reference. A copy taken
            ' earlier still holds the bytes.
            imgBuffer = Nothing
        End Sub
    End Structure
End Module
