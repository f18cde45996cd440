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
        If myCon IsNot Nothing AndAlso myCon.State = ConnectionState.Open Then Return
        BasePath = AppDir
        Assert.True(DbConLoad(False), "MariaDB must be running (scripts/services.sh)")
    End Sub

End Module
