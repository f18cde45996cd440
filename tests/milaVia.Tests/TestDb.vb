' Shared set-up for the tests: the program's settings file sits beside the tests, and the tests
' share the program's one connection, so they run one after another.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Module TestDb

    ''' <summary>The test folder, where milaVia.exe and SuClient.ini are copied.</summary>
    Public ReadOnly Property AppDir As String
        Get
            Return AppDomain.CurrentDomain.BaseDirectory
        End Get
    End Property

    ''' <summary>Opens the program's connection as its start does, once per test run.</summary>
    Public Sub Connect()
        If Not handlesPaintFailures Then
            handlesPaintFailures = True
            AddHandler Application.ThreadException, AddressOf PaintFailure
        End If
        If myCon IsNot Nothing AndAlso myCon.State = ConnectionState.Open Then Return
        BasePath = AppDir
        Assert.True(DbConLoad(False), "MariaDB must be running (scripts/services.sh)")
    End Sub

    ''' <summary>Opens a screen in the main window's right-hand panel through the tiles' own (Private) subFormLoad.</summary>
    Public Sub OpenInMainWindow(main As frmOtherConversion, screen As Object)
        GetType(frmOtherConversion).GetMethod("subFormLoad", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(main, {screen})
    End Sub

    ''' <summary>
    ''' Closes a main window. Closing it releases the program's connection (frmOtherConversion_Disposed),
    ''' as the program ends there; a test goes on, so the connection is opened again, keeping the
    ''' databases that the test pointed WSREC at.
    ''' </summary>
    Public Sub Release(main As Form)
        main.Close()
        main.Dispose()
        Reopen()
    End Sub

    ''' <summary>Opens the connection again after a main window released it.</summary>
    Public Sub Reopen()
        If myCon IsNot Nothing Then Return
        Dim kept = WSREC
        Connect()
        WSREC = kept
    End Sub

    Private handlesPaintFailures As Boolean

    ' Under Xvfb, Mono's drawing now and then fails to paint a dialog's file list (GDI+ GenericError).
    ' Unhandled, such a failure makes Mono close every window, the main window's connection with them;
    ' it is passed over, and any other error goes on to the test.
    Private Sub PaintFailure(sender As Object, e As Threading.ThreadExceptionEventArgs)
        If Not e.Exception.Message.Contains("GDI+") Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(e.Exception).Throw()
    End Sub

End Module
