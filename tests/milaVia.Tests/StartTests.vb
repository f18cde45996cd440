Imports System.Threading

''' <summary>
''' Runs the built program and its database login as a separate process on the test display.
''' </summary>
Public Class StartTests

    ' What xwininfo lists of the windows on the test display (xvfb-run sets DISPLAY).
    Private Function WindowTree() As String
        ' The tree lists every window with its title in double quotes, which lets a title be
        ' matched exactly.
        Dim psi As New ProcessStartInfo("xwininfo", "-root -tree") With {.UseShellExecute = False, .RedirectStandardOutput = True}
        ' UTF-8 decoding keeps the Korean window title intact for the search.
        psi.StandardOutputEncoding = Text.Encoding.UTF8
        Using p As Process = Process.Start(psi)
            Dim text As String = p.StandardOutput.ReadToEnd()
            ' Reading to the end before waiting means a full output pipe cannot stall xwininfo.
            p.WaitForExit()
            Return text
        End Using
    End Function

    <Fact>
    Public Sub Start_connects_and_opens_the_main_window()
        Connect()
        ' The working directory is the test folder so that the program finds SuClient.ini there.
        Dim psi As New ProcessStartInfo("mono", """" & IO.Path.Combine(AppDir, "milaVia.exe") & """") With {.UseShellExecute = False, .WorkingDirectory = AppDir}
        Using program As Process = Process.Start(psi)
            Try
                Dim shown As Boolean = False
                Dim until As Date = Now.AddSeconds(90)
                ' The program is polled every half second for up to 90 seconds, and the wait ends
                ' early if the program exits.
                Do While Not shown AndAlso Not program.HasExited AndAlso Now < until
                    Thread.Sleep(500)
                    shown = WindowTree().Contains("""타사데이터변환""")
                Loop
                Assert.True(shown, "the main window did not open")
                ' Connections by csuser to milavia, other than the test's own, can only be the
                ' program's.
                Dim others As DataTable = My_SELECT(myCon, "SELECT ID FROM information_schema.PROCESSLIST WHERE USER = 'csuser' AND DB = 'milavia' AND ID <> CONNECTION_ID()", "milavia")
                Assert.True(others.Rows.Count > 0, "the program holds no connection to milavia " & program.HasExited & WindowTree())
            Finally
                ' Kills the program whether the checks passed or failed.
                If Not program.HasExited Then program.Kill()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub DbConLoad_returns_False_on_a_closed_port()
        Dim ini As String = IO.Path.Combine(AppDir, "SuClient.ini")
        Dim original As String = IO.File.ReadAllText(ini)
        Dim saved As MySqlConnection = myCon
        Try
            ' Swaps 3306, the usual MySQL/MariaDB port, for port 1 in the settings file.
            IO.File.WriteAllText(ini, original.Replace("106=3306", "106=1"))
            BasePath = AppDir
            Assert.False(DbConLoad(False))
        Finally
            IO.File.WriteAllText(ini, original)
            ' DbConLoad may replace myCon, so the test run's connection is restored for the tests
            ' that follow.
            myCon = saved
        End Try
    End Sub

End Class
