Imports MySql.Data.MySqlClient
Imports pelnodexVarSetup.clsVarSetup

Partial Public Class clsConnection '테이블 생성 파일
    ''' <summary>
    ''' Builds one table in DataBasNm by routing TableName to its definition routine. It goes by
    ''' exact name when DataDir is blank, and otherwise by the data area plus a name prefix. DataDir
    ''' is trimmed and compared case-insensitively. Every routine receives the connection, the
    ''' database name and the lowercased table name, so the same routine can build differently named
    ''' tables with one layout.
    ''' </summary>
    Public Sub TableCreate(ByVal tWSREC As SuRec, ByRef oConn As MySqlConnection, ByVal DataBasNm As String, ByVal TableName As String, Optional ByVal DataDir As String = "")
        ' Every error below is swallowed and execution carries on at the next statement. A create
        ' routine that fails leaves no table behind, and nothing reports it. If it fails partway
        ' through, the rest of that routine's statements still run in turn. Because control then
        ' falls through to Err.Clear, the caller never sees a raised error.
        On Error Resume Next

        ' This must run before the DataBasNm fallback, because that fallback reads WSREC.DBDir.
        ' WSREC is not a local, so the value assigned here remains set after this call returns.
        WSREC = tWSREC

        ' The default database is used only when DataBasNm compares equal to "". In VB that is
        ' also true for Nothing. A name made only of spaces is not trimmed, so it is passed
        ' through as given.
        If DataBasNm = "" Then DataBasNm = WSREC.DBDir

        ' Every Case label below is lowercase, so the name is lowered once here. The lowered name
        ' is what every create routine receives. Because the parameter is ByVal, the caller's
        ' string is left as it was.
        TableName = LCase(TableName)
        ' With no data area, or one made only of blanks, the table is picked by its exact full
        ' name. A name with no matching Case creates nothing and raises no error. A DataDir that
        ' matches none of the area branches below likewise creates nothing.
        If Trim(DataDir) = "" Then
            ' Select Case tests the labels from the top and runs only the first one that matches.
            ' A label repeated further down would never be reached. Once a Case has run, control
            ' leaves through End Select straight to Err.Clear, and none of the DataDir area
            ' branches below are tested.
            Select Case TableName
                ' Each call in this block receives oConn as passed in and DataBasNm after the
                ' WSREC.DBDir fallback has run. A caller that passes "" for the database therefore
                ' reaches the routine with WSREC.DBDir instead. The name also arrives lowercased,
                ' so a caller passing "FirstChart" reaches FirstChartCreate with "firstchart".
                Case "firstchart"
                    FirstChartCreate(oConn, DataBasNm, TableName)
                Case "infectlist"
                    infectListCreate(oConn, DataBasNm, TableName)
                Case "tablechecklog"
                    TableCheckLogCreate(oConn, DataBasNm, TableName)
                Case "programlist"
                    ProgramListCreate(oConn, DataBasNm, TableName)
                ' "versionlist" and "verlist" (further down) are compared as whole names and go to
                ' different routines, VersionListCreate and verListCreate.
                Case "versionlist"
                    VersionListCreate(oConn, DataBasNm, TableName)
                Case "hielist"
                    hieListCreate(oConn, DataBasNm, TableName)
                ' LCase changes only letters, so an input such as "TB_HIE_QUEUE" keeps its
                ' underscores and matches this label. The routine's name puts an extra underscore
                ' before Create.
                Case "tb_hie_queue"
                    TB_HIE_QUEUE_Create(oConn, DataBasNm, TableName)
                Case "civilasslist"
                    civilAssListCreate(oConn, DataBasNm, TableName)
                Case "lastnumber"
                    lastNumberCreate(oConn, DataBasNm, TableName)
                Case "emrlist"
                    EMRListCreate(oConn, DataBasNm, TableName)
                Case "emrreadingdemand"
                    EMRReadingDemandCreate(oConn, DataBasNm, TableName)
                Case "emrformlist"
                    EMRFormlistCreate(oConn, DataBasNm, TableName)
                ' The routine for "prodisplayset" is ProgramDisplaySet, which has no Create
                ' suffix. Look it up through this label. "pro", "pronew" and "proupdateclient"
                ' each go to their own, unrelated routines.
                Case "prodisplayset"
                    ProgramDisplaySet(oConn, DataBasNm, TableName)
                ' The four "…inf" names ("pininf", "pslinf", "prsinf", "codinf") each have their
                ' own routine. None of them shares a definition with another.
                Case "pininf"
                    PinInfCreate(oConn, DataBasNm, TableName)
                Case "pslinf"
                    PslInfCreate(oConn, DataBasNm, TableName)
                Case "prsinf"
                    PrsInfCreate(oConn, DataBasNm, TableName)
                Case "codinf"
                    CodInfCreate(oConn, DataBasNm, TableName)
                ' The three NIMS names are matched whole, so "nimspcmlist" does not catch
                ' "nimspcmsublist" or "nimspcmcountlist". Each of the three goes to its own
                ' routine.
                Case "nimspcmlist"
                    NIMSPcmListCreate(oConn, DataBasNm, TableName)
                Case "nimspcmsublist"
                    NIMSPcmSubListCreate(oConn, DataBasNm, TableName)
                Case "nimspcmcountlist"
                    NIMSPcmCountListCreate(oConn, DataBasNm, TableName)
                ' The three "hcs…" names are routed separately. A name such as "hcs" on its own
                ' has no label and builds nothing.
                Case "hcslist"
                    hcsListCreate(oConn, DataBasNm, TableName)
                Case "hcsjinryolist"
                    hcsJinryoListCreate(oConn, DataBasNm, TableName)
                Case "hcsoutlist"
                    hcsOutListCreate(oConn, DataBasNm, TableName)
                ' Base, list and result for the smart check are three tables with three separate
                ' routines.
                Case "smartcheckbase"
                    smartCheckBaseCreate(oConn, DataBasNm, TableName)
                Case "smartchecklist"
                    smartCheckListCreate(oConn, DataBasNm, TableName)
                Case "smartcheckresult"
                    smartCheckResultCreate(oConn, DataBasNm, TableName)
                ' The underscore is part of the label. "kms_user" and "kms_cert" go to two
                ' routines, KMS_USER_Create and KMS_CERT_Create.
                Case "kms_user"
                    KMS_USER_Create(oConn, DataBasNm, TableName)
                Case "kms_cert"
                    KMS_CERT_Create(oConn, DataBasNm, TableName)
                Case "psygrouptherapy"
                    PsyGroupTherapyCreate(oConn, DataBasNm, TableName) ' 180111 scan 추가

                Case "psysingletherapy"
                    PsySingleTherapyCreate(oConn, DataBasNm, TableName)
                Case "counsel"
                    CounselCreate(oConn, DataBasNm, TableName)
                Case "patientgroup"
                    PatientGroupCreate(oConn, DataBasNm, TableName)
                ' The routine is spelled VKDLISTCreate. VB identifiers ignore case, so that
                ' spelling and VKDListCreate name the same method.
                Case "vkdlist"
                    VKDLISTCreate(oConn, DataBasNm, TableName)
                Case "vkdforms"
                    VKDFormsCreate(oConn, DataBasNm, TableName)

                Case "hniplist"
                    HNIPListCreate(oConn, DataBasNm, TableName)
                Case "hnipdata"
                    HNIPDataCreate(oConn, DataBasNm, TableName)

                Case "employee"
                    EmployeeCreate(oConn, DataBasNm, TableName)
                Case "patienttriplist"
                    patientTripListCreate(oConn, DataBasNm, TableName)
                Case "hantoeng"
                    hanToEngCreate(oConn, DataBasNm, TableName)

                ' "verlist" and "uplist" are separate tables with separate routines.
                ' "proupdateclient", "programlicense" and "progset" likewise each have their own.
                Case "verlist"
                    verListCreate(oConn, DataBasNm, TableName)
                Case "uplist"
                    upListCreate(oConn, DataBasNm, TableName)
                Case "proupdateclient"
                    ProUpdateClientCreate(oConn, DataBasNm, TableName)
                Case "programlicense"
                    programLicenseCreate(oConn, DataBasNm, TableName)
                Case "progset"
                    progSetCreate(oConn, DataBasNm, TableName)


                ' Matching is on the whole name, so "pinfo" does not capture "pinfoitems". Each of
                ' the two reaches its own routine.
                Case "pstatus"
                    pStatusCreate(oConn, DataBasNm, TableName)
                Case "pinfo"
                    pInfoCreate(oConn, DataBasNm, TableName)
                Case "pinfoitems"
                    pInfoItemsCreate(oConn, DataBasNm, TableName)
                ' "noticehosp" and the later "notice" are different labels with different
                ' routines. Neither is a prefix match of the other here.
                Case "noticehosp"
                    NoticeHospCreate(oConn, DataBasNm, TableName)
                Case "piinformation"
                    PIInformationCreate(oConn, DataBasNm, TableName)
                ' "ilbanform" goes to IlbanFormCreate. "ilban" (ilbanCreate), "ilbandoc"
                ' (IlbanDocCreate) and "hilban" (HJindanCreate) are all separate routes.
                Case "ilbanform"
                    IlbanFormCreate(oConn, DataBasNm, TableName)

                Case "loginlog"
                    LogInLogCreate(oConn, DataBasNm, TableName)

                Case "ascontract"
                    AsContractCreate(oConn, DataBasNm, TableName)
                Case "notice"
                    NoticeCreate(oConn, DataBasNm, TableName)

                ' "ysch" has its own routine, YsChCreate. It does not fall under "ys", because
                ' this block compares whole names.
                Case "ysch"
                    YsChCreate(oConn, DataBasNm, TableName)

                Case "emsaup"
                    EMSaupCreate(oConn, DataBasNm, TableName)
                ' "em" matches only the two-letter name. "emsaup" and "embs" are caught by their
                ' own labels, not by this one.
                Case "em"
                    EMCreate(oConn, DataBasNm, TableName)
                Case "embs"
                    EMBSCreate(oConn, DataBasNm, TableName)

                ' "rrbo", "rbo" and the later "bo" are three labels routed to three routines:
                ' rrBoCreate, rBoCreate and BoCreate.
                Case "rrbo"
                    rrBoCreate(oConn, DataBasNm, TableName)
                Case "rbo"
                    rBoCreate(oConn, DataBasNm, TableName)

                Case "computer"
                    ComputerCreate(oConn, DataBasNm, TableName)
                Case "kpoint"
                    KPointCreate(oConn, DataBasNm, TableName)
                ' "cprt" goes to CPrtCreate, which is separate from the ChPrtCreate used for
                ' "chprt" and "jchprt".
                Case "cprt"
                    CPrtCreate(oConn, DataBasNm, TableName)
                Case "echart"
                    EChartCreate(oConn, DataBasNm, TableName)

                ' Unlike "br"/"hbr" or "doctor"/"hdoctor", the h-prefixed "hcd" and "hsm" have
                ' their own routines, HCdCreate and HsmCreate. A layout change to CdCreate or
                ' SmCreate does not reach them.
                Case "cd"
                    CdCreate(oConn, DataBasNm, TableName)
                Case "sm"
                    SmCreate(oConn, DataBasNm, TableName)
                Case "hcd"
                    HCdCreate(oConn, DataBasNm, TableName)
                Case "hsm"
                    HsmCreate(oConn, DataBasNm, TableName)

                Case "gm"
                    GmCreate(oConn, DataBasNm, TableName)

                ' "phamin" reaches PhamInCreate only when DataDir is blank. Under the "pham" area
                ' it matches neither exact name, and it does not begin with "phamsub", so nothing
                ' is built.
                Case "phamin"
                    PhamInCreate(oConn, DataBasNm, TableName)

                ' These names are reached only through the blank area. Under "gumsaek", anything
                ' starting "gc" goes to GcCreate and anything starting "gs" goes to GSCreate, so
                ' "gcj" there would not reach GcjCreate.
                Case "gcj"
                    GcjCreate(oConn, DataBasNm, TableName)
                Case "gcjm"
                    GcjmCreate(oConn, DataBasNm, TableName)
                Case "gsm"
                    GsmCreate(oConn, DataBasNm, TableName)

                Case "setup"
                    SetupCreate(oConn, DataBasNm, TableName)

                ' The two-letter names "an", "am", "se" and "dm" are exact labels. Longer names
                ' that start with them, such as "seplist", are routed by their own labels.
                Case "an"
                    AnCreate(oConn, DataBasNm, TableName)
                Case "am"
                    AmCreate(oConn, DataBasNm, TableName)
                Case "se"
                    SeCreate(oConn, DataBasNm, TableName)
                Case "dm"
                    DmCreate(oConn, DataBasNm, TableName)

                ' "auth", "authlog" and the later "authnew" are three separate routines. None of
                ' them shares a definition with another.
                Case "auth"
                    AuthCreate(oConn, DataBasNm, TableName)
                Case "authlog"
                    AuthLogCreate(oConn, DataBasNm, TableName)
                Case "pro"
                    ProCreate(oConn, DataBasNm, TableName)

                ' "member" has its own label and is not caught by "me", which matches only the
                ' two-letter name.
                Case "member"
                    MemberCreate(oConn, DataBasNm, TableName)
                Case "usersetting"
                    UserSettingCreate(oConn, DataBasNm, TableName)

                Case "me"
                    MeCreate(oConn, DataBasNm, TableName)

                ' The three "pay…" names have three routines. "pay" on its own has no label.
                Case "payslist"
                    PaySListCreate(oConn, DataBasNm, TableName)
                Case "paysubmit"
                    PaySubmitCreate(oConn, DataBasNm, TableName)
                Case "payadded"
                    PayAddedCreate(oConn, DataBasNm, TableName)

                ' "brsmslist", "smsyj" and "smsautosend" each have a dedicated routine.
                ' "brsmslist" is unrelated to the "br" route.
                Case "brsmslist"
                    BrSMSListCreate(oConn, DataBasNm, TableName)
                Case "smsyj"
                    SMSYjCreate(oConn, DataBasNm, TableName)
                Case "smsautosend"
                    SMSAutoSendCreate(oConn, DataBasNm, TableName)

                Case "daegiinfo"
                    DaegiInfoCreate(oConn, DataBasNm, TableName)
                Case "yakgachangelist"
                    yakgaChangeListCreate(oConn, DataBasNm, TableName)
                ' "medilist" is routed to TalmeroListCreate, whose name does not follow the label.
                ' The "dur" area uses durTalmeroCreate for "durmedi…" names, which is a different
                ' routine.
                Case "medilist"
                    TalmeroListCreate(oConn, DataBasNm, TableName)

                ' "drugin" and "druginlist" are distinct whole-name labels with distinct routines.
                Case "drugin"
                    DrugInCreate(oConn, DataBasNm, TableName)
                Case "druginlist"
                    DrugInListCreate(oConn, DataBasNm, TableName)
                Case "sitelist"
                    SiteListCreate(oConn, DataBasNm, TableName)

                ' Each "tbjbd" number has its own label and routine. A number not listed here, for
                ' example "tbjbd45", has no Case and builds nothing.
                Case "tbjbd43"
                    TBJBD43Create(oConn, DataBasNm, TableName)
                Case "tbjbd46"
                    TBJBD46Create(oConn, DataBasNm, TableName)
                Case "tbjbd44"
                    TBJBD44Create(oConn, DataBasNm, TableName)
                Case "tbjbd47"
                    TBJBD47Create(oConn, DataBasNm, TableName)
                Case "tbjbd48"
                    TBJBD48Create(oConn, DataBasNm, TableName)
                Case "tbjbd52"
                    TBJBD52Create(oConn, DataBasNm, TableName)
                Case "tbjbd55"
                    TBJBD55Create(oConn, DataBasNm, TableName)
                Case "tbjbd56"
                    TBJBD56Create(oConn, DataBasNm, TableName)
                Case "tbjbd63"
                    TBJBD63Create(oConn, DataBasNm, TableName)

                Case "basejumsu"
                    BaseJumsuCreate(oConn, DataBasNm, TableName)
                Case "doublepres"
                    DoublePresCreate(oConn, DataBasNm, TableName)


                Case "hmset"
                    HmSetCreate(oConn, DataBasNm, TableName)

                ' These "hcheop…" names reach their own routines only with a blank DataDir. Under
                ' "hsupport", every name starting "hch" goes to ChCreate instead.
                Case "hcheop"
                    hCheopCreate(oConn, DataBasNm, TableName)
                Case "hcheopbunryu"
                    hCheopBunryuCreate(oConn, DataBasNm, TableName)
                Case "hcheoplist"
                    hCheopListCreate(oConn, DataBasNm, TableName)
                Case "hcheopsymptom"
                    hCheopSymptomCreate(oConn, DataBasNm, TableName)

                Case "hyakjae"
                    hyakjaeCreate(oConn, DataBasNm, TableName)

                Case "cc"
                    ccCreate(oConn, DataBasNm, TableName)
                Case "sung"
                    SungCreate(oConn, DataBasNm, TableName)
                ' "cer" is compared whole, so "cerlist" and "ceruserauth" are not caught here.
                ' They have their own labels and routines further down.
                Case "cer"
                    CerCreate(oConn, DataBasNm, TableName)
                Case "kor"
                    KORCreate(oConn, DataBasNm, TableName)
                Case "mix"
                    MIXCreate(oConn, DataBasNm, TableName)
                Case "dp"
                    DpCreate(oConn, DataBasNm, TableName)
                Case "sdr"
                    SdrCreate(oConn, DataBasNm, TableName)
                Case "dr"
                    DrCreate(oConn, DataBasNm, TableName)
                Case "ye"
                    YeCreate(oConn, DataBasNm, TableName)
                ' Both names are built by one routine under their own names, so they share one
                ' layout. A column change in YakgaCreate applies to both tables.
                Case "yakga", "yakgab"
                    YakgaCreate(oConn, DataBasNm, TableName)
                ' "suga" goes to SugaCreate, while "hsuga" below goes to HSugaCreate. The two do
                ' not share a layout routine.
                Case "suga"
                    SugaCreate(oConn, DataBasNm, TableName)
                Case "jaeryo"
                    JaeryoCreate(oConn, DataBasNm, TableName)
                ' "ys" matches only the bare name. "ysrep", "ysformula", "ysquery", "ysch" and
                ' "yscolor" are each routed by their own labels.
                Case "ys"
                    YsCreate(oConn, DataBasNm, TableName)
                ' "jk" and "yj" here use JkCreate and YjCreate. Their h-prefixed counterparts
                ' "hjk" and "hyj" use hJkCreate and hYjCreate.
                Case "jk"
                    JkCreate(oConn, DataBasNm, TableName)
                Case "yj"
                    YjCreate(oConn, DataBasNm, TableName)
                Case "ysrep"
                    YsRepCreate(oConn, DataBasNm, TableName)
                Case "ysformula"
                    ysFormulaCreate(oConn, DataBasNm, TableName)
                Case "ysquery"
                    YsqueryCreate(oConn, DataBasNm, TableName)
                Case "doctor"
                    DoctorCreate(oConn, DataBasNm, TableName)
                Case "gh"
                    GhCreate(oConn, DataBasNm, TableName)
                Case "jh"
                    JhCreate(oConn, DataBasNm, TableName)
                ' "ed" is exact, so "edsj" and "ediilyun" are not caught by it. They go to
                ' EdslBatchCreate and EdiIlyunCreate.
                Case "ed"
                    EdCreate(oConn, DataBasNm, TableName)
                ' "sk" and "hsk" use different routines, as do "skquery" and "hskquery". "sknames"
                ' and "skmid" have no h-prefixed label at all.
                Case "sk"
                    SkCreate(oConn, DataBasNm, TableName)
                Case "sknames"
                    SkNamesCreate(oConn, DataBasNm, TableName)
                Case "skquery"
                    SkQueryCreate(oConn, DataBasNm, TableName)
                Case "br"
                    BrCreate(oConn, DataBasNm, TableName)
                ' "so" is a whole-name label. "sot" is matched separately and goes to SOTCreate.
                Case "so"
                    SoCreate(oConn, DataBasNm, TableName)
                Case "jin"
                    ' The name "jin" is routed to KJnCreate, not to the JnCreate used for "jn…"
                    ' tables in the jinryo area.
                    KJnCreate(oConn, DataBasNm, TableName)
                Case "kgs"
                    KGsCreate(oConn, DataBasNm, TableName)
                Case "groupbase"
                    GROUPBASECreate(oConn, DataBasNm, TableName)

                ' "mc", "mce" and "mcc" each have a routine, and their h-prefixed forms use
                ' separate hMcCreate, hMceCreate and HMccCreate. "hmch" has no counterpart without
                ' the h.
                Case "mc"
                    McCreate(oConn, DataBasNm, TableName)
                Case "mce"
                    MceCreate(oConn, DataBasNm, TableName)
                Case "mcc"
                    MccCreate(oConn, DataBasNm, TableName)

                Case "kt"
                    KtCreate(oConn, DataBasNm, TableName)
                ' "pt" matches only itself. "ptlist", "ptprogress", "ptschedule" and "ptcodelist"
                ' go through their own labels.
                Case "pt"
                    PtCreate(oConn, DataBasNm, TableName)
                Case "yb"
                    YbCreate(oConn, DataBasNm, TableName)
                Case "yk"
                    YkCreate(oConn, DataBasNm, TableName)
                Case "kc"
                    KcCreate(oConn, DataBasNm, TableName)

                ' "bs" and "bsbase" are separate routes, and "bsh" is separate again, going to
                ' BstBatchCreate.
                Case "bs"
                    bsCreate(oConn, DataBasNm, TableName)
                Case "bsbase"
                    bsBaseCreate(oConn, DataBasNm, TableName)

                ' DurCreate is reachable only with a blank DataDir. Under the "dur" area, only
                ' names beginning "durmedi" are accepted.
                Case "dur"
                    DurCreate(oConn, DataBasNm, TableName)

                Case "midcode"
                    MidcodeCreate(oConn, DataBasNm, TableName)
                Case "skmid"
                    SkMidCreate(oConn, DataBasNm, TableName)

                    '용어 추가
                Case "yscolor", "hyscolor"
                    ' Both names share YsColorCreate, so they always get the same layout.
                    YsColorCreate(oConn, DataBasNm, TableName)
                Case "bo"
                    BoCreate(oConn, DataBasNm, TableName)

                Case "foodstaff"
                    FoodStaffCreate(oConn, DataBasNm, TableName)

                Case "vcodeinsk"
                    VcodeInSkCreate(oConn, DataBasNm, TableName)

                Case "nmsgdis"
                    nMsgDisCreate(oConn, DataBasNm, TableName)

                ' "nmessage2", "nmessage4" and "nmessage4in" are three whole-name labels routed to
                ' three separate routines.
                Case "nmessage2"
                    nMessage2Create(oConn, DataBasNm, TableName)
                ' "jsd" reaches JSDCreate only in the blank area. Under "jinryo" or "hjinryo", its
                ' "js" prefix would send it to JsCreate.
                Case "jsd"
                    JSDCreate(oConn, DataBasNm, TableName)

                ' Unlike "vs"/"vslog" or "md"/"mdlog", the table "wj" and its log "wjlog" go to
                ' two different routines.
                Case "wj"
                    WjCreate(oConn, DataBasNm, TableName)
                Case "wjlog"
                    WjLogCreate(oConn, DataBasNm, TableName)

                    '환자배치
                Case "bh"
                    ' "bh" and "bhlog" likewise have separate routines, so their layouts are
                    ' defined independently.
                    BhCreate(oConn, DataBasNm, TableName)
                Case "bhlog"
                    BhLogCreate(oConn, DataBasNm, TableName)

                    '쪽지보내기
                Case "sw"
                    SwCreate(oConn, DataBasNm, TableName)

                ' "it"/"itlog" and "ich"/"ichlog" follow the same pattern, with each table and its
                ' log built by its own routine.
                Case "it"
                    ItCreate(oConn, DataBasNm, TableName)
                Case "ich"
                    IchCreate(oConn, DataBasNm, TableName)
                Case "bsh"
                    ' The routine name here does not follow the table name. Find the definition
                    ' for "bsh" through this Case, not by the name BshCreate. That name is used
                    ' for "bshlog" below.
                    BstBatchCreate(oConn, DataBasNm, TableName)
                Case "itlog"
                    ItLogCreate(oConn, DataBasNm, TableName)
                Case "ichlog"
                    IchLogCreate(oConn, DataBasNm, TableName)
                Case "bshlog"
                    ' "bshlog" has its own routine, separate from the one used for "bsh".
                    BshLogCreate(oConn, DataBasNm, TableName)

                Case "electronicpreslist"
                    ElectronicPresListCreate(oConn, DataBasNm, TableName)
                Case "medindate"
                    MedInDateCreate(oConn, DataBasNm, TableName)
                ' "pacs" is matched exactly. "pacs_report", "zettapacs" and "zettapacsreport" each
                ' have their own label and routine.
                Case "pacs"
                    PACSCreate(oConn, DataBasNm, TableName)

                ' These "dur…" names are routed only in the blank area. Under DataDir "dur" they
                ' do not begin with "durmedi", so nothing is built.
                Case "durreason"
                    DurReasonCreate(oConn, DataBasNm, TableName)
                Case "durlist"
                    DURListCreate(oConn, DataBasNm, TableName)
                Case "durreasonlist"
                    DURReasonListCreate(oConn, DataBasNm, TableName)


                Case "besiklist"
                    BesikListCreate(oConn, DataBasNm, TableName)
                Case "besikcode"
                    BesikCodeCreate(oConn, DataBasNm, TableName)
                Case "batchcode"
                    BatchCodeCreate(oConn, DataBasNm, TableName)

                    '의뢰추가
                Case "nmessage4"
                    nMessage4Create(oConn, DataBasNm, TableName)
                Case "addorder"
                    AddOrderCreate(oConn, DataBasNm, TableName)
                Case "consult"
                    ConsultCreate(oConn, DataBasNm, TableName)
                ' "rejy1" is its own label. The exact match on "rejy" does not swallow it, so each
                ' reaches its own routine.
                Case "rejy"
                    ReJyCreate(oConn, DataBasNm, TableName)
                Case "rejy1"
                    ReJy1Create(oConn, DataBasNm, TableName)
                Case "rejc"
                    ReJcCreate(oConn, DataBasNm, TableName)
                Case "ct"
                    CtCreate(oConn, DataBasNm, TableName)
                Case "sjc", "hsjc"
                    ' "sjc" and "hsjc" share one definition.
                    SJcCreate(oConn, DataBasNm, TableName)
                Case "jd"
                    JdCreate(oConn, DataBasNm, TableName)
                Case "sc"
                    scCreate(oConn, DataBasNm, TableName)
                ' "cap" here is a table name sent to CapCreate. DataDir "cap" is a separate area
                ' further down that uses CaptureCreate and CaptureImageCreate.
                Case "cap"
                    CapCreate(oConn, DataBasNm, TableName)
                ' With a blank DataDir, "ca" goes to CaCreate. Under DataDir "cap" the same name
                ' goes to CaptureCreate, so the area decides which definition is used.
                Case "ca"
                    CaCreate(oConn, DataBasNm, TableName)
                Case "caso"
                    CasoCreate(oConn, DataBasNm, TableName)
                Case "imc"
                    imcCreate(oConn, DataBasNm, TableName)
                Case "inroll"
                    InRollCreate(oConn, DataBasNm, TableName)
                Case "odr"
                    OdrCreate(oConn, DataBasNm, TableName)
                Case "progressnote"
                    ProgressNoteCreate(oConn, DataBasNm, TableName)
                Case "input"
                    InputCreate(oConn, DataBasNm, TableName)
                Case "ingchart"
                    IngChartCreate(oConn, DataBasNm, TableName)
                Case "ttsorder"
                    TtsOrderCreate(oConn, DataBasNm, TableName)
                Case "stayoverlist"
                    stayOverListCreate(oConn, DataBasNm, TableName)
                Case "dementiaresultlist"
                    dementiaResultListCreate(oConn, DataBasNm, TableName)
                Case "ltcdrglist"
                    LtcDRGListCreate(oConn, DataBasNm, TableName)

                    '간호
                Case "adllist"
                    ' The nursing lists are whole-name labels. Under "jinryo", "syplist" would
                    ' match the "sy" prefix and reach SyCreate instead of SYPListCreate.
                    ADLListCreate(oConn, DataBasNm, TableName)
                Case "qualist"
                    QUAListCreate(oConn, DataBasNm, TableName)
                Case "syplist"
                    SYPListCreate(oConn, DataBasNm, TableName)
                Case "pnelist"
                    PNEListCreate(oConn, DataBasNm, TableName)
                Case "seplist"
                    SEPListCreate(oConn, DataBasNm, TableName)
                Case "adrg"
                    ADRGCreate(oConn, DataBasNm, TableName)
                Case "drgreport"
                    DRGReportCreate(oConn, DataBasNm, TableName)
                Case "kardex"
                    KardexCreate(oConn, DataBasNm, TableName)

                    '스캔
                Case "ss"
                    ' "ss" is exact, and each "ss…" variant has its own label and routine. An
                    ' unlisted suffix builds nothing.
                    SsCreate(oConn, DataBasNm, TableName)
                Case "sspet"
                    SspetCreate(oConn, DataBasNm, TableName)
                Case "ssgan"
                    SsganCreate(oConn, DataBasNm, TableName)
                Case "ssfam"
                    SsfamCreate(oConn, DataBasNm, TableName)
                Case "ssjip"
                    SsjipCreate(oConn, DataBasNm, TableName)
                Case "ssjak"
                    SsjakCreate(oConn, DataBasNm, TableName)
                Case "ssaad"
                    SsAadCreate(oConn, DataBasNm, TableName)

                    '처방관련
                Case "nsnh"
                    ' "nsnh" has its own routine. It is not part of the "ns"/"nslog"/"nslogs"
                    ' group that shares nsCreate.
                    NsNHCreate(oConn, DataBasNm, TableName)
                ' "ntp", "ntps" and "ntpcode" are three labels with three routines. None is caught
                ' by another's label.
                Case "ntp"
                    NtpCreate(oConn, DataBasNm, TableName)
                Case "ntps"
                    NtpsCreate(oConn, DataBasNm, TableName)
                Case "ntpcode"
                    NtpCodeCreate(oConn, DataBasNm, TableName)


                Case "ins"
                    InsCreate(oConn, DataBasNm, TableName)
                Case "nstpr"
                    nsTPRCreate(oConn, DataBasNm, TableName)

                Case "po"
                    PoCreate(oConn, DataBasNm, TableName)

                Case "ns", "nslog", "nslogs"
                    ' The table and its log share one definition. A column added in nsCreate
                    ' appears in both "ns" and "nslog" (the screens name the log "nslogs").
                    nsCreate(oConn, DataBasNm, TableName)
                ' "nsdrg" is routed to NsDrgCreate and is likewise kept out of the nsCreate group.
                Case "nsdrg"
                    NsDrgCreate(oConn, DataBasNm, TableName)

                Case "tj"
                    TjCreate(oConn, DataBasNm, TableName)

                Case "vs", "vslog"
                    ' "vs" and "vslog" are built by the same routine and keep identical layouts.
                    VsCreate(oConn, DataBasNm, TableName)
                Case "md", "mdlog"
                    ' "md" and "mdlog" share MdCreate. The h-prefixed pair uses HMdCreate instead.
                    MdCreate(oConn, DataBasNm, TableName)
                Case "nu"
                    NuCreate(oConn, DataBasNm, TableName)

                Case "painlist"
                    PainListCreate(oConn, DataBasNm, TableName)
                Case "nsiosheet"
                    nsIOSheetCreate(oConn, DataBasNm, TableName)
                ' "labsite" reaches labSiteCreate only with a blank DataDir. Under "support", any
                ' name starting "la" goes to LaCreate.
                Case "labsite"
                    labSiteCreate(oConn, DataBasNm, TableName)
                Case "bizmappinglist"
                    bizMappingListCreate(oConn, DataBasNm, TableName)
                Case "bizmappingcode"
                    bizMappingCodeCreate(oConn, DataBasNm, TableName)

                    '검사기
                Case "lainterface"
                    ' The same holds here. Under "support", "lainterface" and "laintfresult" would
                    ' be sent to LaCreate by their "la" prefix.
                    laInterfaceCreate(oConn, DataBasNm, TableName)
                Case "laintfresult"
                    laIntfResultCreate(oConn, DataBasNm, TableName) '검사기 결과
                Case "outlablist"
                    outLabListCreate(oConn, DataBasNm, TableName)
                Case "ptcodelist"
                    PtCodeListCreate(oConn, DataBasNm, TableName)

                    '검사실
                Case "instrorder"
                    InstrOrderCreate(oConn, DataBasNm, TableName)
                Case "instrorderlist"
                    InstrOrderListCreate(oConn, DataBasNm, TableName)

                    '환자상태
                Case "ptschedule"
                    PtScheduleCreate(oConn, DataBasNm, TableName)

                Case "gb"
                    GBCreate(oConn, DataBasNm, TableName)
                Case "bang"
                    BANGCreate(oConn, DataBasNm, TableName)
                ' "chprt1" and "chprt" are compared whole, so the earlier label does not catch
                ' "chprt" and each pair keeps its own routine.
                Case "chprt1", "jchprt1"
                    ' Both names share ChPrt1Create, so they are created with identical columns.
                    ChPrt1Create(oConn, DataBasNm, TableName)
                ' ChPrtCreate is reachable only with a blank DataDir. Under "support", "chprt"
                ' starts with "ch" and would go to ChCreate.
                Case "chprt", "jchprt"
                    ' "chprt" and "jchprt" share one definition.
                    ChPrtCreate(oConn, DataBasNm, TableName)
                Case "ak"
                    AKCreate(oConn, DataBasNm, TableName)
                Case "breport"
                    BReportCreate(oConn, DataBasNm, TableName)
                    '통계
                Case "gd01", "gd02", "gd03", "gd04", "gd05", "gd09", "gd20"         'gd06 삭제
                    ' Only the listed suffixes are routed here. Any other "gd…" name creates
                    ' nothing. The "hgd01" to "hgd03" names further down also use GdCreate.
                    GdCreate(oConn, DataBasNm, TableName)

                ' "ptlist" goes to PTListCreate here. "hptlist" is routed to the same routine
                ' further down.
                Case "ptlist"
                    PTListCreate(oConn, DataBasNm, TableName)
                Case "ptprogress"
                    ptProgressCreate(oConn, DataBasNm, TableName)
                Case "endo"
                    ENDOCreate(oConn, DataBasNm, TableName)
                Case "rech"
                    RECHCreate(oConn, DataBasNm, TableName)
                Case "xr"
                    XRCreate(oConn, DataBasNm, TableName)
                Case "fd"
                    FDCreate(oConn, DataBasNm, TableName)
                Case "ot"
                    OTCreate(oConn, DataBasNm, TableName)

                    '문서추가
                Case "ma"
                    MaCreate(oConn, DataBasNm, TableName)
                    '문서명칭
                Case "mgs"
                    MGsCreate(oConn, DataBasNm, TableName)
                Case "pgs"
                    PGsCreate(oConn, DataBasNm, TableName)

                Case "equipment"
                    EquipmentCreate(oConn, DataBasNm, TableName)
                Case "eqvalue"
                    EqValueCreate(oConn, DataBasNm, TableName)
                Case "eqreturn"
                    EqReturnCreate(oConn, DataBasNm, TableName)
                Case "eqintf"
                    EqIntfCreate(oConn, DataBasNm, TableName)
                ' Under "support", "labbase" would also fall into the "la" prefix and reach
                ' LaCreate rather than LabbaseCreate.
                Case "barlist"
                    BarListCreate(oConn, DataBasNm, TableName)
                Case "labbase"
                    LabbaseCreate(oConn, DataBasNm, TableName)
                Case "eqwait"
                    EqWaitCreate(oConn, DataBasNm, TableName)
                Case "blwait"
                    BlWaitCreate(oConn, DataBasNm, TableName)

                Case "bloodbase"
                    BloodBaseCreate(oConn, DataBasNm, TableName)
                Case "bloodin"
                    BloodInCreate(oConn, DataBasNm, TableName)
                Case "bloodout"
                    BloodOutCreate(oConn, DataBasNm, TableName)

                Case "exammc"
                    ExamMcCreate(oConn, DataBasNm, TableName)
                Case "exampat"
                    ExamPatCreate(oConn, DataBasNm, TableName)
                Case "examlist"
                    ExamListCreate(oConn, DataBasNm, TableName)
                Case "examdata"
                    ExamDataCreate(oConn, DataBasNm, TableName)
                ' "phamilyun" is reached only here. Under DataDir "pham" it matches none of the
                ' three checks, so nothing is built.
                Case "phamilyun"
                    PhamIlyunCreate(oConn, DataBasNm, TableName)
                ' "histab" and "hisreadingtab" are exact labels in this area. They are unrelated
                ' to DataDir "history", which sends every name to DdCreate.
                Case "histab"
                    hisTabCreate(oConn, DataBasNm, TableName)
                Case "hisreadingtab"
                    hisReadingTabCreate(oConn, DataBasNm, TableName)
                Case "rayinterface"
                    RayInterfaceCreate(oConn, DataBasNm, TableName)


                Case "resresulttab"
                    ResResultTabCreate(oConn, DataBasNm, TableName)
                Case "resordertab"
                    ResOrderTabCreate(oConn, DataBasNm, TableName)

                Case "orderqueue"
                    OrderQueueCreate(oConn, DataBasNm, TableName)
                Case "reportqueue"
                    REPORTQueueCreate(oConn, DataBasNm, TableName)
                Case "mwl"
                    MwlCreate(oConn, DataBasNm, TableName)
                Case "reportwl"
                    ReportWlCreate(oConn, DataBasNm, TableName)
                Case "queuerecord"
                    QueueRecordCreate(oConn, DataBasNm, TableName)
                Case "pacs_report"
                    PACS_ReportCreate(oConn, DataBasNm, TableName)
                ' Both "t_hl_…" labels keep their underscores after LCase, and each has its own
                ' routine.
                Case "t_hl_exam"
                    T_HL_EXAMCreate(oConn, DataBasNm, TableName)
                Case "t_hl_report"
                    T_HL_REPORTCreate(oConn, DataBasNm, TableName)
                Case "zettapacs"
                    ZettaPACSCreate(oConn, DataBasNm, TableName)
                Case "zettapacsreport"
                    ZettaPACSReportCreate(oConn, DataBasNm, TableName)
                ' These batch names reach their own routines only with a blank DataDir. Under
                ' "sunap", "snbatch…" goes to SnCreate, "stbatch" to StCreate and "slbatch" to
                ' SlCreate.
                Case "snbaseinfo"
                    snBaseInfoCreate(oConn, DataBasNm, TableName)
                Case "snbatch"
                    snBatchCreate(oConn, DataBasNm, TableName)
                Case "snbatchlist"
                    snBatchListCreate(oConn, DataBasNm, TableName)
                Case "snbatchmoney"
                    snBatchMoneyCreate(oConn, DataBasNm, TableName)
                Case "stbatch"
                    stBatchCreate(oConn, DataBasNm, TableName)
                Case "slbatch"
                    slBatchCreate(oConn, DataBasNm, TableName)
                ' "snjip" likewise reaches SnJipCreate only here. Under "sunap", its "sn" prefix
                ' sends it to SnCreate.
                Case "snjip"
                    SnJipCreate(oConn, DataBasNm, TableName)

                Case "sd"
                    sdCreate(oConn, DataBasNm, TableName)
                    '==================== 180102 현금영수증 start =========================
                Case "cash"
                    CashCreate(oConn, DataBasNm, TableName)
                Case "cashlog"
                    CashLogCreate(oConn, DataBasNm, TableName)
                Case "cashars"
                    CashARSCreate(oConn, DataBasNm, TableName)
                    '==================== 180102 현금영수증 end =========================
                Case "misu"
                    MisuCreate(oConn, DataBasNm, TableName)
                ' "tongjang" does not match "tongjangcare", because the comparison is on the whole
                ' name. The two reach separate routines.
                Case "tongjang"
                    TongJangCreate(oConn, DataBasNm, TableName)
                Case "tongjangcare"
                    TongJangCareCreate(oConn, DataBasNm, TableName)
                ' "card" and "cardlog" have separate routines, so the log's layout is not tied to
                ' the card table's.
                Case "card"
                    CardCreate(oConn, DataBasNm, TableName)
                Case "cardlog"
                    CardLogCreate(oConn, DataBasNm, TableName)
                ' "chasulist" reaches chasuListCreate only in the blank area. Under "support", its
                ' "ch" prefix would send it to ChCreate.
                Case "chasulist"
                    chasuListCreate(oConn, DataBasNm, TableName)
                    '처방 ks추가
                Case "edsj"
                    ' "edsj" is routed to EdslBatchCreate. The routine name does not follow the
                    ' table name.
                    EdslBatchCreate(oConn, DataBasNm, TableName)
                Case "ediilyun"
                    EdiIlyunCreate(oConn, DataBasNm, TableName)

                    '문자전송
                Case "nmessage4in"
                    nMessage4InCreate(oConn, DataBasNm, TableName)

                Case "tr"
                    TrCreate(oConn, DataBasNm, TableName)
                Case "bc"
                    BCCreate(oConn, DataBasNm, TableName)
                Case "op"
                    OpCreate(oConn, DataBasNm, TableName)
                ' "chasu" behaves the same way. It reaches ChasuCreate only with a blank DataDir.
                Case "chasu"
                    ChasuCreate(oConn, DataBasNm, TableName)
                Case "is"
                    IsCreate(oConn, DataBasNm, TableName)
                Case "gumhis", "hgumhis"
                    ' "gumhis" and "hgumhis" share one definition.
                    GumHisCreate(oConn, DataBasNm, TableName)

                Case "sbs"
                    SBSCreate(oConn, DataBasNm, TableName)
                Case "sbd"
                    SbdCreate(oConn, DataBasNm, TableName)

                Case "bank"
                    BankCreate(oConn, DataBasNm, TableName)

                Case "resimsa"
                    ReSimsaCreate(oConn, DataBasNm, TableName)
                    '190103 등록
                Case "docilsu"
                    DocIlsuCreate(oConn, DataBasNm, TableName)
                ' The routine for "careilsu" is careIlsu_Create, with an underscore before Create.
                ' Search by this label.
                Case "careilsu"
                    careIlsu_Create(oConn, DataBasNm, TableName)
                    '==================== 180102 주민 start =========================
                Case "c1001"
                    C1001Create(oConn, DataBasNm, TableName)
                Case "c1002"
                    C1002Create(oConn, DataBasNm, TableName)
                    '==================== 180102 주민 end ==========================
                Case "n0101"
                    N0101Create(oConn, DataBasNm, TableName)
                Case "n0102"
                    N0102Create(oConn, DataBasNm, TableName)
                Case "n0103"
                    N0103Create(oConn, DataBasNm, TableName)
                Case "n0201"
                    N0201Create(oConn, DataBasNm, TableName)
                Case "n0202"
                    N0202Create(oConn, DataBasNm, TableName)
                Case "n0203"
                    N0203Create(oConn, DataBasNm, TableName)
                Case "n0204"
                    N0204Create(oConn, DataBasNm, TableName)
                Case "n0205"
                    N0205Create(oConn, DataBasNm, TableName)
                Case "n0206"
                    N0206Create(oConn, DataBasNm, TableName)
                Case "n1101"
                    N1101Create(oConn, DataBasNm, TableName)
                Case "n1102"
                    N1102Create(oConn, DataBasNm, TableName)
                Case "n1103"
                    N1103Create(oConn, DataBasNm, TableName)
                Case "n1301"
                    N1301Create(oConn, DataBasNm, TableName)
                Case "n1302"
                    N1302Create(oConn, DataBasNm, TableName)
                Case "n1303"
                    N1303Create(oConn, DataBasNm, TableName)
                ' The "f" codes are listed group by group, each with its own routine. Within the
                ' "f06" group, "f0609" and "f0610" have no label and build nothing.
                Case "f0101"
                    F0101Create(oConn, DataBasNm, TableName)
                Case "f0102"
                    F0102Create(oConn, DataBasNm, TableName)
                Case "f0103"
                    F0103Create(oConn, DataBasNm, TableName)
                Case "f0201"
                    F0201Create(oConn, DataBasNm, TableName)
                Case "f0202"
                    F0202Create(oConn, DataBasNm, TableName)
                Case "f0203"
                    F0203Create(oConn, DataBasNm, TableName)
                Case "f0204"
                    F0204Create(oConn, DataBasNm, TableName)
                Case "f0205"
                    F0205Create(oConn, DataBasNm, TableName)
                Case "f0206"
                    F0206Create(oConn, DataBasNm, TableName)
                Case "f0207"
                    F0207Create(oConn, DataBasNm, TableName)
                Case "f0208"
                    F0208Create(oConn, DataBasNm, TableName)
                Case "f0209"
                    F0209Create(oConn, DataBasNm, TableName)
                Case "f0601"
                    F0601Create(oConn, DataBasNm, TableName)
                Case "f0602"
                    F0602Create(oConn, DataBasNm, TableName)
                Case "f0603"
                    F0603Create(oConn, DataBasNm, TableName)
                Case "f0604"
                    F0604Create(oConn, DataBasNm, TableName)
                Case "f0605"
                    F0605Create(oConn, DataBasNm, TableName)
                Case "f0606"
                    F0606Create(oConn, DataBasNm, TableName)
                Case "f0607"
                    F0607Create(oConn, DataBasNm, TableName)
                Case "f0608"
                    F0608Create(oConn, DataBasNm, TableName)
                Case "f0611"
                    F0611Create(oConn, DataBasNm, TableName)
                Case "f0612"
                    F0612Create(oConn, DataBasNm, TableName)
                Case "f1101"
                    F1101Create(oConn, DataBasNm, TableName)
                Case "f1102"
                    F1102Create(oConn, DataBasNm, TableName)
                Case "f1103"
                    F1103Create(oConn, DataBasNm, TableName)
                ' "h0611" to "h0613" are listed ahead of "h0601" to "h0603". Because every label
                ' is a whole name, this order does not affect which routine runs.
                Case "h0611"
                    H0611Create(oConn, DataBasNm, TableName)
                Case "h0612"
                    H0612Create(oConn, DataBasNm, TableName)
                Case "h0613"
                    H0613Create(oConn, DataBasNm, TableName)
                Case "h0601"
                    H0601Create(oConn, DataBasNm, TableName)
                Case "h0602"
                    H0602Create(oConn, DataBasNm, TableName)
                Case "h0603"
                    H0603Create(oConn, DataBasNm, TableName)
                Case "hfile"
                    HFileCreate(oConn, DataBasNm, TableName)
                Case "h0801"
                    H0801Create(oConn, DataBasNm, TableName)
                Case "h0802"
                    H0802Create(oConn, DataBasNm, TableName)
                Case "h0803"
                    H0803Create(oConn, DataBasNm, TableName)
                Case "h0701"
                    H0701Create(oConn, DataBasNm, TableName)
                Case "h0702"
                    H0702Create(oConn, DataBasNm, TableName)
                Case "h0703"
                    H0703Create(oConn, DataBasNm, TableName)
                Case "f0401"
                    F0401Create(oConn, DataBasNm, TableName)
                Case "f0402"
                    F0402Create(oConn, DataBasNm, TableName)
                Case "f0403"
                    F0403Create(oConn, DataBasNm, TableName)
                Case "f0404"
                    F0404Create(oConn, DataBasNm, TableName)
                Case "f0405"
                    F0405Create(oConn, DataBasNm, TableName)
                Case "f0406"
                    F0406Create(oConn, DataBasNm, TableName)
                Case "f0501"
                    F0501Create(oConn, DataBasNm, TableName)
                Case "f0502"
                    F0502Create(oConn, DataBasNm, TableName)
                Case "f0503"
                    F0503Create(oConn, DataBasNm, TableName)
                Case "f0504"
                    F0504Create(oConn, DataBasNm, TableName)
                Case "f0505"
                    F0505Create(oConn, DataBasNm, TableName)
                Case "f0506"
                    F0506Create(oConn, DataBasNm, TableName)
                Case "f0701"
                    F0701Create(oConn, DataBasNm, TableName)
                Case "f0702"
                    F0702Create(oConn, DataBasNm, TableName)
                Case "f0703"
                    F0703Create(oConn, DataBasNm, TableName)
                Case "f0704"
                    F0704Create(oConn, DataBasNm, TableName)
                Case "f0705"
                    F0705Create(oConn, DataBasNm, TableName)
                Case "f0801"
                    F0801Create(oConn, DataBasNm, TableName)
                Case "f0802"
                    F0802Create(oConn, DataBasNm, TableName)
                Case "f0803"
                    F0803Create(oConn, DataBasNm, TableName)
                Case "f0804"
                    F0804Create(oConn, DataBasNm, TableName)
                Case "f0805"
                    F0805Create(oConn, DataBasNm, TableName)
                Case "f0901"
                    F0901Create(oConn, DataBasNm, TableName)
                Case "f0902"
                    F0902Create(oConn, DataBasNm, TableName)
                Case "f0903"
                    F0903Create(oConn, DataBasNm, TableName)
                Case "f0904"
                    F0904Create(oConn, DataBasNm, TableName)
                Case "f0905"
                    F0905Create(oConn, DataBasNm, TableName)
                Case "f1301"
                    F1301Create(oConn, DataBasNm, TableName)
                Case "f1302"
                    F1302Create(oConn, DataBasNm, TableName)
                Case "f1303"
                    F1303Create(oConn, DataBasNm, TableName)
                ' "i010", "i020" and "i040" are labels of their own beside the four-digit codes.
                ' "i0101" would not match "i010", because the whole name is compared.
                Case "i010"
                    I010Create(oConn, DataBasNm, TableName)
                Case "i0301"
                    I0301Create(oConn, DataBasNm, TableName)
                Case "i0302"
                    I0302Create(oConn, DataBasNm, TableName)
                Case "i0303"
                    I0303Create(oConn, DataBasNm, TableName)
                Case "i020"
                    I020Create(oConn, DataBasNm, TableName)
                Case "i0201"
                    I0201Create(oConn, DataBasNm, TableName)
                Case "i0202"
                    I0202Create(oConn, DataBasNm, TableName)
                Case "i0203"
                    I0203Create(oConn, DataBasNm, TableName)
                Case "i040"
                    I040Create(oConn, DataBasNm, TableName)
                Case "m0501"
                    M0501Create(oConn, DataBasNm, TableName)
                Case "m0502"
                    M0502Create(oConn, DataBasNm, TableName)
                Case "m0503"
                    M0503Create(oConn, DataBasNm, TableName)
                Case "i0601"
                    I0601Create(oConn, DataBasNm, TableName)
                Case "i0602"
                    I0602Create(oConn, DataBasNm, TableName)
                Case "i0603"
                    I0603Create(oConn, DataBasNm, TableName)
                Case "urclient"
                    UrclientCreate(oConn, DataBasNm, TableName)
                Case "sot"
                    SOTCreate(oConn, DataBasNm, TableName)
                ' "jang" is exact, so "jangjindan" and "jangsu" are routed by their own labels
                ' further down.
                Case "jang"
                    JangCreate(oConn, DataBasNm, TableName)
                Case "eye"
                    EyeCreate(oConn, DataBasNm, TableName)
                Case "hilban"
                    ' "hilban" uses HJindanCreate, while "ilban" further down uses ilbanCreate.
                    HJindanCreate(oConn, DataBasNm, TableName)
                Case "ilban"
                    ilbanCreate(oConn, DataBasNm, TableName)
                ' "jnwhakin" reaches JnWhakinCreate only in the blank area. Under "jinryo" or
                ' "hjinryo", every "jn…" name goes to JnCreate.
                Case "ibwhakin"
                    ibWhakinCreate(oConn, DataBasNm, TableName)
                Case "jnwhakin"
                    JnWhakinCreate(oConn, DataBasNm, TableName)
                Case "susul"
                    SusulCreate(oConn, DataBasNm, TableName)
                ' The routines for "jnbyongsa" and "jnsamang" drop the "jn" from their names
                ' (ByongsaCreate, SamangCreate). Under "jinryo" both names would go to JnCreate
                ' instead.
                Case "jnbyongsa"
                    ByongsaCreate(oConn, DataBasNm, TableName)
                Case "jnsamang"
                    SamangCreate(oConn, DataBasNm, TableName)
                Case "sogoen"
                    SogoenCreate(oConn, DataBasNm, TableName)
                ' "born" and "engborn" are separate labels with separate routines. The same holds
                ' for "sogoen" and "jgsogoen".
                Case "born"
                    BornCreate(oConn, DataBasNm, TableName)
                Case "sanghei"
                    SangheiCreate(oConn, DataBasNm, TableName)
                Case "engjindan"
                    EngjindanCreate(oConn, DataBasNm, TableName)
                Case "request"
                    RequestCreate(oConn, DataBasNm, TableName)
                Case "ilsuorder"
                    IlsuOrderCreate(oConn, DataBasNm, TableName)
                Case "adopt"
                    adoptCreate(oConn, DataBasNm, TableName)
                Case "recruit"
                    RecruitCreate(oConn, DataBasNm, TableName)
                Case "jangjindan"
                    JangJindanCreate(oConn, DataBasNm, TableName)
                Case "jangsu"
                    JangsuCreate(oConn, DataBasNm, TableName)
                ' "jindanlist" reaches JindanlistCreate only here. Under "jinryo", its "ji" prefix
                ' would send it to JiCreate.
                Case "jindanlist"
                    JindanlistCreate(oConn, DataBasNm, TableName)
                Case "ilbandoc"
                    IlbanDocCreate(oConn, DataBasNm, TableName)
                Case "engborn"
                    EngbornCreate(oConn, DataBasNm, TableName)
                ' Under "gumsaek", "gnrojindan" starts with "gn" and would go to GnCreate. Only
                ' the blank area reaches GnrojindanCreate.
                Case "gnrojindan"
                    GnrojindanCreate(oConn, DataBasNm, TableName)
                Case "sigagsogen"
                    SigagsogenCreate(oConn, DataBasNm, TableName)
                Case "sasan"
                    SasanCreate(oConn, DataBasNm, TableName)
                Case "jgsogoen"
                    JgSogoenCreate(oConn, DataBasNm, TableName)
                ' "jinlist" and "jin" are compared whole, so the earlier "jin" label does not
                ' catch it. It goes to jinListCreate.
                Case "jinlist"
                    jinListCreate(oConn, DataBasNm, TableName)
                Case "hptlist"
                    ' "hptlist" is built by the same routine as "ptlist", so both tables share one
                    ' layout.
                    PTListCreate(oConn, DataBasNm, TableName)
                Case "hmd", "hmdlog"
                    ' The table and its log share one definition. This pair uses HMdCreate, not
                    ' MdCreate.
                    HMdCreate(oConn, DataBasNm, TableName)
                Case "hgd01", "hgd02", "hgd03"
                    ' These use the same GdCreate as the "gd…" names above, so a change there
                    ' alters these tables too.
                    GdCreate(oConn, DataBasNm, TableName)
                ' These h-prefixed names each use their own routine, unlike "hbr" and "hdoctor"
                ' below, which reuse the unprefixed routines.
                Case "hsyh"
                    hSyhCreate(oConn, DataBasNm, TableName)
                Case "hhy"
                    hHyCreate(oConn, DataBasNm, TableName)
                Case "hysk"
                    hySkCreate(oConn, DataBasNm, TableName)
                Case "hkt"
                    hKtCreate(oConn, DataBasNm, TableName)
                Case "hsk"
                    hSkCreate(oConn, DataBasNm, TableName)
                Case "hskquery"
                    hSkQueryCreate(oConn, DataBasNm, TableName)
                Case "hbr"
                    ' "hbr" shares BrCreate with "br".
                    BrCreate(oConn, DataBasNm, TableName)
                Case "hys"
                    hYsCreate(oConn, DataBasNm, TableName)
                Case "hjk"
                    hJkCreate(oConn, DataBasNm, TableName)
                Case "hyj"
                    hYjCreate(oConn, DataBasNm, TableName)
                Case "hysquery"
                    HYsqueryCreate(oConn, DataBasNm, TableName)
                ' "hyakga" goes to hYakgaCreate and does not share YakgaCreate with "yakga" and
                ' "yakgab".
                Case "hyakga"
                    hYakgaCreate(oConn, DataBasNm, TableName)
                Case "hsuga"
                    HSugaCreate(oConn, DataBasNm, TableName)

                Case "hmc"
                    hMcCreate(oConn, DataBasNm, TableName)
                Case "hmce"
                    hMceCreate(oConn, DataBasNm, TableName)
                Case "hmcc"
                    HMccCreate(oConn, DataBasNm, TableName)
                Case "hmch"
                    HMchCreate(oConn, DataBasNm, TableName)
                Case "hyh"
                    hYhCreate(oConn, DataBasNm, TableName)
                Case "hdoctor"
                    ' "hdoctor" shares DoctorCreate with "doctor".
                    DoctorCreate(oConn, DataBasNm, TableName)
                ' The ten "mr…" names are matched whole and each has its own routine. "mrform"
                ' does not catch "mrformsitem" or "mrformsitemsattr".
                Case "mrso"
                    MrSoCreate(oConn, DataBasNm, TableName)
                Case "mrbase"
                    MrBaseCreate(oConn, DataBasNm, TableName)
                Case "mrdic"
                    MrDicCreate(oConn, DataBasNm, TableName)
                Case "mrattr"
                    MrAttrCreate(oConn, DataBasNm, TableName)
                Case "mrattrsitem"
                    MrAttrsItemCreate(oConn, DataBasNm, TableName)
                Case "mritem"
                    MrItemCreate(oConn, DataBasNm, TableName)
                Case "mritemsattr"
                    MrItemsAttrCreate(oConn, DataBasNm, TableName)
                Case "mrform"
                    MrFormCreate(oConn, DataBasNm, TableName)
                Case "mrformsitem"
                    MrFormsItemCreate(oConn, DataBasNm, TableName)
                Case "mrformsitemsattr"
                    MrFormsItemsAttrCreate(oConn, DataBasNm, TableName)
                ' With a blank DataDir these "emr…" names reach their own routines. Under DataDir
                ' "emrform", every name, including these, goes to EMRFormTableCreate.
                Case "emrfield"
                    EMRFieldCreate(oConn, DataBasNm, TableName)
                Case "emrfieldlist"
                    EMRFieldListCreate(oConn, DataBasNm, TableName)
                Case "emrchartforms"
                    EMRChartFormsCreate(oConn, DataBasNm, TableName)
                Case "emrchartscan"
                    EMRChartScanCreate(oConn, DataBasNm, TableName)
                Case "emrorder"
                    EMROrderCreate(oConn, DataBasNm, TableName)
                Case "emrimage"
                    EMRImageCreate(oConn, DataBasNm, TableName)
                Case "emrusersform"
                    EMRUsersFormCreate(oConn, DataBasNm, TableName)

                    '주사실
                Case "irinfo"
                    ' Each of the six "ir…" names has a separate routine. An unlisted "ir…" name
                    ' builds nothing.
                    IrinfoCreate(oConn, DataBasNm, TableName) '작업자 주사제 조제센터
                Case "irpckind"
                    IRPcKindCreate(oConn, DataBasNm, TableName) '#1. 제품구분자
                Case "irpcroot"
                    IRPcRootCreate(oConn, DataBasNm, TableName) '#2. 제조사
                Case "irpcpart"
                    IRPcPartCreate(oConn, DataBasNm, TableName) '#3. 세분류
                Case "irpcvolm"
                    IRPcVolmCreate(oConn, DataBasNm, TableName) '#4. 포장단위
                Case "irlotno"
                    IRLotnoCreate(oConn, DataBasNm, TableName) ' LotNo

                    '외래 건강검진
                Case "nediswj"
                    NedisWjCreate(oConn, DataBasNm, TableName) '외래접수
                Case "nedisorder"
                    NedisOrderCreate(oConn, DataBasNm, TableName) '외래접수처방
                    '공인인증서
                Case "certificatelist"
                    ' The seven "certificate…" names are whole labels, so "certificatelist" and
                    ' "certificatelistattr" reach different routines.
                    CertificateListCreate(oConn, DataBasNm, TableName)
                Case "certificatelistattr"
                    CertificateListAttrCreate(oConn, DataBasNm, TableName)
                Case "certificateattr"
                    CertificateAttrCreate(oConn, DataBasNm, TableName)
                Case "certificateattrsitem"
                    CertificateAttrsItemCreate(oConn, DataBasNm, TableName)
                Case "certificateform"
                    CertificateFormCreate(oConn, DataBasNm, TableName)
                Case "certificateformattr"
                    CertificateFormAttrCreate(oConn, DataBasNm, TableName)
                Case "certificateso"
                    CertificateSoCreate(oConn, DataBasNm, TableName)
                    '180403 공인인증서
                Case "cerlist"
                    CerListCreate(oConn, DataBasNm, TableName)
                Case "ceruserauth"
                    CerUserAuthCreate(oConn, DataBasNm, TableName)
                Case "schedule"
                    ' "schedule" is built by MainScheduleCreate. Search by this Case rather than
                    ' by the table name.
                    MainScheduleCreate(oConn, DataBasNm, TableName)
                Case "pronew"
                    ' "pronew" maps to ProgramNewCreate, a different routine from ProCreate for
                    ' "pro".
                    ProgramNewCreate(oConn, DataBasNm, TableName)
                Case "authnew"
                    AuthNewCreate(oConn, DataBasNm, TableName)

                    '뉴Job
                Case "nt"
                    ntCreate(oConn, DataBasNm, TableName)

                    '처치관련 기록지
                Case "hcheopdata"
                    ' These reach their routines only with a blank DataDir. Under "hsupport", both
                    ' names start with "hch" and go to ChCreate.
                    hCheopDataCreate(oConn, DataBasNm, TableName)
                Case "hcheopdatalist"
                    hCheopDataListCreate(oConn, DataBasNm, TableName)
            End Select
        ElseIf LCase(Trim(DataDir)) = "dur" Then
            ' This area matches on the first seven characters only, so any name beginning
            ' "durmedi" qualifies. For example, "DurTalmero01" was lowercased to "durmedi01" and
            ' reaches durTalmeroCreate with the full name. A name shorter than seven characters, such
            ' as "dur", matches nothing and creates nothing.
            Select Case LCase(Left(TableName, 7))
                ' This is durTalmeroCreate, a separate routine from TalmeroListCreate, which the
                ' blank area uses for "medilist".
                Case "durmedi"
                    durTalmeroCreate(oConn, DataBasNm, TableName)
            End Select
        ElseIf LCase(Trim(DataDir)) = "support" Then
            ' This area is keyed on the first two characters. Any "ch…", "la…", "lv…" or "ls…"
            ' name is accepted, whatever follows the prefix.
            Select Case LCase(Left(TableName, 2))
                Case "ch"
                    ' In this area, names such as "chasu", "chasulist" or "chprt" also land here.
                    ' The prefix wins over the exact routes, which are used only when DataDir is
                    ' blank.
                    ChCreate(oConn, DataBasNm, TableName)
                Case "la"
                    ' "labsite", "labbase", "lainterface" and "laintfresult" would all reach
                    ' LaCreate here, since only the first two letters are tested.
                    LaCreate(oConn, DataBasNm, TableName)
                Case "lv"
                    lvCreate(oConn, DataBasNm, TableName)
                Case "ls"
                    LsCreate(oConn, DataBasNm, TableName)
            End Select
        ElseIf LCase(Trim(DataDir)) = "hsupport" Then
            ' Only the three-letter prefix "hch" is accepted in this area. For example, "hcheop"
            ' goes to ChCreate, and a name such as "hcd" builds nothing.
            Select Case LCase(Left(TableName, 3))
                Case "hch"
                    ' "hch…" tables share ChCreate with the "ch…" tables of the support area, so
                    ' both end up with one layout.
                    ChCreate(oConn, DataBasNm, TableName)
            End Select
        ElseIf LCase(Trim(DataDir)) = "jego" Then
            ' Routing here uses the two-character prefix, with the rest of the name passed on
            ' unchanged.
            Select Case LCase(Left(TableName, 2))
                ' The same name can reach different routines by area. "cjn01" goes to CJCreate
                ' here, but to JnCreate under "chung".
                Case "cj"
                    CJCreate(oConn, DataBasNm, TableName)
                Case "kj"
                    KjCreate(oConn, DataBasNm, TableName)
                Case "cp"
                    CpCreate(oConn, DataBasNm, TableName)
            End Select
        ElseIf LCase(Trim(DataDir)) = "hjego" Then
            ' Unlike hsupport, each prefix in this area has its own routine rather than reusing
            ' the jego ones.
            Select Case LCase(Left(TableName, 3))
                ' The match here is on three characters, so "cj01" under "hjego" builds nothing.
                ' Only names starting "hcj", "hkj" or "hcp" are routed.
                Case "hcj"
                    HCJCreate(oConn, DataBasNm, TableName)
                Case "hkj"
                    hKjCreate(oConn, DataBasNm, TableName)
                Case "hcp"
                    HCpCreate(oConn, DataBasNm, TableName)
            End Select
        ElseIf LCase(Trim(DataDir)) = "sunap" Then
            ' The receipt area is keyed on a two-character prefix, so "st…" and "sl…" accept any
            ' suffix.
            Select Case LCase(Left(TableName, 2))
                Case "sn"
                    ' All "sn…" names land in this single Case, so the "snlog" check has to sit
                    ' inside it. For example, "snlog01" goes to SnLogCreate, while "sn01" and any
                    ' other "sn…" name that does not start with "snlog" go to SnCreate. A separate
                    ' Case "snlog" placed after "sn" would never be reached.
                    If LCase(Left(TableName, 5)) = "snlog" Then
                        SnLogCreate(oConn, DataBasNm, TableName)
                    Else
                        SnCreate(oConn, DataBasNm, TableName)
                    End If
                ' Names such as "stbatch" and "slbatch" are caught by these prefixes here, so they
                ' reach StCreate and SlCreate rather than their routines in the blank area.
                Case "st"
                    StCreate(oConn, DataBasNm, TableName)
                Case "sl"
                    SlCreate(oConn, DataBasNm, TableName)
            End Select
        ElseIf LCase(Trim(DataDir)) = "history" Then
            ' The history area does no name check at all. Any TableName, including one from
            ' another area, is built by DdCreate.
            DdCreate(oConn, DataBasNm, TableName)
        ElseIf LCase(Trim(DataDir)) = "hhistory" Then
            ' Like history, every name in this area goes to hDdCreate with no check.
            hDdCreate(oConn, DataBasNm, TableName)
        ElseIf LCase(Trim(DataDir)) = "jinryo" Then
            ' Tables are routed by their first two characters, so "jn01", "jnabc" and so on all
            ' use JnCreate with the full name. A prefix not listed here creates nothing.
            Select Case LCase(Left(TableName, 2))
                ' Every "jn…" name lands here, including "jnwhakin", "jnbyongsa" and "jnsamang".
                ' Those reach their own routines only with a blank DataDir.
                Case "jn"
                    JnCreate(oConn, DataBasNm, TableName)
                Case "jr"
                    JrCreate(oConn, DataBasNm, TableName)
                Case "jc"
                    JcCreate(oConn, DataBasNm, TableName)
                Case "jy"
                    JyCreate(oConn, DataBasNm, TableName)
                ' "ji" also captures "jin", "jinlist" and "jindanlist" in this area, so all of
                ' them go to JiCreate.
                Case "ji"
                    JiCreate(oConn, DataBasNm, TableName)
                Case "js"
                    JsCreate(oConn, DataBasNm, TableName)
                Case "kb"
                    KbCreate(oConn, DataBasNm, TableName)
                ' "sy" captures "syplist" here, sending it to SyCreate rather than SYPListCreate.
                Case "sy"
                    SyCreate(oConn, DataBasNm, TableName)
            End Select
        ElseIf LCase(Trim(DataDir)) = "chung" Then
            ' The claim area reuses the clinic-record routines, keyed on a three-character prefix.
            ' For example, "cjn01" is built by JnCreate, just like "jn01" in the jinryo area. A
            ' column change in JnCreate, JrCreate, JcCreate, JyCreate, JsCreate or KbCreate
            ' therefore reaches both sets of tables.
            Select Case LCase(Left(TableName, 3))
                ' Matching is on three characters, so a two-letter-prefixed name such as "jn01"
                ' builds nothing in this area. There is also no "cji" or "csy" label, so those
                ' prefixes build nothing.
                Case "cjn"
                    JnCreate(oConn, DataBasNm, TableName)
                Case "cjr"
                    JrCreate(oConn, DataBasNm, TableName)
                Case "cjc"
                    JcCreate(oConn, DataBasNm, TableName)
                Case "cjy"
                    JyCreate(oConn, DataBasNm, TableName)
                Case "cjs"
                    ' ErrLog2 runs before the create. Under Resume Next, a failure inside it does
                    ' not stop JsCreate from running.
                    ErrLog2("cjs")
                    JsCreate(oConn, DataBasNm, TableName)
                Case "ckb"
                    KbCreate(oConn, DataBasNm, TableName)
            End Select
        ElseIf LCase(Trim(DataDir)) = "hjinryo" Then
            ' This area shares the jinryo routines except for "jy", which uses hJyCreate, and
            ' "sy", which uses HSyCreate. A layout change to a shared routine affects both areas.
            Select Case LCase(Left(TableName, 2))
                ' The labels are the same as in "jinryo", so a name valid there is also routed
                ' here. Only the "jy" and "sy" targets differ.
                Case "jn"
                    JnCreate(oConn, DataBasNm, TableName)
                Case "jr"
                    JrCreate(oConn, DataBasNm, TableName)
                Case "jc"
                    JcCreate(oConn, DataBasNm, TableName)
                Case "jy"
                    hJyCreate(oConn, DataBasNm, TableName)
                Case "ji"
                    JiCreate(oConn, DataBasNm, TableName)
                Case "js"
                    JsCreate(oConn, DataBasNm, TableName)
                Case "kb"
                    KbCreate(oConn, DataBasNm, TableName)
                Case "sy"
                    HSyCreate(oConn, DataBasNm, TableName)
            End Select
        ElseIf LCase(Trim(DataDir)) = "hchung" Then
            ' This area mirrors the claim area, except that "cjy" is built by hJyCreate instead of
            ' JyCreate.
            Select Case LCase(Left(TableName, 3))
                ' Unlike "chung", the "cjs" case here makes no ErrLog2 call before JsCreate.
                Case "cjn"
                    JnCreate(oConn, DataBasNm, TableName)
                Case "cjr"
                    JrCreate(oConn, DataBasNm, TableName)
                Case "cjc"
                    JcCreate(oConn, DataBasNm, TableName)
                Case "cjy"
                    hJyCreate(oConn, DataBasNm, TableName)
                Case "cjs"
                    JsCreate(oConn, DataBasNm, TableName)
                Case "ckb"
                    KbCreate(oConn, DataBasNm, TableName)
            End Select
        ElseIf LCase(Trim(DataDir)) = "gumsaek" Then
            ' Any name starting with one of these two-letter prefixes is built by that prefix's
            ' routine.
            Select Case LCase(Left(TableName, 2))
                ' This area also catches names that have exact routes elsewhere. For example,
                ' "gcj" goes to GcCreate, "gsm" to GSCreate and "gnrojindan" to GnCreate.
                Case "gi"
                    GiCreate(oConn, DataBasNm, TableName)
                Case "ge"
                    GeCreate(oConn, DataBasNm, TableName)
                Case "gc"
                    GcCreate(oConn, DataBasNm, TableName)
                Case "gs"
                    GSCreate(oConn, DataBasNm, TableName)
                Case "gt"
                    GtCreate(oConn, DataBasNm, TableName)
                Case "gn"
                    GnCreate(oConn, DataBasNm, TableName)
                Case "gy"
                    GyCreate(oConn, DataBasNm, TableName)
            End Select
        ElseIf LCase(Trim(DataDir)) = "emrform" Then
            ' Every name in this area goes to one routine with no check, so the table name alone
            ' tells the forms apart.
            EMRFormTableCreate(oConn, DataBasNm, TableName)
        ElseIf LCase(Trim(DataDir)) = "emrsign" Then
            ' This area has no name check; every table is built by EMRSignCreate.
            EMRSignCreate(oConn, DataBasNm, TableName)
        ElseIf LCase(Trim(DataDir)) = "emrcert" Then
            ' This area has no name check; every table is built by EMRCertCreate.
            EMRCertCreate(oConn, DataBasNm, TableName)
        ElseIf LCase(Trim(DataDir)) = "ldrg" Then
            ' This area matches whole names, unlike the prefix-based areas. A suffixed name such
            ' as "silver_patient_info2" creates nothing.
            Select Case LCase(TableName)
                ' Only these four whole names are recognised. Any other name, including one that
                ' differs only by a suffix, builds nothing.
                Case "silver_patient_info"
                    SilverPatientInfoCreate(oConn, DataBasNm, TableName)
                Case "silver_patient_test"
                    SilverPatientTestCreate(oConn, DataBasNm, TableName)
                Case "silver_patient_index"
                    SilverPatientIndexCreate(oConn, DataBasNm, TableName)
                Case "silver_special_info"
                    SilverSpecialInfoCreate(oConn, DataBasNm, TableName)
            End Select
        ElseIf LCase(Trim(DataDir)) = "cap" Then
            ' Captures: the header table "ca" and the yearly image tables "cap" plus the year.
            If TableName = "ca" Then CaptureCreate(oConn, DataBasNm, TableName) Else CaptureImageCreate(oConn, DataBasNm, TableName)
        ElseIf LCase(Trim(DataDir)) = "pham" Then
            ' "pham" and "phamchart" must match exactly. Only "phamsub" is matched as a prefix.
            If LCase(TableName) = "pham" Then
                ' The first check is an exact match, so "pham" goes to PhamCreate while "pham01"
                ' falls through to the later tests.
                PhamCreate(oConn, DataBasNm, TableName)
            ElseIf LCase(TableName) = "phamchart" Then
                ' "phamchart" is tested before the "phamsub" prefix, but the two cannot overlap,
                ' since "phamchart" does not start with "phamsub".
                PhamChartCreate(oConn, DataBasNm, TableName)
            ElseIf Left(LCase(TableName), 7) = "phamsub" Then
                ' Here only the first seven characters count. For example, "phamsub01" goes to
                ' PhamSubCreate, while "phamin" or "phamilyun" match none of the three tests and
                ' build nothing.
                PhamSubCreate(oConn, DataBasNm, TableName)
            End If
        End If

        ' Err is cleared on the way out, so any error swallowed above is also erased. A caller
        ' checking Err.Number after this call always sees no error, whether or not the table was
        ' created. Failures are only visible by checking the database itself.
        Err.Clear()
    End Sub

End Class
